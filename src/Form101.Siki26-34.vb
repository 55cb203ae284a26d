' Generates random practice problems on monomials: products of two terms, quotients that come out
' exact, and squares, with integer or reduced fractional coefficients. Each Siki method calls
' syoki, sets miti(1) and the instruction in monst(0) ("Compute the following."), and draws every
' number and letter from rnd. It then fills the shared fields: monst0 with the problem text,
' mkota0 with the answer, and stkota0 to stkota2 with working lines. Every method overwrites the
' same fields, so only the values from the most recent call remain. Fractions are written as
' "#numerator/denominator#", and "^" after a letter stands for that letter multiplied by itself.
Option Strict On

Partial Public Class Form101
    Inherits Form

    '**************************************************************************


    Public Sub Siki26()


        '式の生成
        Call syoki()
        ' Siki26 builds (ra/rd)·x^ times (rc/rf)·y and its reduced product, with each coefficient
        ' cancelled to lowest terms before it is shown.
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc, rd, re, rf, ta, tb, tx As Integer

        Dim gk1, gk2, gk3, xb, yb, wk, gkx As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        wk = ""
        gkx = ""

        ' rnd.Next(0, 10) returns 0 to 9. The letters are therefore x and y 8 times in 10, a and b
        ' once, and ab and c once. xb holds the squared form of the first letter or letters.
        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select

        '1
        ra = rnd.Next(1, 10)
        ' A coin flip sets the sign, and +1 is then replaced by -1. ra is therefore drawn from
        ' -9..-1 or 2..9, though it can still become 1 after the reduction below.
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        rd = rnd.Next(1, 10)

        ta = ra
        tb = rd
        tx = 1
        ' tx ends as the largest i2 from 1 to 10 that divides both values. Both are at most 9 in
        ' magnitude, so this is their gcd. A negative ta still gives Mod 0 when divisible.
        ' Example: ra = -6, rd = 4 gives tx = 2, so the coefficient becomes -3/2.
        For i2 As Integer = 1 To 10

            If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                tx = i2

            End If

        Next
        ' tx divides both values exactly, so the Double division and CInt only convert back to
        ' Integer without rounding.
        ta = CInt(ta / tx)
        tb = CInt(tb / tx)
        ra = ta
        rd = tb


        '2
        Do
            ' The loop redraws until the reduced denominator is not 1, so this pair always ends as
            ' a proper fraction.
            rb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then rb = -1 * rb
            re = rnd.Next(1, 10)
            ta = rb
            tb = re
            tx = 1
            For i2 As Integer = 1 To 10

                If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                    tx = i2

                End If

            Next
            ta = CInt(ta / tx)
            tb = CInt(tb / tx)

        Loop While tb = 1

        rb = ta
        re = tb

        ' A reduced denominator of 1 means an integer coefficient. wk holds the same coefficient
        ' followed by "×" and opens the working line in stkota0. In the fraction branch the minus
        ' sign is written outside the "#…#" fraction.
        If rd = 1 Then
            Select Case ra
                Case Is < -1

                    gk1 = "(" & ra.ToString & xb & ")"

                    wk = "(" & ra.ToString & ")×"

                Case Is = -1

                    gk1 = "(-" & xb & ")"
                    wk = "(-1)×"

                Case Is = 1

                    gk1 = xb
                    wk = ""

                Case Is > 1

                    gk1 = "(" & ra.ToString & xb & ")"

                    wk = ra.ToString & "×"

            End Select


        Else
            If ra < 0 Then

                gk1 = "Í-#" & Math.Abs(ra).ToString & "/" & rd.ToString & "#" & xb & "Ì"

                wk = "Í-#" & Math.Abs(ra).ToString & "/" & rd.ToString & "#Ì×"

            Else

                gk1 = "Í#" & Math.Abs(ra).ToString & "/" & rd.ToString & "#" & xb & "Ì"

                wk = "#" & Math.Abs(ra).ToString & "/" & rd.ToString & "#×"
            End If


        End If

        ' This coefficient is reduced the same way, but +1 is not replaced here, so rc can be 1
        ' and then prints as the bare letter.
        rc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rc = -1 * rc
        rf = rnd.Next(1, 10)
        ta = rc
        tb = rf
        tx = 1
        For i2 As Integer = 1 To 10

            If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                tx = i2

            End If

        Next
        rc = CInt(ta / tx)
        rf = CInt(tb / tx)

        '2
        If rf = 1 Then
            Select Case rc
                Case Is < -1

                    gk2 = "(" & rc.ToString & yb & ")"
                    gkx = "(" & rc.ToString & ")×"

                Case Is = -1

                    gk2 = "(-" & yb & ")"
                    gkx = "(-1)×"

                Case Is = 1

                    gk2 = yb
                    gkx = ""

                Case Is > 1

                    gk2 = rc.ToString & yb
                    gkx = rc.ToString & "×"

            End Select


        Else
            If rc < 0 Then

                gk2 = "Í-#" & Math.Abs(rc).ToString & "/" & rf.ToString & "#" & yb & "Ì"

                gkx = "Í-#" & Math.Abs(rc).ToString & "/" & rf.ToString & "#Ì×"

            Else

                gk2 = "#" & Math.Abs(rc).ToString & "/" & rf.ToString & "#" & yb

                gkx = "#" & Math.Abs(rc).ToString & "/" & rf.ToString & "#×"
            End If


        End If

        ' A coin flip decides which factor is written first. The answer does not depend on the
        ' order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = gk1 & "×" & gk2
        Else
            monst0 = gk2 & "×" & gk1
        End If
        Dim ma, mc, x22 As Integer

        ' Numerators and denominators are multiplied and then cancelled by a gcd search up to 100,
        ' because the products can reach 81. Example: -3/2 times 4/9 gives ma = -12 and mc = 18.
        ' The gcd is 6, so the answer is "-#2/3#x^y".
        ma = ra * rc
        mc = rd * rf

        x22 = 1
        For i2 As Integer = 1 To 100

            If ma Mod i2 = 0 And mc Mod i2 = 0 Then

                x22 = i2

            End If

        Next
        ma = CInt(ma / x22)
        mc = CInt(mc / x22)
        ' When the cancelled denominator is 1, only the integer coefficient is kept, and ±1
        ' collapses to a bare sign.
        If mc = 1 Then
            Select Case ma
                Case Is < -1

                    mkota0 = ma.ToString & xb & yb

                Case Is = -1

                    mkota0 = "-" & xb & yb

                Case Is = 1

                    mkota0 = xb & yb

                Case Is > 1

                    mkota0 = ma.ToString & xb & yb

            End Select


        Else
            If ma < 0 Then

                mkota0 = "-#" & Math.Abs(ma).ToString & "/" & mc.ToString & "#" & xb & yb

            Else

                mkota0 = "#" & Math.Abs(ma).ToString & "/" & mc.ToString & "#" & xb & yb

            End If


        End If

        ' stkota0 lists the coefficient factors, then the letters, as a product. stkota1 repeats
        ' the answer.
        stkota0 = wk & gkx & xb & "×" & yb
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Siki27 divides ra·(two letters) by rb·(one letter), building the dividend so the quotient is
    ''' always rc times the remaining letter.
    ''' </summary>
    Public Sub Siki27()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx, gkx2, x3 As String
        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""
        gkx2 = ""
        x3 = ""

        ' rnd.Next(0, 9) returns 0 to 8, so a and b appear once in 9. This method has no ab case.
        Select Case rnd.Next(0, 9)

            Case 0 To 7

                gk3 = "x"
                xb = "y"

            Case 8

                gk3 = "a"
                xb = "b"


        End Select

        '1
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb

        rc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rc = -1 * rc

        ' ra is rb·rc, so the division is always exact. Example: rb = -3, rc = 4 gives the problem
        ' "-12xy÷(-3y)" and the answer "4x".
        ra = CInt(rb * rc)

        ' A coin flip picks the divisor letter. The first branch divides by the xb letter and
        ' leaves gk3; the second branch does the reverse.
        If rnd.Next(0, 2) < 1 Then
            Select Case ra
                Case Is < -1

                    gk1 = ra.ToString & gk3 & xb
                    gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & xb

                Case Is = -1

                    gk1 = "-" & gk3 & xb
                    gkx = gk3 & "× " & xb

                Case Is = 1

                    gk1 = gk3 & xb
                    gkx = gk3 & "× " & xb

                Case Is > 1

                    gk1 = ra.ToString & gk3 & xb
                    gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & xb
            End Select


            Select Case rb

                Case Is < -1

                    gk2 = "(" & rb.ToString & xb & ")"

                    ' gkx2 is the reciprocal of the divisor, with the minus sign placed outside
                    ' the fraction. stkota0 uses it to rewrite the division as a multiplication.
                    gkx2 = "Í-#1/" & (-1 * rb).ToString & xb & "#Ì"

                    x3 = Math.Abs(rb).ToString & "× " & xb

                Case Is = -1

                    gk2 = "(-" & xb & ")"

                    gkx2 = "Í-#1/" & xb & "#Ì"

                    x3 = xb

                Case Is = 1

                    gk2 = xb

                    gkx2 = "#1/" & xb & "#"

                    x3 = xb

                Case Is > 1

                    gk2 = rb.ToString & xb

                    gkx2 = "#1/" & rb.ToString & xb & "#"

                    x3 = Math.Abs(rb).ToString & "× " & xb
            End Select

            monst0 = gk1 & "÷" & gk2

            'cは係数
            Select Case rc

                Case Is < -1

                    mkota0 = rc.ToString & gk3

                Case Is = -1

                    mkota0 = "-" & gk3

                Case Is = 1

                    mkota0 = gk3

                Case Is > 1

                    mkota0 = rc.ToString & gk3

            End Select

            ' The division is rewritten as multiplication by the reciprocal. stkota1 then shows
            ' one fraction whose numerator and denominator are written out as factors, such as
            ' |ra|×x×y over |rb|×y.
            stkota0 = gk1 & "×" & gkx2

            ' The sign of ra·rb always equals the sign of rc, because ra·rb = rb²·rc. The sign on
            ' this fraction therefore agrees with the final answer.
            If ra * rb < 0 Then
                stkota1 = "-#" & gkx & "/" & x3 & "#"
            Else
                stkota1 = "#" & gkx & "/" & x3 & "#"
            End If

            stkota2 = mkota0
        Else

            Select Case ra
                Case Is < -1

                    gk1 = ra.ToString & gk3 & xb
                    gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & xb

                Case Is = -1

                    gk1 = "-" & gk3 & xb
                    gkx = gk3 & "× " & xb

                Case Is = 1

                    gk1 = gk3 & xb
                    gkx = gk3 & "× " & xb

                Case Is > 1

                    gk1 = ra.ToString & gk3 & xb
                    gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & xb
            End Select


            ' The divisor here uses gk3, so the quotient keeps the xb letter instead.
            Select Case rb

                Case Is < -1

                    gk2 = "(" & rb.ToString & gk3 & ")"

                    gkx2 = "Í-#1/" & (-1 * rb).ToString & gk3 & "#Ì"

                    x3 = Math.Abs(rb).ToString & "× " & gk3

                Case Is = -1

                    gk2 = "(-" & gk3 & ")"

                    gkx2 = "Í-#1/" & gk3 & "#Ì"

                    x3 = gk3

                Case Is = 1

                    gk2 = gk3

                    gkx2 = "#1/" & gk3 & "#"

                    x3 = gk3

                Case Is > 1

                    gk2 = rb.ToString & gk3

                    gkx2 = "#1/" & rb.ToString & gk3 & "#"

                    x3 = Math.Abs(rb).ToString & "× " & gk3
            End Select

            monst0 = gk1 & "÷" & gk2

            'cは係数
            Select Case rc

                Case Is < -1

                    mkota0 = rc.ToString & xb

                Case Is = -1

                    mkota0 = "-" & xb

                Case Is = 1

                    mkota0 = xb

                Case Is > 1

                    mkota0 = rc.ToString & xb

            End Select


            ' This branch fills stkota0, stkota1 and stkota2 with the same layout as the first
            ' one.
            stkota0 = gk1 & "×" & gkx2

            If ra * rb < 0 Then
                stkota1 = "-#" & gkx & "/" & x3 & "#"
            Else
                stkota1 = "#" & gkx & "/" & x3 & "#"
            End If

            stkota2 = mkota0

        End If

    End Sub

    ''' <summary>
    ''' Siki28 divides ra·x^ by rb·x, with ra = rb·rc, so the quotient is always rc·x.
    ''' </summary>
    Public Sub Siki28()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx, gkx2, x3 As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""
        gkx2 = ""
        x3 = ""

        Select Case rnd.Next(0, 9)

            Case 0 To 7

                gk3 = "x"
                yb = "y"

            Case 8

                gk3 = "a"
                yb = "b"

        End Select

        '1 
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb

        rc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rc = -1 * rc

        ' Example: rb = 2, rc = -5 gives ra = -10, the problem "-10x^÷2x" and the answer "-5x".
        ra = CInt(rb * rc)

        Select Case ra
            Case Is < -1

                gk1 = ra.ToString & gk3 & "^"
                ' gkx writes the squared letter out as the letter times itself, so the fraction in
                ' stkota1 shows a single letter cancelling.
                gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & gk3

            Case Is = -1

                gk1 = "-" & gk3 & "^"

                gkx = gk3 & "× " & gk3

            Case Is = 1

                gk1 = gk3 & "^"

                gkx = gk3 & "× " & gk3

            Case Is > 1

                gk1 = ra.ToString & gk3 & "^"

                gkx = Math.Abs(ra).ToString & "× " & gk3 & "× " & gk3

        End Select

        Select Case rb

            Case Is < -1

                gk2 = "(" & rb.ToString & gk3 & ")"

                gkx2 = "Í-#1/" & (-1 * rb).ToString & gk3 & "#Ì"

                x3 = Math.Abs(rb).ToString & "× " & gk3

            Case Is = -1

                gk2 = "(-" & gk3 & ")"

                gkx2 = "Í-#1/" & gk3 & "#Ì"

                x3 = gk3

            Case Is = 1

                gk2 = gk3

                gkx2 = "#1/" & gk3 & "#"

                x3 = gk3

            Case Is > 1

                gk2 = rb.ToString & gk3

                gkx2 = "#1/" & rb.ToString & gk3 & "#"

                x3 = Math.Abs(rb).ToString & "× " & gk3

        End Select

        monst0 = gk1 & "÷" & gk2

        'cは係数
        Select Case rc

            Case Is < -1

                mkota0 = rc.ToString & gk3

            Case Is = -1

                mkota0 = "-" & gk3

            Case Is = 1

                mkota0 = gk3

            Case Is > 1

                mkota0 = rc.ToString & gk3

        End Select

        stkota0 = gk1 & "×" & gkx2

        ' The sign on the stkota1 fraction is the sign of rb²·rc, which matches the sign of the
        ' answer.
        If ra * rb < 0 Then
            stkota1 = "-#" & gkx & "/" & x3 & "#"
        Else
            stkota1 = "#" & gkx & "/" & x3 & "#"
        End If

        stkota2 = mkota0

    End Sub


    ''' <summary>
    ''' Siki29 multiplies two integer-coefficient monomials in the same letter, so the answer
    ''' carries the squared form xb.
    ''' </summary>
    Public Sub Siki29()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, mcc As Integer

        Dim gk1, gk2, gk3, xb, yb, wk, gkx, gky As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        wk = ""
        gkx = ""
        gky = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select

        '1
        ra = rnd.Next(1, 10)
        ' As in the other methods, +1 is replaced by -1. Both ra and rb lie in -9..-1 or 2..9 and
        ' are never reduced.
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        '2
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb
        If rb = 1 Then rb = -1


        Select Case ra
            Case Is < -1

                gk1 = "(" & ra.ToString & gk3 & ")"

                gkx = "(" & ra.ToString & ")×"

            Case Is = -1

                gk1 = "(-" & gk3 & ")"
                gkx = "(-1)×"

            Case Is = 1

                gk1 = gk3
                gkx = ""

            Case Is > 1

                gk1 = ra.ToString & gk3

                gkx = ra.ToString & "×"

        End Select

        Select Case rb

            Case Is < -1

                gk2 = "(" & rb.ToString & gk3 & ")"

                gky = "(" & rb.ToString & ")×"

            Case Is = -1

                gk2 = "(-" & gk3 & ")"
                gky = "(-1)×"

            Case Is = 1

                gk2 = gk3
                gky = ""

            Case Is > 1

                gk2 = rb.ToString & gk3

                gky = rb.ToString & "×"

        End Select

        monst0 = gk1 & "×" & gk2

        ' mcc can range from -81 to 81, never 0, and has no denominator. Example: ra = -3, rb = 4
        ' gives "(-3x)×4x" and the answer "-12x^".
        mcc = CInt(ra * rb)

        'mccは係数
        Select Case mcc

            Case Is < -1

                mkota0 = mcc.ToString & xb

            Case Is = -1

                mkota0 = "-" & xb

            Case Is = 1

                mkota0 = xb

            Case Is > 1

                mkota0 = mcc.ToString & xb

        End Select

        ' The working line lists both coefficients first, then the letter twice, for example
        ' "(-3)×4×x×x".
        stkota0 = gkx & gky & gk3 & "×" & gk3

        stkota1 = mkota0

        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Siki30 squares a single integer-coefficient monomial shown in parentheses.
    ''' </summary>
    Public Sub Siki30()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select

        '1
        ra = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        '2
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb
        If rb = 1 Then rb = -1

        Select Case ra
            Case Is < -1

                gk1 = "(" & ra.ToString & gk3 & ")"


            Case Is = -1

                gk1 = "(-" & gk3 & ")"

            Case Is = 1

                gk1 = "(" & gk3 & ")"

            Case Is > 1

                gk1 = "(" & ra.ToString & gk3 & ")"

        End Select


        monst0 = gk1 & "^"

        ' ra is never 0, so ra·ra is always positive. It equals 1 only when ra = -1, and then the
        ' coefficient is dropped. Example: ra = -3 gives "(-3x)^" and the answer "9x^".
        mkota0 = CInt(ra * ra).ToString & xb

        If CInt(ra * ra) = 1 Then

            mkota0 = xb

        End If


        ' The working line writes the square as the parenthesised term times itself.
        stkota0 = gk1 & "×" & gk1
        stkota1 = mkota0

        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Siki31 multiplies the square of an x term by a y term, so the answer's coefficient is
    ''' ra²·rc.
    ''' </summary>
    Public Sub Siki31()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select

        '1
        ra = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        '2
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb
        If rb = 1 Then rb = -1
        '3
        rc = rnd.Next(1, 10)
        ' Unlike ra and rb, rc may be +1, in which case gk2 is the bare letter.
        If rnd.Next(0, 2) < 1 Then rc = -1 * rc

        Select Case rc
            Case Is < -1

                gk2 = "(" & rc.ToString & yb & ")"


            Case Is = -1

                gk2 = "(-" & yb & ")"

            Case Is = 1

                gk2 = yb

            Case Is > 1

                gk2 = rc.ToString & yb

        End Select

        Select Case ra
            Case Is < -1

                gk1 = "(" & ra.ToString & gk3 & ")"


            Case Is = -1

                gk1 = "(-" & gk3 & ")"

            Case Is = 1

                gk1 = "(" & gk3 & ")"

            Case Is > 1

                gk1 = "(" & ra.ToString & gk3 & ")"

        End Select

        ' A coin flip decides whether the squared factor or the y factor comes first. The "^"
        ' stays attached to gk1 in both orders.
        If rnd.Next(0, 2) < 1 Then
            monst0 = gk1 & "^×" & gk2
        Else
            monst0 = gk2 & "×" & gk1 & "^"
        End If


        ' Example: ra = 2, rc = -1 gives ra·ra·rc = -4, so the answer is "-4x^y".
        Select Case CInt(ra * ra * rc)

            Case Is < -1

                mkota0 = CInt(ra * ra * rc).ToString & xb & yb

            Case Is = -1

                mkota0 = "-" & xb & yb

            Case Is = 1

                mkota0 = xb & yb

            Case Is > 1

                mkota0 = CInt(ra * ra * rc).ToString & xb & yb

        End Select


        ' The working line expands the square into two copies of gk1 before the y factor.
        stkota0 = gk1 & "×" & gk1 & "×" & gk2

        stkota1 = mkota0

        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Siki32 multiplies ra·x^ by rc·y using integer coefficients only, so no reduction step is
    ''' needed.
    ''' </summary>
    Public Sub Siki32()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx, gky1, gky2 As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""
        gky1 = ""
        gky2 = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select

        ra = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1
        '2
        rb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rb = -1 * rb
        If rb = 1 Then rb = -1

        Select Case ra
            Case Is < -1

                gk1 = "(" & ra.ToString & xb & ")"
                gky1 = "(" & ra.ToString & ")×"

            Case Is = -1

                gk1 = "(-" & xb & ")"
                gky1 = "(-1)×"

            Case Is = 1

                gk1 = xb
                gky1 = ""

            Case Is > 1

                gk1 = ra.ToString & xb
                gky1 = ra.ToString & "×"

        End Select
        '3
        rc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then rc = -1 * rc


        Select Case rc
            Case Is < -1

                gk2 = "(" & rc.ToString & yb & ")"
                gky2 = "(" & rc.ToString & ")×"

            Case Is = -1

                gk2 = "(-" & yb & ")"
                gky2 = "(-1)×"

            Case Is = 1

                gk2 = yb
                gky2 = ""

            Case Is > 1

                gk2 = rc.ToString & yb
                gky2 = rc.ToString & "×"

        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = gk1 & "×" & gk2
        Else
            monst0 = gk2 & "×" & gk1
        End If


        ' The answer's coefficient is ra·rc, ranging over ±81. Example: ra = -2, rc = 3 gives
        ' "-6x^y".
        Select Case CInt(ra * rc)

            Case Is < -1

                mkota0 = CInt(ra * rc).ToString & xb & yb

            Case Is = -1

                mkota0 = "-" & xb & yb

            Case Is = 1

                mkota0 = xb & yb

            Case Is > 1

                mkota0 = CInt(ra * rc).ToString & xb & yb

        End Select

        ' gky1 and gky2 list the coefficients with "×", followed by the letter parts, matching the
        ' layout used in Siki26.
        stkota0 = gky1 & gky2 & xb & "×" & yb

        stkota1 = mkota0

        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Siki33 multiplies two fractional-coefficient monomials in the same letter and reduces the
    ''' product's coefficient.
    ''' </summary>
    Public Sub Siki33()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc, rd, ta, tb, tx As Integer

        Dim gk1, gk2, gk3, xb, yb, wk, gkx As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        wk = ""
        gkx = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select


        '1
        ra = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        '*****************************************************************************************


        '2
        rc = rnd.Next(1, 10)

        ' The first coefficient is reduced by the same 1-to-10 gcd search. It may reduce to an
        ' integer, because rc can become 1.
        ta = ra
        tb = rc
        tx = 1
        For i2 As Integer = 1 To 10

            If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                tx = i2

            End If

        Next

        ta = CInt(ta / tx)
        tb = CInt(tb / tx)
        ra = ta
        rc = tb


        '2
        Do
            ' The second coefficient is redrawn until its reduced denominator rd is at least 2.
            rb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then rb = -1 * rb
            rd = rnd.Next(1, 10)
            ta = rb
            tb = rd
            tx = 1
            For i2 As Integer = 1 To 10

                If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                    tx = i2

                End If

            Next
            ta = CInt(ta / tx)
            tb = CInt(tb / tx)

        Loop While tb = 1

        rb = ta
        rd = tb


        ' The sign goes outside the fraction. wk is the coefficient followed by "×", for use in
        ' the working line.
        If rc = 1 Then
            Select Case ra
                Case Is < -1

                    gk1 = "(" & ra.ToString & gk3 & ")"

                    wk = "(" & ra.ToString & ")×"

                Case Is = -1

                    gk1 = "(-" & gk3 & ")"
                    wk = "(-1)×"

                Case Is = 1

                    gk1 = gk3
                    wk = ""

                Case Is > 1

                    gk1 = ra.ToString & gk3

                    wk = ra.ToString & "×"

            End Select


        Else
            If ra < 0 Then

                gk1 = "Í-#" & Math.Abs(ra).ToString & "/" & rc.ToString & "#" & gk3 & "Ì"

                wk = "Í-#" & Math.Abs(ra).ToString & "/" & rc.ToString & "#Ì×"

            Else

                gk1 = "#" & Math.Abs(ra).ToString & "/" & rc.ToString & "#" & gk3

                wk = "#" & Math.Abs(ra).ToString & "/" & rc.ToString & "#×"
            End If


        End If


        'b要素生成終了

        If rd = 1 Then
            Select Case rb
                Case Is < -1

                    gk2 = "(" & rb.ToString & gk3 & ")"

                    gkx = "(" & rb.ToString & ")×"

                Case Is = -1

                    gk2 = "(-" & gk3 & ")"
                    gkx = "(-1)×"

                Case Is = 1

                    gk2 = gk3
                    gkx = ""

                Case Is > 1

                    gk2 = rb.ToString & gk3

                    gkx = rb.ToString & "×"

            End Select


        Else
            If rb < 0 Then

                gk2 = "Í-#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#" & gk3 & "Ì"

                gkx = "Í-#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#Ì×"

            Else

                gk2 = "#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#" & gk3

                gkx = "#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#×"
            End If


        End If


        monst0 = gk1 & "×" & gk2

        Dim rhk, rhb, rhX As Integer

        ' Example: -4/6 reduces to -2/3, and with 3/4 the products are rhk = -6 and rhb = 12. The
        ' gcd is 6, giving "-#1/2#x^".
        rhk = CInt(ra * rb)
        rhb = CInt(rc * rd)

        rhX = 1

        For i2 As Integer = 1 To 100

            If rhk Mod i2 = 0 And rhb Mod i2 = 0 Then

                rhX = i2

            End If

        Next

        rhk = CInt(rhk / rhX)
        rhb = CInt(rhb / rhX)

        ' Even though rd is at least 2, the product can still cancel to a whole number. For
        ' example, 2/1 times 1/2 gives rhb = 1 and the answer "x^".
        If rhb = 1 Then

            Select Case rhk
                Case Is < -1

                    mkota0 = rhk.ToString & xb

                Case Is = -1

                    mkota0 = "-" & xb

                Case Is = 1

                    mkota0 = xb

                Case Is > 1

                    mkota0 = rhk.ToString & xb

            End Select


        Else
            If rhk < 0 Then

                mkota0 = "-#" & Math.Abs(rhk).ToString & "/" & rhb.ToString & "#" & xb

            Else

                mkota0 = "#" & Math.Abs(rhk).ToString & "/" & rhb.ToString & "#" & xb

            End If


        End If

        ' The working line lists both coefficient factors, then the letter twice.
        stkota0 = wk & gkx & gk3 & "×" & gk3

        stkota1 = mkota0

        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Siki34 squares a single fractional-coefficient monomial, written with a trailing "Ò" in the
    ''' problem text, and gives the squared coefficient.
    ''' </summary>
    Public Sub Siki34()


        '式の生成
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ra, rb, rc, rd, ta, tb, tx As Integer

        Dim gk1, gk2, gk3, xb, yb, gkx As String

        gk1 = ""
        gk2 = ""
        gk3 = ""

        xb = ""
        yb = ""

        gkx = ""

        Select Case rnd.Next(0, 10)

            Case 0 To 7

                gk3 = "x"
                xb = "x^"
                yb = "y"

            Case 8

                gk3 = "a"
                xb = "a^"
                yb = "b"

            Case 9

                gk3 = "ab"
                xb = "a^b^"
                yb = "c"

        End Select


        '1
        ra = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ra = -1 * ra
        If ra = 1 Then ra = -1

        '*****************************************************************************************


        '2
        rc = rnd.Next(1, 10)

        ta = ra
        tb = rc
        tx = 1
        For i2 As Integer = 1 To 10

            If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                tx = i2

            End If

        Next

        ta = CInt(ta / tx)
        tb = CInt(tb / tx)
        ra = ta
        rc = tb


        '2
        Do
            ' The loop guarantees a reduced denominator rd of at least 2, so the coefficient in
            ' gk2 is always a fraction.
            rb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then rb = -1 * rb
            rd = rnd.Next(1, 10)
            ta = rb
            tb = rd
            tx = 1
            For i2 As Integer = 1 To 10

                If ta Mod i2 = 0 And tb Mod i2 = 0 Then

                    tx = i2

                End If

            Next
            ta = CInt(ta / tx)
            tb = CInt(tb / tx)

        Loop While tb = 1

        rb = ta
        rd = tb


        If rd = 1 Then
            Select Case rb
                Case Is < -1

                    gk2 = "(" & rb.ToString & gk3 & ")"

                Case Is = -1

                    gk2 = "(-" & gk3 & ")"

                Case Is = 1

                    gk2 = gk3

                Case Is > 1

                    gk2 = rb.ToString & gk3

            End Select


        Else
            If rb < 0 Then

                gk2 = "Í-#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#" & gk3 & "Ì"

            Else

                gk2 = "Í#" & Math.Abs(rb).ToString & "/" & rd.ToString & "#" & gk3 & "Ì"

            End If


        End If


        monst0 = gk2 & "Ò"

        ' rb/rd is already in lowest terms, so rb² over rd² needs no further cancelling. Math.Abs
        ' leaves the square's value unchanged. Example: -2/3 gives "#4/9#" followed by xb.
        mkota0 = "#" & Math.Abs(CInt(rb * rb)).ToString & "/" & CInt(rd * rd).ToString & "#" & xb

        ' The working line writes the square as the term times itself.
        stkota0 = gk2 & "×" & gk2

        stkota1 = mkota0

        stkota2 = ""
    End Sub

End Class
