' Builds six randomly generated exercises on multiplying and dividing monomials, one per Siki
' method. Each method calls syoki, sets miti(1) and the instruction text in monst(0), and picks a
' letter set. It then draws signed coefficients in a Do loop until they meet that method's bounds,
' and renders each term as a string. The expression to solve goes to monst0, and the same
' expression with each division rewritten as multiplication by a reciprocal goes to stkota0. The
' simplified result goes to mkota0, is copied to stkota1, and stkota2 is cleared; Siki70 and
' Siki71 reduce fractional coefficients with trial-divisor loops, while Siki72 to Siki75 choose
' integers so the quotient is exact.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Generates a ÷ b × c in one of four orders. a has a fractional coefficient times by0 squared
    ''' times bz0, b is a squared monomial in by0, and c is a fractional multiple of bz0. The by0
    ''' factors cancel, so the answer is a coefficient times bz0 squared.
    ''' </summary>
    Sub Siki70()
        Dim ax As Integer
        Dim ay As Integer
        Dim az As Integer
        Dim axy As Integer
        Dim axz As Integer
        Dim bx As Integer
        Dim by As Integer
        Dim bz As Integer
        Dim bxy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim cz As Integer
        Dim dx As Integer
        Dim dy As Integer
        Dim dz As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String
        Dim gcd As Integer

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""

        ' Even odds for the letter set: draws 0 to 4 use x and y, and 5 to 9 use a and b. Only by0
        ' and bz0 reach the output strings.
        Select Case rnd.Next(0, 10)
            Case 0 To 4
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 5 To 9
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        ' Redraws all six values until the answer's reduced numerator and denominator are both
        ' under 100 in size. Numerators ax, bx and cx are 1 to 9 with a random sign, and
        ' denominators az, by and cz are 1 to 9. No coefficient can be zero.
        Do
            ax = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            az = rnd.Next(1, 10)
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            by = rnd.Next(1, 10)
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
            cz = rnd.Next(1, 10)
            ' Dividing by b multiplies by its squared reciprocal, so the answer coefficient is
            ' (ax/az)·(cx/cz)·(by/bx)². Magnitudes reach 9·9·81 = 6561 before reduction.
            dx = ax * cx * by * by
            dz = az * cz * bx * bx
            gcd = 1
            ' Keeps the largest n up to 1000 that divides both. VB Mod returns 0 on exact division
            ' whatever the signs, so negative values reduce correctly. These reduced values only
            ' feed the loop test; the answer is recomputed after the terms are reduced.
            For n As Integer = 1 To 1000
                If dx Mod n = 0 And dz Mod n = 0 Then gcd = n
            Next
            dx = dx / gcd
            dz = dz / gcd
        Loop Until Math.Abs(dx) < 100 And Math.Abs(dz) < 100
        ' Reduces ax/az. Both are at most 9 in size, so trying divisors 1 to 10 finds the full
        ' gcd. Example: ax=-6, az=4 gives gcd 2, so ax=-3 and az=2.
        dy = ax
        dz = az
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        ax = dy / gcd
        az = dz / gcd

        ' For whole coefficients, 1 prints nothing and -1 only a minus. Other negatives are
        ' parenthesized so the term can follow × or ÷. Fractions are written as
        ' #numerator/denominator# with the sign in front, and a negative fraction is wrapped in
        ' the Í and Ì markers.
        If az = 1 Then
            Select Case ax
                Case Is < -1
                    a = "(" & ax.ToString & by0 & "^" & bz0 & ")"
                Case -1
                    a = "(-" & by0 & "^" & bz0 & ")"
                Case 1
                    a = by0 & "^" & bz0
                Case Is > 1
                    a = ax.ToString & by0 & "^" & bz0
            End Select
        Else
            If ax < 0 Then
                a = "Í" & "-#" & Math.Abs(ax).ToString & "/" & az.ToString & "#" & by0 & "^" & bz0 & "Ì"
            Else
                a = "#" & Math.Abs(ax).ToString & "/" & az.ToString & "#" & by0 & "^" & bz0
            End If
        End If


        ' Same reduction for b's coefficient bx/by, which is at most 9 in size on both sides.
        dy = bx
        dz = by
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        bx = dy / gcd
        by = dz / gcd

        ' b is squared as a whole, so whole coefficients other than 1 keep the number inside the
        ' parentheses, as in (3x)^. A fractional b gets the Í…ÌÒ wrapping whatever its sign.
        If by = 1 Then
            Select Case bx
                Case Is < -1
                    b = "(" & bx.ToString & by0 & ")^"
                Case -1
                    b = "(-" & by0 & ")^"
                Case 1
                    b = by0 & "^"
                Case Is > 1
                    b = "(" & bx.ToString & by0 & ")^"
            End Select
        Else
            If bx < 0 Then
                b = "Í" & "-#" & Math.Abs(bx).ToString & "/" & by.ToString & "#" & by0 & "ÌÒ"
            Else
                b = "Í" & "#" & Math.Abs(bx).ToString & "/" & by.ToString & "#" & by0 & "ÌÒ"
            End If
        End If
        ' g is the reciprocal of b used in stkota0: (by/bx)² over by0 squared. It never has a
        ' minus sign because the coefficient is squared. Example: bx=-2, by=3 gives #9/4x^#. When
        ' |bx| is 1 the 1 is left out of the denominator.
        If by = 1 Then
            g = "#1/" & (bx * bx).ToString & by0 & "^#"
            If Math.Abs(bx) = 1 Then g = "#1/" & by0 & "^#"
        Else
            g = "#" & (by * by).ToString & "/" & (bx * bx).ToString & by0 & "^#"
            If Math.Abs(bx) = 1 Then g = "Í" & "#" & (by * by).ToString & "/" & by0 & "^#" & "Ì"
        End If

        ' Reduces c's coefficient cx/cz the same way before it is formatted like a, but with bz0
        ' as its letter.
        dy = cx
        dz = cz
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        cx = dy / gcd
        cz = dz / gcd

        If cz = 1 Then
            Select Case cx
                Case Is < -1
                    c = "(" & cx.ToString & bz0 & ")"
                Case -1
                    c = "(-" & bz0 & ")"
                Case 1
                    c = bz0
                Case Is > 1
                    c = cx.ToString & bz0
            End Select
        Else
            If cx < 0 Then
                c = "Í" & "-#" & Math.Abs(cx).ToString & "/" & cz.ToString & "#" & bz0 & "Ì"
            Else
                c = "#" & Math.Abs(cx).ToString & "/" & cz.ToString & "#" & bz0
            End If
        End If

        ' Four equally likely orders. stkota0 mirrors monst0 term for term, with ÷ b replaced by ×
        ' g in the same position.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = a & "÷" & b & "×" & c
                Me.stkota0 = a & "×" & g & "×" & c
            Case 1
                monst0 = a & "×" & c & "÷" & b
                Me.stkota0 = a & "×" & c & "×" & g
            Case 2
                monst0 = c & "÷" & b & "×" & a
                Me.stkota0 = c & "×" & g & "×" & a
            Case 3
                monst0 = c & "×" & a & "÷" & b
                Me.stkota0 = c & "×" & a & "×" & g
        End Select

        ' Recomputes the coefficient from the reduced terms. The ratio is unchanged, so the fully
        ' reduced parts are no larger than the values the Do loop accepted, and both stay under
        ' 100. A negative denominator would have its sign moved onto the numerator.
        dx = ax * cx * by * by
        dz = az * cz * bx * bx
        If dz < 0 Then
            dx = -1 * dx
            dz = -1 * dz
        End If
        gcd = 1
        ' dz is at least 1, so this loop runs and finds the full gcd. Worked example: ax=2, az=1,
        ' bx=-2, by=3, cx=3, cz=1 gives 54/4, gcd 2, and the answer #27/2#y^.
        For n As Integer = 1 To dz
            If dx Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        dx = dx / gcd
        dz = dz / gcd
        ' Because bz0 follows, a coefficient of 1 becomes an empty string and -1 a lone minus.
        ' Fractions keep the sign outside the # pair.
        If dz = 1 Then
            Select Case dx
                Case Is < -1
                    e = dx.ToString
                Case -1
                    e = "-"
                Case 1
                    e = ""
                Case Is > 1
                    e = dx.ToString
            End Select
        Else
            If dx < 0 Then
                e = "-#" & Math.Abs(dx).ToString & "/" & dz.ToString & "#"
            Else
                e = "#" & Math.Abs(dx).ToString & "/" & dz.ToString & "#"
            End If
        End If
        ' The answer is the coefficient followed by bz0 squared.
        Me.mkota0 = e & bz0 & "^"
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same draws, acceptance test and reductions as Siki70. Here b and its reciprocal g contain
    ''' both letters, so a ÷ b × c cancels every letter and the answer is a bare number.
    ''' </summary>
    Sub Siki71()
        Dim ax As Integer
        Dim ay As Integer
        Dim az As Integer
        Dim axy As Integer
        Dim axz As Integer
        Dim bx As Integer
        Dim by As Integer
        Dim bz As Integer
        Dim bxy As Integer
        Dim cx As Integer
        Dim cy As Integer
        Dim cz As Integer
        Dim dx As Integer
        Dim dy As Integer
        Dim dz As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String
        Dim gcd As Integer

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 5 To 9
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        ' Same acceptance test as Siki70: the answer's reduced numerator and denominator must each
        ' be under 100 in size.
        Do
            ax = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            az = rnd.Next(1, 10)
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            by = rnd.Next(1, 10)
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
            cz = rnd.Next(1, 10)
            dx = ax * cx * by * by
            dz = az * cz * bx * bx
            gcd = 1
            For n As Integer = 1 To 1000
                If dx Mod n = 0 And dz Mod n = 0 Then gcd = n
            Next
            dx = dx / gcd
            dz = dz / gcd
        Loop Until Math.Abs(dx) < 100 And Math.Abs(dz) < 100
        dy = ax
        dz = az
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        ax = dy / gcd
        az = dz / gcd

        If az = 1 Then
            Select Case ax
                Case Is < -1
                    a = "(" & ax.ToString & by0 & "^" & bz0 & ")"
                Case -1
                    a = "(-" & by0 & "^" & bz0 & ")"
                Case 1
                    a = by0 & "^" & bz0
                Case Is > 1
                    a = ax.ToString & by0 & "^" & bz0
            End Select
        Else
            If ax < 0 Then
                a = "Í" & "-#" & Math.Abs(ax).ToString & "/" & az.ToString & "#" & by0 & "^" & bz0 & "Ì"
            Else
                a = "#" & Math.Abs(ax).ToString & "/" & az.ToString & "#" & by0 & "^" & bz0
            End If
        End If


        dy = bx
        dz = by
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        bx = dy / gcd
        by = dz / gcd

        ' Every whole-coefficient case, 1 included, is parenthesized because the two-letter
        ' product is squared as a unit.
        If by = 1 Then
            Select Case bx
                Case Is < -1
                    b = "(" & bx.ToString & by0 & bz0 & ")^"
                Case -1
                    b = "(-" & by0 & bz0 & ")^"
                Case 1
                    b = "(" & by0 & bz0 & ")^"
                Case Is > 1
                    b = "(" & bx.ToString & by0 & bz0 & ")^"
            End Select
        Else
            If bx < 0 Then
                b = "Í" & "-#" & Math.Abs(bx).ToString & "/" & by.ToString & "#" & by0 & bz0 & "ÌÒ"
            Else
                b = "Í" & "#" & Math.Abs(bx).ToString & "/" & by.ToString & "#" & by0 & bz0 & "ÌÒ"
            End If
        End If
        ' g is b's reciprocal and is always positive: (by/bx)² over by0 squared times bz0 squared,
        ' with the 1 omitted when |bx| is 1.
        If by = 1 Then
            g = "#1/" & (bx * bx).ToString & by0 & "^" & bz0 & "^#"
            If Math.Abs(bx) = 1 Then g = "#1/" & by0 & "^" & bz0 & "^#"
        Else
            g = "#" & (by * by).ToString & "/" & (bx * bx).ToString & by0 & "^" & bz0 & "^#"
            If Math.Abs(bx) = 1 Then g = "Í" & "#" & (by * by).ToString & "/" & by0 & "^" & bz0 & "^#" & "Ì"
        End If

        dy = cx
        dz = cz
        gcd = 1
        For n As Integer = 1 To 10
            If dy Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        cx = dy / gcd
        cz = dz / gcd

        If cz = 1 Then
            Select Case cx
                Case Is < -1
                    c = "(" & cx.ToString & bz0 & ")"
                Case -1
                    c = "(-" & bz0 & ")"
                Case 1
                    c = bz0
                Case Is > 1
                    c = cx.ToString & bz0
            End Select
        Else
            If cx < 0 Then
                c = "Í" & "-#" & Math.Abs(cx).ToString & "/" & cz.ToString & "#" & bz0 & "Ì"
            Else
                c = "#" & Math.Abs(cx).ToString & "/" & cz.ToString & "#" & bz0
            End If
        End If

        ' stkota0 keeps each term in place and swaps only ÷ b for × g.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = a & "÷" & b & "×" & c
                Me.stkota0 = a & "×" & g & "×" & c
            Case 1
                monst0 = a & "×" & c & "÷" & b
                Me.stkota0 = a & "×" & c & "×" & g
            Case 2
                monst0 = c & "÷" & b & "×" & a
                Me.stkota0 = c & "×" & g & "×" & a
            Case 3
                monst0 = c & "×" & a & "÷" & b
                Me.stkota0 = c & "×" & a & "×" & g
        End Select

        dx = ax * cx * by * by
        dz = az * cz * bx * bx
        If dz < 0 Then
            dx = -1 * dx
            dz = -1 * dz
        End If
        gcd = 1
        For n As Integer = 1 To dz
            If dx Mod n = 0 And dz Mod n = 0 Then gcd = n
        Next
        dx = dx / gcd
        dz = dz / gcd
        ' No letters follow the coefficient, so 1 and -1 must be written as digits. This differs
        ' from Siki70, where they shrink to an empty string or a minus.
        If dz = 1 Then
            Select Case dx
                Case Is < -1
                    e = dx.ToString
                Case -1
                    e = "-1"
                Case 1
                    e = "1"
                Case Is > 1
                    e = dx.ToString
            End Select
        Else
            If dx < 0 Then
                e = "-#" & Math.Abs(dx).ToString & "/" & dz.ToString & "#"
            Else
                e = "#" & Math.Abs(dx).ToString & "/" & dz.ToString & "#"
            End If
        End If
        Me.mkota0 = e
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub

    ''' <summary>
    ''' Generates a ÷ b ÷ c with integer coefficients. a is in by0·bz0, b is in bz0 and c is in by0,
    ''' so the letters cancel and the answer is the integer ax/(bx·cx).
    ''' </summary>
    Sub Siki72()
        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""


        ' rnd.Next(0, 9) yields 0 to 8. x and y are used eight times in nine, and a and b once.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 8
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        ' ax is 1 to 99 and bx and cx are 1 to 9, each with a random sign. The loop repeats until
        ' bx·cx divides ax, which makes the answer an integer. Example: ax=-36, bx=4, cx=-3 gives
        ' -36 Mod -12 = 0 and a quotient of 3.
        Do
            ax = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
        Loop Until ax Mod (bx * cx) = 0 And Math.Abs(ax / bx / cx) < 100

        ' ax is never 0, so the four cases cover every draw. Negatives are parenthesized so the
        ' term can sit after an operator.
        Select Case ax
            Case Is < -1
                a = "(" & ax.ToString & by0 & bz0 & ")"
            Case -1
                a = "(-" & by0 & bz0 & ")"
            Case 1
                a = by0 & bz0
            Case Is > 1
                a = ax.ToString & by0 & bz0
        End Select

        Select Case bx
            Case Is < -1
                b = "(" & bx.ToString & bz0 & ")"
            Case -1
                b = "(-" & bz0 & ")"
            Case 1
                b = bz0
            Case Is > 1
                b = bx.ToString & bz0
        End Select
        ' i is the reciprocal of b with the sign placed before #1/…#. A negative reciprocal is
        ' wrapped in the Í and Ì markers, the same as negative fractions elsewhere.
        Select Case bx
            Case Is < -1
                i = "Í" & "-#1/" & (-1 * bx).ToString & bz0 & "#Ì"
            Case -1
                i = "Í" & "-#1/" & bz0 & "#Ì"
            Case 1
                i = "#1/" & bz0 & "#"
            Case Is > 1
                i = "#1/" & bx.ToString & bz0 & "#"
        End Select

        Select Case cx
            Case Is < -1
                c = "(" & cx.ToString & by0 & ")"
            Case -1
                c = "(-" & by0 & ")"
            Case 1
                c = by0
            Case Is > 1
                c = cx.ToString & by0
        End Select
        ' j is c's reciprocal, built by the same sign rules as i but over by0.
        Select Case cx
            Case Is < -1
                j = "Í" & "-#1/" & (-1 * cx).ToString & by0 & "#Ì"
            Case -1
                j = "Í" & "-#1/" & by0 & "#Ì"
            Case 1
                j = "#1/" & by0 & "#"
            Case Is > 1
                j = "#1/" & cx.ToString & by0 & "#"
        End Select


        ' Two equally likely divisor orders. stkota0 follows the same order, turning each ÷ into ×
        ' the matching reciprocal.
        If rnd.Next(0, 2) < 1 Then
            monst0 = a & "÷" & b & "÷" & c
            Me.stkota0 = a & "×" & i & "×" & j
        Else
            monst0 = a & "÷" & c & "÷" & b
            Me.stkota0 = a & "×" & j & "×" & i
        End If

        ' The division is exact because of the loop condition, so storing it in an Integer loses
        ' nothing.
        dx = ax / bx / cx
        ' The answer has no letter part, so 1 and -1 are written as digits.
        Select Case dx
            Case Is < -1
                d = dx.ToString
            Case -1
                d = "-1"
            Case 1
                d = "1"
            Case Is > 1
                d = dx.ToString
        End Select
        Me.mkota0 = d
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same coefficient loop as Siki72. a is ax with by0~bz0, b is bx·by0·bz0 and c is
    ''' cx·by0. The answer is the integer quotient followed by by0.
    ''' </summary>
    Sub Siki73()
        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 8
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        Do
            ax = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
        Loop Until ax Mod (bx * cx) = 0 And Math.Abs(ax / bx / cx) < 100

        Select Case ax
            Case Is < -1
                a = "(" & ax.ToString & by0 & "~" & bz0 & ")"
            Case -1
                a = "(-" & by0 & "~" & bz0 & ")"
            Case 1
                a = by0 & "~" & bz0
            Case Is > 1
                a = ax.ToString & by0 & "~" & bz0
        End Select

        Select Case bx
            Case Is < -1
                b = "(" & bx.ToString & by0 & bz0 & ")"
            Case -1
                b = "(-" & by0 & bz0 & ")"
            Case 1
                b = by0 & bz0
            Case Is > 1
                b = bx.ToString & by0 & bz0
        End Select
        ' i is b's reciprocal over both letters. It follows the same sign and Í/Ì wrapping rules
        ' as in Siki72.
        Select Case bx
            Case Is < -1
                i = "Í" & "-#1/" & (-1 * bx).ToString & by0 & bz0 & "#Ì"
            Case -1
                i = "Í" & "-#1/" & by0 & bz0 & "#Ì"
            Case 1
                i = "#1/" & by0 & bz0 & "#"
            Case Is > 1
                i = "#1/" & bx.ToString & by0 & bz0 & "#"
        End Select

        Select Case cx
            Case Is < -1
                c = "(" & cx.ToString & by0 & ")"
            Case -1
                c = "(-" & by0 & ")"
            Case 1
                c = by0
            Case Is > 1
                c = cx.ToString & by0
        End Select
        Select Case cx
            Case Is < -1
                j = "Í" & "-#1/" & (-1 * cx).ToString & by0 & "#Ì"
            Case -1
                j = "Í" & "-#1/" & by0 & "#Ì"
            Case 1
                j = "#1/" & by0 & "#"
            Case Is > 1
                j = "#1/" & cx.ToString & by0 & "#"
        End Select


        If rnd.Next(0, 2) < 1 Then
            monst0 = a & "÷" & b & "÷" & c
            Me.stkota0 = a & "×" & i & "×" & j
        Else
            monst0 = a & "÷" & c & "÷" & b
            Me.stkota0 = a & "×" & j & "×" & i
        End If

        ' The quotient is exact by the loop test. Because by0 follows, 1 becomes an empty prefix
        ' and -1 a bare minus.
        dx = ax / bx / cx
        Select Case dx
            Case Is < -1
                d = dx.ToString
            Case -1
                d = "-"
            Case 1
                d = ""
            Case Is > 1
                d = dx.ToString
        End Select
        Me.mkota0 = d & by0
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub

    ''' <summary>
    ''' a carries by0~ and bz0^, b is a squared monomial in by0, and c is a multiple of bz0. The
    ''' divisor's coefficient is therefore bx²·cx, and the answer is the integer quotient followed
    ''' by by0 and bz0.
    ''' </summary>
    Sub Siki74()
        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 8
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        ' Builds ax as bx²·cx·k with k from 1 to 5 plus an optional sign, retrying until |ax| <
        ' 100. Example: bx=-2, cx=3, k=2 gives 24; if negated, -24 / -2 / 3 / -2 = -2 and the
        ' answer is -2xy.
        Do
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
            ax = bx * bx * cx * rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
        Loop Until Math.Abs(ax) < 100

        Select Case ax
            Case Is < -1
                a = "(" & ax.ToString & by0 & "~" & bz0 & "^)"
            Case -1
                a = "(-" & by0 & "~" & bz0 & "^)"
            Case 1
                a = by0 & "~" & bz0 & "^"
            Case Is > 1
                a = ax.ToString & by0 & "~" & bz0 & "^"
        End Select

        ' b is squared as a whole, so coefficients other than 1 sit inside the parentheses.
        Select Case bx
            Case Is < -1
                b = "(" & bx.ToString & by0 & ")^"
            Case -1
                b = "(-" & by0 & ")^"
            Case 1
                b = by0 & "^"
            Case Is > 1
                b = "(" & bx.ToString & by0 & ")^"
        End Select
        Select Case cx
            Case Is < -1
                c = "(" & cx.ToString & bz0 & ")"
            Case -1
                c = "(-" & bz0 & ")"
            Case 1
                c = bz0
            Case Is > 1
                c = cx.ToString & bz0
        End Select

        ' i is b's reciprocal: 1 over bx² times by0 squared. It is always positive since the
        ' coefficient is squared, and the coefficient is dropped when |bx| is 1.
        i = "#1/" & (bx * bx).ToString & by0 & "^#"
        If Math.Abs(bx) = 1 Then i = "#1/" & by0 & "^#"

        Select Case cx
            Case Is < -1
                j = "Í" & "-#1/" & (-1 * cx).ToString & bz0 & "#Ì"
            Case -1
                j = "Í" & "-#1/" & bz0 & "#Ì"
            Case 1
                j = "#1/" & bz0 & "#"
            Case Is > 1
                j = "#1/" & cx.ToString & bz0 & "#"
        End Select


        ' stkota0 keeps monst0's divisor order, with each ÷ replaced by × its reciprocal.
        If rnd.Next(0, 2) < 1 Then
            monst0 = a & "÷" & b & "÷" & c
            Me.stkota0 = a & "×" & i & "×" & j
        Else
            monst0 = a & "÷" & c & "÷" & b
            Me.stkota0 = a & "×" & j & "×" & i
        End If

        ' Divides by bx twice for the squared divisor. The result is exact because ax was built as
        ' a multiple of bx²·cx.
        dx = ax / bx / cx / bx
        Select Case dx
            Case Is < -1
                d = dx.ToString
            Case -1
                d = "-"
            Case 1
                d = ""
            Case Is > 1
                d = dx.ToString
        End Select
        ' A coefficient of 1 becomes an empty prefix and -1 a bare minus, since letters follow.
        Me.mkota0 = d & by0 & bz0
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub

    ''' <summary>
    ''' a is the square of ax·by0·bz0, b is bx·by0·bz0 and c is cx·by0. The answer is ax²/(bx·cx)
    ''' followed by bz0, and stkota0 expands the square of a as a product.
    ''' </summary>
    Sub Siki75()
        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ax0 As String
        Dim bx0 As String
        Dim by0 As String
        Dim bz0 As String
        Dim bxz As String
        Dim a As String
        Dim b As String
        Dim c As String
        Dim d As String
        Dim e As String
        Dim f As String
        Dim g As String
        Dim h As String
        Dim i As String
        Dim j As String

        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        ax0 = ""
        bx0 = ""
        by0 = ""
        bz0 = ""
        bxz = ""
        a = ""
        b = ""
        c = ""
        d = ""
        e = ""
        f = ""
        g = ""
        h = ""
        i = ""
        j = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                by0 = "x"
                bz0 = "y"
                bxz = "z"
            Case 8
                by0 = "a"
                bz0 = "b"
                bxz = "c"
        End Select
        ' Accepts only when bx·cx divides ax² and the quotient is below 100 in size. Example:
        ' ax=6, bx=-4, cx=3 gives 36 Mod -12 = 0 and 36/-4/3 = -3, so the answer is -3y.
        Do
            ax = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
        Loop Until ax * ax Mod (bx * cx) = 0 And Math.Abs(ax * ax / bx / cx) < 100

        ' Every case is parenthesized, 1 included, because the whole term is squared; a negative
        ' sign stays inside the parentheses.
        Select Case ax
            Case Is < -1
                a = "(" & ax.ToString & by0 & bz0 & ")^"
            Case -1
                a = "(-" & by0 & bz0 & ")^"
            Case 1
                a = "(" & by0 & bz0 & ")^"
            Case Is > 1
                a = "(" & ax.ToString & by0 & bz0 & ")^"
        End Select

        Select Case bx
            Case Is < -1
                b = "(" & bx.ToString & by0 & bz0 & ")"
            Case -1
                b = "(-" & by0 & bz0 & ")"
            Case 1
                b = by0 & bz0
            Case Is > 1
                b = bx.ToString & by0 & bz0
        End Select
        Select Case cx
            Case Is < -1
                c = "(" & cx.ToString & by0 & ")"
            Case -1
                c = "(-" & by0 & ")"
            Case 1
                c = by0
            Case Is > 1
                c = cx.ToString & by0
        End Select

        ' d writes a's square as |ax|×|ax| followed by both letters squared. The sign of ax is
        ' dropped because the square is positive, and when |ax| is 1 only the letters remain.
        d = Math.Abs(ax).ToString & "×" & Math.Abs(ax).ToString & "×" & by0 & "^" & bz0 & "^"
        If Math.Abs(ax) = 1 Then d = by0 & "^" & bz0 & "^"

        ' g and h are the reciprocals of b and c. Negative ones carry the minus before #1/…#
        ' inside the Í and Ì markers.
        Select Case bx
            Case Is < -1
                g = "Í" & "-#1/" & (-1 * bx).ToString & by0 & bz0 & "#Ì"
            Case -1
                g = "Í" & "-#1/" & by0 & bz0 & "#Ì"
            Case 1
                g = "#1/" & by0 & bz0 & "#"
            Case Is > 1
                g = "#1/" & bx.ToString & by0 & bz0 & "#"
        End Select

        Select Case cx
            Case Is < -1
                h = "Í" & "-#1/" & (-1 * cx).ToString & by0 & "#Ì"
            Case -1
                h = "Í" & "-#1/" & by0 & "#Ì"
            Case 1
                h = "#1/" & by0 & "#"
            Case Is > 1
                h = "#1/" & cx.ToString & by0 & "#"
        End Select


        ' The rewritten form starts from the expanded square d, then multiplies by the reciprocals
        ' in monst0's divisor order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = a & "÷" & b & "÷" & c
            Me.stkota0 = d & "×" & g & "×" & h
        Else
            monst0 = a & "÷" & c & "÷" & b
            Me.stkota0 = d & "×" & h & "×" & g
        End If

        ' ax·ax/bx/cx is exact by the loop test. Because bz0 follows, 1 and -1 shrink to an empty
        ' string or a lone minus.
        dx = ax * ax / bx / cx
        Select Case dx
            Case Is < -1
                e = dx.ToString
            Case -1
                e = "-"
            Case 1
                e = ""
            Case Is > 1
                e = dx.ToString
        End Select
        Me.mkota0 = e & bz0
        Me.stkota1 = Me.mkota0
        Me.stkota2 = ""
    End Sub
End Class
