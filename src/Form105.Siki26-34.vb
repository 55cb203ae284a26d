' Generates randomized exercises that multiply, divide or square monomials, one exercise per Siki
' method. Each method calls syoki() first, writes the same instruction into monst(0) and sets
' miti(1), and Siki26 and Siki27 also set miti(10). It then picks a variable set, draws signed
' coefficients and fills the form's shared strings. monst0 receives the expression shown, mkota0
' the simplified result, and stkota0 to stkota2 a chain of working that ends in that result, with
' any step not needed left empty. A trailing ^ is what the code writes for a variable multiplied
' by itself, #n/d# holds a numerator and denominator, and negative fraction factors carry an Í…Ì
' wrapper.
Partial Public Class Form105
    Inherits Form


    ''' <summary>
    ''' Builds a product of two single-variable monomials whose coefficients may be fractions, for
    ''' example (−3/2)x^ times (4/3)y with reduced answer −2x^y. The first factor carries the
    ''' squared variable men4 and the second the plain variable szuji3. men1 and men2 hold the
    ''' factors as displayed, and szuji1 and szuji2 hold only their coefficient parts for the
    ''' working line.
    ''' </summary>
    Public Sub Siki26()

        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, a4, h As Integer
        Dim b1, b2, b3, b4, h2 As Integer
        Dim men1, men2, men3, men4 As String
        Dim szuji1, szuji2, szuji3, szuji4 As String

        men1 = ""
        men2 = ""
        men3 = ""
        men4 = ""
        szuji1 = ""
        szuji2 = ""
        szuji3 = ""
        szuji4 = ""

        ' Next's upper bound is exclusive, so draws 0 to 7 (eight in ten) use x and y, 8 uses a
        ' and b, and 9 uses the compound ab; men4 is always men3 with each letter followed by ^.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                men3 = "x"
                men4 = "x^"
                szuji3 = "y"
            Case 8
                men3 = "a"
                men4 = "a^"
                szuji3 = "b"
            Case 9
                men3 = "ab"
                men4 = "a^b^"
                szuji3 = "c"
        End Select

        ' The first coefficient is ±1 to 9, and a drawn +1 becomes -1, so it is never +1 before
        ' reduction; reduction can still yield 1 (for example 3/3).
        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If

        ' The denominator is always positive, so the fraction's sign lives only in the numerator.
        a3 = rnd.Next(1, 10)
        b1 = a1
        b2 = a3
        ' Keeps the largest h from 1 to 10 that divides both values; since both are at most 9 in
        ' size, that h is their greatest common divisor. A negative value Mod h is zero exactly
        ' when it divides evenly, so the sign does not disturb the test. Example: a1=-6, a3=4
        ' keeps h=2 and gives -3/2.
        h2 = 1
        For h = 1 To 10
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        ' The / yields a Double that is converted back to Integer; the result is exact because h2
        ' divides both values.
        b1 = b1 / h2
        b2 = b2 / h2
        a1 = b1
        a3 = b2

        ' Draws a second reduced pair and repeats while the reduced denominator is 1, so a4 leaves
        ' the loop at 2 or more; for example 4/2 reduces to 2/1 and is drawn again.
        Do
            a2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a2 = -1 * a2
            End If
            a4 = rnd.Next(1, 10)
            b1 = a2
            b2 = a4
            h2 = 1
            For h = 1 To 10
                If b1 Mod h = 0 And b2 Mod h = 0 Then
                    h2 = h
                End If
            Next
            b1 = b1 / h2
            b2 = b2 / h2
        Loop While b2 = 1

        ' a2 and a4 take the reduced values from the last pass of the loop.
        a2 = b1
        a4 = b2

        '最初の式
        If a3 = 1 Then
            ' With denominator 1 the first factor is an integer coefficient; every case except +1
            ' keeps parentheses, and +1 shows the bare squared variable with an empty working
            ' factor.
            Select Case a1
                Case Is < -1
                    men1 = "(" & a1.ToString & men4 & ")"
                    szuji1 = "(" & a1.ToString & ")×"
                Case -1
                    men1 = "(" & "-" & men4 & ")"
                    szuji1 = "(-1)×"
                Case 1
                    men1 = men4
                    szuji1 = ""
                Case Is > 1
                    men1 = "(" & a1.ToString & men4 & ")"
                    szuji1 = a1.ToString & "×"
            End Select
        Else
            ' The coefficient is written as #|a1|/a3# before the variable. The displayed factor
            ' gets the Í…Ì wrapper for both signs, while the working factor is wrapped only when
            ' negative.
            If a1 < 0 Then
                men1 = "Í" & "-" & "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & men4 & "Ì"
                szuji1 = "Í" & "-" & "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#Ì" & "×"
            Else
                men1 = "Í" & "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & men4 & "Ì"
                szuji1 = "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & "×"
            End If

        End If

        '二つ目の式
        b3 = rnd.Next(1, 10)
        ' The second coefficient b3/b4 is ±1..9 over 1..9 and is reduced with the same loop;
        ' unlike the first, a drawn +1 is kept and the denominator may reduce to 1.
        If rnd.Next(0, 2) < 1 Then
            b3 = -1 * b3
        End If
        b4 = rnd.Next(1, 10)
        b1 = b3
        b2 = b4
        h2 = 1
        For h = 1 To 10
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        b3 = b1 / h2
        b4 = b2 / h2


        ' For an integer second coefficient, negatives and -1 are parenthesized and positives are
        ' not; +1 leaves only the variable and an empty working factor.
        If b4 = 1 Then
            Select Case b3
                Case Is < -1
                    men2 = "(" & b3.ToString & szuji3 & ")"
                    szuji2 = "(" & b3.ToString & ")×"
                Case -1
                    men2 = "(" & "-" & szuji3 & ")"
                    szuji2 = "(-1)×"
                Case 1
                    men2 = szuji3
                    szuji2 = ""
                Case Is > 1
                    men2 = b3.ToString & szuji3
                    szuji2 = b3.ToString & "×"
            End Select
        Else
            ' For a fractional second coefficient, only a negative one is wrapped in Í…Ì; a
            ' positive one is written as #n/d# directly before the variable.
            If b3 < 0 Then
                men2 = "Í" & "-" & "#" & Math.Abs(b3).ToString & "/" & b4.ToString & "#" & szuji3 & "Ì"
                szuji2 = "Í" & "-" & "#" & Math.Abs(b3).ToString & "/" & b4.ToString & "#Ì" & "×"
            Else
                men2 = "#" & Math.Abs(b3).ToString & "/" & b4.ToString & "#" & szuji3
                szuji2 = "#" & Math.Abs(b3).ToString & "/" & b4.ToString & "#" & "×"
            End If

        End If

        ' A coin flip sets the factor order in the question; the working line and the answer
        ' always put the squared variable first.
        If rnd.Next(0, 2) < 1 Then
            monst0 = men1 & "×" & men2
        Else
            monst0 = men2 & "×" & men1
        End If

        ' Multiplies numerators and denominators and reduces again. Sizes reach at most 9×9=81, so
        ' divisors up to 100 cover the greatest common divisor. Example: -3/2 times 4/3 gives
        ' -12/6, h2=6, so the result is -2 over 1, shown as -2x^y.
        b1 = a1 * b3
        b2 = a3 * b4
        h2 = 1
        For h = 1 To 100
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        b1 = b1 / h2
        b2 = b2 / h2


        ' A product of two nonzero coefficients is never 0, so the four cases cover every integer
        ' result; for ±1 the digit is dropped.
        If b2 = 1 Then
            Select Case b1
                Case Is < -1
                    mkota0 = b1.ToString & men4 & szuji3
                Case -1
                    mkota0 = "-" & men4 & szuji3
                Case 1
                    mkota0 = men4 & szuji3
                Case Is > 1
                    mkota0 = b1.ToString & men4 & szuji3
            End Select
        Else
            ' A fractional answer puts a plain minus before #n/d#, without the Í…Ì wrapper used on
            ' factors.
            If b1 < 0 Then
                mkota0 = "-" & "#" & Math.Abs(b1).ToString & "/" & b2.ToString & "#" & men4 & szuji3
            Else
                mkota0 = "#" & Math.Abs(b1).ToString & "/" & b2.ToString & "#" & men4 & szuji3
            End If
        End If

        ' The working line lists the coefficient factors, each ending in ×, then the two
        ' variables; a +1 coefficient contributes nothing. stkota2 is set empty because this
        ' exercise needs only two steps.
        stkota0 = szuji1 & szuji2 & men4 & "×" & szuji3
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Builds a division of a two-variable monomial by a one-variable monomial. Because a1 is made
    ''' as a2×a3, the quotient coefficient is always an integer. The working rewrites the division
    ''' as multiplication by the reciprocal, then as one fraction of expanded factors, then gives
    ''' the result.
    ''' </summary>
    Public Sub Siki27()

        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3 As Integer
        Dim m1, m2, mm3, szuji2, szuji3(3) As String
        m1 = ""
        m2 = ""
        mm3 = ""
        szuji2 = ""
        szuji3(0) = ""
        szuji3(1) = ""
        szuji3(2) = ""

        ' Next(0, 9) draws 0 to 8, so only the x/y and a/b sets occur here.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                mm3 = "x"
                szuji3(1) = "y"
            Case 8
                mm3 = "a"
                szuji3(1) = "b"
        End Select

        ' a2 and a3 are each ±1 to 9 with +1 allowed, so a1 = a2×a3 ranges over ±1 to ±81 and
        ' divides evenly by a2.
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If
        a1 = a2 * a3

        ' A coin flip picks which variable is cancelled: this branch divides by a2 times
        ' szuji3(1), leaving a3 times mm3, and the Else branch divides by a2 times mm3, leaving a3
        ' times szuji3(1).
        If rnd.Next(0, 2) < 1 Then
            ' szuji3(2) becomes the numerator of the expanded fraction, with |a1|, mm3 and
            ' szuji3(1) joined by ×; a coefficient of ±1 is left out. The sign is applied
            ' separately in stkota1.
            Select Case a1
                Case Is < -1
                    m1 = a1.ToString & mm3 & szuji3(1)
                    szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & szuji3(1)
                Case -1
                    m1 = "-" & mm3 & szuji3(1)
                    szuji3(2) = mm3 & "×" & " " & szuji3(1)
                Case 1
                    m1 = mm3 & szuji3(1)
                    szuji3(2) = mm3 & "×" & " " & szuji3(1)
                Case Is > 1
                    m1 = a1.ToString & mm3 & szuji3(1)
                    szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & szuji3(1)
            End Select

            ' m2 is the divisor as shown and szuji2 its reciprocal #1/…#, wrapped in Í…Ì with a
            ' leading minus when a2 is negative. szuji3(0) is the denominator of the expanded
            ' fraction.
            Select Case a2
                Case Is < -1

                    m2 = "(" & a2.ToString & szuji3(1) & ")"
                    szuji2 = "Í" & "-#1/" & (-1 * a2).ToString & szuji3(1) & "#Ì"
                    szuji3(0) = Math.Abs(a2).ToString & "×" & " " & szuji3(1)

                Case -1
                    m2 = "(-" & szuji3(1) & ")"
                    szuji2 = "Í" & "-#1/" & szuji3(1) & "#Ì"
                    szuji3(0) = szuji3(1)

                Case 1
                    m2 = "" & szuji3(1)
                    szuji2 = "#1/" & szuji3(1) & "#"
                    szuji3(0) = szuji3(1)

                Case Is > 1
                    m2 = a2.ToString & szuji3(1)
                    szuji2 = "#1/" & a2.ToString & szuji3(1) & "#"
                    szuji3(0) = Math.Abs(a2).ToString & "×" & " " & szuji3(1)

            End Select

            ' In the question the divisor keeps parentheses only when it is negative.
            monst0 = m1 & "÷" & m2

            ' The quotient keeps a3's sign, and for ±1 the digit is dropped.
            Select Case a3
                Case Is < -1
                    mkota0 = a3.ToString & mm3
                Case -1
                    mkota0 = "-" & mm3
                Case 1
                    mkota0 = mm3
                Case Is > 1
                    mkota0 = a3.ToString & mm3
            End Select

            stkota0 = m1 & "×" & szuji2
            ' a1×a2 equals a2²×a3, so its sign is a3's and matches the quotient. Example: a2=-2,
            ' a3=3 gives a1=-6, the question -6xy÷(-2y), stkota1 #6× x× y/2× y# and the answer 3x.
            If a1 * a2 < 0 Then
                stkota1 = "-" & "#" & szuji3(2) & "/" & szuji3(0) & "#"
            Else
                stkota1 = "#" & szuji3(2) & "/" & szuji3(0) & "#"
            End If
            stkota2 = mkota0

        Else

            ' Builds the numerator as in the first branch; only the divisor and quotient variables
            ' are swapped.
            Select Case a1
                Case Is < -1
                    m1 = a1.ToString & mm3 & szuji3(1)
                    szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & szuji3(1)
                Case -1
                    m1 = "-" & mm3 & szuji3(1)
                    szuji3(2) = mm3 & "×" & " " & szuji3(1)
                Case 1
                    m1 = mm3 & szuji3(1)
                    szuji3(2) = mm3 & "×" & " " & szuji3(1)
                Case Is > 1
                    m1 = a1.ToString & mm3 & szuji3(1)
                    szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & szuji3(1)
            End Select

            Select Case a2
                Case Is < -1

                    m2 = "(" & a2.ToString & mm3 & ")"
                    szuji2 = "Í" & "-#1/" & (-1 * a2).ToString & mm3 & "#Ì"
                    szuji3(0) = Math.Abs(a2).ToString & "×" & " " & mm3

                Case -1
                    m2 = "(-" & mm3 & ")"
                    szuji2 = "Í" & "-#1/" & mm3 & "#Ì"
                    szuji3(0) = mm3

                Case 1
                    m2 = "" & mm3
                    szuji2 = "#1/" & mm3 & "#"
                    szuji3(0) = mm3

                Case Is > 1
                    m2 = a2.ToString & mm3
                    szuji2 = "#1/" & a2.ToString & mm3 & "#"
                    szuji3(0) = Math.Abs(a2).ToString & "×" & " " & mm3

            End Select

            monst0 = m1 & "÷" & m2

            ' The quotient uses szuji3(1) here because mm3 was cancelled.
            Select Case a3
                Case Is < -1
                    mkota0 = a3.ToString & szuji3(1)
                Case -1
                    mkota0 = "-" & szuji3(1)
                Case 1
                    mkota0 = szuji3(1)
                Case Is > 1
                    mkota0 = a3.ToString & szuji3(1)
            End Select

            stkota0 = m1 & "×" & szuji2
            If a1 * a2 < 0 Then
                stkota1 = "-" & "#" & szuji3(2) & "/" & szuji3(0) & "#"
            Else
                stkota1 = "#" & szuji3(2) & "/" & szuji3(0) & "#"
            End If
            stkota2 = mkota0

        End If

    End Sub

    ''' <summary>
    ''' Builds a division of a squared-variable monomial a1·mm3^ by a2·mm3, giving a3·mm3; with a1 =
    ''' a2×a3 the quotient coefficient is an integer. The steps follow Siki27: multiply by the
    ''' reciprocal, write one expanded fraction, then give the result.
    ''' </summary>
    Public Sub Siki28()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3 As Integer
        Dim m1, m2, mm3, szuji2, szuji3(3) As String
        m1 = ""
        m2 = ""
        mm3 = ""
        szuji2 = ""
        szuji3(0) = ""
        szuji3(1) = ""
        szuji3(2) = ""

        ' Draws 0 to 8, so the variable is x in eight of nine draws and a otherwise.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                mm3 = "x"
                szuji3(1) = "y"
            Case 8
                mm3 = "a"
                szuji3(1) = "b"
        End Select

        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If
        a1 = a2 * a3

        ' The numerator expansion repeats mm3 twice for the squared variable, so -6x^ expands to
        ' 6× x× x, with the sign handled in stkota1.
        Select Case a1
            Case Is < -1
                m1 = a1.ToString & mm3 & "^"
                szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & mm3
            Case -1
                m1 = "-" & mm3 & "^"
                szuji3(2) = mm3 & "×" & " " & mm3
            Case 1
                m1 = mm3 & "^"
                szuji3(2) = mm3 & "×" & " " & mm3
            Case Is > 1
                m1 = a1.ToString & mm3 & "^"
                szuji3(2) = Math.Abs(a1).ToString & "×" & " " & mm3 & "×" & " " & mm3
        End Select


        Select Case a2
            Case Is < -1

                m2 = "(" & a2.ToString & mm3 & ")"
                szuji2 = "Í" & "-#1/" & (-1 * a2).ToString & mm3 & "#Ì"
                szuji3(0) = Math.Abs(a2).ToString & "×" & " " & mm3


            Case -1
                m2 = "(-" & mm3 & ")"
                szuji2 = "Í" & "-#1/" & mm3 & "#Ì"
                szuji3(0) = mm3

            Case 1
                m2 = "" & mm3
                szuji2 = "#1/" & mm3 & "#"
                szuji3(0) = mm3

            Case Is > 1
                m2 = a2.ToString & mm3
                szuji2 = "#1/" & a2.ToString & mm3 & "#"
                szuji3(0) = Math.Abs(a2).ToString & "×" & " " & mm3

        End Select

        monst0 = m1 & "÷" & m2

        Select Case a3
            Case Is < -1
                mkota0 = a3.ToString & mm3
            Case -1
                mkota0 = "-" & mm3
            Case 1
                mkota0 = mm3
            Case Is > 1
                mkota0 = a3.ToString & mm3
        End Select

        stkota0 = m1 & "×" & szuji2
        ' The sign test matches Siki27, since a1×a2 has a3's sign. Example: a2=3, a3=-2 gives
        ' -6x^÷3x, stkota1 -#6× x× x/3× x# and the answer -2x.
        If a1 * a2 < 0 Then
            stkota1 = "-" & "#" & szuji3(2) & "/" & szuji3(0) & "#"
        Else
            stkota1 = "#" & szuji3(2) & "/" & szuji3(0) & "#"
        End If
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Builds a product of two monomials in the same variable, a1·m2 times a2·m2, whose answer is
    ''' a1a2 times the squared form m3. The working line shows both coefficient factors followed by
    ''' m2×m2.
    ''' </summary>
    Public Sub Siki29()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3 As Integer
        Dim m1, m2, m3, m4, m5 As String
        Dim szuji1, szuji2, szuji3 As String

        m1 = ""
        m2 = ""
        m3 = ""
        m4 = ""
        m5 = ""
        szuji1 = ""
        szuji2 = ""
        szuji3 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m2 = "x"
                m3 = "x^"
                m4 = "y"
            Case 8
                m2 = "a"
                m3 = "a^"
                m4 = "b"
            Case 9
                m2 = "ab"
                m3 = "a^b^"
                m4 = "c"
        End Select

        ' Both coefficients are ±1 to 9, and a drawn +1 becomes -1, so neither is ever +1.
        ' Example: a1=-3, a2=4 gives (-3x)×4x, working (-3)×4×x×x and the answer -12x^.
        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        If a2 = 1 Then
            a2 = -1
        End If

        ' A negative coefficient is parenthesized in both the displayed factor and the working
        ' factor; a positive one is not.
        Select Case a1
            Case Is < -1
                m1 = "(" & a1.ToString & m2 & ")"
                szuji1 = "(" & a1.ToString & ")×"
            Case -1
                m1 = "(-" & m2 & ")"
                szuji1 = "(-1)×"
            Case 1
                m1 = m2
                szuji1 = ""
            Case Is > 1
                m1 = a1.ToString & m2
                szuji1 = a1.ToString & "×"
        End Select

        Select Case a2
            Case Is < -1
                m5 = "(" & a2.ToString & m2 & ")"
                szuji2 = "(" & a2.ToString & ")×"
            Case -1
                m5 = "(-" & m2 & ")"
                szuji2 = "(-1)×"
            Case 1
                m5 = m2
                szuji2 = ""
            Case Is > 1
                m5 = a2.ToString & m2
                szuji2 = a2.ToString & "×"
        End Select

        monst0 = m1 & "×" & m5

        a3 = a1 * a2

        ' a3 is never 0, so one case always applies; for -1 only a minus sign is shown.
        Select Case a3
            Case Is < -1
                mkota0 = a3.ToString & m3
            Case -1
                mkota0 = "-" & m3
            Case 1
                mkota0 = m3
            Case Is > 1
                mkota0 = a3.ToString & m3
        End Select

        stkota0 = szuji1 & szuji2 & m2 & "×" & m2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds the square of one monomial, the parenthesized a1·v followed by ^, whose answer is a1²
    ''' times the squared variable m3(1); the working line writes the factor times itself.
    ''' </summary>
    Public Sub Siki30()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2 As Integer
        Dim m1, m2, m3(2) As String

        m1 = ""
        m2 = ""
        m3(0) = ""
        m3(1) = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m3(0) = "x"
                m3(1) = "x^"
                m3(2) = "y"
            Case 8
                m3(0) = "a"
                m3(1) = "a^"
                m3(2) = "b"
            Case 9
                m3(0) = "ab"
                m3(1) = "a^b^"
                m3(2) = "c"
        End Select

        ' a1 is ±1 to 9 with +1 turned into -1, so a1² ranges from 1 to 81 and is always positive.
        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        If a2 = 1 Then
            a2 = -1
        End If

        ' Every case parenthesizes the factor, so the trailing ^ follows the whole
        ' coefficient-and-variable term.
        Select Case a1
            Case Is < -1
                m1 = "(" & a1.ToString & m3(0) & ")"
            Case -1
                m1 = "(-" & m3(0) & ")"
            Case 1
                m1 = "(" & m3(0) & ")"
            Case Is > 1
                m1 = "(" & a1.ToString & m3(0) & ")"
        End Select
        monst0 = m1 & "^"

        ' Example: a1=-3 gives the question (-3x)^, working (-3x)×(-3x) and the answer 9x^. When
        ' a1² is 1 (a1=-1) the digit is dropped.
        mkota0 = (a1 * a1).ToString & m3(1)
        If a1 * a1 = 1 Then
            mkota0 = m3(1)
        End If

        stkota0 = m1 & "×" & m1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (a1·m3)^ times a3·m4(1), in random order. The answer coefficient is a1²×a3, placed
    ''' before the squared variable m4(0) and then m4(1). The working line writes the squared factor
    ''' twice before the other factor.
    ''' </summary>
    Public Sub Siki31()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3 As Integer
        Dim m1, m2, m3, m4(2) As String

        m1 = ""
        m2 = ""
        m3 = ""
        m4(0) = ""
        m4(1) = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m3 = "x"
                m4(0) = "x^"
                m4(1) = "y"
            Case 8
                m3 = "a"
                m4(0) = "a^"
                m4(1) = "b"
            Case 9
                m3 = "ab"
                m4(0) = "a^b^"
                m4(1) = "c"
        End Select

        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        If a2 = 1 Then
            a2 = -1
        End If

        ' a3 is ±1 to 9 and, unlike a1, may be +1, in which case m2 is the bare variable.
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If

        Select Case a3
            Case Is < -1
                m2 = "(" & a3.ToString & m4(1) & ")"
            Case -1
                m2 = "(-" & m4(1) & ")"
            Case 1
                m2 = m4(1)
            Case Is > 1
                m2 = a3.ToString & m4(1)
        End Select

        Select Case a1
            Case Is < -1
                m1 = "(" & a1.ToString & m3 & ")"
            Case -1
                m1 = "(-" & m3 & ")"
            Case 1
                m1 = "(" & m3 & ")"
            Case Is > 1
                m1 = "(" & a1.ToString & m3 & ")"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = m1 & "^" & "×" & m2
        Else
            monst0 = m2 & "×" & m1 & "^"
        End If


        ' a1² is positive, so the answer takes a3's sign, and its size is at most 81×9=729.
        ' Example: a1=-2, a3=-3 gives 4×(-3)=-12, the answer -12x^y and the working
        ' (-2x)×(-2x)×(-3y).
        Select Case a1 * a1 * a3
            Case Is < -1
                mkota0 = (a1 * a1 * a3).ToString & m4(0) & m4(1)
            Case -1
                mkota0 = "-" & m4(0) & m4(1)
            Case 1
                mkota0 = m4(0) & m4(1)
            Case Is > 1
                mkota0 = (a1 * a1 * a3).ToString & m4(0) & m4(1)
        End Select

        stkota0 = m1 & "×" & m1 & "×" & m2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds a product of a2·m22 (the squared variable) and a1·m3 (the second variable) in random
    ''' order; the answer is a2a1 times m22 then m3. m2 first holds the base variable and is later
    ''' overwritten with the second factor's display text, so after that the variable must be read
    ''' from m22 or m3.
    ''' </summary>
    Public Sub Siki32()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3 As Integer
        Dim m1, m11, m2, m22, m3, m33 As String

        m1 = ""
        m11 = ""
        m2 = ""
        m22 = ""
        m3 = ""
        m33 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m2 = "x"
                m22 = "x^"
                m3 = "y"
            Case 8
                m2 = "a"
                m22 = "a^"
                m3 = "b"
            Case 9
                m2 = "ab"
                m22 = "a^b^"
                m3 = "c"
        End Select

        ' a2 is ±1 to 9 and never +1. a1, drawn later, may be +1, which leaves only m3 and an
        ' empty working factor.
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        If a2 = 1 Then
            a2 = -1
        End If
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If
        If a3 = 1 Then
            a3 = -1
        End If


        Select Case a2
            Case Is < -1
                m1 = "(" & a2.ToString & m22 & ")"
                m11 = "(" & a2.ToString & ")×"
            Case -1
                m1 = "(-" & m22 & ")"
                m11 = "(-1)×"
            Case 1
                m1 = m22
                m11 = ""
            Case Is > 1
                m1 = a2.ToString & m22
                m11 = a2.ToString & "×"
        End Select

        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If

        ' From here on m2 holds the second factor's display text rather than the variable.
        Select Case a1
            Case Is < -1
                m2 = "(" & a1.ToString & m3 & ")"
                m33 = "(" & a1.ToString & ")×"
            Case -1
                m2 = "(-" & m3 & ")"
                m33 = "(-1)×"
            Case 1
                m2 = m3
                m33 = ""
            Case Is > 1
                m2 = a1.ToString & m3
                m33 = a1.ToString & "×"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = m1 & "×" & m2
        Else
            monst0 = m2 & "×" & m1
        End If

        ' Example: a2=-3, a1=2 gives (-3x^)×2y, working (-3)×2×x^×y and the answer -6x^y.
        Select Case a2 * a1
            Case Is < -1
                mkota0 = (a2 * a1).ToString & m22 & m3
            Case -1
                mkota0 = "-" & m22 & m3
            Case 1
                mkota0 = m22 & m3
            Case Is > 1
                mkota0 = (a2 * a1).ToString & m22 & m3
        End Select

        stkota0 = m11 & m33 & m22 & "×" & m3
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds a product of two fractional-coefficient monomials in the same variable m2, with the
    ''' reduced product before m3 as the answer. It uses the same draw and reduction steps as
    ''' Siki26, but the second factor comes from the a2/a4 loop, so its coefficient is never an
    ''' integer.
    ''' </summary>
    Public Sub Siki33()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, a4, h As Integer
        Dim b1, b2, h2 As Integer
        Dim m1, m2, m3, m4, m5 As String
        Dim szuji1, szuji2, szuji3 As String
        m1 = ""
        m2 = ""
        m3 = ""
        m4 = ""
        m5 = ""
        szuji1 = ""
        szuji2 = ""
        szuji3 = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m2 = "x"
                m3 = "x^"
                m4 = "y"
            Case 8
                m2 = "a"
                m3 = "a^"
                m4 = "b"
            Case 9
                m2 = "ab"
                m3 = "a^b^"
                m4 = "c"
        End Select

        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If
        a3 = rnd.Next(1, 10)
        b1 = a1
        b2 = a3
        h2 = 1
        For h = 1 To 10
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        b1 = b1 / h2
        b2 = b2 / h2
        a1 = b1
        a3 = b2

        ' Repeats until a2/a4 in lowest terms has a denominator of at least 2, so the second
        ' factor always takes the fraction form.
        Do
            a2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a2 = -1 * a2
            End If
            a4 = rnd.Next(1, 10)
            b1 = a2
            b2 = a4
            h2 = 1
            For h = 1 To 10
                If b1 Mod h = 0 And b2 Mod h = 0 Then
                    h2 = h
                End If
            Next
            b1 = b1 / h2
            b2 = b2 / h2
        Loop While b2 = 1

        a2 = b1
        a4 = b2

        '最初の式
        If a3 = 1 Then
            ' The first factor may reduce to an integer (a3=1), and then only negatives and -1 are
            ' parenthesized.
            Select Case a1
                Case Is < -1
                    m1 = "(" & a1.ToString & m2 & ")"
                    szuji1 = "(" & a1.ToString & ")×"
                Case -1
                    m1 = "(" & "-" & m2 & ")"
                    szuji1 = "(-1)×"
                Case 1
                    m1 = m2
                    szuji1 = ""
                Case Is > 1
                    m1 = a1.ToString & m2
                    szuji1 = a1.ToString & "×"
            End Select
        Else
            ' Unlike Siki26, a positive fractional first factor here gets no Í…Ì wrapper.
            If a1 < 0 Then
                m1 = "Í" & "-" & "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & m2 & "Ì"
                szuji1 = "Í" & "-" & "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#Ì" & "×"
            Else
                m1 = "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & m2
                szuji1 = "#" & Math.Abs(a1).ToString & "/" & a3.ToString & "#" & "×"
            End If


        End If

        '二つ目の式
        If a4 = 1 Then
            Select Case a2
                Case Is < -1
                    m5 = "(" & a2.ToString & m2 & ")"
                    szuji2 = "(" & a2.ToString & ")×"
                Case -1
                    m5 = "(" & "-" & m2 & ")"
                    szuji2 = "(" & "-1" & ")×"
                Case 1
                    m5 = m2
                    szuji2 = ""
                Case Is > 1
                    m5 = a2.ToString & m2
                    szuji2 = a2.ToString & "×"
            End Select
        Else
            If a2 < 0 Then
                m5 = "Í" & "-" & "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#" & m2 & "Ì"
                szuji2 = "Í" & "-" & "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#Ì" & "×"
            Else
                m5 = "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#" & m2
                szuji2 = "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#" & "×"
            End If

        End If

        monst0 = m1 & "×" & m5

        ' The product is reduced as in Siki26. Example: -3/2·x times 4/3·x gives -12/6, reduced to
        ' -2, and the answer -2x^.
        b1 = a1 * a2
        b2 = a3 * a4
        h2 = 1
        For h = 1 To 100
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        b1 = b1 / h2
        b2 = b2 / h2

        If b2 = 1 Then
            Select Case b1
                Case Is < -1
                    mkota0 = b1.ToString & m3
                Case -1
                    mkota0 = "-" & m3
                Case 1
                    mkota0 = m3
                Case Is > 1
                    mkota0 = b1.ToString & m3
            End Select
        Else
            If b1 < 0 Then
                mkota0 = "-" & "#" & Math.Abs(b1).ToString & "/" & b2.ToString & "#" & m3
            Else
                mkota0 = "#" & Math.Abs(b1).ToString & "/" & b2.ToString & "#" & m3
            End If
        End If


        ' The working line shows both coefficient factors and then m2×m2.
        stkota0 = szuji1 & szuji2 & m2 & "×" & m2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds the square of one monomial with a fractional coefficient. The question is that factor
    ''' followed by Ò, the working is the factor times itself, and the answer is the squared
    ''' numerator over the squared denominator on the squared variable m3.
    ''' </summary>
    Public Sub Siki34()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, a4, h As Integer
        Dim b1, b2, h2 As Integer
        Dim m1, m2, m3, m4 As String
        m1 = ""
        m2 = ""
        m3 = ""
        m4 = ""


        Select Case rnd.Next(0, 10)
            Case 0 To 7
                m2 = "x"
                m3 = "x^"
                m4 = "y"
            Case 8
                m2 = "a"
                m3 = "a^"
                m4 = "b"
            Case 9
                m2 = "ab"
                m3 = "a^b^"
                m4 = "c"
        End Select

        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        If a1 = 1 Then
            a1 = -1
        End If
        a3 = rnd.Next(1, 10)
        b1 = a1
        b2 = a3
        h2 = 1
        For h = 1 To 10
            If b1 Mod h = 0 And b2 Mod h = 0 Then
                h2 = h
            End If
        Next
        b1 = b1 / h2
        b2 = b2 / h2
        a1 = b1
        a3 = b2

        ' Repeats until a2/a4 in lowest terms has a denominator of at least 2; this is the
        ' coefficient that gets squared.
        Do
            a2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a2 = -1 * a2
            End If
            a4 = rnd.Next(1, 10)
            b1 = a2
            b2 = a4
            h2 = 1
            For h = 1 To 10
                If b1 Mod h = 0 And b2 Mod h = 0 Then
                    h2 = h
                End If
            Next
            b1 = b1 / h2
            b2 = b2 / h2
        Loop While b2 = 1

        a2 = b1
        a4 = b2

        '最初の式
        If a4 = 1 Then
            Select Case a2
                Case Is < -1
                    m2 = "(" & a2.ToString & m2 & ")"
                Case -1
                    m2 = "(" & "-" & m2 & ")"
                Case 1
                    m2 = m2
                Case Is > 1
                    m2 = a2.ToString & m2
            End Select
        Else
            ' With a4 at least 2 after the loop, this fraction form is what gets built. m2 changes
            ' from the bare variable to the whole factor, wrapped in Í…Ì for either sign.
            If a2 < 0 Then
                m2 = "Í" & "-" & "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#" & m2 & "Ì"
            Else
                m2 = "Í" & "#" & Math.Abs(a2).ToString & "/" & a4.ToString & "#" & m2 & "Ì"
            End If
        End If

        monst0 = m2 & "Ò"


        ' No reduction is needed: a2 and a4 share no factor, so neither do their squares, and the
        ' square is positive, so no sign is written. Example: a2=-2, a4=3 gives Í-#2/3#xÌ and the
        ' answer #4/9#x^.
        mkota0 = "#" & Math.Abs(a2 * a2).ToString & "/" & (a4 * a4).ToString & "#" & m3

        stkota0 = m2 & "×" & m2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
