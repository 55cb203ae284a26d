' Builds randomly generated "expand and simplify" algebra exercises using the distributive law,
' one kind per method. Each method starts with syoki(), sets miti(1) and the prompt in monst(0),
' then draws coefficients from rnd. It writes the problem text to monst0, the final answer to
' mkota0, and the worked steps to stkota0 through stkota2. Variable letters come from a weighted
' draw: x/y eight times in ten, a/b once, and the pair x^ and x once. Fractions are written as
' "#numerator/denominator#", and some negative factors are wrapped in the Í and Ì characters, as
' each method builds them.
Partial Public Class Form104
    Inherits Form

    '式計算  235*(9-4)
    Public Sub Siki15()
        ' Produces k times the sum of two fractional terms, with k written before the Í…Ì group. k
        ' is chosen as a multiple of both denominators so that every answer coefficient comes out
        ' as a whole number.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, i, j, k, asu, asu2 As Integer
        Dim sn1, sn2, sn3, sn4, sn5, sn6, hennsu1, hennsu2, hennsu, henn, iti, iti2 As String
        sn1 = ""
        henn = ""
        sn2 = ""
        hennsu = ""
        iti = ""
        iti2 = ""
        hennsu1 = ""
        hennsu2 = ""
        sn6 = ""

        ' rnd.Next(0, 10) returns 0 to 9, so values 0–7 give x and y, 8 gives a and b, and 9 gives
        ' x^ and x.
        asu = rnd.Next(0, 10)
        If asu >= 0 And asu <= 7 Then
            sn2 = "x"
            sn3 = "y"
        ElseIf asu = 8 Then
            sn2 = "a"
            sn3 = "b"
        ElseIf asu = 9 Then
            sn2 = "x^"
            sn3 = "x"
        End If

        ' The outer loop repeats until the two fractions have different denominators. The inner
        ' loops each repeat until their own reduced denominator is above 1, so neither term is a
        ' plain integer multiple.
        Do
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)

                i = a
                j = b
                k = 1
                ' Finds the largest number from 1 to 10 that divides both i and j. Since |a| and b
                ' are at most 9, this is their greatest common divisor, and the zero test works
                ' for a negative i as well. For example, a = -6 and b = 4 give k = 2, which
                ' reduces the fraction to -3/2.
                For asu = 1 To 10
                    If i Mod asu = 0 And j Mod asu = 0 Then
                        k = asu
                    End If
                Next
                i = i / k
                j = j / k
            Loop While j = 1
            a = i
            b = j
            Do
                c = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)

                i = c
                j = d
                k = 1
                For asu2 = 1 To 10
                    If i Mod asu2 = 0 And j Mod asu2 = 0 Then
                        k = asu2
                    End If
                Next
                i = i / k
                j = j / k
            Loop While j = 1
            c = i
            d = j
        Loop While b = d

        ' Computes the least common multiple of the two denominators as (b/g)·(d/g)·g, where g is
        ' their common divisor. For example, b = 4 and d = 6 give g = 2, i = 2 and j = 3, so k =
        ' 2·3·2 = 12.
        i = b
        j = d
        k = 1
        For asu = 1 To 10
            If i Mod asu = 0 And j Mod asu = 0 Then
                k = asu
            End If
        Next
        i = i / k
        j = j / k

        k = i * j * k

        If rnd.Next(0, 2) < 1 Then
            k = -1 * k
        End If
        asu = k
        ' Scales k by a random factor whose range shrinks as |k| grows; the upper bound of Next is
        ' exclusive, so Case Is < 4 allows factors 1 to 19. A |k| that matches no case, such as 4
        ' or one above 30, keeps its value. Either way k stays a multiple of both denominators.
        Select Case Math.Abs(asu)
            Case Is < 4 : k = k * rnd.Next(1, 20)
            Case 5 To 9 : k = k * rnd.Next(1, 9)
            Case 10 To 20 : k = k * rnd.Next(1, 5)
            Case 21 To 30 : k = k * rnd.Next(1, 4)
        End Select

        hennsu = k.ToString

        If k < 0 Then
            hennsu1 = "(" & k.ToString & ")"
        Else
            hennsu1 = hennsu
        End If

        ' When the numerator's absolute value is 1, the letter goes inside the fraction instead of
        ' after it. So a = -1, b = 3 with x gives "-#x/3#", while a = 2 gives "#2/3#x". The second
        ' term always carries an explicit sign so that it can be appended directly.
        If a < 0 Then
            hennsu2 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = -1 Then
                hennsu2 = "-#" & sn2 & "/" & b.ToString & "#"
            End If
        Else
            hennsu2 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = 1 Then
                hennsu2 = "#" & sn2 & "/" & b.ToString & "#"
            End If
        End If
        If c < 0 Then
            sn6 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = -1 Then
                sn6 = "-#" & sn3 & "/" & d.ToString & "#"
            End If
        Else
            sn6 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = 1 Then
                sn6 = "+#" & sn3 & "/" & d.ToString & "#"
            End If
        End If

        ' These versions are used in the multiplication step: a negative term is wrapped in Í and
        ' Ì, and a positive one loses its leading "+".
        If a < 0 Then
            iti2 = "Í" & hennsu2 & "Ì"
        Else
            iti2 = hennsu2
        End If
        If c < 0 Then
            iti = "Í" & sn6 & "Ì"
        Else
            iti = sn6.Replace("+", "")
        End If
        ' The problem string is k followed by the Í…Ì group. stkota0 below puts hennsu before the
        ' first × but the parenthesised hennsu1 before the second.
        monst0 = hennsu & "Í" & hennsu2 & sn6 & "Ì"

        ' Each answer coefficient is numerator·k/denominator, which is exact because k is a common
        ' multiple. For example, 1/2·x − 1/3·y with k = 12 gives 6 and −4, so mkota0 becomes
        ' "6x-4y". A coefficient of ±1 drops the digit, and the second term gets a "+" only when
        ' it is positive.
        i = a * k / b

        Select Case i
            Case Is < -1 : mkota0 = i.ToString & sn2
            Case -1 : mkota0 = "-" & sn2
            Case 1 : mkota0 = sn2
            Case Is > 1 : mkota0 = i.ToString & sn2
        End Select

        i = c * k / d
        Select Case i
            Case Is < -1 : mkota0 = mkota0 & i.ToString & sn3
            Case -1 : mkota0 = mkota0 & "-" & sn3
            Case 1 : mkota0 = mkota0 & "+" & sn3
            Case Is > 1 : mkota0 = mkota0 & "+" & i.ToString & sn3
        End Select

        stkota0 = hennsu & "×" & iti2 & "+" & hennsu1 & "×" & iti
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    '式計算  235(9-4)
    Public Sub Siki16()
        ' Builds the same kind of fractions and multiplier as Siki15, but the problem puts the sum
        ' first and k after it. There is no Í…Ì wrapping on the individual terms in the step.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, i, j, k, asu, asu2 As Integer
        Dim sn1, sn2, sn3, sn4, sn5, sn6, hennsu1, hennsu2, hennsu, henn, iti, iti2 As String
        sn1 = ""
        henn = ""
        sn2 = ""
        hennsu = ""
        iti = ""
        iti2 = ""
        hennsu1 = ""
        hennsu2 = ""
        sn6 = ""

        asu = rnd.Next(0, 10)
        If asu >= 0 And asu <= 7 Then
            sn2 = "x"
            sn3 = "y"
        ElseIf asu = 8 Then
            sn2 = "a"
            sn3 = "b"
        ElseIf asu = 9 Then
            sn2 = "x^"
            sn3 = "x"
        End If

        Do
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)

                i = a
                j = b
                k = 1
                For asu = 1 To 10
                    If i Mod asu = 0 And j Mod asu = 0 Then
                        k = asu
                    End If
                Next
                i = i / k
                j = j / k
            Loop While j = 1
            a = i
            b = j
            Do
                c = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                d = rnd.Next(1, 10)

                i = c
                j = d
                k = 1
                For asu2 = 1 To 10
                    If i Mod asu2 = 0 And j Mod asu2 = 0 Then
                        k = asu2
                    End If
                Next
                i = i / k
                j = j / k
            Loop While j = 1
            c = i
            d = j
        Loop While b = d

        i = b
        j = d
        k = 1
        For asu = 1 To 10
            If i Mod asu = 0 And j Mod asu = 0 Then
                k = asu
            End If
        Next
        i = i / k
        j = j / k

        k = i * j * k

        If rnd.Next(0, 2) < 1 Then
            k = -1 * k
        End If
        asu = k
        Select Case Math.Abs(asu)
            Case Is < 4 : k = k * rnd.Next(1, 20)
            Case 5 To 9 : k = k * rnd.Next(1, 9)
            Case 10 To 20 : k = k * rnd.Next(1, 5)
            Case 21 To 30 : k = k * rnd.Next(1, 4)
        End Select

        If k < 0 Then
            hennsu1 = "(" & k.ToString & ")"
        Else
            hennsu1 = k.ToString
        End If

        If a < 0 Then
            hennsu2 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = -1 Then
                hennsu2 = "-#" & sn2 & "/" & b.ToString & "#"
            End If
        Else
            hennsu2 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = 1 Then
                hennsu2 = "#" & sn2 & "/" & b.ToString & "#"
            End If
        End If
        If c < 0 Then
            sn6 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = -1 Then
                sn6 = "-#" & sn3 & "/" & d.ToString & "#"
            End If
        Else
            sn6 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = 1 Then
                sn6 = "+#" & sn3 & "/" & d.ToString & "#"
            End If
        End If

        ' Here k appears after the group, and hennsu1 is parenthesised when k is negative, for
        ' example "(-12)", so the × never directly precedes a minus sign.
        monst0 = "Í" & hennsu2 & sn6 & "Ì" & "×" & hennsu1
        ' The second term keeps its own sign from sn6, so the step reads like "#x/2#×12-#y/3#×12".
        stkota0 = hennsu2 & "×" & hennsu1 & sn6 & "×" & hennsu1

        i = a * k / b
        Select Case i
            Case Is < -1 : mkota0 = i.ToString & sn2
            Case -1 : mkota0 = "-" & sn2
            Case 1 : mkota0 = sn2
            Case Is > 1 : mkota0 = i.ToString & sn2
        End Select
        i = c * k / d
        Select Case i
            Case Is < -1 : mkota0 = mkota0 & i.ToString & sn3
            Case -1 : mkota0 = mkota0 & "-" & sn3
            Case 1 : mkota0 = mkota0 & "+" & sn3
            Case Is > 1 : mkota0 = mkota0 & "+" & i.ToString & sn3
        End Select
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    Public Sub Siki17()
        ' Builds c(ax + by + d) with whole-number coefficients from −9 to 9, excluding 0. Its
        ' answer is acx + bcy + cd.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, i, j, k As Integer
        Dim sn1, sn2, sn3, sn4, sn5, sn6, hennsu1, hennsu2, hennsu, henn, iti, iti2, iti3 As String
        sn1 = ""
        sn4 = ""
        hennsu = ""
        iti = ""
        iti2 = ""
        iti3 = ""
        hennsu1 = ""
        hennsu2 = ""
        sn6 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                sn1 = "x"
                sn3 = "y"
            Case 8
                sn1 = "a"
                sn3 = "b"
            Case 9
                sn1 = "x^"
                sn3 = "x"
        End Select


        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        ' A value of c = 1 is turned into −1, so the multiplier in front of the parentheses is
        ' never a bare 1.
        If c = 1 Then
            c = -1
        End If


        Select Case a
            Case Is < -1 : hennsu = a.ToString & sn1
            Case -1 : hennsu = "-" & sn1
            Case 1 : hennsu = sn1
            Case Is > 1 : hennsu = a.ToString & sn1
        End Select

        Select Case b
            Case Is < -1 : hennsu1 = b.ToString & sn3
            Case -1 : hennsu1 = "-" & sn3
            Case 1 : hennsu1 = "+" & sn3
            Case Is > 1 : hennsu1 = "+" & b.ToString & sn3
        End Select

        ' For c = −1 the prefix is just "-", giving problems like "-(2x+y-3)". A value of c = 1
        ' cannot reach this point.
        Select Case c
            Case Is < -1 : hennsu2 = c.ToString
            Case -1 : hennsu2 = "-"
            Case 1 : hennsu2 = ""
            Case Is > 1 : hennsu2 = c.ToString
        End Select

        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If


        If d < 0 Then
            sn6 = d.ToString
        Else
            sn6 = "+" & d.ToString
        End If
        ' Worked example: a = 2, b = −3, c = −2, d = 5 with x and y gives "-2(2x-3y+5)".
        monst0 = hennsu2 & "(" & hennsu & hennsu1 & sn6 & ")"

        ' For the example, i = −4 and j = 6, then k = −10, so mkota0 becomes "-4x+6y-10". Case Is
        ' > 0 in the next Select catches values above 1, because 1 is matched first.
        i = a * c
        Select Case i
            Case Is < -1 : iti = i.ToString & sn1
            Case -1 : iti = "-" & sn1
            Case 0 : iti = ""
            Case 1 : iti = sn1
            Case Is > 1 : iti = i.ToString & sn1
        End Select

        j = c * b
        Select Case j
            Case Is < -1 : mkota0 = iti & j.ToString & sn3
            Case -1 : mkota0 = iti & "-" & sn3
            Case 0 : mkota0 = iti
            Case 1 : mkota0 = iti & "+" & sn3
            Case Is > 0 : mkota0 = iti & "+" & j.ToString & sn3
        End Select

        k = c * d
        If k < 0 Then
            mkota0 = mkota0 & k.ToString
        Else
            mkota0 = mkota0 & "+" & k.ToString
        End If

        If a < 0 Then
            hennsu = "(" & hennsu & ")"
        Else
            hennsu = hennsu.Replace("+", "")
        End If
        If b < 0 Then
            hennsu1 = "(" & hennsu1 & ")"
        Else
            hennsu1 = hennsu1.Replace("+", "")
        End If

        If c < 0 Then
            iti3 = "(" & hennsu2 & ")"
        Else
            iti3 = hennsu2
        End If
        ' With c = −1 the prefix "-" would be unclear in a product, so the step shows "-1" first
        ' and "(-1)" in the later products.
        If c = -1 Then
            hennsu2 = "-1"
            iti3 = "(" & "-1" & ")"
        End If

        If d < 0 Then
            sn6 = "(" & sn6 & ")"
        Else
            sn6 = sn6.Replace("+", "")
        End If

        ' For the example this reads "-2×2x+(-2)×(-3y)+(-2)×5". Only the first factor of c is left
        ' unparenthesised.
        stkota0 = hennsu2 & "×" & hennsu & "+" & iti3 & "×" & hennsu1 & "+" & iti3 & "×" & sn6
        stkota1 = mkota0
        stkota2 = ""


    End Sub


    Public Sub Siki18()
        ' Extends Siki15 with a third, constant fraction e/f inside the group. The multiplier k2
        ' must be a common multiple of all three denominators.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, i, j, k, l, m, n, o, p, k2, j2, i2, asu As Integer
        Dim sn1, sn2, sn3, sn4, sn5, sn6, sn7, hennsu1, hennsu2, hennsu, henn, iti, iti2, iti3, iti4, iti5 As String
        sn1 = ""
        sn4 = ""
        hennsu = ""
        iti = ""
        iti2 = ""
        iti3 = ""
        iti4 = ""
        iti5 = ""
        hennsu1 = ""
        hennsu2 = ""
        sn6 = ""

        asu = rnd.Next(0, 10)
        If asu >= 0 And asu <= 7 Then
            sn2 = "x"
            sn3 = "y"
        ElseIf asu = 8 Then
            sn2 = "a"
            sn3 = "b"
        ElseIf asu = 9 Then
            sn2 = "x^"
            sn3 = "x"
        End If

        ' The two inner loops rebuild a/b and c/d exactly as in Siki15, with reduced denominators
        ' above 1 that differ from each other. The outer loop redraws everything, including e/f,
        ' while k2 is 100 or more.
        Do
            Do
                Do
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        a = -1 * a
                    End If
                    b = rnd.Next(1, 10)

                    j = a
                    k = b
                    m = 1
                    For asu = 1 To 10
                        If j Mod asu = 0 And k Mod asu = 0 Then
                            m = asu
                        End If
                    Next
                    j = j / m
                    k = k / m
                Loop While k = 1
                a = j
                b = k
                Do
                    c = rnd.Next(1, 10)

                    If rnd.Next(0, 2) < 1 Then
                        c = -1 * c
                    End If
                    d = rnd.Next(1, 10)

                    j = c
                    k = d
                    m = 1
                    For asu = 1 To 10
                        If j Mod asu = 0 And k Mod asu = 0 Then
                            m = asu
                        End If
                    Next
                    j = j / m
                    k = k / m
                Loop While k = 1
                c = j
                d = k
            Loop While b = d

            ' e/f is reduced the same way but may end with f = 1. In that case it is written as a
            ' plain signed integer, and iti5 parenthesises it when it is negative.
            e = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 10)

            j = e
            k = f
            m = 1
            For asu = 1 To 10
                If j Mod asu = 0 And k Mod asu = 0 Then
                    m = asu
                End If
            Next
            e = j / m
            f = k / m
            If f = 1 Then
                If e < 0 Then
                    iti2 = e.ToString
                    iti5 = "(" & e.ToString & ")"
                Else
                    iti2 = "+" & e.ToString
                    iti5 = e.ToString
                End If
            Else
                If e < 0 Then
                    iti2 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                    iti5 = "Í" & iti2 & "Ì"
                Else
                    iti2 = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                    iti5 = "#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
                End If
            End If

            ' Works out a common multiple of b, d and f in several steps. First it removes the
            ' divisor shared by all three (n), then the divisors shared by each pair (o, i2, p),
            ' and multiplies the leftovers by every divisor removed. For example, 4, 6 and 8 give
            ' n = 2, then i2 = 2, and k2 = 1·3·2·2·1·2·1 = 24.
            j = b
            k = d
            l = f
            n = 1
            For asu = 1 To 10
                If j Mod asu = 0 And k Mod asu = 0 And l Mod asu = 0 Then
                    n = asu
                End If
            Next
            j = j / n
            k = k / n
            l = l / n

            o = 1
            For asu = 1 To 10
                If j Mod asu = 0 And k Mod asu = 0 Then
                    o = asu
                End If
            Next
            j = j / o
            k = k / o

            i2 = 1
            For asu = 1 To 10
                If j Mod asu = 0 And l Mod asu = 0 Then
                    i2 = asu
                End If
            Next
            j = j / i2
            l = l / i2

            p = 1
            For asu = 1 To 10
                If l Mod asu = 0 And k Mod asu = 0 Then
                    p = asu
                End If
            Next
            l = l / p
            k = k / p

            ' k2 has no sign at this point, since the denominators are positive; the sign is
            ' chosen at random only after the loop ends.
            k2 = j * k * l * n * o * i2 * p
        Loop While k2 >= 100


        If rnd.Next(0, 2) < 1 Then
            k2 = -1 * k2
        End If

        hennsu = k2.ToString

        If a < 0 Then
            hennsu1 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = -1 Then
                hennsu1 = "-#" & sn2 & "/" & b.ToString & "#"
            End If
        Else
            hennsu1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & sn2
            If a = 1 Then
                hennsu1 = "#" & sn2 & "/" & b.ToString & "#"
            End If
        End If
        If c < 0 Then
            hennsu2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = -1 Then
                hennsu2 = "-#" & sn3 & "/" & d.ToString & "#"
            End If
        Else
            hennsu2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & sn3
            If c = 1 Then
                hennsu2 = "+#" & sn3 & "/" & d.ToString & "#"
            End If
        End If

        ' Worked example: 1/2·x + 1/3·y + 1 with k2 = 6 gives "6Í#x/2#+#y/3#+1Ì".
        monst0 = hennsu & "Í" & hennsu1 & hennsu2 & iti2 & "Ì"

        j = a * k2 / b
        Select Case j
            Case Is < -1 : mkota0 = j.ToString & sn2
            Case -1 : mkota0 = "-" & sn2
            Case 1 : mkota0 = sn2
            Case Is > 1 : mkota0 = j.ToString & sn2
        End Select

        j = c * k2 / d
        Select Case j
            Case Is < -1 : mkota0 = mkota0 & j.ToString & sn3
            Case -1 : mkota0 = mkota0 & "-" & sn3
            Case 1 : mkota0 = mkota0 & "+" & sn3
            Case Is > 1 : mkota0 = mkota0 & "+" & j.ToString & sn3
        End Select

        ' The constant term e·k2/f is appended with an explicit sign. For the example this gives
        ' 6, so mkota0 becomes "3x+2y+6".
        j = e * k2 / f
        If j < 0 Then
            mkota0 = mkota0 & j.ToString
        Else
            mkota0 = mkota0 & "+" & j.ToString
        End If

        If k2 < 0 Then
            iti4 = "(" & hennsu & ")"
        Else
            iti4 = hennsu
        End If
        If k2 = -1 Then
            hennsu = "-1"
            iti4 = "(-1)"
        End If
        If a < 0 Then
            hennsu1 = "Í" & hennsu1 & "Ì"
        Else
            hennsu1 = hennsu1.Replace("+", "")
        End If
        If c < 0 Then
            hennsu2 = "Í" & hennsu2 & "Ì"
        Else
            hennsu2 = hennsu2.Replace("+", "")
        End If

        ' The step multiplies each of the three terms by k2. The second and third products use
        ' iti4, which is parenthesised when k2 is negative.
        stkota0 = hennsu & "×" & hennsu1 & "+" & iti4 & "×" & hennsu2 & "+" & iti4 & "×" & iti5
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    '式計算　３５３×（ｘ＋５）
    Public Sub Siki19()
        ' Builds c(ax + by) + f(dx + ey) with whole-number coefficients from −9 to 9, excluding 0,
        ' and collects like terms. The answer is (ac + df)x + (bc + ef)y.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, i, j As Integer
        Dim sn1, sn2, sn3, sn4, sn5, sn6, sn7, sn8, sn9, hennsu1, hennsu2, hennsu, henn, iti, iti2, iti3, iti4, iti5, iti6 As String
        sn1 = ""
        sn4 = ""
        hennsu = ""
        iti = ""
        iti2 = ""
        iti3 = ""
        iti4 = ""
        iti5 = ""
        iti6 = ""
        hennsu1 = ""
        hennsu2 = ""
        sn6 = ""

        sn5 = ""
        sn7 = ""
        sn8 = ""
        sn9 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                sn1 = "x"
                sn4 = "y"
            Case 8
                sn1 = "a"
                sn4 = "b"
            Case 9
                sn1 = "x^"
                sn4 = "x"
        End Select


        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If

        ' c, and f below, are never left at 1, so both brackets always show a visible multiplier
        ' or a minus sign.
        If c = 1 Then
            c = -1
        End If


        Select Case a
            Case Is < -1 : hennsu = a.ToString & sn1
            Case -1 : hennsu = "-" & sn1
            Case 1 : hennsu = sn1
            Case Is > 1 : hennsu = a.ToString & sn1
        End Select

        Select Case b
            Case Is < -1 : hennsu1 = b.ToString & sn4
            Case -1 : hennsu1 = "-" & sn4
            Case 1 : hennsu1 = "+" & sn4
            Case Is > 1 : hennsu1 = "+" & b.ToString & sn4
        End Select

        Select Case c
            Case Is < -1 : hennsu2 = c.ToString
            Case -1 : hennsu2 = "-"
            Case 1 : hennsu2 = ""
            Case Is > 1 : hennsu2 = c.ToString
        End Select

        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If
        If f = 1 Then
            f = -1
        End If


        Select Case d
            Case Is < -1 : sn5 = d.ToString & sn1
            Case -1 : sn5 = "-" & sn1
            Case 1 : sn5 = sn1
            Case Is > 1 : sn5 = d.ToString & sn1
        End Select

        Select Case e
            Case Is < -1 : sn7 = e.ToString & sn4
            Case -1 : sn7 = "-" & sn4
            Case 1 : sn7 = "+" & sn4
            Case Is > 1 : sn7 = "+" & e.ToString & sn4
        End Select

        Select Case f
            Case Is < -1 : sn9 = f.ToString
            Case -1 : sn9 = "-"
            Case 1 : sn9 = "+"
            Case Is > 1 : sn9 = "+" & f.ToString
        End Select

        ' sn9 joins the two groups with a sign. For f = −1 it is just "-", giving for example
        ' "2(2x+3y)-3(x-y)" when f = −3.
        monst0 = hennsu2 & "(" & hennsu & hennsu1 & ")" & sn9 & "(" & sn5 & sn7 & ")"

        ' j and i are the collected x and y coefficients. For a = 2, b = 3, c = 2, d = 1, e = −1,
        ' f = −3 they are 4 − 3 = 1 and 6 + 3 = 9, so mkota0 becomes "x+9y".
        j = a * c + d * f
        Select Case j
            Case Is < -1 : iti = j.ToString & sn1
            Case -1 : iti = "-" & sn1
            Case 0 : iti = ""
            Case 1 : iti = sn1
            Case Is > 1 : iti = j.ToString & sn1
        End Select

        i = c * b + f * e
        ' When the x coefficient cancels to 0, the y term is written without a leading "+". When
        ' both cancel, the check below sets the answer to "0".
        If j = 0 Then
            Select Case i
                Case Is < -1 : mkota0 = i.ToString & sn4
                Case -1 : mkota0 = "-" & sn4
                Case 0 : mkota0 = "0"
                Case 1 : mkota0 = sn4
                Case Is > 0 : mkota0 = i.ToString & sn4
            End Select
        Else
            Select Case i
                Case Is < -1 : mkota0 = iti & i.ToString & sn4
                Case -1 : mkota0 = iti & "-" & sn4
                Case 0 : mkota0 = iti
                Case 1 : mkota0 = iti & "+" & sn4
                Case Is > 0 : mkota0 = iti & "+" & i.ToString & sn4
            End Select
        End If
        If j = 0 And i = 0 Then
            mkota0 = "0"
        End If



        ' Rebuilds the four expanded terms as products. hennsu (c·a) carries no leading sign,
        ' while the other three carry an explicit sign so they can be joined directly.
        i = c * a
        Select Case i
            Case Is < -1 : hennsu = (c * a).ToString & sn1
            Case -1 : hennsu = "-" & sn1
            Case 1 : hennsu = sn1
            Case Is > 1 : hennsu = (c * a).ToString & sn1
        End Select

        i = c * b
        Select Case i
            Case Is < -1 : hennsu1 = (c * b).ToString & sn4
            Case -1 : hennsu1 = "-" & sn4
            Case 1 : hennsu1 = "+" & sn4
            Case Is > 1 : hennsu1 = "+" & (c * b).ToString & sn4
        End Select

        i = f * d
        Select Case i
            Case Is < -1 : sn5 = (f * d).ToString & sn1
            Case -1 : sn5 = "-" & sn1
            Case 1 : sn5 = "+" & sn1
            Case Is > 1 : sn5 = "+" & (f * d).ToString & sn1
        End Select

        i = f * e
        Select Case i
            Case Is < -1 : sn7 = (f * e).ToString & sn4
            Case -1 : sn7 = "-" & sn4
            Case 1 : sn7 = "+" & sn4
            Case Is > 1 : sn7 = "+" & (f * e).ToString & sn4
        End Select


        ' stkota0 lists the terms in expansion order, for example "4x+6y-3x+3y". stkota1 regroups
        ' them as x terms then y terms, for example "4x-3x+6y+3y", and stkota2 is the simplified
        ' answer.
        stkota0 = hennsu & hennsu1 & sn5 & sn7
        stkota1 = hennsu & sn5 & hennsu1 & sn7
        stkota2 = mkota0

    End Sub
End Class
