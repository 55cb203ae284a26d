' Builds random algebra exercises: two routines that divide a raised monomial by two more
' monomials, and three that solve a linear equation for the bracketed letter. Each routine first
' calls syoki and sets miti entries and the prompt in monst(0). It then draws signed integer
' coefficients of magnitude 1 to 9 from rnd and reduces fractions by trial division. Finally it
' writes the problem to monst0, the rewritten working line to stkota0, the final answer to mkota0,
' and extra working to stkota1 and stkota2. Fractions are emitted as "#numerator/denominator#"
' text, with the sign kept outside and every denominator positive.
Partial Public Class Form111
    Inherits Form


    ''' <summary>
    ''' Every part derives from three reduced fractions: a1/b1 for the squared term, c/h1 for the
    ''' mojix mojiy divisor and c1/h2 for the mojix divisor. The quotient cancels all of mojix and
    ''' one mojiy, so the answer is a coefficient followed by mojiy.
    ''' </summary>
    Sub Siki80()
        syoki()
        miti(1) = 1
        ' monst(1 - 1) is index 0; the Japanese text tells the learner to carry out the
        ' calculation.
        monst(1 - 1) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim a1 As Integer
        Dim b1 As Integer
        Dim c1 As Integer
        Dim ho As Integer
        Dim ho1 As Integer

        Dim sikC As String = ""

        Dim sikAM1 As String = ""
        Dim sikAM2 As String = ""
        Dim sikBM1 As String = ""
        Dim sikBM2 As String = ""
        Dim sikBM3 As String = ""

        Dim ri1 As String = ""


        Dim x1 As Integer
        Dim h1 As Integer
        Dim h2 As Integer
        Dim gether As Integer

        Dim mojix As String = "x"
        Dim mojiy As String = "y"
        Dim mojiz As String = "z"
        ' Next(0, 9) yields 0 to 8, so the x, y, z letters are chosen eight times in nine and a,
        ' b, c once. mojiz is assigned, but none of the strings below use it.
        x1 = rnd.Next(0, 9)
        Select Case x1
            Case 0 To 7
                mojix = "x"
                mojiy = "y"
                mojiz = "z"
            Case 8
                mojix = "a"
                mojiy = "b"
                mojiz = "c"
        End Select

        ' Redraws all six numbers until the reduced answer has numerator and denominator both
        ' below 100 in magnitude. Signs are applied only to a1, c and c1, so b1, h1 and h2 stay 1
        ' to 9 and no denominator is ever zero. The b and a built here only gate the loop; the
        ' answer is recomputed later from the reduced pieces, which gives the same value in lowest
        ' terms.
        Do
            a1 = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                a1 = -1 * a1
            End If
            b1 = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                c = -1 * c
            End If
            h1 = rnd.Next(1, 10)
            c1 = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                c1 = -1 * c1
            End If
            h2 = rnd.Next(1, 10)
            ' (a1/b1)² × h1/c × h2/c1 gives numerator a1²·h2·h1 and denominator b1²·c1·c.
            b = a1 * a1 * h2 * h1
            a = b1 * b1 * c1 * c
            gether = 1
            ' Keeps the largest i up to 100 that divides both. VB Mod returns a result with the
            ' dividend's sign, so negative values still test as divisible. If the common factor
            ' exceeds 100, only part of it goes here, and the second pass below removes what
            ' remains.
            For i = 1 To 100 Step 1
                If b Mod i = 0 And a Mod i = 0 Then
                    gether = i
                End If
            Next i
            ' gether divides b exactly, so CInt of the Double quotient loses nothing.
            b = CInt(b / gether)
            a = CInt(a / gether)

            gether = 1
            For i = 1 To 100 Step 1
                If b Mod i = 0 And a Mod i = 0 Then
                    gether = i
                End If
            Next i
            b = CInt(b / gether)
            a = CInt(a / gether)


        Loop Until Math.Abs(b) < 100 And Math.Abs(a) < 100
        ' Reduces a1/b1; a search up to 10 suffices because both are at most 9. Example: a1 = -6,
        ' b1 = 4 gives gether 2, so a1 = -3 and b1 = 2.
        b = a1
        a = b1
        gether = 1
        For i = 1 To 10 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        a1 = CInt(b / gether)
        b1 = CInt(a / gether)

        '分母が1でないときは分数となる
        Select Case b1
            ' With denominator 1, a coefficient of 1 or -1 loses its digit, leaving nothing or a
            ' bare minus before the letters. Any other value is printed as a signed integer.
            Case 1
                Select Case a1
                    Case Is < -1
                        sikAM1 = "(" & a1.ToString & mojix & mojiy & ")^"
                    Case -1
                        sikAM1 = "(" & "-" & mojix & mojiy & ")^"
                    Case 1
                        sikAM1 = "(" & mojix & mojiy & ")^"
                    Case Is > 1
                        sikAM1 = "(" & a1.ToString & mojix & mojiy & ")^"
                End Select
            Case Else
                ' For a true fraction the sign stays outside "#|a1|/b1#", so the denominator text
                ' never carries a minus.
                If a1 < 0 Then
                    sikAM1 = "Í-#" & Math.Abs(a1).ToString & "/" & b1.ToString & "#" & mojix & mojiy & "ÌÒ"
                Else
                    sikAM1 = "Í#" & Math.Abs(a1).ToString & "/" & b1.ToString & "#" & mojix & mojiy & "ÌÒ"
                End If
        End Select

        '分母の符号は常に正
        If b1 = 1 Then
            ' The working-line version squares the coefficient: numerator a1*a1, which is never
            ' negative, and under a fraction b1*b1. Example: a1 = -3, b1 = 2 gives "#9x^y^/4#".
            sikAM2 = (a1 * a1).ToString & mojix & "^" & mojiy & "^"
            ' Squaring ±1 gives 1, so the digit is dropped.
            If Math.Abs(a1) = 1 Then
                sikAM2 = mojix & "^" & mojiy & "^"
            End If
        Else
            sikAM2 = "#" & (a1 * a1).ToString & mojix & "^" & mojiy & "^/" & (b1 * b1).ToString & "#"
            If Math.Abs(a1) = 1 Then
                sikAM2 = "#" & mojix & "^" & mojiy & "^/" & (b1 * b1).ToString & "#"
            End If
        End If
        '------------------------------------1番目の項
        b = c
        ' Reduces c/h1 with the same search. The divisor found is positive, so h1 stays positive.
        a = h1
        gether = 1
        For i = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        '約分した式
        c = CInt(b / gether)
        h1 = CInt(a / gether)

        ' First divisor (c/h1)·mojix mojiy. Negative integer coefficients are parenthesised
        ' because the term follows a "÷".
        If h1 = 1 Then
            Select Case c
                Case Is < -1
                    sikBM1 = "(" & c.ToString & mojix & mojiy & ")"
                Case -1
                    sikBM1 = "(" & "-" & mojix & mojiy & ")"
                Case 1
                    sikBM1 = mojix & mojiy
                Case Is > 1
                    sikBM1 = c.ToString & mojix & mojiy
            End Select
        Else
            If c < 0 Then
                sikBM1 = "Í-#" & Math.Abs(c).ToString & "/" & h1.ToString & "#" & mojix & mojiy & "Ì"
            Else
                sikBM1 = "Í#" & Math.Abs(c).ToString & "/" & h1.ToString & "#" & mojix & mojiy & "Ì"
            End If
        End If
        '----------------------------------------------2番目の項

        b = c1
        a = h2
        gether = 1
        For i = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        '約分した式
        c1 = CInt(b / gether)
        h2 = CInt(a / gether)

        ' Second divisor, built like the first but with mojix alone, from the reduced c1/h2.
        If h2 = 1 Then
            Select Case c1
                Case Is < -1
                    sikBM3 = "(" & c1.ToString & mojix & ")"
                Case -1
                    sikBM3 = "(" & "-" & mojix & ")"
                Case 1
                    sikBM3 = mojix
                Case Is > 1
                    sikBM3 = c1.ToString & mojix
            End Select
        Else
            If c1 < 0 Then
                sikBM3 = "Í-#" & Math.Abs(c1).ToString & "/" & h2.ToString & "#" & mojix & "Ì"
            Else
                sikBM3 = "#" & Math.Abs(c1).ToString & "/" & h2.ToString & "#" & mojix
            End If
        End If
        '------------------------------------------3番目の項

        If h1 = 1 Then
            Select Case c
                Case Is < -1
                    sikBM2 = "Í-#1/" & (-1 * c).ToString & mojix & mojiy & "#Ì"
                Case -1
                    sikBM2 = "Í-#1/" & mojix & mojiy & "#Ì"
                Case 1
                    sikBM2 = "#1/" & mojix & mojiy & "#"
                Case Is > 1
                    sikBM2 = "#1/" & c.ToString & mojix & mojiy & "#"
            End Select
        Else
            If c < 0 Then
                sikBM2 = "Í-#" & h1.ToString & "/" & Math.Abs(c).ToString & mojix & mojiy & "#Ì"
                If Math.Abs(c) = 1 Then
                    sikBM2 = "Í-#" & h1.ToString & "/" & mojix & mojiy & "#Ì"
                End If
            Else
                sikBM2 = "#" & h1.ToString & "/" & Math.Abs(c).ToString & mojix & mojiy & "#"
                If Math.Abs(c) = 1 Then
                    sikBM2 = "#" & h1.ToString & "/" & mojix & mojiy & "#"
                End If
            End If
        End If

        ' sikC is the reciprocal of the second divisor, h2/(c1·mojix), built with the same sign
        ' and ±1 rules.
        If h2 = 1 Then
            Select Case c1
                Case Is < -1
                    sikC = "Í-#1/" & (-1 * c1).ToString & mojix & "#Ì"
                Case -1
                    sikC = "Í-#1/" & mojix & "#Ì"
                Case 1
                    sikC = "#1/" & mojix & "#"
                Case Is > 1
                    sikC = "#1/" & c1.ToString & mojix & "#"
            End Select
        Else
            If c1 < 0 Then
                sikC = "Í-#" & h2.ToString & "/" & Math.Abs(c1).ToString & mojix & "#Ì"
                If Math.Abs(c1) = 1 Then
                    sikC = "Í-#" & h2.ToString & "/" & mojix & "#Ì"
                End If
            Else
                sikC = "#" & h2.ToString & "/" & Math.Abs(c1).ToString & mojix & "#"
                If Math.Abs(c1) = 1 Then
                    sikC = "#" & h2.ToString & "/" & mojix & "#"
                End If
            End If
        End If
        '--------------------------------------4番目の項
        If Rnd.Next(0, 2) < 1 Then
            monst0 = sikAM1 & "÷" & sikBM1 & "÷" & sikBM3
            stkota0 = sikAM2 & "×" & sikBM2 & "×" & sikC
        Else
            monst0 = sikAM1 & "÷" & sikBM3 & "÷" & sikBM1
            stkota0 = sikAM2 & "×" & sikC & "×" & sikBM2
        End If


        '-------------------------------------------------------------
        b = a1 * a1 * h2 * h1
        a = b1 * b1 * c1 * c
        ' Moves the sign to the numerator so the denominator is positive; the traced case becomes
        ' -24/54.
        If a < 0 Then
            b = -1 * b
            a = -1 * a
        End If
        gether = 1
        ' In the traced case the largest common divisor found is 6, giving -4/9; the second pass
        ' then finds 1.
        For i = 1 To 100 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        b = CInt(b / gether)
        a = CInt(a / gether)

        gether = 1
        For i = 1 To 100 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        ho = CInt(b / gether)
        ho1 = CInt(a / gether)

        '------
        If ho1 = 1 Then
            Select Case ho
                Case Is < -1
                    ri1 = ho.ToString
                Case -1
                    ri1 = "-"
                Case 1
                    ri1 = ""
                Case Is > 1
                    ri1 = ho.ToString
            End Select
        Else
            If ho < 0 Then
                ri1 = "-" & "#" & Math.Abs(ho).ToString & "/" & ho1.ToString & "#"
            Else
                ri1 = "#" & Math.Abs(ho).ToString & "/" & ho1.ToString & "#"
            End If
        End If
        mkota0 = ri1 & mojiy
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Follows the same pipeline as Siki80, but the first term is cubed and both divisors carry
    ''' mojix and mojiy, the first with an extra "^". The quotient cancels all of mojiy and two
    ''' mojix, so the answer ends with mojix.
    ''' </summary>
    Sub Siki81()
        syoki()
        miti(1) = 1
        monst(1 - 1) = "次の計算をしなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim a1 As Integer
        Dim b1 As Integer
        Dim c1 As Integer
        Dim ho As Integer
        Dim ho1 As Integer

        Dim sikC As String = ""

        Dim sikAM1 As String = ""
        Dim sikAM2 As String = ""
        Dim sikAM3 As String = ""
        Dim sikBM1 As String = ""
        Dim sikBM3 As String = ""

        Dim ri1 As String = ""


        Dim x1 As Integer
        Dim h1 As Integer
        Dim h2 As Integer
        Dim gether As Integer

        Dim mojix As String = "x"
        Dim mojiy As String = "y"
        Dim mojiz As String = "z"
        x1 = rnd.Next(0, 9)
        Select Case x1
            Case 0 To 7
                mojix = "x"
                mojiy = "y"
                mojiz = "z"
            Case 8
                mojix = "a"
                mojiy = "b"
                mojiz = "c"
        End Select

        Do
            a1 = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                a1 = -1 * a1
            End If
            b1 = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                c = -1 * c
            End If
            h1 = rnd.Next(1, 10)
            c1 = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                c1 = -1 * c1
            End If
            h2 = rnd.Next(1, 10)
            ' Cubing makes the product much larger, up to 9³·81, so more draws are rejected before
            ' both reduced parts fall below 100.
            b = a1 * a1 * a1 * h2 * h1
            a = b1 * b1 * b1 * c1 * c
            gether = 1
            For i = 1 To 100 Step 1
                If b Mod i = 0 And a Mod i = 0 Then
                    gether = i
                End If
            Next i
            b = CInt(b / gether)
            a = CInt(a / gether)

            gether = 1
            For i = 1 To 100 Step 1
                If b Mod i = 0 And a Mod i = 0 Then
                    gether = i
                End If
            Next i
            b = CInt(b / gether)
            a = CInt(a / gether)


        Loop Until Math.Abs(b) < 100 And Math.Abs(a) < 100
        b = a1
        a = b1
        gether = 1
        For i = 1 To 10 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        a1 = CInt(b / gether)
        b1 = CInt(a / gether)

        ' sikAM1 is the cubed term. sikAM3 writes the cube out as three equal factors for the
        ' working line. Example: a1 = -2, b1 = 1 gives "(-2)×(-2)×(-2)×x~y~".
        Select Case b1
            Case 1
                Select Case a1
                    Case Is < -1
                        sikAM1 = "(" & a1.ToString & mojix & mojiy & ")~"
                        sikAM3 = "(" & a1.ToString & ")" & "×" & "(" & a1.ToString & ")×(" & a1.ToString & ")" & "×" & mojix & "~" & mojiy & "~"
                    Case -1
                        sikAM1 = "(" & "-" & mojix & mojiy & ")~"
                        sikAM3 = "(-1)×(-1)×(-1)" & "×" & mojix & "~" & mojiy & "~"
                    Case 1
                        sikAM1 = "(" & mojix & mojiy & ")~"
                        sikAM3 = mojix & "~" & mojiy & "~"
                    Case Is > 1
                        sikAM1 = "(" & a1.ToString & mojix & mojiy & ")~"
                        sikAM3 = a1.ToString & "×" & a1.ToString & "×" & a1.ToString & "×" & mojix & "~" & mojiy & "~"
                End Select
            Case Else
                If a1 < 0 Then
                    sikAM1 = "Í-#" & Math.Abs(a1).ToString & "/" & b1.ToString & "#" & mojix & mojiy & "ÌÓ"
                    sikAM3 = "#" & "(" & a1.ToString & ")" & "× " & "(" & a1.ToString & ")" & "× " & "(" & a1.ToString & ")/" & b1.ToString & "× " & b1.ToString & "× " & b1.ToString & "#×" & mojix & "~" & mojiy & "~"
                Else
                    sikAM1 = "Í#" & Math.Abs(a1).ToString & "/" & b1.ToString & "#" & mojix & mojiy & "ÌÓ"
                    sikAM3 = "#" & a1.ToString & "× " & a1.ToString & "× " & a1.ToString & "/" & b1.ToString & "× " & b1.ToString & "× " & b1.ToString & "#×" & mojix & "~" & mojiy & "~"
                End If
        End Select

        b = c
        a = h1
        gether = 1
        For i = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        '約分した式
        c = CInt(b / gether)
        h1 = CInt(a / gether)

        ' sikAM2 is the first divisor, built from the reduced c/h1, with the "^" after mojiy and
        ' negative integers parenthesised.
        If h1 = 1 Then
            Select Case c
                Case Is < -1
                    sikAM2 = "(" & c.ToString & mojix & mojiy & "^)"
                Case -1
                    sikAM2 = "(" & "-" & mojix & mojiy & "^)"
                Case 1
                    sikAM2 = mojix & mojiy & "^"
                Case Is > 1
                    sikAM2 = c.ToString & mojix & mojiy & "^"
            End Select
        Else
            If c < 0 Then
                sikAM2 = "Í-#" & Math.Abs(c).ToString & "/" & h1.ToString & "#" & mojix & mojiy & "^Ì"
            Else
                sikAM2 = "Í#" & Math.Abs(c).ToString & "/" & h1.ToString & "#" & mojix & mojiy & "^Ì"
            End If
        End If
        '------------------------------------2番目の項

        b = c1
        a = h2
        gether = 1
        For i = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        '約分した式
        c1 = CInt(b / gether)
        h2 = CInt(a / gether)

        ' sikBM3 is the second divisor, built from the reduced c1/h2 and holding both letters.
        If h2 = 1 Then
            Select Case c1
                Case Is < -1
                    sikBM3 = "(" & c1.ToString & mojix & mojiy & ")"
                Case -1
                    sikBM3 = "(" & "-" & mojix & mojiy & ")"
                Case 1
                    sikBM3 = mojix & mojiy
                Case Is > 1
                    sikBM3 = c1.ToString & mojix & mojiy
            End Select
        Else
            If c1 < 0 Then
                sikBM3 = "Í-#" & Math.Abs(c1).ToString & "/" & h2.ToString & "#" & mojix & mojiy & "Ì"
            Else
                sikBM3 = "#" & Math.Abs(c1).ToString & "/" & h2.ToString & "#" & mojix & mojiy
            End If
        End If
        '------------------------------------3番目の項

        If h1 = 1 Then
            Select Case c
                Case Is < -1
                    sikBM1 = "Í-#1/" & (-1 * c).ToString & mojix & mojiy & "^#Ì"
                Case -1
                    sikBM1 = "Í-#1/" & mojix & mojiy & "^#Ì"
                Case 1
                    sikBM1 = "#1/" & mojix & mojiy & "^#"
                Case Is > 1
                    sikBM1 = "#1/" & c.ToString & mojix & mojiy & "^#"
            End Select
        Else
            If c < 0 Then
                sikBM1 = "Í-#" & h1.ToString & "/" & Math.Abs(c).ToString & mojix & mojiy & "^#Ì"
                If Math.Abs(c) = 1 Then
                    sikBM1 = "Í-#" & h1.ToString & "/" & mojix & mojiy & "^#Ì"
                End If
            Else
                sikBM1 = "#" & h1.ToString & "/" & Math.Abs(c).ToString & mojix & mojiy & "^#"
                If Math.Abs(c) = 1 Then
                    sikBM1 = "#" & h1.ToString & "/" & mojix & mojiy & "^#"
                End If
            End If
        End If

        If h2 = 1 Then
            Select Case c1
                Case Is < -1
                    sikC = "Í-#1/" & (-1 * c1).ToString & mojix & mojiy & "#Ì"
                Case -1
                    sikC = "Í-#1/" & mojix & mojiy & "#Ì"
                Case 1
                    sikC = "#1/" & mojix & mojiy & "#"
                Case Is > 1
                    sikC = "#1/" & c1.ToString & mojix & mojiy & "#"
            End Select
        Else
            If c1 < 0 Then
                sikC = "Í-#" & h2.ToString & "/" & Math.Abs(c1).ToString & mojix & mojiy & "#Ì"
                If Math.Abs(c1) = 1 Then
                    sikC = "Í-#" & h2.ToString & "/" & mojix & mojiy & "#Ì"
                End If
            Else
                sikC = "#" & h2.ToString & "/" & Math.Abs(c1).ToString & mojix & mojiy & "#"
                If Math.Abs(c1) = 1 Then
                    sikC = "#" & h2.ToString & "/" & mojix & mojiy & "#"
                End If
            End If
        End If

        ''''''''4番目の項
        If Rnd.Next(0, 2) < 1 Then
            monst0 = sikAM1 & "÷" & sikAM2 & "÷" & sikBM3
            stkota0 = sikAM3 & "×" & sikBM1 & "×" & sikC
        Else
            monst0 = sikAM1 & "÷" & sikBM3 & "÷" & sikAM2
            stkota0 = sikAM3 & "×" & sikC & "×" & sikBM1
        End If

        '-------------------------------------------------------------

        b = a1 * a1 * a1 * h2 * h1
        a = b1 * b1 * b1 * c1 * c
        If a < 0 Then
            b = -1 * b
            a = -1 * a
        End If
        gether = 1
        For i = 1 To 100 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        b = CInt(b / gether)
        a = CInt(a / gether)

        gether = 1
        For i = 1 To 100 Step 1
            If b Mod i = 0 And a Mod i = 0 Then
                gether = i
            End If
        Next i
        ho = CInt(b / gether)
        ho1 = CInt(a / gether)

        '------
        If ho1 = 1 Then
            Select Case ho
                Case Is < -1
                    ri1 = ho.ToString
                Case -1
                    ri1 = "-"
                Case 1
                    ri1 = ""
                Case Is > 1
                    ri1 = ho.ToString
            End Select
        Else
            If ho < 0 Then
                ri1 = "-" & "#" & Math.Abs(ho).ToString & "/" & ho1.ToString & "#"
            Else
                ri1 = "#" & Math.Abs(ho).ToString & "/" & ho1.ToString & "#"
            End If
        End If
        mkota0 = ri1 & mojix
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds "αx+βy=c [x]" and solves it for the first letter. The working line moves βy to the
    ''' right, and the answer x = (-βy + c)/α is reduced by a divisor common to all three numbers.
    ''' α, β and c are all nonzero, 1 to 9 in magnitude.
    ''' </summary>
    Sub MoSiki1()
        syoki()
        miti(1) = 3
        miti(2) = 2
        monst(1 - 1) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        '計算
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer

        Dim sikA1 As String = "" 'α
        Dim sikB1 As String = "" 'β
        Dim sikC1 As String = "" 'a
        Dim keisuB As String '数
        Dim keisuC As String '数
        keisuB = ""
        keisuC = ""
        Dim moji1 As String = "x" 'x
        Dim moji2 As String = "y" 'y

        Dim x1 As Integer

        ' Next(0, 12) yields 0 to 11, split into three equal ranges, so each letter pair is
        ' equally likely.
        x1 = rnd.Next(0, 12)
        Select Case x1
            Case 0 To 3
                moji1 = "x"
                moji2 = "y"
            Case 4 To 7
                moji1 = "m"
                moji2 = "n"
            Case 8 To 11
                moji1 = "a"
                moji2 = "b"
        End Select

        '-------------------------------------------
        a = rnd.Next(1, 10)
        x1 = rnd.Next(0, 2)
        If x1 < 1 Then
            a = -1 * a
        End If
        ' i keeps the original α for the unreduced answer in stkota1, because a is overwritten
        ' later by the reduced denominator.
        i = a

        'αx
        Select Case a
            Case Is < -1
                sikA1 = a.ToString & moji1
            Case -1
                sikA1 = "-" & moji1
            Case 1
                sikA1 = moji1
            Case Is > 1
                sikA1 = a.ToString & moji1
        End Select
        'βy
        b = rnd.Next(1, 10)
        x1 = rnd.Next(0, 2)
        If x1 < 1 Then
            b = -1 * b
        End If

        c = rnd.Next(1, 10)
        x1 = rnd.Next(0, 2)
        If x1 < 1 Then
            c = -1 * c
        End If


        'βy
        Select Case b
            Case Is < -1
                sikB1 = b.ToString & moji2
                keisuB = (-1 * b).ToString & moji2
            Case -1
                sikB1 = "-" & moji2
                keisuB = moji2
            Case 1
                sikB1 = "+" & moji2
                keisuB = "-" & moji2
            Case Is > 1
                sikB1 = "+" & b.ToString & moji2
                keisuB = "-" & b.ToString & moji2
        End Select
        'a
        sikC1 = c.ToString
        '式を作る
        keisuC = sikC1
        If c > 0 Then
            keisuC = "+" & c.ToString
        End If
        monst0 = sikA1 & sikB1 & "=" & sikC1 & "   [" & moji1 & "]"
        stkota0 = sikA1 & "=" & keisuB & keisuC
        '--------------------------------------------------------------
        'αx=-βy+a → x=-βy/α+a/α

        'b
        d = b * (-1)
        e = c
        '右辺
        f = a
        If f < 0 Then
            d = d * (-1)
            e = e * (-1)
            f = f * (-1)
        End If
        h = 1
        ' The divisor must divide all three numbers. Example: α = -4, β = 6, c = 2 gives d = 6, e
        ' = -2, f = 4 after flipping, and h = 2. So b = 3, c = -1 and a = 2, and mkota0 becomes
        ' "x=#3y-1/2#".
        For j As Integer = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If d Mod j = 0 And e Mod j = 0 And f Mod j = 0 Then
                h = j
            End If
        Next j
        b = CInt(d / h)
        c = CInt(e / h)
        a = CInt(f / h)

        'x=-b/ay+a/aを求める
        If c < 0 Then
            sikC1 = c.ToString
        Else
            sikC1 = "+" & c.ToString
        End If

        Select Case b
            Case Is < -1
                sikB1 = b.ToString & moji2
            Case -1
                sikB1 = "-" & moji2
            Case 1
                sikB1 = moji2
            Case Is > 1
                sikB1 = b.ToString & moji2
        End Select
        ' A denominator of 1 writes the answer without a fraction.
        If a = 1 Then
            mkota0 = moji1 & "=" & sikB1 & sikC1

        Else

            mkota0 = moji1 & "=#" & sikB1 & sikC1 & "/" & a.ToString & "#"
        End If


        ' stkota1 is the answer before reduction, over the original α; the example gives
        ' "x=#-6y+2/-4#". stkota2 is left empty only when that text equals mkota0; otherwise it
        ' carries the reduced answer.
        If i = 1 Then
            stkota1 = moji1 & "=" & keisuB & keisuC
        Else
            stkota1 = moji1 & "=#" & keisuB & keisuC & "/" & i.ToString & "#"
        End If
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub

    ''' <summary>
    ''' Builds "y=αx+β [x]" and solves it for x as (1/α)y - β/α. The y coefficient and the constant
    ''' are written as separate reduced fractions with positive denominators.
    ''' </summary>
    Sub MoSiki2()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(1 - 1) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim sikA1 As String = "" 'α
        Dim sikB1 As String = "" 'β
        Dim sikD1 As String = ""
        Dim keisuB As String

        Dim kigou_aX As String = ""

        Dim Moji1 As String = "x" 'x
        Dim Moji2 As String = "y" 'y

        Dim x1 As Integer

        x1 = rnd.Next(0, 12)
        Select Case x1
            Case 0 To 3
                Moji1 = "x"
                Moji2 = "y"
            Case 4 To 7
                Moji1 = "m"
                Moji2 = "n"
            Case 8 To 11
                Moji1 = "a"
                Moji2 = "b"
        End Select

        '-------------------------------------------
        a = rnd.Next(1, 10)
        x1 = rnd.Next(0, 2)
        If x1 < 1 Then
            a = -1 * a
        End If
        'βy
        b = rnd.Next(1, 10)
        x1 = rnd.Next(0, 2)
        If x1 < 1 Then
            b = -1 * b
        End If
        'αx
        Select Case a
            Case Is < -1
                sikA1 = a.ToString & Moji1
                kigou_aX = (-1 * a).ToString & Moji1
            Case -1
                sikA1 = "-" & Moji1
                kigou_aX = Moji1
            Case 1
                sikA1 = Moji1
                kigou_aX = "-" & Moji1
            Case Is > 1
                sikA1 = a.ToString & Moji1
                kigou_aX = "-" & a.ToString & Moji1
        End Select
        'aを0にする数を作る-a
        h = -1 * a

        'βy
        If b < 0 Then
            sikB1 = b.ToString
        Else
            sikB1 = "+" & b.ToString
        End If
        keisuB = sikB1
        monst0 = Moji2 & "=" & sikA1 & sikB1 & "    [" & Moji1 & "]"
        stkota0 = kigou_aX & "=-" & Moji2 & sikB1

        ' sikD1 is the y coefficient 1/α: the sign of α goes in front and |α| below the bar. For
        ' |α| = 1 it is the bare letter or a minus and the letter.
        e = 1
        d = a
        If d < 0 Then '符号を正にする
            e = e * (-1)
            d = d * (-1)
        End If
        If d = 1 Then
            Select Case e
                Case -1
                    sikD1 = "-" & Moji2
                Case 1
                    sikD1 = Moji2
            End Select
        Else
            If e < 0 Then
                sikD1 = "-#1/" & d.ToString & "#" & Moji2
            Else
                sikD1 = "#1/" & d.ToString & "#" & Moji2
            End If
        End If
        '式を作る
        '分子
        e = b * (-1)
        '分母
        d = a
        ' The constant is -β/α. Both numbers flip when α is negative, then they are reduced by a
        ' common divisor up to 10. Example: α = 3, β = -6 gives e = 6, d = 3, f = 3, then "+2", so
        ' mkota0 is "x=#1/3#y+2".
        If d < 0 Then '符号を正にする
            e = e * (-1)
            d = d * (-1)
        End If
        '分子と分母の最大公約数を求める
        f = 1
        For i = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If e Mod i = 0 And d Mod i = 0 Then
                f = i
            End If
        Next i
        e = CInt(e / f)
        d = CInt(d / f)
        ' The constant always carries a sign because it follows the y term.
        If d = 1 Then
            If e < 0 Then
                sikB1 = e.ToString
            Else
                sikB1 = "+" & e.ToString
            End If
        Else
            If e < 0 Then
                sikB1 = "-#" & (-1 * e).ToString & "/" & d.ToString & "#"
            Else
                sikB1 = "+#" & e.ToString & "/" & d.ToString & "#"
            End If
        End If
        mkota0 = Moji1 & "=" & sikD1 & sikB1

        '-------------------------------------------------
        If h = 1 Then  'hの係数
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        Else
            ' Otherwise stkota1 divides the working line's right side by h, for example
            ' "x=#-y-6/-3#" when α = 3 and β = -6.
            stkota1 = Moji1 & "=#-" & Moji2 & keisuB & "/" & h.ToString & "#"

        End If

        ' This keeps the stkota2 cleared in the h = 1 branch, where the answer is already shown.
        If stkota1 = mkota0 Or h = 1 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub

    Sub MoSiki3()
        syoki()
        miti(1) = 3
        miti(2) = 3

        monst(1 - 1) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim h As Integer
        Dim i As Integer

        Dim sikA1 As String = "" 'α
        Dim sikB1 As String = "" 'β
        Dim sikC1 As String = "" 'a

        Dim keisuA As String = ""
        Dim keisuB As String = ""
        Dim keisuC As String = ""

        Dim moji1 As String = "x" 'x
        Dim moji2 As String = "y" 'y
        ' The initial "y" of moji3 is always replaced, since the Select below covers every value 0
        ' to 11.
        Dim moji3 As String = "y" 'z

        Dim x1 As Integer

        x1 = rnd.Next(0, 12)
        Select Case x1
            Case 0 To 3
                moji1 = "x"
                moji2 = "y"
                moji3 = "a"
            Case 4 To 7
                moji1 = "a"
                moji2 = "b"
                moji3 = "x"
            Case 8 To 11
                moji1 = "b"
                moji2 = "c"
                moji3 = "a"
        End Select

        ' Redraws until c is not 1 after α, β and c are divided by their largest common divisor up
        ' to 10, so the problem always shows a real fraction. Example: α = 2, β = 4, c = 2 reduces
        ' c to 1 and retries, while α = 2, β = -3, c = 4 is kept. c is drawn positive, so it stays
        ' positive.
        Do
            a = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            x1 = rnd.Next(0, 2)
            If x1 < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            d = a
            e = b
            f = c
            h = 1
            For j As Integer = 1 To 10
                If d Mod j = 0 And e Mod j = 0 And f Mod j = 0 Then
                    h = j
                End If
            Next j
            d = CInt(d / h)
            e = CInt(e / h)
            f = CInt(f / h)
        Loop While f = 1
        a = d
        b = e
        c = f

        'αx
        Select Case a
            Case Is < -1
                sikA1 = a.ToString & moji1
                keisuA = (-1 * a).ToString & moji1
            Case -1
                sikA1 = "-" & moji1
                keisuA = moji1
            Case 1
                sikA1 = moji1
                keisuA = "-" & moji1
            Case Is > 1
                sikA1 = a.ToString & moji1
                keisuA = "-" & a.ToString & moji1
        End Select
        ' i is the x coefficient on the left of the working line and becomes the denominator in
        ' stkota1.
        i = -1 * a

        'βy
        Select Case b
            Case Is < -1
                sikB1 = b.ToString & moji2
            Case -1
                sikB1 = "-" & moji2
            Case 1
                sikB1 = "+" & moji2
            Case Is > 1
                sikB1 = "+" & b.ToString & moji2
        End Select
        sikC1 = c.ToString
        monst0 = moji3 & "=#" & sikA1 & sikB1 & "/" & sikC1 & "#   [" & moji1 & "]"
        ' keisuC is -c·moji3, the term moved to the right side. With c = 1 the digit is omitted.
        If c = 1 Then
            keisuC = "-" & moji3
        Else
            keisuC = "-" & c.ToString & moji3
        End If
        ' The working line reads "-αx=-c·z+βy"; with α = 2, β = -3, c = 4 and moji3 "a" it is
        ' "-2x=-4a-3y".
        stkota0 = keisuA & "=" & keisuC & sikB1
        keisuB = sikB1

        ' The coefficient of moji3 in the answer is c/α. Signs flip so the denominator is
        ' positive, then it is reduced. Example: c = 4, α = 2 gives 2/1, written "2a".
        d = c
        f = a
        If f < 0 Then '符号を正にする
            d = d * (-1)
            f = f * (-1)
        End If
        h = 1
        For j As Integer = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If d Mod j = 0 And f Mod j = 0 Then
                h = j
            End If
        Next j
        d = CInt(d / h)
        f = CInt(f / h)

        If f = 1 Then
            Select Case d
                Case Is < -1
                    sikC1 = d.ToString & moji3
                Case -1
                    sikC1 = "-" & moji3
                Case 1
                    sikC1 = moji3
                Case Is > 1
                    sikC1 = d.ToString & moji3
            End Select
        Else
            If d < 0 Then
                sikC1 = "-#" & (-1 * d).ToString & "/" & f.ToString & "#" & moji3
            Else
                sikC1 = "#" & d.ToString & "/" & f.ToString & "#" & moji3
            End If
        End If

        ' The coefficient of moji2 is -β/α with the same normalization. Example: β = -3, α = 2
        ' gives 3/2, so sikB1 is "+#3/2#b" style and mkota0 = "x=2a+#3/2#y" for the traced case.
        e = -1 * b
        f = a
        If f < 0 Then '符号を正にする
            e = e * (-1)
            f = f * (-1)
        End If
        h = 1
        For j As Integer = 1 To 10 Step 1
            '同じ数で割る。ただし最大10までの数とする。
            If e Mod j = 0 And f Mod j = 0 Then
                h = j
            End If
        Next j
        e = CInt(e / h)
        f = CInt(f / h)

        If f = 1 Then
            Select Case e
                Case Is < -1
                    sikB1 = e.ToString & moji2
                Case -1
                    sikB1 = "-" & moji2
                Case 1
                    sikB1 = "+" & moji2
                Case Is > 1
                    sikB1 = "+" & e.ToString & moji2
            End Select
        Else
            If e < 0 Then
                sikB1 = "-#" & (-1 * e).ToString & "/" & f.ToString & "#" & moji2
            Else
                sikB1 = "+#" & e.ToString & "/" & f.ToString & "#" & moji2
            End If
        End If
        mkota0 = moji1 & "=" & sikC1 & sikB1

        ' stkota1 is the unreduced form over i, for example "x=#-4a-3y/-2#". stkota2 receives the
        ' reduced answer only when the two texts differ.
        If i = 1 Then
            stkota1 = mkota0
        Else
            stkota1 = moji1 & "=#" & keisuC & keisuB & "/" & i.ToString & "#"
        End If
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If

    End Sub

End Class
