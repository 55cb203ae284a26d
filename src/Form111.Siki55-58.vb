' Generates four randomised drill problems on multiplying and dividing monomials, writing each
' problem and its answers into the form's shared fields. Siki55, Siki56 and Siki57 draw three
' signed fractional coefficients and retry until the reduced product has a numerator magnitude
' below 100 and a denominator below 100. They then reduce each factor's fraction, render the three
' factors in one of six random orders into monst0, and write the reduced product to mkota0 and a
' worked single-fraction form to stkota0. The three differ in which factor's coefficient enters
' the product more than once and in the marker characters placed around that factor. Siki58
' instead builds a multiply-and-divide problem with whole coefficients chosen so the quotient is
' exact. Each Sub calls syoki and then sets miti(1), monst(0) and the answer fields, replacing
' whatever a previous call left there.
Option Explicit On
Imports System
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

Partial Public Class Form111
    Inherits Form

    '問題文を格納する変数
    'いろいろ

    Sub Siki55()
        '初期表示
        syoki()


        ' Siki55 makes the first factor (coefficient spow1/spow2 on the first letter) the one that
        ' enters the coefficient product twice, so that factor carries the '^' marker in the
        ' problem and in the worked form.
        miti(1) = 1
        '問題文
        monst(0) = "次の計算をしなさい。"

        ' spow1/spow2, spow3/spow4 and spow5/spow6 are the numerator and denominator of the three
        ' factors' coefficients; ldspow1/ldspow2 is scratch space for a fraction being reduced,
        ' and sA1/sA2 is the reduced answer.
        Dim spow1 As Integer
        Dim spow2 As Integer
        Dim spow3 As Integer
        Dim spow4 As Integer
        Dim spow5 As Integer
        Dim spow6 As Integer
        Dim ldspow1 As Integer
        Dim ldspow2 As Integer
        Dim sA1 As Integer
        Dim sA2 As Integer

        ' sx1, sy1 and sy2 hold the three letters; sx2, sx3 and sz1 receive the rendered factors.
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim sy1 As String
        Dim sy2 As String
        Dim sz1 As String = ""

        sy1 = ""
        sy2 = ""
        Dim sst0 As String = ""
        Dim sst1 As String = ""
        Dim sst2 As String = ""
        Dim sv0 As String = ""
        Dim sv1 As String = ""
        Dim sv2 As String = ""
        Dim sv3 As String = ""

        ' rnd.Next(0, 9) returns 0 to 8, so cases 0 to 7 pick x, y, z eight times in nine and case
        ' 8 picks a, b, c once in nine.
        Select Case rnd.Next(0, 10 - 1)

            Case 0 To 8 - 1
                sx1 = "x"
                sy1 = "y"
                sy2 = "z"
            Case 8
                sx1 = "a"
                sy1 = "b"
                sy2 = "c"

        End Select

        ' Each numerator and denominator gets a magnitude from 1 to 9, and each numerator is
        ' negated half the time while denominators stay positive. The loop repeats until the fully
        ' reduced coefficient product, which becomes the final answer, has |numerator| < 100 and
        ' denominator < 100.
        Do
            spow1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow1 = -1 * spow1
            End If
            spow2 = rnd.Next(1, 10)
            spow3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow3 = -1 * spow3
            End If
            spow4 = rnd.Next(1, 10)
            spow5 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow5 = -1 * spow5
            End If
            spow6 = rnd.Next(1, 10)

            ' The first factor's numerator and denominator enter the product twice. For example,
            ' -6/4, 3/2 and -2/9 give -216 and 288.
            ldspow1 = spow1 * spow1 * spow3 * spow5
            ldspow2 = spow2 * spow2 * spow4 * spow6
            Dim iHCF As Integer
            iHCF = 1
            ' Keeps the largest i up to 1000 that divides both values. Mod on a negative numerator
            ' still yields 0 for exact divisors, so the sign stays on ldspow1. For -216 and 288
            ' this is 72, which leaves -3/4, and that result passes the test.
            For i = 1 To 1000
                If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                    iHCF = i
                End If
            Next
            ' iHCF divides both values exactly, so the Double produced by / converts back to
            ' Integer without rounding.
            ldspow1 = ldspow1 / iHCF
            ldspow2 = ldspow2 / iHCF
        Loop Until Math.Abs(ldspow1) < 100 And ldspow2 < 100

        ' Reduces the first factor's own fraction. Every magnitude is at most 9, so trying
        ' divisors 1 to 10 finds the greatest common one; -6/4 becomes -3/2. Reducing each factor
        ' does not change the product's value, so the bound checked by the loop still holds.
        ldspow1 = spow1
        ldspow2 = spow2
        Dim iHCF1 As Integer
        iHCF1 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF1 = i
            End If
        Next
        spow1 = ldspow1 / iHCF1
        spow2 = ldspow2 / iHCF1

        ' A whole coefficient is written with the letter, wrapped in parentheses unless it is 1,
        ' and followed by '^'. A fraction is written as '#num/den#' between the marker characters
        ' Í and ÌÒ, with any minus sign placed before the fraction. For example, -3/2 on x gives
        ' 'Í-#3/2#xÌÒ'.
        If spow2 = 1 Then
            Select Case spow1
                Case Is < -1
                    sx2 = "(" & spow1.ToString & sx1 & ")^"
                Case -1
                    sx2 = "(-" & sx1 & ")^"
                Case 1
                    sx2 = sx1 & "^"
                Case Is > 1
                    sx2 = "(" & spow1.ToString & sx1 & ")^"
            End Select

        Else
            If spow1 < 0 Then
                sx2 = "Í-#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1 & "ÌÒ"
            Else
                sx2 = "Í#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1 & "ÌÒ"
            End If

        End If

        ' The second factor puts coefficient spow3/spow4 on both remaining letters and enters the
        ' product once. A negative fraction is wrapped in Í and Ì, and a positive one is written
        ' bare.
        ldspow1 = spow3
        ldspow2 = spow4
        Dim iHCF2 As Integer
        iHCF2 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF2 = i
            End If
        Next
        spow3 = ldspow1 / iHCF2
        spow4 = ldspow2 / iHCF2

        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sx3 = "(" & spow3.ToString & sy1 & sy2 & ")"
                Case -1
                    sx3 = "(-" & sy1 & sy2 & ")"
                Case 1
                    sx3 = sy1 & sy2
                Case Is > 1
                    sx3 = spow3.ToString & sy1 & sy2 & ""
            End Select

        Else
            If spow3 < 0 Then
                sx3 = "Í-#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & sy2 & "Ì"
            Else
                sx3 = "#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & sy2
            End If

        End If

        ' The third factor puts coefficient spow5/spow6 on the last letter alone and is rendered
        ' by the same rules as the second.
        ldspow1 = spow5
        ldspow2 = spow6

        Dim iHCF3 As Integer
        iHCF3 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF3 = i
            End If
        Next
        spow5 = ldspow1 / iHCF3
        spow6 = ldspow2 / iHCF3


        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sz1 = "(" & spow5.ToString & sy2 & ")"
                Case -1
                    sz1 = "(-" & sy2 & ")"
                Case 1
                    sz1 = sy2
                Case Is > 1
                    sz1 = spow5.ToString & sy2
            End Select

        Else
            If spow5 < 0 Then
                sz1 = "Í-#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2 & "Ì"
            Else
                sz1 = "#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2
            End If

        End If


        ' Chooses one of the six orderings of the three factor strings, joined with ×; every
        ' permutation appears exactly once among the cases, so each is equally likely.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = sx2 & "×" & sx3 & "×" & sz1
            Case 1
                monst0 = sx2 & "×" & sz1 & "×" & sx3
            Case 2
                monst0 = sx3 & "×" & sx2 & "×" & sz1
            Case 3
                monst0 = sx3 & "×" & sz1 & "×" & sx2
            Case 4
                monst0 = sz1 & "×" & sx3 & "×" & sx2
            Case 5
                monst0 = sz1 & "×" & sx2 & "×" & sx3
        End Select

        ' Recomputes the product from the reduced factors. Its value equals the one accepted by
        ' the loop, so after reduction |sA1| and sA2 are both below 100. ldspow2 is a positive
        ' product, so this loop runs at least once and trying every i up to it finds the greatest
        ' common divisor.
        ldspow1 = spow1 * spow1 * spow3 * spow5
        ldspow2 = spow2 * spow2 * spow4 * spow6
        Dim iHCF4 As Integer
        iHCF4 = 1
        For i = 1 To ldspow2
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF4 = i
            End If
        Next
        sA1 = ldspow1 / iHCF4
        sA2 = ldspow2 / iHCF4

        ' sA1 is never 0 because every factor is nonzero. A coefficient of 1 vanishes and -1
        ' leaves just '-', so the letters follow directly. A fraction keeps its sign outside
        ' '#num/den#'; for example, -27/2 gives '-#27/2#'.
        If sA2 = 1 Then
            Select Case sA1
                Case Is < -1
                    sst0 = sA1.ToString
                Case -1
                    sst0 = "-"
                Case 1
                    sst0 = ""
                Case Is > 1
                    sst0 = sA1.ToString
            End Select
        Else
            If sA1 < 0 Then
                sst0 = "-#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            Else
                sst0 = "#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            End If

        End If
        ' The first letter comes from the factor that enters twice, and the last letter occurs in
        ' both the second and third factors, so both carry '^' in the answer.
        mkota0 = sst0 & sx1 & "^" & sy1 & sy2 & "^"

        '以下、答えをかっこ内に表示場合

        If spow2 = 1 Then
            ' The worked form is built in pieces: sst1/sst2 are the first factor's numerator and
            ' denominator, sv1/sv2 the second's, and sv0/sv3 the third's. A piece that may be
            ' followed by another ends in '× ', and a part equal to 1 contributes an empty string.
            ' Here sst1 and sst2 carry '^' because the first factor enters twice.
            Select Case spow1
                Case Is < -1
                    sst1 = "(" & spow1.ToString & ")^× "
                Case -1
                    sst1 = "(-1)^× "
                Case 1
                    sst1 = ""
                Case Is > 1
                    sst1 = spow1.ToString & "^× "
            End Select
            ' With a whole first coefficient this factor adds nothing to the denominator.
            sst2 = ""
        Else
            If spow1 < 0 Then
                sst1 = "(" & spow1.ToString & ")^× "
            Else
                sst1 = spow1.ToString & "^× "
                If spow1 = 1 Then
                    sst1 = ""
                End If
            End If
            sst2 = spow2.ToString & "^× "
        End If


        ' In the fractional branch a numerator of 1 is also emptied, so that factor shows only its
        ' denominator.
        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sv1 = "(" & spow3.ToString & ")× "
                Case -1
                    sv1 = "(-1)× "
                Case 1
                    sv1 = ""
                Case Is > 1
                    sv1 = spow3.ToString & "× "
            End Select
            sv2 = ""
        Else
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")× "
            Else
                sv1 = spow3.ToString & "× "
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
            sv2 = spow4.ToString & "× "
        End If


        ' The third factor's pieces have no trailing '× ' because they come last in the numerator
        ' (sv0) and in the denominator (sv3).
        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sv0 = "(" & spow5.ToString & ")"
                Case -1
                    sv0 = "(-1)"
                Case 1
                    sv0 = ""
                Case Is > 1
                    sv0 = spow5.ToString
            End Select
            sv3 = ""
        Else
            If spow5 < 0 Then
                sv0 = "(" & spow5.ToString & ")"
            Else
                sv0 = spow5.ToString
                If spow5 = 1 Then
                    sv0 = ""
                End If
            End If
            sv3 = spow6.ToString
        End If

        ' When the third factor adds nothing to the denominator, sv2 becomes the last denominator
        ' piece, so it is rebuilt without the trailing '× ' and emptied when spow4 is 1.
        If sv3 = "" Then
            sv2 = spow4.ToString
            If spow4 = 1 Then
                sv2 = ""
            End If
        End If
        ' When the third factor adds nothing to the numerator, sv1 is rebuilt in the same way so
        ' that it closes the numerator without a separator.
        If sv0 = "" Then
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")"
            Else
                sv1 = spow3.ToString
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
        End If
        ' With sv1 and sv0 both empty, sst1 closes the numerator and drops its "× "; when spow1 is
        ' 1 too, the numerator reads 1.
        If sv0 = "" And sv1 = "" Then
            sst1 = sst1.Replace("× ", "")
            If spow1 = 1 Then
                sst1 = "1"
            End If
        End If


        ' If neither later factor adds to the denominator, sst2 closes it. It is rebuilt as spow2
        ' with '^' and no separator, or as '1' when spow2 is 1, so the denominator is never empty.
        If sv3 = "" And sv2 = "" Then
            sst2 = spow2.ToString & "^"
            If spow2 = 1 Then
                sst2 = "1"
            End If
        End If
        ' Worked example with the reduced factors -3/2, 3 and -2: sst1 is '(-3)^× ', sv1 is '3× ',
        ' sv0 is '(-2)' and sst2 is '2^'. That makes stkota0 '#(-3)^× 3× (-2)/2^#×x^yz^', while
        ' mkota0 is '-#27/2#x^yz^'.
        stkota0 = "#" & sst1 & sv1 & sv0 & "/" & sst2 & sv2 & sv3 & "#" & "×" & sx1 & "^" & sy1 & sy2 & "^"

        ' When every denominator is 1 there is no fraction, so the numerator pieces go straight
        ' before the letters.
        If spow2 = 1 And spow4 = 1 And spow6 = 1 Then
            stkota0 = sst1 & sv1 & sv0 & "×" & sx1 & "^" & sy1 & sy2 & "^"
        End If

        ' Here stkota1 repeats the reduced answer and stkota2 is cleared; Siki58 distributes these
        ' fields differently.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Sub Siki56()
        '初期表示
        syoki()


        ' Siki56 follows the same steps as Siki55, but the second factor (spow3/spow4 on the two
        ' later letters) is the one entering the product twice. Its rendering and worked-form
        ' pieces therefore carry '^', while the first factor's do not.
        miti(1) = 1
        '問題文
        monst(0) = "次の計算をしなさい。"

        Dim spow1 As Integer
        Dim spow2 As Integer
        Dim spow3 As Integer
        Dim spow4 As Integer
        Dim spow5 As Integer
        Dim spow6 As Integer
        Dim ldspow1 As Integer
        Dim ldspow2 As Integer
        Dim sA1 As Integer
        Dim sA2 As Integer

        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim sy1 As String
        Dim sy2 As String
        Dim sz1 As String = ""

        sy1 = ""
        sy2 = ""
        Dim sst0 As String = ""
        Dim sst1 As String = ""
        Dim sst2 As String = ""
        Dim sv0 As String = ""
        Dim sv1 As String = ""
        Dim sv2 As String = ""
        Dim sv3 As String = ""

        ' Same letter choice as Siki55: x, y, z for results 0 to 7 and a, b, c for 8.
        Select Case rnd.Next(0, 10 - 1)

            Case 0 To 8 - 1
                sx1 = "x"
                sy1 = "y"
                sy2 = "z"
            Case 8
                sx1 = "a"
                sy1 = "b"
                sy2 = "c"

        End Select

        Do

            spow1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow1 = -1 * spow1
            End If
            spow2 = rnd.Next(1, 10)
            spow3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow3 = -1 * spow3
            End If
            spow4 = rnd.Next(1, 10)
            spow5 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow5 = -1 * spow5
            End If
            spow6 = rnd.Next(1, 10)

            ' The second factor's numerator and denominator now enter twice. For example, 2/3,
            ' -4/6 and 5/2 give 160 and 216; the common divisor 8 reduces these to 20/27, which
            ' passes the test.
            ldspow1 = spow1 * spow3 * spow3 * spow5
            ldspow2 = spow2 * spow4 * spow4 * spow6
            Dim iHCF As Integer
            iHCF = 1
            For i = 1 To 1000
                If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                    iHCF = i
                End If
            Next
            ldspow1 = ldspow1 / iHCF
            ldspow2 = ldspow2 / iHCF
        Loop Until Math.Abs(ldspow1) < 100 And ldspow2 < 100

        ldspow1 = spow1
        ldspow2 = spow2
        Dim iHCF1 As Integer
        iHCF1 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF1 = i
            End If
        Next
        spow1 = ldspow1 / iHCF1
        spow2 = ldspow2 / iHCF1

        ' The first factor now enters once, so a whole coefficient is written plainly. Only a
        ' negative fraction gets the Í and Ì markers.
        If spow2 = 1 Then
            Select Case spow1
                Case Is < -1
                    sx2 = "(" & spow1.ToString & sx1 & ")"
                Case -1
                    sx2 = "(-" & sx1 & ")"
                Case 1
                    sx2 = sx1
                Case Is > 1
                    sx2 = spow1.ToString & sx1
            End Select

        Else
            If spow1 < 0 Then
                sx2 = "Í-#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1 & "Ì"
            Else
                sx2 = "#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1
            End If

        End If

        ldspow1 = spow3
        ldspow2 = spow4
        Dim iHCF2 As Integer
        iHCF2 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF2 = i
            End If
        Next
        spow3 = ldspow1 / iHCF2
        spow4 = ldspow2 / iHCF2

        ' Every whole coefficient here keeps the parentheses and '^', including 1, and a fraction
        ' of either sign gets Í and ÌÒ. For example, -2/3 (reduced from -4/6) on y and z renders
        ' as 'Í-#2/3#yzÌÒ'.
        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sx3 = "(" & spow3.ToString & sy1 & sy2 & ")^"
                Case -1
                    sx3 = "(-" & sy1 & sy2 & ")^"
                Case 1
                    sx3 = "(" & sy1 & sy2 & ")^"
                Case Is > 1
                    sx3 = "(" & spow3.ToString & sy1 & sy2 & ")^"
            End Select

        Else
            If spow3 < 0 Then
                sx3 = "Í-#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & sy2 & "ÌÒ"
            Else
                sx3 = "Í#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & sy2 & "ÌÒ"
            End If

        End If

        ldspow1 = spow5
        ldspow2 = spow6

        Dim iHCF3 As Integer
        iHCF3 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF3 = i
            End If
        Next
        spow5 = ldspow1 / iHCF3
        spow6 = ldspow2 / iHCF3


        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sz1 = "(" & spow5.ToString & sy2 & ")"
                Case -1
                    sz1 = "(-" & sy2 & ")"
                Case 1
                    sz1 = sy2
                Case Is > 1
                    sz1 = spow5.ToString & sy2
            End Select

        Else
            If spow5 < 0 Then
                sz1 = "Í-#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2 & "Ì"
            Else
                sz1 = "#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2
            End If

        End If


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = sx2 & "×" & sx3 & "×" & sz1
            Case 1
                monst0 = sx2 & "×" & sz1 & "×" & sx3
            Case 2
                monst0 = sx3 & "×" & sx2 & "×" & sz1
            Case 3
                monst0 = sx3 & "×" & sz1 & "×" & sx2
            Case 4
                monst0 = sz1 & "×" & sx3 & "×" & sx2
            Case 5
                monst0 = sz1 & "×" & sx2 & "×" & sx3
        End Select

        ' Gives the same reduced value the loop accepted. For 2/3, -2/3 and 5/2 the product is
        ' 40/54, which becomes sA1 = 20 and sA2 = 27, so mkota0 is '#20/27#xy^z~'.
        ldspow1 = spow1 * spow3 * spow3 * spow5
        ldspow2 = spow2 * spow4 * spow4 * spow6
        Dim iHCF4 As Integer
        iHCF4 = 1
        For i = 1 To ldspow2
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF4 = i
            End If
        Next
        sA1 = ldspow1 / iHCF4
        sA2 = ldspow2 / iHCF4

        If sA2 = 1 Then
            Select Case sA1
                Case Is < -1
                    sst0 = sA1.ToString
                Case -1
                    sst0 = "-"
                Case 1
                    sst0 = ""
                Case Is > 1
                    sst0 = sA1.ToString
            End Select
        Else
            If sA1 < 0 Then
                sst0 = "-#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            Else
                sst0 = "#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            End If

        End If
        ' y comes from the factor entering twice and gets '^'; z occurs in that factor and in the
        ' third, and gets '~'.
        mkota0 = sst0 & sx1 & sy1 & "^" & sy2 & "~"

        '以下、答えをかっこ内に表示場合

        If spow2 = 1 Then
            ' The first factor's pieces no longer carry '^', since it enters once here.
            Select Case spow1
                Case Is < -1
                    sst1 = "(" & spow1.ToString & ")× "
                Case -1
                    sst1 = "(-1)× "
                Case 1
                    sst1 = ""
                Case Is > 1
                    sst1 = spow1.ToString & "× "
            End Select
            sst2 = ""
        Else
            If spow1 < 0 Then
                sst1 = "(" & spow1.ToString & ")× "
            Else
                sst1 = spow1.ToString & "× "
                If spow1 = 1 Then
                    sst1 = ""
                End If
            End If
            sst2 = spow2.ToString & "× "
        End If


        ' The second factor's pieces carry '^' instead, matching the repeated spow3 and spow4 in
        ' the product.
        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sv1 = "(" & spow3.ToString & ")^× "
                Case -1
                    sv1 = "(-1)^× "
                Case 1
                    sv1 = ""
                Case Is > 1
                    sv1 = spow3.ToString & "^× "
            End Select
            sv2 = ""
        Else
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")^× "
            Else
                sv1 = spow3.ToString & "^× "
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
            sv2 = spow4.ToString & "^× "
        End If


        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sv0 = "(" & spow5.ToString & ")"
                Case -1
                    sv0 = "(-1)"
                Case 1
                    sv0 = ""
                Case Is > 1
                    sv0 = spow5.ToString
            End Select
            sv3 = ""
        Else
            If spow5 < 0 Then
                sv0 = "(" & spow5.ToString & ")"
            Else
                sv0 = spow5.ToString
                If spow5 = 1 Then
                    sv0 = ""
                End If
            End If
            sv3 = spow6.ToString
        End If

        ' These are the same fix-ups as in Siki55, but the rebuilt sv2 and sv1 keep their '^',
        ' while sst2 below is rebuilt without one.
        If sv3 = "" Then
            sv2 = spow4.ToString & "^"
            If spow4 = 1 Then
                sv2 = ""
            End If
        End If
        If sv0 = "" Then
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")^"
            Else
                sv1 = spow3.ToString & "^"
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
        End If
        ' With sv1 and sv0 both empty, sst1 closes the numerator and drops its "× "; when spow1 is
        ' 1 too, the numerator reads 1.
        If sv0 = "" And sv1 = "" Then
            sst1 = sst1.Replace("× ", "")
            If spow1 = 1 Then
                sst1 = "1"
            End If
        End If


        If sv3 = "" And sv2 = "" Then
            sst2 = spow2.ToString
            If spow2 = 1 Then
                sst2 = "1"
            End If
        End If
        ' Continuing the example: '2× ', '(-2)^× ' and '5' over '3× ', '3^× ' and '2' give '#2×
        ' (-2)^× 5/3× 3^× 2#×xy^z~'.
        stkota0 = "#" & sst1 & sv1 & sv0 & "/" & sst2 & sv2 & sv3 & "#" & "×" & sx1 & sy1 & "^" & sy2 & "~"

        If spow2 = 1 And spow4 = 1 And spow6 = 1 Then
            stkota0 = sst1 & sv1 & sv0 & "×" & sx1 & sy1 & "^" & sy2 & "~"
        End If

        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Sub Siki57()
        '初期表示
        syoki()


        ' Siki57 uses the same steps again. The second factor is now a coefficient on the second
        ' letter alone and enters the product three times, marked with '~' (or ÌÓ for a fraction).
        ' The last letter belongs to the third factor.
        miti(1) = 1
        '問題文
        monst(0) = "次の計算をしなさい。"

        Dim spow1 As Integer
        Dim spow2 As Integer
        Dim spow3 As Integer
        Dim spow4 As Integer
        Dim spow5 As Integer
        Dim spow6 As Integer
        Dim ldspow1 As Integer
        Dim ldspow2 As Integer
        Dim sA1 As Integer
        Dim sA2 As Integer

        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim sy1 As String
        Dim sy2 As String
        Dim sz1 As String = ""

        sy1 = ""
        sy2 = ""
        Dim sst0 As String = ""
        Dim sst1 As String = ""
        Dim sst2 As String = ""
        Dim sv0 As String = ""
        Dim sv1 As String = ""
        Dim sv2 As String = ""
        Dim sv3 As String = ""

        Select Case rnd.Next(0, 10 - 1)

            Case 0 To 8 - 1
                sx1 = "x"
                sy1 = "y"
                sy2 = "z"
            Case 8
                sx1 = "a"
                sy1 = "b"
                sy2 = "c"

        End Select

        Do
            spow1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow1 = -1 * spow1
            End If
            spow2 = rnd.Next(1, 10)
            spow3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow3 = -1 * spow3
            End If
            spow4 = rnd.Next(1, 10)
            spow5 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow5 = -1 * spow5
            End If
            spow6 = rnd.Next(1, 10)

            ' The second factor's numerator and denominator enter three times. For example, -1/2,
            ' 3/2 and 4/3 give -108 and 48; the common divisor 12 reduces these to -9/4.
            ldspow1 = spow1 * spow3 * spow3 * spow3 * spow5
            ldspow2 = spow2 * spow4 * spow4 * spow4 * spow6
            Dim iHCF As Integer
            iHCF = 1
            For i = 1 To 1000
                If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                    iHCF = i
                End If
            Next
            ldspow1 = ldspow1 / iHCF
            ldspow2 = ldspow2 / iHCF
        Loop Until Math.Abs(ldspow1) < 100 And ldspow2 < 100

        ldspow1 = spow1
        ldspow2 = spow2
        Dim iHCF1 As Integer
        iHCF1 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF1 = i
            End If
        Next
        spow1 = ldspow1 / iHCF1
        spow2 = ldspow2 / iHCF1

        If spow2 = 1 Then
            Select Case spow1
                Case Is < -1
                    sx2 = "(" & spow1.ToString & sx1 & ")"
                Case -1
                    sx2 = "(-" & sx1 & ")"
                Case 1
                    sx2 = sx1
                Case Is > 1
                    sx2 = spow1.ToString & sx1
            End Select

        Else
            If spow1 < 0 Then
                sx2 = "Í-#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1 & "Ì"
            Else
                sx2 = "#" & Math.Abs(spow1).ToString & "/" & spow2.ToString & "#" & sx1
            End If

        End If

        ldspow1 = spow3
        ldspow2 = spow4
        Dim iHCF2 As Integer
        iHCF2 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF2 = i
            End If
        Next
        spow3 = ldspow1 / iHCF2
        spow4 = ldspow2 / iHCF2

        ' A whole coefficient other than 1 is wrapped together with the letter in parentheses
        ' before '~', while 1 gives the bare letter followed by '~'.
        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sx3 = "(" & spow3.ToString & sy1 & ")~"
                Case -1
                    sx3 = "(-" & sy1 & ")~"
                Case 1
                    sx3 = sy1 & "~"
                Case Is > 1
                    sx3 = "(" & spow3.ToString & sy1 & ")~"
            End Select

        Else
            If spow3 < 0 Then
                sx3 = "Í-#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & "ÌÓ"
            Else
                sx3 = "Í#" & Math.Abs(spow3).ToString & "/" & spow4.ToString & "#" & sy1 & "ÌÓ"
            End If

        End If

        ldspow1 = spow5
        ldspow2 = spow6

        Dim iHCF3 As Integer
        iHCF3 = 1
        For i = 1 To 10
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF3 = i
            End If
        Next
        spow5 = ldspow1 / iHCF3
        spow6 = ldspow2 / iHCF3


        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sz1 = "(" & spow5.ToString & sy2 & ")"
                Case -1
                    sz1 = "(-" & sy2 & ")"
                Case 1
                    sz1 = sy2
                Case Is > 1
                    sz1 = spow5.ToString & sy2
            End Select

        Else
            If spow5 < 0 Then
                sz1 = "Í-#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2 & "Ì"
            Else
                sz1 = "#" & Math.Abs(spow5).ToString & "/" & spow6.ToString & "#" & sy2
            End If

        End If


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = sx2 & "×" & sx3 & "×" & sz1
            Case 1
                monst0 = sx2 & "×" & sz1 & "×" & sx3
            Case 2
                monst0 = sx3 & "×" & sx2 & "×" & sz1
            Case 3
                monst0 = sx3 & "×" & sz1 & "×" & sx2
            Case 4
                monst0 = sz1 & "×" & sx3 & "×" & sx2
            Case 5
                monst0 = sz1 & "×" & sx2 & "×" & sx3
        End Select

        ' For -1/2, 3/2 and 4/3 this again gives -9/4, so mkota0 becomes '-#9/4#xy~z'.
        ldspow1 = spow1 * spow3 * spow3 * spow3 * spow5
        ldspow2 = spow2 * spow4 * spow4 * spow4 * spow6
        Dim iHCF4 As Integer
        iHCF4 = 1
        For i = 1 To ldspow2
            If (ldspow1 Mod i = 0 And ldspow2 Mod i = 0) Then
                iHCF4 = i
            End If
        Next
        sA1 = ldspow1 / iHCF4
        sA2 = ldspow2 / iHCF4

        If sA2 = 1 Then
            Select Case sA1
                Case Is < -1
                    sst0 = sA1.ToString
                Case -1
                    sst0 = "-"
                Case 1
                    sst0 = ""
                Case Is > 1
                    sst0 = sA1.ToString
            End Select
        Else
            If sA1 < 0 Then
                sst0 = "-#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            Else
                sst0 = "#" & Math.Abs(sA1).ToString & "/" & sA2.ToString & "#"
            End If

        End If
        mkota0 = sst0 & sx1 & sy1 & "~" & sy2

        '以下、答えをかっこ内に表示場合

        If spow2 = 1 Then
            Select Case spow1
                Case Is < -1
                    sst1 = "(" & spow1.ToString & ")× "
                Case -1
                    sst1 = "(-1)× "
                Case 1
                    sst1 = ""
                Case Is > 1
                    sst1 = spow1.ToString & "× "
            End Select
            sst2 = ""
        Else
            If spow1 < 0 Then
                sst1 = "(" & spow1.ToString & ")× "
            Else
                sst1 = spow1.ToString & "× "
                If spow1 = 1 Then
                    sst1 = ""
                End If
            End If
            sst2 = spow2.ToString & "× "
        End If


        ' The second factor's pieces carry '~' because its coefficient enters the product three
        ' times.
        If spow4 = 1 Then
            Select Case spow3
                Case Is < -1
                    sv1 = "(" & spow3.ToString & ")~× "
                Case -1
                    sv1 = "(-1)~× "
                Case 1
                    sv1 = ""
                Case Is > 1
                    sv1 = spow3.ToString & "~× "
            End Select
            sv2 = ""
        Else
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")~× "
            Else
                sv1 = spow3.ToString & "~× "
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
            sv2 = spow4.ToString & "~× "
        End If


        If spow6 = 1 Then
            Select Case spow5
                Case Is < -1
                    sv0 = "(" & spow5.ToString & ")"
                Case -1
                    sv0 = "(-1)"
                Case 1
                    sv0 = ""
                Case Is > 1
                    sv0 = spow5.ToString
            End Select
            sv3 = ""
        Else
            If spow5 < 0 Then
                sv0 = "(" & spow5.ToString & ")"
            Else
                sv0 = spow5.ToString
                If spow5 = 1 Then
                    sv0 = ""
                End If
            End If
            sv3 = spow6.ToString
        End If

        ' Same fix-ups as before, with the rebuilt sv2 and sv1 keeping '~'.
        If sv3 = "" Then
            sv2 = spow4.ToString & "~"
            If spow4 = 1 Then
                sv2 = ""
            End If
        End If
        If sv0 = "" Then
            If spow3 < 0 Then
                sv1 = "(" & spow3.ToString & ")~"
            Else
                sv1 = spow3.ToString & "~"
            End If
            If spow3 = 1 Then
                sv1 = ""
            End If
        End If
        ' With sv1 and sv0 both empty, sst1 closes the numerator and drops its "× "; when spow1 is
        ' 1 too, the numerator reads 1.
        If sv0 = "" And sv1 = "" Then
            sst1 = sst1.Replace("× ", "")
            If spow1 = 1 Then
                sst1 = "1"
            End If
        End If


        If sv3 = "" And sv2 = "" Then
            sst2 = spow2.ToString
            If spow2 = 1 Then
                sst2 = "1"
            End If
        End If
        ' For the example, this yields '#(-1)× 3~× 4/2× 2~× 3#×xy~z'.
        stkota0 = "#" & sst1 & sv1 & sv0 & "/" & sst2 & sv2 & sv3 & "#" & "×" & sx1 & sy1 & "~" & sy2

        If spow2 = 1 And spow4 = 1 And spow6 = 1 Then
            stkota0 = sst1 & sv1 & sv0 & "×" & sx1 & sy1 & "~" & sy2
        End If

        stkota1 = mkota0
        stkota2 = ""
    End Sub

    Sub Siki58()
        '初期表示
        syoki()


        ' Siki58 builds its problem from three factors: a coefficient on the first two letters, a
        ' coefficient on the middle letter, and a divisor on the middle letter marked with '^'.
        ' sy2 is reassigned below to hold a factor string, so only sx1 and sy1 appear as letters.
        miti(1) = 1
        '問題文
        monst(0) = "次の計算をしなさい。"

        Dim spow1 As Integer
        Dim spow2 As Integer
        Dim spow3 As Integer
        Dim ldspow1 As Integer

        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sy1 As String
        Dim sy2 As String
        Dim sz1 As String = ""

        sy1 = ""
        sy2 = ""
        Dim sst0 As String = ""
        Dim sst1 As String = ""
        Dim sst2 As String = ""
        Dim sv0 As String = ""
        Dim sv1 As String = ""
        Dim sv2 As String = ""
        Dim sv3 As String = ""
        Dim ssu1 As String = ""


        ' rnd.Next(0, 10) returns 0 to 9, so each letter set is chosen half the time.
        Select Case rnd.Next(0, 10)

            Case 0 To 5 - 1
                sx1 = "x"
                sy1 = "y"
                sy2 = "z"
            Case 5 To 10 - 1
                sx1 = "a"
                sy1 = "b"
                sy2 = "c"

        End Select

        ' Draws three signed coefficients with magnitudes 1 to 9 and retries until spow3 divides
        ' spow1*spow2 exactly; * binds tighter than Mod, so the whole product is tested. Since
        ' |spow1*spow2| is at most 81 and |spow3| at least 1, the quotient's magnitude is at most
        ' 81.
        Do
            spow1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow1 = -1 * spow1
            End If
            spow2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow2 = -1 * spow2
            End If

            spow3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                spow3 = -1 * spow3
            End If
        Loop Until spow1 * spow2 Mod spow3 = 0 And Math.Abs(spow1 * spow2 / spow3) < 100


        ' Both problem orders put this factor first, so it is written without parentheses; -1
        ' leaves just '-' before the letters.
        Select Case spow1
            Case Is < -1
                sx2 = spow1.ToString & sx1 & sy1
            Case -1
                sx2 = "-" & sx1 & sy1
            Case 1
                sx2 = sx1 & sy1
            Case Is > 1
                sx2 = spow1.ToString & sx1 & sy1
        End Select

        ' sy2 now holds the second factor, the coefficient on the middle letter, which is
        ' parenthesised when negative.
        Select Case spow2
            Case Is < -1
                sy2 = "(" & spow2.ToString & sy1 & ")"
            Case -1
                sy2 = "(-" & sy1 & ")"
            Case 1
                sy2 = sy1
            Case Is > 1
                sy2 = spow2.ToString & sy1
        End Select


        ' This is the divisor written after ÷: the coefficient on the middle letter with '^',
        ' parenthesised when negative.
        Select Case spow3
            Case Is < -1
                sz1 = "(" & spow3.ToString & sy1 & "^)"
            Case -1
                sz1 = "(-" & sy1 & "^)"
            Case 1
                sz1 = sy1 & "^"
            Case Is > 1
                sz1 = spow3.ToString & sy1 & "^"
        End Select


        ' The same divisor written as a reciprocal '#1/…#', with a negative one wrapped in Í and
        ' Ì, so that stkota0 can show the division as a multiplication.
        Select Case spow3
            Case Is < -1
                sv2 = "Í-#1/" & (-1 * spow3).ToString & sy1 & "^#Ì"
            Case -1
                sv2 = "Í-#1/" & sy1 & "^#Ì"
            Case 1
                sv2 = "#1/" & sy1 & "^#"
            Case Is > 1
                sv2 = "#1/" & spow3.ToString & sy1 & "^#"
        End Select

        ' Chooses whether the division comes last or in the middle; stkota0 follows the same
        ' order, with ÷ replaced by × and the reciprocal.
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = sx2 & "×" & sy2 & "÷" & sz1
                stkota0 = sx2 & "×" & sy2 & "×" & sv2
            Case 1
                monst0 = sx2 & "÷" & sz1 & "×" & sy2
                stkota0 = sx2 & "×" & sv2 & "×" & sy2
        End Select

        ' The division is exact because the loop required divisibility, so converting the Double
        ' to Integer loses nothing. The result is never 0 since all coefficients are nonzero. For
        ' example, 4, -3 and -6 give 2.
        ldspow1 = spow1 * spow2 / spow3

        '以下、答えをカッコ内に表示場合

        Select Case ldspow1
            Case Is < -1
                sst0 = ldspow1.ToString
            Case -1
                sst0 = "-"
            Case 1
                sst0 = ""
            Case Is > 1
                sst0 = ldspow1.ToString
        End Select

        ' The answer is the quotient's coefficient followed by the first letter alone, '2x' in the
        ' example.
        mkota0 = sst0 & sx1

        ' The expanded fraction uses magnitudes only, and a magnitude of 1 adds no factor. The
        ' sign is applied once, in front of the whole fraction, from the sign of ldspow1.
        If Math.Abs(spow1) = 1 Then
            sst1 = ""
        Else
            sst1 = Math.Abs(spow1).ToString & "× "
        End If

        If Math.Abs(spow2) = 1 Then
            sv1 = ""
        Else
            sv1 = Math.Abs(spow2).ToString & "× "
        End If


        ' ssu1 is the denominator: the divisor's magnitude (left out when it is 1) followed by the
        ' middle letter written twice.
        If Math.Abs(spow3) = 1 Then
            ssu1 = sy1 & "× " & sy1
        Else
            ssu1 = Math.Abs(spow3).ToString & "× " & sy1 & "× " & sy1
        End If
        ' stkota0 was already built from the reciprocal form of sv2, so reassigning sv2 here does
        ' not change it.
        sv2 = ssu1


        ' For 4, -3 and -6 the quotient is positive, giving '#4× 3× x× y× y/6× y× y#'.
        If ldspow1 < 0 Then
            stkota1 = "-#" & sst1 & sv1 & sx1 & "× " & sy1 & "× " & sy1 & "/" & ssu1 & "#"
        Else
            stkota1 = "#" & sst1 & sv1 & sx1 & "× " & sy1 & "× " & sy1 & "/" & ssu1 & "#"
        End If

        If ssu1 = "" And sv1 = "" Then
            If ldspow1 < 0 Then
                stkota1 = "-#" & sx1 & "× " & sy1 & "× " & sy1 & "/" & ssu1 & "#"
            Else
                stkota1 = "#" & sx1 & "× " & sy1 & "× " & sy1 & "/" & ssu1 & "#"
            End If

        End If

        ' In this Sub the reduced answer goes to stkota2, while stkota0 holds the rewritten
        ' expression and stkota1 the expanded fraction.
        stkota2 = mkota0
    End Sub

End Class
