' Builds random exercises in adding and subtracting two fractions whose numerators are
' two-variable linear expressions, together with their worked solutions as text. Siki13 and Siki14
' draw the first fraction in a retry loop that keeps its denominator at least 2. They draw the
' second fraction once, and the random sign on its denominator selects subtraction or addition.
' Each fraction is reduced by a common divisor found by trial division. Siki13 combines both
' fractions over one common denominator, while Siki14 turns every coefficient into its own
' fraction and adds like terms. Results go into form-level strings: the problem in monst0,
' intermediate forms in stkota0 and stkota1, and the answer in mkota0, copied to stkota2, with
' fractions written as "#numerator/denominator#".
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Works the problem as a single fraction: it builds the problem text, a step with each
    ''' numerator multiplied to the common denominator, the expanded numerator, and the reduced
    ''' result.
    ''' </summary>
    Public Sub Siki13()
        ' bunbo and bunsi end up holding the first fraction's coefficients of x4 and x5, and
        ' suuchi3 its denominator; the second fraction uses bunbo2, bunsi2 and suuchi6 the same
        ' way. suuchi1 to suuchi3 also serve as scratch for reduction and, later, for the answer.
        Dim bunbo, bunsi, suuchi1, suuchi2, suuchi3 As Integer
        Dim bunbo2, bunsi2, suuchi4, suuchi5, suuchi6 As Integer
        Dim yaku, smallbai1 As Integer
        ' bai is a Double because the multipliers it holds come from "/" division of integers.
        Dim bai As Double
        Dim kigou As String
        syoki()

        miti(1) = 1

        ' Sets the instruction sentence that asks the learner to carry out the calculation.
        monst(0) = "次の計算をしなさい。"

        Dim x1 As String = ""
        Dim x2 As String = ""
        Dim x3 As String = ""
        Dim x4 As String = ""
        Dim x5 As String = ""
        Dim y1 As String = ""
        Dim y2 As String = ""
        Dim hantei As Integer

        x4 = ""
        x1 = ""
        x2 = ""
        x3 = ""
        x5 = ""
        kigou = ""

        ' hantei is drawn from 0 to 9. Values 0 to 7, eight draws in ten, pick x and y; 8 picks a
        ' and b; 9 picks "x^" with "x". Every later term appends x4 to the first coefficient and
        ' x5 to the second.
        hantei = rnd.Next(0, 10)

        If hantei >= 0 AndAlso hantei <= 7 Then
            x4 = "x"
            x5 = "y"
        ElseIf hantei = 8 Then
            x4 = "a"
            x5 = "b"
        ElseIf hantei = 9 Then
            x4 = "x^"
            x5 = "x"
        End If

        ' Each pass draws two nonzero coefficients in -9..9 and a denominator in 2..9, then
        ' divides all three by the largest i up to 10 that divides each. It repeats while the
        ' denominator reduces to 1, so the first fraction keeps a denominator of at least 2; for
        ' example 4, -6, 2 reduces to 2, -3, 1 and is redrawn.
        Do
            bunbo = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bunbo = -1 * bunbo
            End If
            bunsi = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bunsi = -1 * bunsi
            End If
            suuchi3 = rnd.Next(2, 10)

            suuchi1 = bunbo
            suuchi2 = bunsi
            suuchi3 = suuchi3

            yaku = 1
            For i = 1 To 10
                If suuchi1 Mod i = 0 And suuchi3 Mod i = 0 And suuchi2 Mod i = 0 Then
                    yaku = i
                End If
            Next
            ' "/" gives a Double that is assigned back to Integer; the quotient is exact because
            ' yaku divides each value.
            suuchi1 = suuchi1 / yaku
            suuchi2 = suuchi2 / yaku
            suuchi3 = suuchi3 / yaku
        Loop While suuchi3 = 1

        bunbo = suuchi1
        bunsi = suuchi2
        suuchi3 = suuchi3

        ' A coefficient of 1 is dropped and -1 is written as a bare minus, so the term becomes "x"
        ' or "-x". The leading term gets no plus sign, while the x5 term below always carries an
        ' explicit sign. Coefficients are never 0 here, so these four cases cover every value.
        Select Case bunbo
            Case Is < -1
                x1 = bunbo.ToString & x4
            Case -1
                x1 = "-" & x4
            Case 1
                x1 = x4
            Case Is > 1
                x1 = bunbo.ToString & x4
        End Select

        Select Case bunsi
            Case Is < -1
                x2 = bunsi.ToString & x5
            Case -1
                x2 = "-" & x5
            Case 1
                x2 = "+" & x5
            Case Is > 1
                x2 = "+" & bunsi.ToString & x5
        End Select

        x3 = suuchi3.ToString

        ' The second fraction is drawn like the first, but its denominator also gets a random
        ' sign. That sign later decides between subtraction (negative) and addition (positive). It
        ' is reduced only once, with no retry, so its denominator can end at ±1: for example 3,
        ' -6, -3 becomes 1, -2, -1. Those cases get their own layouts below.
        bunbo2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bunbo2 = -1 * bunbo2
        End If
        bunsi2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bunsi2 = -1 * bunsi2
        End If
        suuchi6 = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            suuchi6 = -1 * suuchi6
        End If

        suuchi4 = bunbo2
        suuchi5 = bunsi2
        suuchi6 = suuchi6

        ' Division by the positive yaku keeps suuchi6's sign, so the chosen operation survives the
        ' reduction.
        yaku = 1
        For i = 1 To 10
            If suuchi4 Mod i = 0 And suuchi6 Mod i = 0 And suuchi5 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi4 = suuchi4 / yaku
        suuchi5 = suuchi5 / yaku
        suuchi6 = suuchi6 / yaku

        bunbo2 = suuchi4
        bunsi2 = suuchi5
        suuchi6 = suuchi6

        Select Case bunbo2
            Case Is < -1
                y1 = bunbo2.ToString & x4
            Case -1
                y1 = "-" & x4
            Case 1
                y1 = x4
            Case Is > 1
                y1 = bunbo2.ToString & x4
        End Select

        Select Case bunsi2
            Case Is < -1
                y2 = bunsi2.ToString & x5
            Case -1
                y2 = "-" & x5
            Case 1
                y2 = "+" & x5
            Case Is > 1
                y2 = "+" & bunsi2.ToString & x5
        End Select


        ' Smallbai receives the first denominator and the absolute second denominator. Its result
        ' serves as the common denominator, and each fraction's multiplier is that result divided
        ' by its own denominator.
        smallbai1 = Smallbai(suuchi3, System.Math.Abs(suuchi6))
        ' suuchi6 selects one of four layouts. Below -1 subtracts two fractions, -1 subtracts a
        ' bracket, 1 adds a bracket, and above 1 adds two fractions. In each layout monst0 gets
        ' the problem, stkota0 the numerators with their multipliers, and stkota1 the expanded
        ' numerator.
        Select Case suuchi6
            Case Is < -1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#-#" & y1 & y2 & "/" & Math.Abs(suuchi6).ToString & "#"

                ' The checks after this assignment overwrite stkota0 in turn so that a multiplier
                ' equal to 1 is not shown. When both denominators are equal, the last check drops
                ' both multipliers.
                stkota0 = "#" & (smallbai1 / suuchi3).ToString & "(" & x1 & x2 & ")" & "-" & (smallbai1 / Math.Abs(suuchi6)).ToString & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"

                If smallbai1 / suuchi3 = 1 Then
                    stkota0 = "#" & "(" & x1 & x2 & ")" & "-" & (smallbai1 / Math.Abs(suuchi6)).ToString & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If
                If smallbai1 / Math.Abs(suuchi6) = 1 Then
                    stkota0 = "#" & (smallbai1 / suuchi3).ToString & "(" & x1 & x2 & ")" & "-" & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If
                If suuchi3 = Math.Abs(suuchi6) Then
                    stkota0 = "#" & "(" & x1 & x2 & ")" & "-" & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If


                ' Expanding the first numerator multiplies each coefficient by its multiplier. bai
                ' holds whole values, so its ToString gives plain integers such as "6".
                bai = (smallbai1 / suuchi3) * bunbo
                Select Case bai
                    Case Is < -1
                        x1 = (smallbai1 / suuchi3 * bunbo).ToString & x4
                    Case -1
                        x1 = "-" & x4
                    Case 1
                        x1 = x4
                    Case Is > 1
                        x1 = (smallbai1 / suuchi3 * bunbo).ToString & x4
                End Select
                bai = (smallbai1 / suuchi3) * bunsi
                Select Case bai
                    Case Is < -1
                        x2 = (smallbai1 / suuchi3 * bunsi).ToString & x5
                    Case -1
                        x2 = "-" & x5
                    Case 1
                        x2 = "+" & x5
                    Case Is > 1
                        x2 = "+" & (smallbai1 / suuchi3 * bunsi).ToString & x5
                End Select
                ' Because this branch subtracts, each term of the second numerator is written with
                ' its sign reversed: a product below -1 gets "+" and its absolute value, and a
                ' product above 1 gets "-". For example, multiplier 3 and coefficient -1 give -3,
                ' written "+3x".
                bai = (smallbai1 / Math.Abs(suuchi6)) * bunbo2
                Select Case bai
                    Case Is < -1
                        y1 = "+" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunbo2).ToString & x4
                    Case -1
                        y1 = "+" & x4
                    Case 1
                        y1 = "-" & x4
                    Case Is > 1
                        y1 = "-" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunbo2).ToString & x4
                End Select
                bai = (smallbai1 / Math.Abs(suuchi6)) * bunsi2
                Select Case bai
                    Case Is < -1
                        y2 = "+" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunsi2).ToString & x5
                    Case -1
                        y2 = "+" & x5
                    Case 1
                        y2 = "-" & x5
                    Case Is > 1
                        y2 = "-" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunsi2).ToString & x5
                End Select
                ' For (x+2y)/3 minus (x-y)/2, with Smallbai giving 6, the multipliers are 2 and 3
                ' and this yields "#2x+4y-3x+3y/6#".
                stkota1 = "#" & x1 & x2 & y1 & y2 & "/" & smallbai1.ToString & "#"

            ' When the second denominator has reduced to -1, the second part is a plain bracket
            ' and the common denominator is just x3. The bracket's coefficients are multiplied by
            ' suuchi3 and negated for the subtraction.
            Case -1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#-(" & y1 & y2 & ")"

                stkota0 = "#" & x1 & x2 & "-" & x3 & "(" & y1 & y2 & ")/" & x3 & "#"

                bai = suuchi3 * bunbo2
                Select Case bai
                    Case Is < -1
                        y1 = "+" & Math.Abs(suuchi3 * bunbo2).ToString & x4
                    Case -1
                        y1 = "+" & x4
                    Case 1
                        y1 = "-" & x4
                    Case Is > 1
                        y1 = "-" & Math.Abs(suuchi3 * bunbo2).ToString & x4
                End Select
                bai = suuchi3 * bunsi2
                Select Case bai
                    Case Is < -1
                        y2 = "+" & Math.Abs(suuchi3 * bunsi2).ToString & x5
                    Case -1
                        y2 = "+" & x5
                    Case 1
                        y2 = "-" & x5
                    Case Is > 1
                        y2 = "-" & Math.Abs(suuchi3 * bunsi2).ToString & x5
                End Select
                stkota1 = "#" & x1 & x2 & y1 & y2 & "/" & x3 & "#"

            ' The addition counterpart of the -1 case: the products with suuchi3 keep their signs.
            Case 1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#+(" & y1 & y2 & ")"

                stkota0 = "#" & x1 & x2 & "+" & x3 & "(" & y1 & y2 & ")/" & x3 & "#"

                bai = suuchi3 * bunbo2
                Select Case bai
                    Case Is < -1
                        y1 = "-" & Math.Abs(suuchi3 * bunbo2).ToString & x4
                    Case -1
                        y1 = "-" & x4
                    Case 1
                        y1 = "+" & x4
                    Case Is > 1
                        y1 = "+" & Math.Abs(suuchi3 * bunbo2).ToString & x4
                End Select
                bai = suuchi3 * bunsi2
                Select Case bai
                    Case Is < -1
                        y2 = "-" & Math.Abs(suuchi3 * bunsi2).ToString & x5
                    Case -1
                        y2 = "-" & x5
                    Case 1
                        y2 = "+" & x5
                    Case Is > 1
                        y2 = "+" & Math.Abs(suuchi3 * bunsi2).ToString & x5
                End Select
                stkota1 = "#" & x1 & x2 & y1 & y2 & "/" & x3 & "#"

            ' The addition counterpart of the first case: the same multiplier handling applies,
            ' but the second numerator's signs are kept.
            Case Is > 1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#+#" & y1 & y2 & "/" & Math.Abs(suuchi6).ToString & "#"

                stkota0 = "#" & (smallbai1 / suuchi3).ToString & "(" & x1 & x2 & ")" & "+" & (smallbai1 / Math.Abs(suuchi6)).ToString & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"

                If smallbai1 / suuchi3 = 1 Then
                    stkota0 = "#" & "(" & x1 & x2 & ")" & "+" & (smallbai1 / Math.Abs(suuchi6)).ToString & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If
                If smallbai1 / Math.Abs(suuchi6) = 1 Then
                    stkota0 = "#" & (smallbai1 / suuchi3).ToString & "(" & x1 & x2 & ")" & "+" & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If
                If suuchi3 = Math.Abs(suuchi6) Then
                    stkota0 = "#" & "(" & x1 & x2 & ")" & "+" & "(" & y1 & y2 & ")/" & smallbai1.ToString & "#"
                End If

                bai = (smallbai1 / suuchi3) * bunbo
                Select Case bai
                    Case Is < -1
                        x1 = (smallbai1 / suuchi3 * bunbo).ToString & x4
                    Case -1
                        x1 = "-" & x4
                    Case 1
                        x1 = x4
                    Case Is > 1
                        x1 = (smallbai1 / suuchi3 * bunbo).ToString & x4
                End Select
                bai = (smallbai1 / suuchi3) * bunsi
                Select Case bai
                    Case Is < -1
                        x2 = (smallbai1 / suuchi3 * bunsi).ToString & x5
                    Case -1
                        x2 = "-" & x5
                    Case 1
                        x2 = "+" & x5
                    Case Is > 1
                        x2 = "+" & (smallbai1 / suuchi3 * bunsi).ToString & x5
                End Select
                bai = (smallbai1 / Math.Abs(suuchi6)) * bunbo2
                Select Case bai
                    Case Is < -1
                        y1 = "-" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunbo2).ToString & x4
                    Case -1
                        y1 = "-" & x4
                    Case 1
                        y1 = "+" & x4
                    Case Is > 1
                        y1 = "+" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunbo2).ToString & x4
                End Select
                bai = (smallbai1 / Math.Abs(suuchi6)) * bunsi2
                Select Case bai
                    Case Is < -1
                        y2 = "-" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunsi2).ToString & x5
                    Case -1
                        y2 = "-" & x5
                    Case 1
                        y2 = "+" & x5
                    Case Is > 1
                        y2 = "+" & Math.Abs(smallbai1 / Math.Abs(suuchi6) * bunsi2).ToString & x5
                End Select
                stkota1 = "#" & x1 & x2 & y1 & y2 & "/" & smallbai1.ToString & "#"

        End Select

        ' The answer is computed from the numbers, not from the strings. Cross-multiplying gives
        ' the x4 and x5 numerators over the product of the denominators. For (x+2y)/3 and (x-y)/-2
        ' the numerators are 1·(-2)+1·3 = 1 and 2·(-2)+(-1)·3 = -7, over -6.
        suuchi1 = bunbo * suuchi6 + bunbo2 * suuchi3
        suuchi2 = bunsi * suuchi6 + bunsi2 * suuchi3
        suuchi3 = suuchi3 * suuchi6
        ' A negative denominator moves its sign onto both numerators, so the example becomes -1
        ' and 7 over 6.
        If suuchi3 < 0 Then
            suuchi1 = -1 * suuchi1
            suuchi2 = -1 * suuchi2
            suuchi3 = -1 * suuchi3
        End If

        ' The product of the denominators is at most 81, so scanning i up to 100 reaches the
        ' greatest common divisor of all three. A zero numerator is divisible by every i, so it
        ' does not block the reduction.
        yaku = 1
        For i = 1 To 100
            If suuchi1 Mod i = 0 And suuchi3 Mod i = 0 And suuchi2 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi1 = suuchi1 / yaku
        suuchi2 = suuchi2 / yaku
        suuchi3 = suuchi3 / yaku

        ' kigou holds the x4 term and is empty when its coefficient is 0, so the x5 term below
        ' omits its plus sign when it stands first.
        Select Case suuchi1
            Case Is < -1
                kigou = suuchi1.ToString & x4
            Case -1
                kigou = "-" & x4
            Case 0
                kigou = ""
            Case 1
                kigou = x4
            Case Is > 1
                kigou = suuchi1.ToString & x4
        End Select
        ' mkota0 joins both terms and becomes "0" when both coefficients are 0; the example gives
        ' "-x+7y".
        Select Case suuchi2
            Case Is < -1
                mkota0 = kigou & suuchi2.ToString & x5
            Case -1
                mkota0 = kigou & "-" & x5
            Case 0
                If kigou = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = kigou
                End If
            Case 1
                If kigou = "" Then
                    mkota0 = x5
                Else
                    mkota0 = kigou & "+" & x5
                End If
            Case Is > 1
                If kigou = "" Then
                    mkota0 = suuchi2.ToString & x5
                Else
                    mkota0 = kigou & "+" & suuchi2.ToString & x5
                End If
        End Select
        ' With a denominator of 1 the joined terms are the answer. Otherwise they are wrapped as
        ' one fraction, so the example becomes "#-x+7y/6#".
        If suuchi3 = 1 Then
            If mkota0 = "" Then
                mkota0 = "0"
            Else
                mkota0 = mkota0
            End If
        Else
            If mkota0 = "0" Then
                mkota0 = "0"
            Else
                If mkota0 = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = "#" & mkota0 & "/" & suuchi3.ToString & "#"
                End If
            End If
            ' When one coefficient is 0, the remaining term is rewritten as a fractional
            ' coefficient with its sign in front. For example, -7 over 6 for x5 gives "-#7/6#y"
            ' instead of "#-7y/6#".
            If suuchi1 = 0 Then
                Select Case suuchi2
                    Case Is < 0
                        mkota0 = "-#" & Math.Abs(suuchi2).ToString & "/" & suuchi3.ToString & "#" & x5
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" & Math.Abs(suuchi2).ToString & "/" & suuchi3.ToString & "#" & x5
                End Select
            End If
            If suuchi2 = 0 Then
                Select Case suuchi1
                    Case Is < 0
                        mkota0 = "-#" & Math.Abs(suuchi1).ToString & "/" & suuchi3.ToString & "#" & x4
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" & Math.Abs(suuchi1).ToString & "/" & suuchi3.ToString & "#" & x4
                End Select
            End If
        End If
        ' stkota2 receives the same final answer text as mkota0.
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Draws the same kind of problem as Siki13 but works it term by term. Each coefficient becomes
    ''' its own reduced fraction, like terms are brought to a common denominator, and the answer is
    ''' a sum of fractional coefficients rather than one fraction.
    ''' </summary>
    Public Sub Siki14()
        Dim bunbo, bunsi, suuchi1, suuchi2, suuchi3 As Integer
        Dim bunbo2, bunsi2, suuchi4, suuchi5, suuchi6 As Integer
        Dim bunbo3, yaku, smallbai1, smallbai2 As Integer
        Dim xbunsi1, xbunbo1, ybunsi1, ybunbo1 As Integer
        Dim xbunsi2, xbunbo2, ybunsi2, ybunbo2 As Integer
        syoki()

        miti(1) = 1

        ' Paints a 600 by 610 region from the origin white before the new problem is set up.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim x1 As String = ""
        Dim x2 As String = ""
        Dim x3 As String = ""
        Dim x4 As String
        Dim y1 As String = ""
        Dim y2 As String = ""
        Dim y4 As String
        Dim y0 As String = ""
        Dim hantei As Integer

        x4 = ""
        x1 = ""
        x2 = ""
        x3 = ""
        y4 = ""
        y0 = ""
        y1 = ""
        y2 = ""

        ' The variables are chosen as in Siki13, with the second variable text held in y4.
        hantei = rnd.Next(0, 10)

        If hantei >= 0 AndAlso hantei <= 7 Then
            x4 = "x"
            y4 = "y"
        ElseIf hantei = 8 Then
            x4 = "a"
            y4 = "b"
        ElseIf hantei = 9 Then
            x4 = "x^"
            y4 = "x"
        End If

        ' This draw-and-reduce loop matches Siki13's, so the first denominator stays at least 2.
        Do
            bunbo = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bunbo = -1 * bunbo
            End If
            bunsi = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bunsi = -1 * bunsi
            End If
            suuchi3 = rnd.Next(2, 10)

            suuchi1 = bunbo
            suuchi2 = bunsi
            suuchi3 = suuchi3

            yaku = 1
            For i = 1 To 10
                If suuchi1 Mod i = 0 And suuchi3 Mod i = 0 And suuchi2 Mod i = 0 Then
                    yaku = i
                End If
            Next
            suuchi1 = suuchi1 / yaku
            suuchi2 = suuchi2 / yaku
            suuchi3 = suuchi3 / yaku
        Loop While suuchi3 = 1

        bunbo = suuchi1
        bunsi = suuchi2
        suuchi3 = suuchi3

        Select Case bunbo
            Case Is < -1
                x1 = bunbo.ToString & x4
            Case -1
                x1 = "-" & x4
            Case 1
                x1 = x4
            Case Is > 1
                x1 = bunbo.ToString & x4
        End Select

        Select Case bunsi
            Case Is < -1
                x2 = bunsi.ToString & y4
            Case -1
                x2 = "-" & y4
            Case 1
                x2 = "+" & y4
            Case Is > 1
                x2 = "+" & bunsi.ToString & y4
        End Select

        x3 = suuchi3.ToString

        ' The second fraction is drawn and reduced once, with a random sign on its denominator, so
        ' its denominator may end at ±1.
        bunbo2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bunbo2 = -1 * bunbo2
        End If
        bunsi2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bunsi2 = -1 * bunsi2
        End If
        suuchi6 = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            suuchi6 = -1 * suuchi6
        End If

        suuchi4 = bunbo2
        suuchi5 = bunsi2
        suuchi6 = suuchi6

        yaku = 1
        For i = 1 To 10
            If suuchi4 Mod i = 0 And suuchi6 Mod i = 0 And suuchi5 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi4 = suuchi4 / yaku
        suuchi5 = suuchi5 / yaku
        suuchi6 = suuchi6 / yaku

        bunbo2 = suuchi4
        bunsi2 = suuchi5
        suuchi6 = suuchi6

        Select Case bunbo2
            Case Is < -1
                y1 = bunbo2.ToString & x4
            Case -1
                y1 = "-" & x4
            Case 1
                y1 = x4
            Case Is > 1
                y1 = bunbo2.ToString & x4
        End Select

        Select Case bunsi2
            Case Is < -1
                y2 = bunsi2.ToString & y4
            Case -1
                y2 = "-" & y4
            Case 1
                y2 = "+" & y4
            Case Is > 1
                y2 = "+" & bunsi2.ToString & y4
        End Select

        ' Only the problem text depends on the sign case here; the working is built afterwards
        ' from the individual coefficient fractions.
        Select Case suuchi6
            Case Is < -1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#-#" & y1 & y2 & "/" & Math.Abs(suuchi6).ToString & "#"
            Case -1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#-(" & y1 & y2 & ")"
            Case 1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#+(" & y1 & y2 & ")"
            Case Is > 1
                monst0 = "#" & x1 & x2 & "/" & x3 & "#+#" & y1 & y2 & "/" & Math.Abs(suuchi6).ToString & "#"
        End Select

        ' mkota0 and y0 are cleared because the answer text is assembled by appending to y0.
        mkota0 = ""
        y0 = ""

        ' The answer's x4 coefficient is computed on its own: the cross-multiplied numerator over
        ' the product of the denominators, with the sign moved to the numerator and a reduction by
        ' the largest common divisor up to 100. For (x+2y)/3 and (x-y)/-2 this is 1 over -6, which
        ' becomes -1 over 6.
        suuchi1 = bunbo * suuchi6 + bunbo2 * suuchi3
        bunbo3 = suuchi3 * suuchi6
        If bunbo3 < 0 Then
            suuchi1 = -1 * suuchi1
            bunbo3 = -1 * bunbo3
        End If

        yaku = 1
        For i = 1 To 100
            If suuchi1 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi1 = suuchi1 / yaku
        bunbo3 = bunbo3 / yaku

        ' y0 is the x4 term. It is a whole coefficient when the reduced denominator is 1;
        ' otherwise it is "#n/d#" plus the variable, with any minus in front, as in "-#1/6#x". It
        ' stays empty when the coefficient is 0.
        If bunbo3 = 1 Then
            Select Case suuchi1
                Case Is < -1
                    y0 = suuchi1.ToString & x4
                Case -1
                    y0 = "-" & x4
                Case 0
                    y0 = ""
                Case 1
                    y0 = x4
                Case Is > 1
                    y0 = suuchi1.ToString & x4
            End Select
        Else
            Select Case suuchi1
                Case Is < 0
                    y0 = "-#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
                Case 0
                    y0 = ""
                Case Is > 0
                    y0 = "#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
            End Select
        End If

        ' The same computation for the x5 coefficient; the example gives -7 over -6, which becomes
        ' 7 over 6.
        suuchi2 = bunsi * suuchi6 + bunsi2 * suuchi3
        bunbo3 = suuchi3 * suuchi6
        If bunbo3 < 0 Then
            suuchi2 = -1 * suuchi2
            bunbo3 = -1 * bunbo3
        End If

        yaku = 1
        For i = 1 To 100
            If suuchi2 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi2 = suuchi2 / yaku
        bunbo3 = bunbo3 / yaku

        ' The x5 term is appended to y0, with "+" added only when y0 is not empty. The example's
        ' answer is "-#1/6#x+#7/6#y".
        If bunbo3 = 1 Then
            Select Case suuchi2
                Case Is < -1
                    mkota0 = y0 & suuchi2.ToString & y4
                Case -1
                    mkota0 = y0 & "-" & y4
                Case 0
                    If y0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = y0
                    End If
                Case 1
                    If y0 = "" Then
                        mkota0 = y4
                    Else
                        mkota0 = y0 & "+" & y4
                    End If
                Case Is > 1
                    If y0 = "" Then
                        mkota0 = suuchi2.ToString & y4
                    Else
                        mkota0 = y0 & "+" & suuchi2.ToString & y4
                    End If
            End Select
        Else
            Select Case suuchi2
                Case Is < 0
                    mkota0 = y0 & "-#" & Math.Abs(suuchi2).ToString & "/" & bunbo3.ToString & "#" & y4
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = y0
                    End If
                Case Is > 0
                    mkota0 = y0 & If(y0 = "", "#", "+#") & Math.Abs(suuchi2).ToString & "/" & bunbo3.ToString & "#" & y4
            End Select
        End If

        ' The working rewrites each of the four original coefficients as a fraction over its own
        ' denominator, reduced by the largest common divisor up to 20. The x/y numerator and
        ' denominator variables keep each reduced pair for the common-denominator step. Here bunbo
        ' over suuchi3 gives, for example, 1 over 3, written "#1/3#x".
        suuchi1 = bunbo
        bunbo3 = suuchi3
        yaku = 1
        For i = 1 To 20
            If suuchi1 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi1 = suuchi1 / yaku
        bunbo3 = bunbo3 / yaku
        xbunsi1 = suuchi1
        xbunbo1 = bunbo3
        If bunbo3 = 1 Then
            Select Case suuchi1
                Case Is < -1
                    x1 = suuchi1.ToString & x4
                Case -1
                    x1 = "-" & x4
                Case 1
                    x1 = x4
                Case Is > 1
                    x1 = suuchi1.ToString & x4
            End Select
        Else
            If suuchi1 < 0 Then
                x1 = "-#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
            Else
                x1 = "#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
            End If
        End If

        ' bunsi over suuchi3 is the first x5 coefficient. As a non-leading term it always carries
        ' a sign, for example "+#2/3#y".
        suuchi1 = bunsi
        bunbo3 = suuchi3
        yaku = 1
        For i = 1 To 20
            If suuchi1 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next
        suuchi1 = suuchi1 / yaku
        bunbo3 = bunbo3 / yaku
        ybunsi1 = suuchi1
        ybunbo1 = bunbo3
        If bunbo3 = 1 Then
            Select Case suuchi1
                Case Is < -1
                    x2 = suuchi1.ToString & y4
                Case -1
                    x2 = "-" & y4
                Case 1
                    x2 = "+" & y4
                Case Is > 1
                    x2 = "+" & suuchi1.ToString & y4
            End Select
        Else
            If suuchi1 < 0 Then
                x2 = "-#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & y4
            Else
                x2 = "+#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & y4
            End If
        End If

        ' The second denominator's sign is moved onto the numerator so the reduced denominator is
        ' positive. With bunbo2 = 1 and suuchi6 = -2 this gives -1 over 2, written "-#1/2#x".
        If suuchi6 < 0 Then
            suuchi1 = -1 * bunbo2
            bunbo3 = Math.Abs(suuchi6)
        Else
            suuchi1 = bunbo2
            bunbo3 = Math.Abs(suuchi6)
        End If
        yaku = 1
        For i = 1 To 20
            If suuchi1 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next

        suuchi1 = suuchi1 / yaku
        bunbo3 = bunbo3 / yaku
        xbunsi2 = suuchi1
        xbunbo2 = bunbo3

        If bunbo3 = 1 Then
            Select Case suuchi1
                Case Is < -1
                    y1 = suuchi1.ToString & x4
                Case -1
                    y1 = "-" & x4
                Case 1
                    y1 = "+" & x4
                Case Is > 1
                    y1 = "+" & suuchi1.ToString & x4
            End Select
        Else
            If suuchi1 < 0 Then
                y1 = "-#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
            Else
                y1 = "+#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & x4
            End If
        End If

        ' The same is done for bunsi2: -1 over -2 becomes 1 over 2, written "+#1/2#y".
        If suuchi6 < 0 Then
            suuchi1 = -1 * bunsi2
            bunbo3 = Math.Abs(suuchi6)
        Else
            suuchi1 = bunsi2
            bunbo3 = Math.Abs(suuchi6)
        End If

        yaku = 1
        For i = 1 To 20
            If suuchi1 Mod i = 0 And bunbo3 Mod i = 0 Then
                yaku = i
            End If
        Next

        suuchi1 = suuchi1 / yaku
        bunbo3 = bunbo3 / yaku
        ybunsi2 = suuchi1
        ybunbo2 = bunbo3
        If bunbo3 = 1 Then
            Select Case suuchi1
                Case Is < -1
                    y2 = suuchi1.ToString & y4
                Case -1
                    y2 = "-" & y4
                Case 1
                    y2 = "+" & y4
                Case Is > 1
                    y2 = "+" & suuchi1.ToString & y4
            End Select
        Else
            If suuchi1 < 0 Then
                y2 = "-#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & y4
            Else
                y2 = "+#" & Math.Abs(suuchi1).ToString & "/" & bunbo3.ToString & "#" & y4
            End If
        End If

        ' stkota0 lists the split terms in the problem's order, first fraction then second, for
        ' example "#1/3#x+#2/3#y-#1/2#x+#1/2#y".
        stkota0 = x1 & x2 & y1 & y2

        ' The two x4 terms are brought to the denominator Smallbai returns for their reduced
        ' denominators, and the x5 terms likewise. Each numerator is scaled by that value over its
        ' own denominator. These terms are written as "#n/d#" even when the denominator is 1.
        smallbai1 = Smallbai(xbunbo1, xbunbo2)
        If smallbai1 / xbunbo1 * xbunsi1 < 0 Then
            x1 = "-#" & Math.Abs(smallbai1 / xbunbo1 * xbunsi1).ToString & "/" & smallbai1.ToString & "#" & x4
        Else
            x1 = "#" & Math.Abs(smallbai1 / xbunbo1 * xbunsi1).ToString & "/" & smallbai1.ToString & "#" & x4
        End If
        If smallbai1 / xbunbo2 * xbunsi2 < 0 Then
            y1 = "-#" & Math.Abs(smallbai1 / xbunbo2 * xbunsi2).ToString & "/" & smallbai1.ToString & "#" & x4
        Else
            y1 = "+#" & Math.Abs(smallbai1 / xbunbo2 * xbunsi2).ToString & "/" & smallbai1.ToString & "#" & x4
        End If
        smallbai2 = Smallbai(ybunbo1, ybunbo2)
        If smallbai2 / ybunbo1 * ybunsi1 < 0 Then
            x2 = "-#" & Math.Abs(smallbai2 / ybunbo1 * ybunsi1).ToString & "/" & smallbai2.ToString & "#" & y4
        Else
            x2 = "+#" & Math.Abs(smallbai2 / ybunbo1 * ybunsi1).ToString & "/" & smallbai2.ToString & "#" & y4
        End If
        If smallbai2 / ybunbo2 * ybunsi2 < 0 Then
            y2 = "-#" & Math.Abs(smallbai2 / ybunbo2 * ybunsi2).ToString & "/" & smallbai2.ToString & "#" & y4
        Else
            y2 = "+#" & Math.Abs(smallbai2 / ybunbo2 * ybunsi2).ToString & "/" & smallbai2.ToString & "#" & y4
        End If

        ' stkota1 groups like terms, both x4 terms and then both x5 terms. If Smallbai returns 6
        ' for 3 and 2, the example gives "#2/6#x-#3/6#x+#4/6#y+#3/6#y".
        stkota1 = x1 & y1 & x2 & y2

        ' stkota2 receives the final answer built in mkota0.
        stkota2 = mkota0


    End Sub

End Class
