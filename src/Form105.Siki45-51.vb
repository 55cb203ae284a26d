' Generates random practice problems on multiplying and dividing monomials. Each Siki routine
' draws signed coefficients and a letter set, then builds the problem, its answer and worked steps
' as text. Every routine calls syoki, sets monst(0) and miti(1), then writes the problem to
' monst0, the answer to mkota0 and the step lines to stkota0 through stkota2, all fields shared
' with the rest of Form105. The text uses its own notation: "×" and "÷" between factors, "#p/q#"
' around a fraction, "^" after a letter or bracket for a square and "~" for a cube. The expanded
' step lines bear this out by writing each such letter two or three times. The multiplication
' routines redraw coefficients until the product's coefficient is under 100 in magnitude.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a division problem dividend ÷ divisor that always divides exactly. It draws the
    ''' divisor coefficient b/e on moji1·moji2 and the quotient coefficient c/f on moji2 first, then
    ''' derives the dividend coefficient a/d as their product.
    ''' </summary>
    Sub Siki45()
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim s1 As String
        Dim m1 As String
        Dim moji1, moji2 As String
        ' e1 is the dividend text and e2 its denominator. e3 is the divisor text, e4 its
        ' reciprocal and e5 its denominator. e6 is the divisor's magnitude and letters written as
        ' factors. An empty e2 or e5 means that denominator is 1, which the stkota1 branches test.
        Dim e1, e2, e3, e4, e5, e6 As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e3 = ""
        moji1 = ""
        m1 = ""
        moji2 = ""
        s1 = ""
        e2 = ""
        e4 = ""
        e5 = ""
        e6 = ""
        ' The draw yields 0 to 8, so x and y are used eight times in nine and a and b once.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b *= -1
        End If
        e = rnd.Next(1, 10)
        h = b
        i = e
        j = 1
        ' Every candidate from 1 to 10 is tried, and j ends as the largest one dividing both,
        ' which is the gcd because |b| and e are at most 9. Mod of a negative h still gives 0 when
        ' it divides exactly, so the sign does not matter. Example: b=-6, e=4 leaves j=2 and the
        ' fraction -3/2.
        For loop5 As Integer = 1 To 10
            If h Mod loop5 = 0 And i Mod loop5 = 0 Then
                j = loop5
            End If
        Next loop5
        ' "/" divides as floating point, but j divides both values exactly, so storing the result
        ' back into an Integer loses nothing.
        h = h / j
        i = i / j
        b = h
        e = i
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c *= -1
        End If
        f = rnd.Next(1, 10)
        h = c
        i = f
        j = 1
        For loop5 As Integer = 1 To 10
            If h Mod loop5 = 0 And i Mod loop5 = 0 Then
                j = loop5
            End If
        Next loop5
        h = h / j
        i = i / j
        c = h
        f = i
        ' The dividend coefficient is (b/e)·(c/f), reduced the same way. Since |b·c| and e·f are
        ' at most 81, trying up to 100 finds the gcd. Continuing the example: c=4, f=6 reduces to
        ' 2/3, then h=-6, i=6 gives j=6, so a=-1 and d=1.
        h = b * c
        i = e * f
        j = 1
        For loop5 As Integer = 1 To 100
            If h Mod loop5 = 0 And i Mod loop5 = 0 Then
                j = loop5
            End If
        Next loop5
        h = h / j
        i = i / j
        a = h
        d = i
        ' With an integer coefficient, ±1 prints only its sign. s1 writes the dividend's magnitude
        ' and letters as factors, with moji2 twice to match the "^".
        If d = 1 Then
            Select Case a
                Case Is < -1
                    e1 = a.ToString & moji1 & moji2 & "^"
                    s1 = (-1 * a).ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
                Case -1
                    e1 = "-" & moji1 & moji2 & "^"
                    s1 = moji1 & "× " & moji2 & "× " & moji2
                Case 1
                    e1 = moji1 & moji2 & "^"
                    s1 = moji1 & "× " & moji2 & "× " & moji2
                Case Is > 1
                    e1 = a.ToString & moji1 & moji2 & "^"
                    s1 = a.ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
            End Select
            e2 = ""
        Else
            ' Here i still equals d. e2 keeps the denominator so stkota1 can put it under the
            ' fraction bar, and a magnitude of 1 is left out of s1.
            If a < 0 Then
                e1 = "-#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & moji1 & moji2 & "^"
                s1 = Math.Abs(a).ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
                e2 = i.ToString
                If Math.Abs(a) = 1 Then
                    s1 = moji1 & "× " & moji2 & "× " & moji2
                End If
            Else
                e1 = "#" & Math.Abs(a).ToString & "/" & i.ToString & "#" & moji1 & moji2 & "^"
                s1 = Math.Abs(a).ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
                e2 = i.ToString
                If Math.Abs(a) = 1 Then
                    s1 = moji1 & "× " & moji2 & "× " & moji2
                End If
            End If
        End If

        ' Negative fractional terms are wrapped in the Í and Ì characters where integer terms use
        ' parentheses. e4 puts the denominator e over |b| and the letters, so it is the reciprocal
        ' used in the first step.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    e3 = "(" & b.ToString & moji1 & moji2 & ")"
                    e4 = "Í-#1/" & Math.Abs(b).ToString & moji1 & moji2 & "#Ì"
                    e5 = ""
                    e6 = Math.Abs(b).ToString & "× " & moji1 & "× " & moji2
                Case -1
                    e3 = "(-" & moji1 & moji2 & ")"
                    e4 = "Í-#1/" & moji1 & moji2 & "#Ì"
                    e5 = ""
                    e6 = moji1 & "× " & moji2
                Case 1
                    e3 = moji1 & moji2
                    e4 = "#1/" & moji1 & moji2 & "#"
                    e5 = ""
                    e6 = moji1 & "× " & moji2
                Case Is > 1
                    e3 = b.ToString & moji1 & moji2
                    e4 = "#1/" & Math.Abs(b).ToString & moji1 & moji2 & "#"
                    e5 = ""
                    e6 = Math.Abs(b).ToString & "× " & moji1 & "× " & moji2
            End Select
        Else
            ' Example b=-3, e=2 gives e3 "Í-#3/2#xyÌ", e4 "Í-#2/3xy#Ì", e5 "2" and e6 "3× x× y".
            ' For |b|=1 the coefficient is dropped from e4 and e6.
            If b < 0 Then
                e3 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & moji1 & moji2 & "Ì"
                e4 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & moji1 & moji2 & "#Ì"
                e5 = e.ToString
                e6 = Math.Abs(b).ToString & "× " & moji1 & "× " & moji2
                If Math.Abs(b) = 1 Then
                    e6 = moji1 & "× " & moji2
                    e4 = "Í-#" & e.ToString & "/" & moji1 & moji2 & "#Ì"
                End If
            Else
                e3 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & moji1 & moji2
                e4 = "#" & e.ToString & "/" & Math.Abs(b).ToString & moji1 & moji2 & "#"
                e5 = e.ToString
                e6 = Math.Abs(b).ToString & "× " & moji1 & "× " & moji2
                If Math.Abs(b) = 1 Then
                    e6 = moji1 & "× " & moji2
                    e4 = "#" & e.ToString & "/" & moji1 & moji2 & "#"
                End If
            End If
        End If
        monst0 = e1 & "÷" & e3

        ' The quotient is the drawn c/f on moji2, so mkota0 needs no reduction. With the example
        ' c=2, f=3 it is "#2/3#y".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & moji2
                Case -1
                    mkota0 = "-" & moji2
                Case 1
                    mkota0 = moji2
                Case Is > 1
                    mkota0 = c.ToString & moji2
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & moji2
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & moji2
            End If
        End If
        ' The first step rewrites the division as multiplication by the reciprocal e4.
        stkota0 = e1 & "×" & e4
        ' a·b has the quotient's sign. The numerator is s1 times e5 and the denominator is e2
        ' times e6, and each empty part is left out. Example: a·b=3, e5="2", e2="" gives "#x× y×
        ' y× 2/3× x× y#", which reduces to mkota0.
        If a * b < 0 Then
            If e5 = "" Then
                If e2 = "" Then
                    stkota1 = "-#" & s1 & "/" & e6 & "#"
                Else
                    stkota1 = "-#" & s1 & "/" & e2 & "× " & e6 & "#"
                End If
            Else
                If e2 = "" Then
                    stkota1 = "-#" & s1 & "× " & e5 & "/" & e6 & "#"
                Else
                    stkota1 = "-#" & s1 & "× " & e5 & "/" & e2 & "× " & e6 & "#"
                End If
            End If
        Else
            If e5 = "" Then
                If e2 = "" Then
                    stkota1 = "#" & s1 & "/" & e6 & "#"
                Else
                    stkota1 = "#" & s1 & "/" & e2 & "× " & e6 & "#"
                End If
            Else
                If e2 = "" Then
                    stkota1 = "#" & s1 & "× " & e5 & "/" & e6 & "#"
                Else
                    stkota1 = "#" & s1 & "× " & e5 & "/" & e2 & "× " & e6 & "#"
                End If
            End If
        End If
        ' The last step is the bare answer.
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Multiplies three monomials, each on a different single letter, in random order.
    ''' </summary>
    Sub Siki46() 'xyz
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        ' Each coefficient is ±1 to ±9, so |a·b·c| can reach 729. The loop redraws all three until
        ' it is below 100, so 5, -4, 6 (120) is rejected.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * b * c) < 100
        ' A negative term is parenthesized, 1 shows only the letter and -1 only "-". The other
        ' factor Selects follow the same rule.
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & ")"
            Case -1
                e1 = "(-" & moji1 & ")"
            Case 1
                e1 = moji1
            Case Is > 1
                e1 = a.ToString & moji1
        End Select
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & ")"
            Case -1
                e2 = "(-" & moji2 & ")"
            Case 1
                e2 = moji2
            Case Is > 1
                e2 = b.ToString & moji2
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji3 & ")"
            Case -1
                e3 = "(-" & moji3 & ")"
            Case 1
                e3 = moji3
            Case Is > 1
                e3 = c.ToString & moji3
        End Select
        ' The six cases are all orders of the three factors. The order changes only the problem
        ' text, not the answer.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        ' d is never 0 because each factor is at least 1 in magnitude. A coefficient of 1 is
        ' omitted and -1 becomes "-".
        d = a * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        mkota0 = kouei & moji1 & moji2 & moji3
        ' e1 to e3 are reused as the coefficient factors of the step line. A negative factor is
        ' parenthesized and 1 is dropped, but -1 stays as "(-1)×". Example: a=-2, b=1, c=3 gives
        ' "(-2)×3×x×y×z", with answer "-6xyz".
        If a < 0 Then
            e1 = "(" & a.ToString & ")×"
        Else
            e1 = a.ToString & "×"
        End If
        If a = 1 Then
            e1 = ""
        End If
        If b < 0 Then
            e2 = "(" & b.ToString & ")×"
        Else
            e2 = b.ToString & "×"
        End If
        If b = 1 Then
            e2 = ""
        End If
        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji2 & "×" & moji3
        ' Only two steps are shown, so stkota2 is cleared.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Multiplies moji1·moji2, moji2 and moji1·moji3, so moji1 and moji2 each appear twice in the
    ''' answer.
    ''' </summary>
    Sub Siki47()
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * b * c) < 100
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & moji2 & ")"
            Case -1
                e1 = "(-" & moji1 & moji2 & ")"
            Case 1
                e1 = moji1 & moji2
            Case Is > 1
                e1 = a.ToString & moji1 & moji2
        End Select
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & ")"
            Case -1
                e2 = "(-" & moji2 & ")"
            Case 1
                e2 = moji2
            Case Is > 1
                e2 = b.ToString & moji2
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji1 & moji3 & ")"
            Case -1
                e3 = "(-" & moji1 & moji3 & ")"
            Case 1
                e3 = moji1 & moji3
            Case Is > 1
                e3 = c.ToString & moji1 & moji3
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        d = a * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        ' "^" follows moji1 and moji2 because each is squared. Example: a=2, b=-3, c=1 gives
        ' "-6x^y^z" and step "2×(-3)×x×x×y×y×z".
        mkota0 = kouei & moji1 & "^" & moji2 & "^" & moji3
        If a < 0 Then
            e1 = "(" & a.ToString & ")×"
        Else
            e1 = a.ToString & "×"
        End If
        If a = 1 Then
            e1 = ""
        End If
        If b < 0 Then
            e2 = "(" & b.ToString & ")×"
        Else
            e2 = b.ToString & "×"
        End If
        If b = 1 Then
            e2 = ""
        End If
        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji1 & "×" & moji2 & "×" & moji2 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The first factor (a·moji1) is squared together with its coefficient, so a enters the product
    ''' twice and the answer is moji1 squared, moji2, moji3 squared.
    ''' </summary>
    Sub Siki48() 'xxyzz
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        ' a is counted twice in the bound. For |a|=9, 81·|b·c| < 100 forces b and c to ±1.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * a * b * c) < 100
        ' Only a=1 goes without parentheses, since then just the letter is squared. Otherwise
        ' "(2x)^" shows the coefficient inside the square.
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & ")^"
            Case -1
                e1 = "(-" & moji1 & ")^"
            Case 1
                e1 = moji1 & "^"
            Case Is > 1
                e1 = "(" & a.ToString & moji1 & ")^"
        End Select
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & moji3 & ")"
            Case -1
                e2 = "(-" & moji2 & moji3 & ")"
            Case 1
                e2 = moji2 & moji3
            Case Is > 1
                e2 = b.ToString & moji2 & moji3
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji3 & ")"
            Case -1
                e3 = "(-" & moji3 & ")"
            Case 1
                e3 = moji3
            Case Is > 1
                e3 = c.ToString & moji3
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        d = a * a * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        mkota0 = kouei & moji1 & "^" & moji2 & moji3 & "^"

        ' The squared coefficient is written as the computed value a·a, so a=-3 gives "9×", and
        ' only a=1 is omitted.
        e1 = (a * a).ToString & "×"
        If a = 1 Then
            e1 = ""
        End If
        If b < 0 Then
            e2 = "(" & b.ToString & ")×"
        Else
            e2 = b.ToString & "×"
        End If
        If b = 1 Then
            e2 = ""
        End If
        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji1 & "×" & moji2 & "×" & moji3 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Like Siki48, but the third factor also carries moji1, so moji1 reaches the third power and
    ''' the answer marks it with "~".
    ''' </summary>
    Sub Siki49() 'xxxyzz
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * a * b * c) < 100
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & ")^"
            Case -1
                e1 = "(-" & moji1 & ")^"
            Case 1
                e1 = moji1 & "^"
            Case Is > 1
                e1 = "(" & a.ToString & moji1 & ")^"
        End Select
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & moji3 & ")"
            Case -1
                e2 = "(-" & moji2 & moji3 & ")"
            Case 1
                e2 = moji2 & moji3
            Case Is > 1
                e2 = b.ToString & moji2 & moji3
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji1 & moji3 & ")"
            Case -1
                e3 = "(-" & moji1 & moji3 & ")"
            Case 1
                e3 = moji1 & moji3
            Case Is > 1
                e3 = c.ToString & moji1 & moji3
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        d = a * a * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        mkota0 = kouei & moji1 & "~" & moji2 & moji3 & "^"

        ' a=-1 is shown as "(-1)^×" rather than its value 1, a=1 is omitted, and any other a gives
        ' a·a, such as "4×" for a=-2.
        e1 = (a * a).ToString & "×"
        If a = -1 Then
            e1 = "(-1)^×"
        End If
        If a = 1 Then
            e1 = ""
        End If
        If b < 0 Then
            e2 = "(" & b.ToString & ")×"
        Else
            e2 = b.ToString & "×"
        End If
        If b = 1 Then
            e2 = ""
        End If
        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        ' The letters are written out with moji1 three times and moji3 twice, matching the "~" and
        ' "^" in mkota0.
        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji1 & "×" & moji1 & "×" & moji2 & "×" & moji3 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The middle factor (b·moji2·moji3) is squared as a whole, so the answer is moji1, moji2
    ''' squared and moji3 cubed.
    ''' </summary>
    Sub Siki50() 'xyyzzz
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        ' b is counted twice in the bound, so |b|=9 forces a and c to ±1.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * b * b * c) < 100
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & ")"
            Case -1
                e1 = "(-" & moji1 & ")"
            Case 1
                e1 = moji1
            Case Is > 1
                e1 = a.ToString & moji1
        End Select
        ' b=1 keeps the parentheses, because the square covers two letters: "(yz)^".
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & moji3 & ")^"
            Case -1
                e2 = "(-" & moji2 & moji3 & ")^"
            Case 1
                e2 = "(" & moji2 & moji3 & ")^"
            Case Is > 1
                e2 = "(" & b.ToString & moji2 & moji3 & ")^"
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji3 & ")"
            Case -1
                e3 = "(-" & moji3 & ")"
            Case 1
                e3 = moji3
            Case Is > 1
                e3 = c.ToString & moji3
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        d = a * b * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        mkota0 = kouei & moji1 & moji2 & "^" & moji3 & "~"

        If a < 0 Then
            e1 = "(" & a.ToString & ")×"
        Else
            e1 = a.ToString & "×"
        End If
        If a = 1 Then
            e1 = ""
        End If

        ' Order matters here: b·b is set first, then b=1 clears it and b=-1 replaces the value 1
        ' with "(-1)^×".
        e2 = (b * b).ToString & "×"
        If b = 1 Then
            e2 = ""
        End If
        If b = -1 Then
            e2 = "(-1)^×"
        End If

        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        ' The letters are written out with moji2 twice and moji3 three times.
        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji2 & "×" & moji2 & "×" & moji3 & "×" & moji3 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The middle factor (b·moji2) is cubed, marked "~", so b enters the product three times.
    ''' </summary>
    Sub Siki51()
        Dim a, b, c, d As Integer
        Dim moji1, moji2, moji3 As String
        Dim e1, e2, e3 As String
        Dim kouei As String
        syoki()
        miti(1) = 2
        monst(0) = "次の計算をしなさい。"
        e1 = ""
        e2 = ""
        moji1 = ""
        kouei = ""
        moji2 = ""
        moji3 = ""
        e3 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
                moji3 = "z"
            Case 8
                moji1 = "a"
                moji2 = "b"
                moji3 = "c"
        End Select

        ' For |b| of 5 or more, |b³| is at least 125, so the draw is always rejected and b stays
        ' within ±1 to ±4. |b|=4 gives 64, which forces a and c to ±1.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If
        Loop Until Math.Abs(a * b * b * b * c) < 100
        Select Case a
            Case Is < -1
                e1 = "(" & a.ToString & moji1 & ")"
            Case -1
                e1 = "(-" & moji1 & ")"
            Case 1
                e1 = moji1
            Case Is > 1
                e1 = a.ToString & moji1
        End Select
        ' Only b=1 drops the parentheses, giving "y~", because just the letter is cubed.
        Select Case b
            Case Is < -1
                e2 = "(" & b.ToString & moji2 & ")~"
            Case -1
                e2 = "(-" & moji2 & ")~"
            Case 1
                e2 = moji2 & "~"
            Case Is > 1
                e2 = "(" & b.ToString & moji2 & ")~"
        End Select
        Select Case c
            Case Is < -1
                e3 = "(" & c.ToString & moji3 & ")"
            Case -1
                e3 = "(-" & moji3 & ")"
            Case 1
                e3 = moji3
            Case Is > 1
                e3 = c.ToString & moji3
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = e1 & "×" & e2 & "×" & e3
            Case 1
                monst0 = e1 & "×" & e3 & "×" & e2
            Case 2
                monst0 = e2 & "×" & e1 & "×" & e3
            Case 3
                monst0 = e2 & "×" & e3 & "×" & e1
            Case 4
                monst0 = e3 & "×" & e2 & "×" & e1
            Case 5
                monst0 = e3 & "×" & e1 & "×" & e2
        End Select

        d = a * b * b * b * c
        Select Case d
            Case Is < -1
                kouei = d.ToString
            Case -1
                kouei = "-"
            Case 1
                kouei = ""
            Case Is > 1
                kouei = d.ToString
        End Select
        ' b³ keeps the sign of b, so d's sign depends on a, b and c as drawn.
        mkota0 = kouei & moji1 & moji2 & "~" & moji3

        If a < 0 Then
            e1 = "(" & a.ToString & ")×"
        Else
            e1 = a.ToString & "×"
        End If
        If a = 1 Then
            e1 = ""
        End If

        ' The step writes the base b with "~" instead of the computed cube, so b=-2 gives
        ' "(-2)~×". b=1 is omitted.
        If b < 0 Then
            e2 = "(" & b.ToString & ")~×"
        Else
            e2 = b.ToString & "~×"
        End If
        If b = 1 Then
            e2 = ""
        End If
        If b = -1 Then
            e2 = "(-1)~×"
        End If

        If c < 0 Then
            e3 = "(" & c.ToString & ")×"
        Else
            e3 = c.ToString & "×"
        End If
        If c = 1 Then
            e3 = ""
        End If

        ' The letters are written out with moji2 three times, matching the cube.
        stkota0 = e1 & e2 & e3 & moji1 & "×" & moji2 & "×" & moji2 & "×" & moji2 & "×" & moji3
        stkota1 = mkota0
        stkota2 = ""
    End Sub
End Class
