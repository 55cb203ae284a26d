' Generates randomized monomial-division exercises, along with their worked steps and answer, and
' writes them as strings into fields of the form. Each Siki4x method draws two random signed
' fractions b/e and c/f and reduces each. It sets the dividend coefficient a/d to their reduced
' product, so that dividing a/d by b/e leaves exactly c/f as the answer. It then fills monst0 with
' the problem, stkota0 with the division rewritten as multiplication by the reciprocal, stkota1
' with that product as one fraction of spelled-out factors, and stkota2 with the answer from
' mkota0, using "#n/d#" for fractions. The four methods differ only in the variable parts: x·x ÷
' x, x·x·x ÷ x, x·y ÷ x·y and x·x·y ÷ x·y.
Imports System.Drawing.Printing

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds (a/d)·x² ÷ (b/e)·x with answer (c/f)·x. The dividend's variable is written with "^"
    ''' after it, and the worked step spells it out as two factors.
    ''' </summary>
    Public Sub Siki41()

        ' syoki is called before any field is written here, so the assignments that follow
        ' override anything it sets.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        ' a/d is the dividend coefficient, b/e the divisor coefficient and c/f the answer
        ' coefficient. h, i and j are scratch values for reducing fractions. After the last
        ' reduction, i still holds the reduced dividend denominator and is read again below.
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim kotae1 As String = ""
        Dim kotae2 As String = ""
        Dim kotae3 As String = ""
        Dim kotae4 As String
        Dim kotae5 As String = ""
        kotae4 = ""
        Dim kotae6 As String = ""
        Dim kotae7 As String
        Dim kotae8 As String = ""
        kotae7 = ""
        Dim kotae9 As String = ""
        Dim kotae10 As String = ""
        ' rnd.Next(0, 9) returns 0 through 8, so x (with y) is picked in 8 of 9 draws and a (with
        ' b) in the other one. Only kotae3 is read in this method.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                kotae3 = "x"
                kotae4 = "y"
            Case 8
                kotae3 = "a"
                kotae4 = "b"
        End Select
        ' The divisor numerator has magnitude 1 to 9 and is negated when the coin draw returns 0,
        ' so it is never zero.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        'b/eを約分
        h = b
        i = e
        j = 1
        ' Keeps the largest k from 1 to 10 that divides both values. Because |b| and e are at most
        ' 9, their gcd is at most 9 and this scan finds it. VB's Mod gives 0 for exact multiples
        ' of negative numbers too (-6 Mod 3 = 0), so the sign of b does not affect the test.
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        ' "/" produces a Double that is stored back into an Integer. Because j divides both values
        ' exactly, no rounding happens. Example: b = -6, e = 4 gives j = 2 and the reduced
        ' fraction -3/4.
        h = h / j
        i = i / j
        b = h
        e = i
        ' The answer coefficient c/f is drawn and reduced the same way as the divisor.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        'c/fを約分
        h = c
        i = f
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        ' The dividend coefficient is built as (b/e)·(c/f), which guarantees that dividing it by
        ' b/e gives exactly c/f. Both products are at most 81 in size, so scanning k up to 100
        ' finds their gcd. Example: 2/3 and -3/4 give -6/12, which j = 6 reduces to a = -1, d = 2.
        h = b * c
        i = e * f
        'hとiを約分
        j = 1
        For k = 1 To 100
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i
        ' kotae1 is the dividend as displayed, and kotae5 lists its numerator factors without a
        ' sign for the expanded step. kotae2 holds the denominator, or stays empty when d is 1.
        ' Since b and c are nonzero, a is never 0, so the four cases cover every value. A
        ' coefficient of ±1 is shown as the sign alone.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    kotae1 = a.ToString & kotae3 & "^"
                    kotae5 = (-1 * a).ToString & "× " & kotae3 & "× " & kotae3
                Case -1
                    kotae1 = "-" & kotae3 & "^"
                    kotae5 = kotae3 & "× " & kotae3
                Case 1
                    kotae1 = kotae3 & "^"
                    kotae5 = kotae3 & "× " & kotae3
                Case Is > 1
                    kotae1 = a.ToString & kotae3 & "^"
                    kotae5 = a.ToString & "× " & kotae3 & "× " & kotae3
            End Select
            kotae2 = ""
        Else
            ' With a = -1 and d = 2 this yields "-#1/2#x^", kotae5 "x× x" (the factor 1 is
            ' dropped) and kotae2 "2". Here i equals d.
            If a < 0 Then
                kotae1 = "-#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "^"
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3
                End If
            Else
                kotae1 = "#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "^"
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3
                End If
            End If
        End If

        ' Builds four divisor strings: kotae6 is the divisor as shown, kotae7 is its reciprocal
        ' with the variable in the denominator, kotae8 is e (which the reciprocal moves into the
        ' numerator, empty when e is 1), and kotae9 is the expanded denominator |b|× x. Negative
        ' integer terms are wrapped in "(" and ")", negative fraction terms in "Í" and "Ì".
        If e = 1 Then

            Select Case b
                Case Is < -1
                    kotae6 = "(" & b.ToString & kotae3 & ")"
                    kotae7 = "Í-#1/" & Math.Abs(b).ToString & kotae3 & "#Ì"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3
                Case -1
                    kotae6 = "(-" & kotae3 & ")"
                    kotae7 = "Í-#1/" & kotae3 & "#Ì"
                    kotae8 = ""
                    kotae9 = kotae3
                Case 1
                    kotae6 = kotae3
                    kotae7 = "#1/" & kotae3 & "#"
                    kotae8 = ""
                    kotae9 = kotae3
                Case Is > 1
                    kotae6 = b.ToString & kotae3
                    kotae7 = "#1/" & Math.Abs(b).ToString & kotae3 & "#"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3
            End Select

        Else
            ' Example b = -3, e = 2 gives kotae6 "Í-#3/2#xÌ", kotae7 "Í-#2/3x#Ì", kotae8 "2" and
            ' kotae9 "3× x". When |b| is 1, the 1 is dropped from kotae7 and kotae9.
            If b < 0 Then
                kotae6 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & "Ì"
                kotae7 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & "#Ì"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3
                    kotae7 = "Í-#" & e.ToString & "/" & kotae3 & "#Ì"
                End If
            Else
                kotae6 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3
                kotae7 = "#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & "#"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3
                    kotae7 = "#" & e.ToString & "/" & kotae3 & "#"
                End If
            End If
        End If
        monst0 = kotae1 & "÷" & kotae6

        Select Case c
            Case Is < -1
                mkota0 = c.ToString & kotae3
            Case -1
                mkota0 = "-" & kotae3
            Case 1
                mkota0 = kotae3
            Case Is > 1
                mkota0 = c.ToString & kotae3
        End Select

        ' The answer is c/f times the variable. When f is 1 the coefficient is an integer, with ±1
        ' shown as the sign alone. Otherwise it is a signed fraction "#|c|/f#" followed by the
        ' variable, e.g. c = -3, f = 4 gives "-#3/4#x".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & kotae3
                Case -1
                    mkota0 = "-" & kotae3
                Case 1
                    mkota0 = kotae3
                Case Is > 1
                    mkota0 = c.ToString & kotae3
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3
            End If
        End If
        ' First working step: the dividend multiplied by the divisor's reciprocal.
        stkota0 = kotae1 & "×" & kotae7

        ' Second step: the whole product as one fraction. kotae5 and kotae9 carry no sign, so the
        ' sign is taken from a·b. e joins the numerator when kotae8 is set, and d joins the
        ' denominator when kotae2 is set. Example a = -1, d = 2, b = 2, e = 3 gives "-#x× x× 3/2×
        ' 2× x#".
        If a * b < 0 Then
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        Else
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        End If

        ' stkota2 receives the answer only after every step string has been built.
        stkota2 = mkota0



        '既約分数　#1/2#
        '-既約分数　-#1/2#


    End Sub
    ''' <summary>
    ''' Builds (a/d)·x³ ÷ (b/e)·x with answer (c/f)·x². "~" follows the dividend's variable and "^"
    ''' follows the answer's.
    ''' </summary>
    Public Sub Siki42()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim kotae1 As String = ""
        Dim kotae2 As String = ""
        Dim kotae3 As String = ""
        Dim kotae4 As String
        Dim kotae5 As String = ""
        kotae4 = ""
        Dim kotae6 As String = ""
        Dim kotae7 As String
        Dim kotae8 As String = ""
        kotae7 = ""
        Dim kotae9 As String = ""
        Dim kotae10 As String = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                kotae3 = "x"
                kotae4 = "y"
            Case 8
                kotae3 = "a"
                kotae4 = "b"
        End Select
        ' The divisor coefficient b/e is drawn and reduced to lowest terms by the same gcd scan as
        ' in Siki41.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        'b/eを約分
        h = b
        i = e
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i
        ' The answer coefficient c/f is drawn and reduced the same way.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        'c/fを約分
        h = c
        i = f
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        ' The dividend coefficient is again the reduced product of the two fractions, so the
        ' division comes out to c/f exactly.
        h = b * c
        i = e * f
        'hとiを約分
        j = 1
        For k = 1 To 100
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i
        ' kotae5 spells out three factors of the variable here. In the expanded fraction one of
        ' them cancels against the single variable in kotae9, leaving the squared answer.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    kotae1 = a.ToString & kotae3 & "~"
                    kotae5 = (-1 * a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae3
                Case -1
                    kotae1 = "-" & kotae3 & "~"
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae3
                Case 1
                    kotae1 = kotae3 & "~"
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae3
                Case Is > 1
                    kotae1 = a.ToString & kotae3 & "~"
                    kotae5 = a.ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae3
            End Select
            kotae2 = ""
        Else
            If a < 0 Then
                kotae1 = "-#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "~"
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae3
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae3
                End If
            Else
                kotae1 = "#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "~"
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae3
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae3
                End If
            End If
        End If

        ' The divisor strings are built exactly as in Siki41, since the divisor is still a
        ' first-degree term in one variable.
        If e = 1 Then

            Select Case b
                Case Is < -1
                    kotae6 = "(" & b.ToString & kotae3 & ")"
                    kotae7 = "Í-#1/" & Math.Abs(b).ToString & kotae3 & "#Ì"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3
                Case -1
                    kotae6 = "(-" & kotae3 & ")"
                    kotae7 = "Í-#1/" & kotae3 & "#Ì"
                    kotae8 = ""
                    kotae9 = kotae3
                Case 1
                    kotae6 = kotae3
                    kotae7 = "#1/" & kotae3 & "#"
                    kotae8 = ""
                    kotae9 = kotae3
                Case Is > 1
                    kotae6 = b.ToString & kotae3
                    kotae7 = "#1/" & Math.Abs(b).ToString & kotae3 & "#"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3
            End Select

        Else
            If b < 0 Then
                kotae6 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & "Ì"
                kotae7 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & "#Ì"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3
                    kotae7 = "Í-#" & e.ToString & "/" & kotae3 & "#Ì"
                End If
            Else
                kotae6 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3
                kotae7 = "#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & "#"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3
                    kotae7 = "#" & e.ToString & "/" & kotae3 & "#"
                End If
            End If
        End If
        monst0 = kotae1 & "÷" & kotae6

        ' "^" is appended in every branch, including ±1, because the answer keeps a squared
        ' variable. Example: c = 2, f = 1 gives "2x^".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & kotae3 & "^"
                Case -1
                    mkota0 = "-" & kotae3 & "^"
                Case 1
                    mkota0 = kotae3 & "^"
                Case Is > 1
                    mkota0 = c.ToString & kotae3 & "^"
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3 & "^"
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3 & "^"
            End If
        End If
        ' The reciprocal step has the same shape as in Siki41; only the dividend text differs.
        stkota0 = kotae1 & "×" & kotae7

        ' The sign rule and the choice of which of e and d appear in the single fraction match
        ' Siki41.
        If a * b < 0 Then
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        Else
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        End If

        ' The answer is copied last, after all step strings are set.
        stkota2 = mkota0



        '既約分数　#1/2#
        '-既約分数　-#1/2#


    End Sub
    ''' <summary>
    ''' Builds (a/d)·xy ÷ (b/e)·xy, where the letters cancel completely and the answer is the plain
    ''' number c/f.
    ''' </summary>
    Public Sub Siki43()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim kotae1 As String = ""
        Dim kotae2 As String = ""
        Dim kotae3 As String = ""
        Dim kotae4 As String
        Dim kotae5 As String = ""
        kotae4 = ""
        Dim kotae6 As String = ""
        Dim kotae7 As String
        Dim kotae8 As String = ""
        kotae7 = ""
        Dim kotae9 As String = ""
        Dim kotae10 As String = ""
        ' Both letters of the chosen pair are used here, so the problem uses x with y or a with b.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                kotae3 = "x"
                kotae4 = "y"
            Case 8
                kotae3 = "a"
                kotae4 = "b"
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        'b/eを約分
        h = b
        i = e
        j = 1
        ' The gcd scan to 10 covers the divisor fraction because both parts are at most 9.
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        'c/fを約分
        h = c
        i = f
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        h = b * c
        i = e * f
        'hとiを約分
        j = 1
        ' Products of two reduced fractions stay within 81, so scanning k up to 100 still finds
        ' the gcd.
        For k = 1 To 100
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i
        ' kotae5 lists one factor of each letter, e.g. a = 5, d = 1 gives kotae1 "5xy" and kotae5
        ' "5× x× y".
        If d = 1 Then
            Select Case a
                Case Is < -1
                    kotae1 = a.ToString & kotae3 & kotae4
                    kotae5 = (-1 * a).ToString & "× " & kotae3 & "× " & kotae4
                Case -1
                    kotae1 = "-" & kotae3 & kotae4
                    kotae5 = kotae3 & "× " & kotae4
                Case 1
                    kotae1 = kotae3 & kotae4
                    kotae5 = kotae3 & "× " & kotae4
                Case Is > 1
                    kotae1 = a.ToString & kotae3 & kotae4
                    kotae5 = a.ToString & "× " & kotae3 & "× " & kotae4
            End Select
            kotae2 = ""
        Else
            If a < 0 Then
                kotae1 = "-#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & kotae4
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae4
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae4
                End If
            Else
                kotae1 = "#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & kotae4
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae4
                kotae2 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae4
                End If
            End If
        End If

        ' Every divisor string carries both letters. Example b = -1, e = 1 gives kotae6 "(-xy)",
        ' kotae7 "Í-#1/xy#Ì" and kotae9 "x× y".
        If e = 1 Then

            Select Case b
                Case Is < -1
                    kotae6 = "(" & b.ToString & kotae3 & kotae4 & ")"
                    kotae7 = "Í-#1/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#Ì"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                Case -1
                    kotae6 = "(-" & kotae3 & kotae4 & ")"
                    kotae7 = "Í-#1/" & kotae3 & kotae4 & "#Ì"
                    kotae8 = ""
                    kotae9 = kotae3 & "× " & kotae4
                Case 1
                    kotae6 = kotae3 & kotae4
                    kotae7 = "#1/" & kotae3 & kotae4 & "#"
                    kotae8 = ""
                    kotae9 = kotae3 & "× " & kotae4
                Case Is > 1
                    kotae6 = b.ToString & kotae3 & kotae4
                    kotae7 = "#1/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
            End Select

        Else
            If b < 0 Then
                kotae6 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & kotae4 & "Ì"
                kotae7 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#Ì"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3 & "× " & kotae4
                    kotae7 = "Í-#" & e.ToString & "/" & kotae3 & kotae4 & "#Ì"
                End If
            Else
                kotae6 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & kotae4
                kotae7 = "#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3 & "× " & kotae4
                    kotae7 = "#" & e.ToString & "/" & kotae3 & kotae4 & "#"
                End If
            End If
        End If
        monst0 = kotae1 & "÷" & kotae6


        ' No variable remains, so the answer is just the number. When f is 1, c.ToString keeps the
        ' digit even for ±1 (e.g. "-1"), unlike the other methods, which show the sign alone.
        If f = 1 Then
            mkota0 = c.ToString
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#"
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#"
            End If
        End If
        ' The reciprocal step pairs the dividend with kotae7 as in the other methods.
        stkota0 = kotae1 & "×" & kotae7

        ' The sign still comes from a·b, because the factor lists are built from absolute values.
        If a * b < 0 Then
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        Else
            If kotae8 = "" Then '分子がでない
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae2 = "" Then
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae2 & "× " & kotae9 & "#"
                End If
            End If
        End If

        ' The final answer becomes stkota2 once the steps are complete.
        stkota2 = mkota0



        '既約分数　#1/2#
        '-既約分数　-#1/2#


    End Sub
    ''' <summary>
    ''' Builds (a/d)·x²y ÷ (b/e)·xy with answer (c/f)·x. "^" sits between the squared letter and the
    ''' second letter in the dividend.
    ''' </summary>
    Public Sub Siki44()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim kotae1 As String = ""
        Dim kotae2 As String = ""
        Dim kotae3 As String = ""
        Dim kotae4 As String
        Dim kotae5 As String = ""
        kotae4 = ""
        Dim kotae6 As String = ""
        Dim kotae7, kotae8, kotae9 As String
        Dim kotae10 As String = ""
        kotae7 = ""
        kotae8 = ""
        kotae9 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                kotae3 = "x"
                kotae4 = "y"
            Case 8
                kotae3 = "a"
                kotae4 = "b"
        End Select
        ' The divisor coefficient is drawn and reduced with the same scans as the other three
        ' methods.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        e = rnd.Next(1, 10)
        'b/eを約分
        h = b
        i = e
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        'c/fを約分
        h = c
        i = f
        j = 1
        For k = 1 To 10
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        ' The dividend coefficient a/d is again (b/e)·(c/f) reduced, so the quotient is c/f.
        h = b * c
        i = e * f
        'hとiを約分
        j = 1
        For k = 1 To 100
            If h Mod k = 0 And i Mod k = 0 Then
                j = k
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i
        ' In this method kotae6 holds the text of the reduced denominator and kotae2 holds the
        ' divisor, the reverse of the other three methods. Code copied between methods must swap
        ' these names. Example a = 4, d = 3 gives "#4/3#x^y", kotae5 "4× x× x× y" and kotae6 "3".
        If d = 1 Then
            Select Case a
                Case Is < -1
                    kotae1 = a.ToString & kotae3 & "^" & kotae4
                    kotae5 = (-1 * a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae4
                Case -1
                    kotae1 = "-" & kotae3 & "^" & kotae4
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae4
                Case 1
                    kotae1 = kotae3 & "^" & kotae4
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae4
                Case Is > 1
                    kotae1 = a.ToString & kotae3 & "^" & kotae4
                    kotae5 = a.ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae4
            End Select
            kotae6 = ""
        Else
            If a < 0 Then
                kotae1 = "-#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "^" & kotae4
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae4
                kotae6 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae4
                End If
            Else
                kotae1 = "#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & kotae3 & "^" & kotae4
                kotae5 = Math.Abs(a).ToString & "× " & kotae3 & "× " & kotae3 & "× " & kotae4
                kotae6 = i.ToString
                If Math.Abs(a) = 1 Then
                    kotae5 = kotae3 & "× " & kotae3 & "× " & kotae4
                End If
            End If
        End If

        ' The divisor is xy with coefficient b/e, and it is written into kotae2 here. kotae9 again
        ' spells out |b|, x and y.
        If e = 1 Then

            Select Case b
                Case Is < -1
                    kotae2 = "(" & b.ToString & kotae3 & kotae4 & ")"
                    kotae7 = "Í-#1/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#Ì"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                Case -1
                    kotae2 = "(-" & kotae3 & kotae4 & ")"
                    kotae7 = "Í-#1/" & kotae3 & kotae4 & "#Ì"
                    kotae8 = ""
                    kotae9 = kotae3 & "× " & kotae4
                Case 1
                    kotae2 = kotae3 & kotae4
                    kotae7 = "#1/" & kotae3 & kotae4 & "#"
                    kotae8 = ""
                    kotae9 = kotae3 & "× " & kotae4
                Case Is > 1
                    kotae2 = b.ToString & kotae3 & kotae4
                    kotae7 = "#1/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#"
                    kotae8 = ""
                    kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
            End Select

        Else
            ' Example b = -2, e = 3 gives kotae2 "Í-#2/3#xyÌ", kotae7 "Í-#3/2xy#Ì", kotae8 "3" and
            ' kotae9 "2× x× y".
            If b < 0 Then
                kotae2 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & kotae4 & "Ì"
                kotae7 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#Ì"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3 & "× " & kotae4
                    kotae7 = "Í-#" & e.ToString & "/" & kotae3 & kotae4 & "#Ì"
                End If
            Else
                kotae2 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & kotae3 & kotae4
                kotae7 = "#" & e.ToString & "/" & Math.Abs(b).ToString & kotae3 & kotae4 & "#"
                kotae8 = e.ToString
                kotae9 = Math.Abs(b).ToString & "× " & kotae3 & "× " & kotae4
                If Math.Abs(b) = 1 Then
                    kotae9 = kotae3 & "× " & kotae4
                    kotae7 = "#" & e.ToString & "/" & kotae3 & kotae4 & "#"
                End If
            End If
        End If
        ' The problem text is the dividend, "÷", and the divisor taken from kotae2.
        monst0 = kotae1 & "÷" & kotae2

        ' The answer keeps one x, the factor of the dividend left after the divisor's x and y
        ' cancel.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & kotae3
                Case -1
                    mkota0 = "-" & kotae3
                Case 1
                    mkota0 = kotae3
                Case Is > 1
                    mkota0 = c.ToString & kotae3
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & kotae3
            End If
        End If
        stkota0 = kotae1 & "×" & kotae7

        ' The single-fraction step reads d from kotae6 in this method. The sign rule is unchanged.
        If a * b < 0 Then
            If kotae8 = "" Then '分子がでない
                If kotae6 = "" Then
                    stkota1 = "-#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "/" & kotae6 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae6 = "" Then
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "-#" & kotae5 & "× " & kotae8 & "/" & kotae6 & "× " & kotae9 & "#"
                End If
            End If
        Else
            If kotae8 = "" Then '分子がでない
                If kotae6 = "" Then
                    stkota1 = "#" & kotae5 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "/" & kotae6 & "× " & kotae9 & "#"
                End If
            Else '分子のときは
                If kotae6 = "" Then
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae9 & "#"
                Else
                    stkota1 = "#" & kotae5 & "× " & kotae8 & "/" & kotae6 & "× " & kotae9 & "#"
                End If
            End If
        End If

        ' The answer is stored last, after every step string is built.
        stkota2 = mkota0



        '既約分数　#1/2#
        '-既約分数　-#1/2#


    End Sub
End Class
