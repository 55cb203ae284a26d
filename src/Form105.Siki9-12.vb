' Generates random exercises in which a constant multiplies a two-term polynomial. The unexpanded
' expression goes into monst0, the expanded and simplified result into mkota0, and the
' intermediate expressions into stkota0 to stkota2. Each Siki method first calls syoki, then sets
' entries of miti and monst(0). It then draws letters, signs and coefficients from the shared rnd
' and builds every string by concatenation. Siki9 and Siki10 use an integer multiplier placed
' before or after the bracket, while Siki11 and Siki12 use a reduced non-integer fraction written
' as #numerator/denominator#.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds k(ax+by) with the integer multiplier in front, e.g. -3(2x-5y), which expands to
    ''' -6x+15y.
    ''' </summary>
    Sub Siki9()
        Call syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim kosuu, kosuu2, kosuu3, kaikosuu3, kosuu4 As Integer
        Dim ky As String = ""
        Dim ky2 As String = ""
        Dim ky3 As String = ""
        Dim kotamoji As String = ""
        Dim xmoji As String = ""
        Dim ymoji As String = ""
        Dim myomoji As String = ""
        Dim smyomoji As String = ""

        ' Eight of ten draws use x and y, one uses a and b, and one uses x^ and x; the same letter
        ' pair is used in every string below.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                xmoji = "x"
                ymoji = "y"
            Case 8
                xmoji = "a"
                ymoji = "b"

            Case 9
                xmoji = "x^"
                ymoji = "x"
        End Select
        '係数1
        kosuu = rnd.Next(1, 10)
        ' Each coefficient is 1 to 9 in size with a coin-flip sign, so it is never zero.
        If rnd.Next(0, 2) < 1 Then kosuu = -1 * kosuu
        '係数2
        kosuu2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kosuu2 = -1 * kosuu2
        '係数3
        kaikosuu3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaikosuu3 = -1 * kaikosuu3
        ' A multiplier of 1 is turned into -1, so the multiplier is never 1 and -1 comes up twice
        ' as often as any other value.
        If kaikosuu3 = 1 Then kaikosuu3 = -1
        ' The first term shows no sign when positive and drops the 1 for ±1, e.g. 2 gives 2x and
        ' -1 gives -x.
        Select Case kosuu

            Case Is < -1
                ky = kosuu.ToString & xmoji
            Case -1
                ky = "-" & xmoji
            Case 1
                ky = xmoji
            Case Is > 1
                ky = kosuu.ToString & xmoji
        End Select
        ' The second term always carries its sign so it can be appended directly, e.g. 5 gives +5y
        ' and -5 gives -5y.
        Select Case kosuu2

            Case Is < -1
                ky2 = kosuu2.ToString & ymoji
            Case -1
                ky2 = "-" & ymoji
            Case 1
                ky2 = "+" & ymoji
            Case Is > 1
                ky2 = "+" & kosuu2.ToString & ymoji
        End Select
        ' The prefix drops the 1 of -1, leaving only the minus sign before the bracket.
        Select Case kaikosuu3
            Case Is < -1
                ky3 = kaikosuu3.ToString
            Case -1
                ky3 = "-"
            Case 1
                ky3 = ""
            Case Is > 1
                ky3 = kaikosuu3.ToString
        End Select
        '定数項入力
        monst0 = (ky3 & "(" & ky & ky2 & ")")
        '定数項計算
        kosuu3 = kosuu * kaikosuu3
        ' The product of the multiplier and the first coefficient is formatted like the first
        ' term, e.g. -3×2 = -6 gives -6x.
        Select Case kosuu3

            Case Is < -1
                kotamoji = kosuu3.ToString & xmoji
            Case -1
                kotamoji = "-" & xmoji
            Case 0
                kotamoji = ""
            Case 1
                kotamoji = xmoji
            Case Is > 1
                kotamoji = kosuu3.ToString & xmoji
        End Select

        ' The second expanded coefficient is signed like ky2 and appended to kotamoji, e.g. -3×-5
        ' = 15 turns -6x into -6x+15y.
        kosuu4 = kaikosuu3 * kosuu2


        Select Case kosuu4

            Case Is < -1
                mkota0 = kotamoji & kosuu4.ToString & ymoji
            Case -1
                mkota0 = kotamoji & "-" & ymoji
            Case 0
                mkota0 = kotamoji
            Case 1
                mkota0 = kotamoji & "+" & ymoji
            Case Is > 0
                mkota0 = kotamoji & "+" & kosuu4.ToString & ymoji
        End Select

        '多項数入力
        If kosuu < 0 Then
            ' The first product is written as multiplier×term, with the term bracketed when
            ' negative, e.g. -3×2x or 4×(-2x).
            smyomoji = kaikosuu3.ToString & "×(" & ky & ")"
        Else
            smyomoji = kaikosuu3.ToString & "×" & ky
        End If
        ' The second product starts with +, a negative multiplier is bracketed, and a negative
        ' term is bracketed too; -3 and -5 give +(-3)×(-5y), so the step reads -3×2x+(-3)×(-5y).
        If kaikosuu3 < 0 Then
            If kosuu2 < 0 Then
                myomoji = "+(" & kaikosuu3.ToString & ")×(" & ky2 & ")"
            Else
                myomoji = "+(" & kaikosuu3.ToString & ")×" & kosuu2.ToString & ymoji
                ' For a second coefficient of 1 the 1 is dropped, giving ×y instead of ×1y.
                If kosuu2 = 1 Then myomoji = "+(" & kaikosuu3.ToString & ")×" & ymoji

            End If
        Else
            If kosuu2 < 0 Then
                myomoji = "+" & kaikosuu3.ToString & "×(" & ky2 & ")"
            Else
                myomoji = "+" & kaikosuu3.ToString & "×" & kosuu2.ToString & ymoji
                If kosuu2 = 1 Then myomoji = "+" & kaikosuu3.ToString & "×" & ymoji
            End If
        End If

        ' stkota1 repeats the final answer and stkota2 is left empty, so there is a single
        ' intermediate expression.
        stkota0 = smyomoji & myomoji
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same as Siki9 but with the multiplier written after the bracket, e.g. (2x-5y)×(-3); miti(10)
    ''' is not set here.
    ''' </summary>
    Sub Siki10()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kosuu, kosuu2, kosuu3, kaikosuu3, kosuu4 As Integer
        Dim ky As String = ""
        Dim ky2 As String = ""
        Dim ky3 As String = ""
        Dim kotamoji As String = ""
        Dim xmoji As String = ""
        Dim ymoji As String = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                xmoji = "x"
                ymoji = "y"
            Case 8
                xmoji = "a"
                ymoji = "b"

            Case 9
                xmoji = "x^"
                ymoji = "x"
        End Select
        '係数1
        kosuu = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kosuu = -1 * kosuu
        '係数2
        kosuu2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kosuu2 = -1 * kosuu2
        '係数3
        kaikosuu3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaikosuu3 = -1 * kaikosuu3
        If kaikosuu3 = 1 Then kaikosuu3 = -1
        Select Case kosuu

            Case Is < -1
                ky = kosuu.ToString & xmoji
            Case -1
                ky = "-" & xmoji
            Case 1
                ky = xmoji
            Case Is > 1
                ky = kosuu.ToString & xmoji
        End Select
        Select Case kosuu2

            Case Is < -1
                ky2 = kosuu2.ToString & ymoji
            Case -1
                ky2 = "-" & ymoji
            Case 1
                ky2 = "+" & ymoji
            Case Is > 1
                ky2 = "+" & kosuu2.ToString & ymoji
        End Select
        ' A negative multiplier is bracketed because it follows ×, e.g. (-3), and -1 keeps its 1
        ' here, unlike in Siki9.
        Select Case kaikosuu3
            Case Is < -1
                ky3 = "(" & kaikosuu3.ToString & ")"
            Case -1
                ky3 = "(-1)"
            Case 1
                ky3 = "0"
            Case Is > 1
                ky3 = kaikosuu3.ToString
        End Select
        '定数項入力
        monst0 = ("(" & ky & ky2 & ")×" & ky3)
        '定数項計算
        kosuu3 = kosuu * kaikosuu3
        Select Case kosuu3

            Case Is < -1
                kotamoji = kosuu3.ToString & xmoji
            Case -1
                kotamoji = "-" & xmoji
            Case 0
                kotamoji = ""
            Case 1
                kotamoji = xmoji
            Case Is > 1
                kotamoji = kosuu3.ToString & xmoji
        End Select

        kosuu4 = kaikosuu3 * kosuu2


        Select Case kosuu4

            Case Is < -1
                mkota0 = kotamoji & kosuu4.ToString & ymoji
            Case -1
                mkota0 = kotamoji & "-" & ymoji
            Case 0
                mkota0 = kotamoji
            Case 1
                mkota0 = kotamoji & "+" & ymoji
            Case Is > 0
                mkota0 = kotamoji & "+" & kosuu4.ToString & ymoji
        End Select

        '多項数入力
        stkota0 = ky & "×" & ky3 & ky2 & "×" & ky3
        ' The step string built just above multiplies each term by the multiplier while each term
        ' keeps its own sign, e.g. 2x×(-3)-5y×(-3); a positive second term shows as +5y×(-3).
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds fraction(ax+by) and expands it, reducing each product coefficient separately, e.g.
    ''' #2/3#(3x-5y) gives 2x-#10/3#y.
    ''' </summary>
    Sub Siki11()
        Call syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim siso1, siso2, bunshi1, bunbo1, bunshi2, bunbo2, c, kotabun, kotabunbo As Integer
        Dim ky As String = ""
        Dim ky2 As String = ""
        Dim ky3 As String = ""
        Dim xmoji As String = ""
        Dim ymoji As String = ""
        Dim kabun As String = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                xmoji = "x"
                ymoji = "y"
            Case 8
                xmoji = "a"
                ymoji = "b"

            Case 9
                xmoji = "x^"
                ymoji = "x"
        End Select
        '係数1
        siso1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then siso1 = -1 * siso1
        '係数2
        siso2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then siso2 = -1 * siso2

        Select Case siso1

            Case Is < -1
                ky = siso1.ToString & xmoji
            Case -1
                ky = "-" & xmoji
            Case 1
                ky = xmoji
            Case Is > 1
                ky = siso1.ToString & xmoji
        End Select
        Select Case siso2

            Case Is < -1
                ky2 = siso2.ToString & ymoji
            Case -1
                ky2 = "-" & ymoji
            Case 1
                ky2 = "+" & ymoji
            Case Is > 1
                ky2 = "+" & siso2.ToString & ymoji
        End Select
        '分数1
        Do
            ' Draws a numerator and a denominator from 1 to 9 and retries until the reduced
            ' denominator is not 1, so the multiplier is never a whole number.
            bunshi1 = rnd.Next(1, 10)
            bunbo1 = rnd.Next(1, 10)
            c = bunshi1
            bunbo2 = bunbo1
            kotabun = 1
            ' The last k from 1 to 10 that divides both values is kept; because both are at most
            ' 9, that is their greatest common divisor.
            For kotabunbo = 1 To 10

                If c Mod kotabunbo = 0 And bunbo2 Mod kotabunbo = 0 Then

                    kotabun = kotabunbo
                End If
            Next kotabunbo
            ' The / operator yields a Double, which is assigned back exactly because kotabun
            ' divides both values.
            c = c / kotabun
            bunbo2 = bunbo2 / kotabun
        Loop Until bunbo2 <> 1
        ' The sign is put on the numerator only after the retry loop, and the fraction is then
        ' reduced again; Mod of a negative numerator is still 0 for its divisors, so the same
        ' divisor is found.
        If rnd.Next(0, 2) < 1 Then bunshi1 = -1 * bunshi1
        c = bunshi1
        bunbo2 = bunbo1
        kotabun = 1
        For kotabunbo = 1 To 10

            If c Mod kotabunbo = 0 And bunbo2 Mod kotabunbo = 0 Then

                kotabun = kotabunbo
            End If
        Next kotabunbo
        c = c / kotabun
        bunbo2 = bunbo2 / kotabun
        bunshi1 = c
        bunbo1 = bunbo2
        If bunbo1 = 1 Then

            ky3 = (bunshi1.ToString)
        Else
            If bunshi1 < 0 Then

                ' A negative fraction puts the minus outside the # marks; kabun, the copy used in
                ' the step string, also wraps a negative fraction in the Í and Ì characters, while
                ' a positive one is used unchanged.
                ky3 = "-#" & System.Math.Abs(bunshi1).ToString & "/" & bunbo1.ToString & "#"
                kabun = "Í" & ky3 & "Ì"
            Else
                ky3 = "#" & System.Math.Abs(bunshi1).ToString & "/" & bunbo1.ToString & "#"
                kabun = ky3

            End If

        End If
        '定数項入力
        monst0 = ky3 & "(" & ky & ky2 & ")"
        '定数項計算
        bunshi2 = siso1 * bunshi1
        ' siso1×bunshi1 over the same denominator is reduced; the denominator is at most 9, so
        ' divisors up to 10 find the full common factor, e.g. 6/3 becomes 2/1.
        bunbo2 = bunbo1
        kotabun = 1
        For kotabunbo = 1 To 10

            If bunshi2 Mod kotabunbo = 0 And bunbo2 Mod kotabunbo = 0 Then

                kotabun = kotabunbo
            End If
        Next kotabunbo
        bunshi2 = bunshi2 / kotabun
        bunbo2 = bunbo2 / kotabun
        ' A whole-number x coefficient is formatted like a plain first term; otherwise it stays a
        ' fraction with its sign in front.
        If bunbo2 = 1 Then
            If bunshi2 < -1 Then
                mkota0 = bunshi2.ToString & xmoji
            Else
                If bunshi2 = -1 Then
                    mkota0 = "-" & xmoji
                Else
                    If bunshi2 = 0 Then
                        mkota0 = ""
                    Else
                        If bunshi2 = 1 Then
                            mkota0 = xmoji
                        Else
                            If bunshi2 > 1 Then
                                mkota0 = bunshi2.ToString & xmoji

                            End If
                        End If
                    End If
                End If
            End If

        Else
            If bunshi2 < 0 Then
                mkota0 = "-#" & System.Math.Abs(bunshi2).ToString & "/" & bunbo2.ToString & "#" & xmoji
            Else
                mkota0 = "#" & System.Math.Abs(bunshi2).ToString & "/" & bunbo2.ToString & "#" & xmoji


            End If
            If bunshi2 = 0 Then mkota0 = ""
        End If

        ' The y coefficient is reduced the same way and appended with an explicit sign, e.g. -10/3
        ' gives -#10/3#y after 2x.
        bunshi2 = siso2 * bunshi1
        bunbo2 = bunbo1
        kotabun = 1
        For kotabunbo = 1 To 10

            If bunshi2 Mod kotabunbo = 0 And bunbo2 Mod kotabunbo = 0 Then

                kotabun = kotabunbo
            End If
        Next kotabunbo
        bunshi2 = bunshi2 / kotabun
        bunbo2 = bunbo2 / kotabun
        If bunbo2 = 1 Then
            Select Case bunshi2

                Case Is < -1
                    mkota0 = mkota0 & bunshi2.ToString & ymoji
                Case -1
                    mkota0 = mkota0 & "-" & ymoji
                Case 0
                    mkota0 = mkota0
                Case 1
                    mkota0 = mkota0 & "+" & ymoji
                Case Is > 1
                    mkota0 = mkota0 & "+" & bunshi2.ToString & ymoji
            End Select

        Else
            If bunshi2 < 0 Then
                mkota0 = mkota0 & "-#" & System.Math.Abs(bunshi2).ToString & "/" & bunbo2.ToString & "#" & ymoji
            Else
                mkota0 = mkota0 & "+#" & System.Math.Abs(bunshi2).ToString & "/" & bunbo2.ToString & "#" & ymoji


            End If
            If bunshi2 = 0 Then mkota0 = mkota0
        End If
        If mkota0 = "" Then mkota0 = "0"
        '多項数入力
        If siso1 < 0 Then
            ' In the step string negative terms are bracketed, and a positive second term loses
            ' its leading + because a + is inserted between the two products.
            ky = "(" & ky & ")"
        Else
            ky = ky
        End If
        If siso2 < 0 Then
            ky2 = "(" & ky2 & ")"
        Else
            ky2 = ky2.Replace("+", "")

        End If

        ' E.g. #2/3#×3x+#2/3#×(-5y); only stkota0 and stkota1 carry text.
        stkota0 = ky3 & "×" & ky & "+" & kabun & "×" & ky2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds fraction(ax+by) written as a single fraction over the bracket; the coefficient and
    ''' fraction draws repeat until the reduced denominator divides the y coefficient.
    ''' </summary>
    Sub Siki12()
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim siso1, siso2, bunshi1, bunbo1, bunshi2, bunbo2, c, d, kotabun, kotabunbo As Integer
        Dim ky As String = ""
        Dim ky2 As String = ""
        Dim ky3 As String = ""
        Dim xmoji As String = ""
        Dim ymoji As String = ""
        Dim matikota2 As String = ""
        Dim matikota3 As String = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                xmoji = "x"
                ymoji = "y"
            Case 8
                xmoji = "a"
                ymoji = "b"

            Case 9
                xmoji = "x^"
                ymoji = "x"
        End Select
        '係数1,2
        Do

            ' The y coefficient is the x coefficient times 2 to 6 with its own random sign, so it
            ' is always a multiple of it, e.g. 2 and -6.
            siso1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then siso1 = -1 * siso1
            siso2 = siso1 * rnd.Next(2, 7)
            If rnd.Next(0, 2) < 1 Then siso2 = -1 * siso2
            Select Case siso1

                Case Is < -1
                    ky = siso1.ToString & xmoji
                Case -1
                    ky = "-" & xmoji
                Case 1
                    ky = xmoji
                Case Is > 1
                    ky = siso1.ToString & xmoji
            End Select
            ' matikota2 and matikota3 keep the original terms, because ky and ky2 are reused later
            ' for other terms.
            matikota2 = ky
            Select Case siso2

                Case Is < -1
                    ky2 = siso2.ToString & ymoji
                Case -1
                    ky2 = "-" & ymoji
                Case 1
                    ky2 = "+" & ymoji
                Case Is > 1
                    ky2 = "+" & siso2.ToString & ymoji
            End Select
            matikota3 = ky2
            '分数1
            Do
                ' This is the same non-integer fraction draw as in Siki11, with d holding the
                ' reduced denominator.
                bunshi1 = rnd.Next(1, 10)
                bunbo1 = rnd.Next(1, 10)
                c = bunshi1
                d = bunbo1
                kotabun = 1
                For kotabunbo = 1 To 10

                    If c Mod kotabunbo = 0 And d Mod kotabunbo = 0 Then

                        kotabun = kotabunbo
                    End If
                Next kotabunbo
                c = c / kotabun
                d = d / kotabun
            Loop Until d <> 1
            If rnd.Next(0, 2) < 1 Then bunshi1 = -1 * bunshi1
            c = bunshi1
            d = bunbo1
            kotabun = 1
            For kotabunbo = 1 To 10

                If c Mod kotabunbo = 0 And d Mod kotabunbo = 0 Then

                    kotabun = kotabunbo
                End If
            Next kotabunbo
            c = c / kotabun
            d = d / kotabun
            bunshi1 = c
            bunbo1 = d
        Loop Until siso2 Mod bunbo1 = 0
        If bunbo1 = 1 Then

            ky3 = (bunshi1.ToString)
        Else
            If bunshi1 < 0 Then

                ky3 = "-#" & System.Math.Abs(bunshi1).ToString & "/" & bunbo1.ToString & "#"
            Else
                ky3 = "#" & System.Math.Abs(bunshi1).ToString & "/" & bunbo1.ToString & "#"


            End If

        End If
        '定数項入力
        monst0 = ky3 & "(" & matikota2 & matikota3 & ")"
        '定数項計算
        bunshi2 = siso1 * bunshi1
        ' Here bunbo2 holds the y numerator siso2×bunshi1; both numerators and d are divided by a
        ' common divisor of all three, which is at most 9 because d is.
        bunbo2 = siso2 * bunshi1
        d = bunbo1
        kotabun = 1
        For kotabunbo = 1 To 10

            If bunshi2 Mod kotabunbo = 0 And d Mod kotabunbo = 0 And bunbo2 Mod kotabunbo = 0 Then

                kotabun = kotabunbo
            End If
        Next kotabunbo
        bunshi2 = bunshi2 / kotabun
        bunbo2 = bunbo2 / kotabun
        d = d / kotabun
        ' The reduced numerators become the answer terms, and when d is not 1 the whole sum is
        ' wrapped as one fraction; e.g. 1/2 with 2x-6y gives 2 and -6 over 2, reduced to x-3y.
        Select Case bunshi2

            Case Is < -1
                ky = bunshi2.ToString & xmoji
            Case -1
                ky = "-" & xmoji
            Case 1
                ky = xmoji
            Case Is > 1
                ky = bunshi2.ToString & xmoji
        End Select
        Select Case bunbo2

            Case Is < -1
                ky2 = bunbo2.ToString & ymoji
            Case -1
                ky2 = "-" & ymoji
            Case 1
                ky2 = "+" & ymoji
            Case Is > 1
                ky2 = "+" & bunbo2.ToString & ymoji
        End Select
        mkota0 = ky & ky2
        If d = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" & mkota0 & "/" & d.ToString & "#"
        End If
        If mkota0 = "" Then mkota0 = "0"
        ' The first step puts the fraction numerator before the bracket, with -1 written as a bare
        ' minus and 1 dropped, e.g. #2x-6y/2# for 1/2.
        stkota0 = "#" & bunshi1.ToString & "(" & matikota2 & matikota3 & ")/" & bunbo1.ToString & "#"
        If bunshi1 = -1 Then stkota0 = "#-(" & matikota2 & matikota3 & ")/" & bunbo1.ToString & "#"
        If bunshi1 = 1 Then stkota0 = "#" & matikota2 & matikota3 & "/" & bunbo1.ToString & "#"
        '途中の式を求める
        '約分してない分子1
        Select Case bunshi1 * siso1

            ' The unreduced numerators bunshi1×siso1 and bunshi1×siso2 form the middle step over
            ' the original denominator.
            Case Is < -1
                ky = (bunshi1 * siso1).ToString & xmoji
            Case -1
                ky = "-" & xmoji
            Case 1
                ky = xmoji
            Case Is > 1
                ky = (bunshi1 * siso1).ToString & xmoji
        End Select
        '分子2
        Select Case bunshi1 * siso2

            Case Is < -1
                ky2 = (bunshi1 * siso2).ToString & ymoji
            Case -1
                ky2 = "-" & ymoji
            Case 1
                ky2 = "+" & ymoji
            Case Is > 1
                ky2 = "+" & (bunshi1 * siso2).ToString & ymoji
        End Select
        ' Steps that already equal the answer are blanked: if the first step matches mkota0, both
        ' later steps are empty, and if the middle step matches, stkota2 is empty.
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""

        Else
            stkota1 = "#" & ky & ky2 & "/" & bunbo1.ToString & "#"
            If stkota1 = mkota0 Then
                stkota2 = ""
            Else
                stkota2 = mkota0
            End If
        End If
        'それぞれの問題によって異なるように設定

        If bunshi1 = 1 Then
            ' With numerator 1 the middle step repeats stkota0, so stkota1 is replaced by the
            ' answer; the first pass gave #2x-6y/2#, #2x-6y/2#, x-3y, and this leaves #2x-6y/2#
            ' then x-3y.
            stkota0 = "#" & matikota2 & matikota3 & "/" & bunbo1.ToString & "#"
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If

        End If
    End Sub
End Class
