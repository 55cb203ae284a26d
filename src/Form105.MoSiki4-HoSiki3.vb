' Generates random algebra exercises for this form. The MoSiki methods ask the learner to
' rearrange a formula for the letter shown in brackets. The HoSiki methods ask for a pair of
' linear equations in x and y to be solved by cancelling one unknown. Each method calls syoki()
' first, then sets miti and the instruction in monst(0), and draws letters and coefficients from
' the shared rnd. It writes the problem to monst0, the final answer to mkota0, and up to three
' working steps to stkota0, stkota1 and stkota2; an empty stkota2 means no third step. The strings
' mark fractions as "#numerator/denominator#" and use "\" to join separate lines, such as the two
' equations.
Partial Public Class Form105
    Inherits Form

    Sub MoSiki4()   '符合あり
        '次の等式を[  ]内の文字について解きなさい。
        '①ℓ=2πr     [r]
        syoki()
        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a As Integer
        Dim am, bm, cm, moji As String
        Dim x As Integer
        am = "" : bm = "" : cm = "" : moji = "" : cm = "" : bm = ""
        ' x runs from 0 to 15, so each of the four letter sets below has an equal chance.
        x = rnd.Next(0, 16)
        Select Case x
            Case 0 To 3
                moji = "ℓ" : bm = "r" : cm = "π"
            Case 4 To 7
                moji = "S" : cm = "a" : bm = "b"
            Case 8 To 11
                moji = "V" : cm = "a" : bm = "S"
            Case 12 To 15
                moji = "V" : cm = "r^" : bm = "x"
        End Select
        ' The coefficient runs from 1 to 9, and 1 is left unwritten so the formula reads "S=ab"
        ' rather than "S=1ab".
        a = rnd.Next(1, 10)
        am = a.ToString
        If a = 1 Then am = ""
        ' Example: x=5 and a=3 give the problem "S=3ab    [b]", the answer "b=#S/3a#" and the
        ' first step "3ab=S", which swaps the sides so the target letter is on the left.
        monst0 = moji & "=" & am & cm & bm & "    [" & bm & "]"
        mkota0 = bm & "=#" & moji & "/" & am & cm & "#"
        stkota0 = am & cm & bm & "=" & moji
        stkota1 = mkota0
        stkota2 = ""
        Return
    End Sub
    Sub MoSiki5()   'a(b+cx)   符合あり
        '②S=a(b+4r)    [r]
        syoki()
        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a, b, c, d, e As Integer
        Dim bio1, am, bm, cm, dm As String
        Dim moji1, moji2, moji3 As String
        Dim x As Integer
        bio1 = "" : am = "" : bm = "" : cm = "" : dm = "" : moji1 = "" : moji2 = "" : moji3 = ""
        ' moji1 is the subject, moji2 the factor outside the bracket and moji3 the letter solved
        ' for.
        x = rnd.Next(0, 12)
        Select Case x
            Case 0 To 3
                moji1 = "a" : moji2 = "b" : moji3 = "x"
            Case 4 To 7
                moji1 = "S" : moji2 = "a" : moji3 = "r"
            Case 8 To 11
                moji1 = "a" : moji2 = "b" : moji3 = "c"
        End Select
        ' a is the coefficient of moji3 inside the bracket and b the constant, both from 1 to 9.
        a = rnd.Next(1, 10)
        b = rnd.Next(1, 10)
        ' bio1 is the term as it follows the constant inside the bracket, with its sign. dm is the
        ' same term without a leading plus, for steps where it comes first.
        Select Case a
            Case Is < -1
                bio1 = a.ToString & moji3 : dm = bio1
            Case -1
                bio1 = "-" & moji3 : dm = bio1
            Case 1
                bio1 = "+" & moji3 : dm = moji3
            Case Is > 1
                bio1 = "+" & a.ToString & moji3 : dm = a.ToString & moji3
        End Select
        cm = b.ToString : bm = cm
        monst0 = moji1 & "=" & moji2 & "(" & cm & bio1 & ")    [" & moji3 & "]"
        ' Solving gives moji3 = moji1/(a·moji2) − b/a; with a=1 the constant part is just −b.
        If a = 1 Then
            bio1 = "#" & moji1 & "/" & moji2 & "#"
            cm = (-1 * b).ToString
        Else
            bio1 = "#" & moji1 & "/" & a.ToString & moji2 & "#"
            ' e ends as the largest i up to 10 that divides both b and a. Because both are at most
            ' 9, that is their gcd, so the division below is exact and reduces b/a.
            c = b : d = a : e = 1
            For i As Integer = 1 To 10
                If c Mod i = 0 And d Mod i = 0 Then
                    e = i
                End If
            Next
            c = c / e : d = d / e
            If d = 1 Then
                cm = "-" & c.ToString
            Else
                cm = "-#" & c.ToString & "/" & d.ToString & "#"
            End If
        End If
        ' Example: a=6 and b=4 with S, a, r give "S=a(4+6r)    [r]". The gcd is 2, so the answer
        ' is "r=#S/6a#-#2/3#", reached through "6r+4=#S/a#" and "6r=#S/a#-4".
        mkota0 = moji3 & "=" & bio1 & cm
        stkota0 = dm & "+" & bm & "=#" & moji1 & "/" & moji2 & "#"
        stkota1 = dm & "=#" & moji1 & "/" & moji2 & "#-" & bm
        stkota2 = mkota0
        Return
    End Sub
    Sub MoSiki6()   '分数型   符合あり
        syoki()
        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim oi1, oi2, am, bm, cm, dm, em As String
        Dim moji1, moji2, moji3 As String
        Dim x As Integer
        oi1 = "" : oi2 = "" : am = "" : bm = "" : cm = "" : dm = "" : em = "" : moji1 = "" : moji2 = "" : moji3 = ""
        x = rnd.Next(0, 12)
        Select Case x
            Case 0 To 3
                moji1 = "x" : moji2 = "y" : moji3 = "a"
            Case 4 To 7
                moji1 = "a" : moji2 = "b" : moji3 = "c"
            Case 8 To 11
                moji1 = "x" : moji2 = "y" : moji3 = "r"
        End Select
' a/b is reduced by its gcd, and a new pair is drawn when the reduced denominator is 1, so b is at
' least 2 from here on.
Aa:
        a = rnd.Next(1, 10)
        b = rnd.Next(1, 10)
        c = a : d = b : e = 1
        For i As Integer = 1 To 10
            If c Mod i = 0 And d Mod i = 0 Then
                e = i
            End If
        Next
        a = c / e : b = d / e
        If b = 1 Then GoTo Aa
        ' c is the right-hand side, from 1 to 9.
        c = rnd.Next(1, 10)
        ' A factor of 1 is omitted so the numerator reads "x+y" instead of "1(x+y)".
        If a = 1 Then
            oi1 = moji1 & "+" & moji2
        Else
            oi1 = a.ToString & "(" & moji1 & "+" & moji2 & ")"
        End If
        monst0 = "#" & oi1 & "/" & b.ToString & moji3 & "#=" & c.ToString & "    [" & moji1 & "]"
        ' Multiplying both sides by b·moji3 clears the fraction. A product of 1 would be left
        ' unwritten, hence the two branches.
        If c * b = 1 Then
            stkota0 = oi1 & "=" & moji3
        Else
            stkota0 = oi1 & "=" & (c * b).ToString & moji3
        End If
        ' c now holds c·b, and the loop reduces (c·b)/a. Any common divisor is at most a, which is
        ' at most 9, so searching up to 10 is enough.
        c = c * b

        d = a : e = 1
        For i As Integer = 1 To 10
            If c Mod i = 0 And d Mod i = 0 Then
                e = i
            End If
        Next
        c = c / e : d = a / e
        ' Example: a=4 and b=6 reduce to 2/3, and c=5 gives "#2(x+y)/3a#=5    [x]". The first step
        ' is "2(x+y)=15a". Since 15/2 does not reduce, the middle step is "x+y=#15/2#a" and the
        ' answer is "x=#15/2#a-y".
        If d = 1 Then
            Select Case c
                Case 1
                    am = moji3
                Case Is > 1
                    am = c.ToString & moji3
            End Select
        Else
            am = "#" & c.ToString & "/" & d.ToString & "#" & moji3
        End If
        mkota0 = moji1 & "=" & am & "-" & moji2
        stkota1 = moji1 & "+" & moji2 & "=" & am
        ' When a is 1 the first two steps are the same text. The repeat is then dropped and the
        ' answer moves up to the second step.
        If stkota0 = stkota1 Then
            stkota1 = mkota0
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
        Return
    End Sub
    Sub MoSiki7()   '分数型   符合あり
        syoki()
        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a, b As Integer
        Dim bio As String
        Dim am, bm, moji1, moji2, moji3 As String
        Dim x As Integer
        bio = "" : am = "" : bm = "" : moji1 = "" : moji2 = "" : moji3 = ""
        x = rnd.Next(0, 12)
        Select Case x
            Case 0 To 3
                moji1 = "S" : moji2 = "x" : moji3 = "y"
            Case 4 To 7
                moji1 = "a" : moji2 = "b" : moji3 = "c"
            Case 8 To 11
                moji1 = "S" : moji2 = "a" : moji3 = "b"
        End Select
        ' b runs from 2 to 9 and is the denominator of the 1/b factor, so it is never 1.
        b = rnd.Next(2, 10)
        am = b.ToString
        a = rnd.Next(1, 10)
        ' a gets a random sign and is the coefficient of moji3 inside the bracket. bio writes it
        ' with an explicit sign and shows a unit coefficient as the bare letter.
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case a
            Case Is < -1
                bio = a.ToString & moji3
            Case -1
                bio = "-" & moji3
            Case 1
                bio = "+" & moji3
            Case Is > 1
                bio = "+" & a.ToString & moji3
        End Select
        ' Example: S, x, y with b=5 and a=−3 give "S=#1/5#h(x-3y)    [h]", the step "h(x-3y)=5S"
        ' and the answer "h=#5S/x-3y#". stkota1 is built on its own but has the same text as
        ' mkota0.
        monst0 = moji1 & "=#1/" & am & "#h(" & moji2 & bio & ")    [h]"
        mkota0 = "h=#" & am & moji1 & "/" & moji2 & bio & "#"
        stkota0 = "h(" & moji2 & bio & ")=" & am & moji1
        stkota1 = "h=#" & am & moji1 & "/" & moji2 & bio & "#"
        stkota2 = ""
        Return
    End Sub
    Sub MoSiki8()   '分数型   符合あり
        '⑤S=#1/2π#h(r+x)    [h]
        syoki()
        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a, b As Integer
        Dim bio, am, bm, moji1, moji2, moji3 As String
        Dim x As Integer
        bio = "" : am = "" : bm = "" : moji1 = "" : moji2 = "" : moji3 = ""
        x = rnd.Next(0, 12)
        Select Case x
            Case 0 To 3
                moji1 = "S" : moji2 = "x" : moji3 = "y"
            Case 4 To 7
                moji1 = "a" : moji2 = "b" : moji3 = "c"
            Case 8 To 11
                moji1 = "S" : moji2 = "a" : moji3 = "b"
        End Select
        b = rnd.Next(2, 10)
        am = b.ToString
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case a
            Case Is < -1
                bio = a.ToString & moji3
            Case -1
                bio = "-" & moji3
            Case 1
                bio = "+" & moji3
            Case Is > 1
                bio = "+" & a.ToString & moji3
        End Select
        ' This works like the previous method with π in the denominator and "^" after the bracket.
        ' For example, b=2 and a=1 give "S=#1/2π#h(x+y)^    [h]". The answer "h=#2π S/(x+y)^#" has
        ' a space after π and brackets the denominator, unlike the step "h(x+y)^=2πS".
        monst0 = moji1 & "=#1/" & am & "π#h(" & moji2 & bio & ")^    [h]"
        mkota0 = "h=#" & am & "π " & moji1 & "/(" & moji2 & bio & ")^#"
        stkota0 = "h(" & moji2 & bio & ")^=" & am & "π" & moji1
        stkota1 = mkota0
        stkota2 = ""
        Return
    End Sub
    Sub HoSiki1()   '加減法   符合あり
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim h, i As Integer 'x,yの値
        Dim bio1, bio2, bm, cm, dm, m1, m2, m3, m4, ans1, ans2, ans3, m9, cm0 As String
        Dim x_ans, y_ans, ans As String
        Dim am1, bm1, cm1, dm1 As String
        Dim ah, bh, ch, dh As String
        Dim xh, yh As String
        bio1 = "" : bio2 = "" : bm = "" : cm = "" : dm = "" : m1 = "" : m2 = "" : m3 = "" : m4 = ""
        ans1 = "" : ans2 = "" : am1 = "" : bm1 = "" : cm1 = "" : dm1 = ""
        ah = "" : bh = "" : ch = "" : dh = "" : m9 = "" : cm0 = "" : xh = "" : yh = ""
        x_ans = "" : y_ans = "" : ans = ""
        m1 = "x" : m2 = "y"

Aa:
        ' The first x coefficient is fixed at 1 and d is ±1, so x cancels by subtracting the
        ' equations when d=1 and by adding them when d=−1.
        a = 1
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = -1 * c
        If rnd.Next(0, 2) < 1 Then
            d = 1
        Else
            d = -1
        End If
        ' The solution h, i is drawn first, each from −9 to 9, and the right-hand sides e and f
        ' are computed from it, so the answer is always a pair of integers.
        h = rnd.Next(1, 20) - 10
        i = rnd.Next(1, 20) - 10
        ' xh and yh put negative values in parentheses so that substitutions read like "2×(-3)".
        Select Case h
            Case Is < 0
                xh = "(" & h.ToString & ")"
            Case 0
                xh = "0"
            Case Is > 0
                xh = h.ToString
        End Select
        Select Case i
            Case Is < 0
                yh = "(" & i.ToString & ")"
            Case 0
                yh = "0"
            Case Is > 0
                yh = i.ToString
        End Select
        e = a * h + b * i
        f = d * h + c * i
        ' A new draw is made when the determinant a·c−b·d is zero or when a right-hand side
        ' reaches 30 in size. With a=1 and d=±1, rejecting c=b or c=−b also keeps b−c (for d=1)
        ' and b+c (for d=−1) from being zero, so the combined y term below always gets a value.
        If a * c = b * d Then GoTo Aa
        If Math.Abs(e) >= 30 Then GoTo Aa
        If Math.Abs(f) >= 30 Then GoTo Aa

        Select Case a
            Case Is < -1
                bio1 = a.ToString & m1
            Case -1
                bio1 = "-" & m1
            Case 1
                bio1 = m1
            Case Is > 1
                bio1 = a.ToString & m1
        End Select
        ' PadLeft(4) gives every term a fixed width, so the stacked equations in the working line
        ' up in columns.
        ah = bio1.PadLeft(4)
        Select Case b
            Case Is < -1
                bio2 = b.ToString & m2
            Case -1
                bio2 = "-" & m2
            Case 1
                bio2 = "+" & m2
            Case Is > 1
                bio2 = "+" & b.ToString & m2
        End Select
        bh = bio2.PadLeft(4)

        Select Case d
            Case Is < -1
                bm = d.ToString & m1
            Case -1
                bm = "-" & m1
            Case 1
                bm = m1
            Case Is > 1
                bm = d.ToString & m1
        End Select
        ch = bm.PadLeft(4)
        Select Case c
            Case Is < -1
                cm = c.ToString & m2
            Case -1
                cm = "-" & m2
            Case 1
                cm = "+" & m2
            Case Is > 1
                cm = "+" & c.ToString & m2
        End Select
        dh = cm.PadLeft(4)

        ans1 = e.ToString
        ans2 = f.ToString
        ans3 = bio1 & bio2 & "=" & ans1
        m3 = bm & cm & "=" & ans2
        monst0 = ans3 & "\" & m3
        m4 = "x=" & h.ToString
        m9 = "y=" & i.ToString
        mkota0 = m4 & "\" & m9
        ' Example: b=2, c=−3, d=1, h=3, i=−2 give "x+2y=-1\x-3y=9". Subtraction gives "5y" with
        ' am1 = −10, then "y=-2". stkota1 is "x+2×(-2)=-1" and stkota2 is "x=3".
        If d > 0 Then
            cm1 = "-)"
            Select Case b - c
                Case Is < -1
                    cm0 = (b - c).ToString & m2
                Case -1
                    cm0 = "-" & m2
                Case 1
                    cm0 = m2
                Case Is > 1
                    cm0 = (b - c).ToString & m2
            End Select
            ' Padding to 8 puts the y term under the y column, past the 4-wide x column.
            bm1 = cm0.PadLeft(8)
            am1 = e - f
            ' stkota0 stacks five parts joined by "\": the first equation, the operator line, the
            ' second equation, the combined result, and y's value.
            stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m9
            Select Case b
                Case Is < -1
                    dh = b.ToString & "×" & yh
                Case -1
                    dh = "-1×" & yh
                Case 1
                    dh = "+1×" & yh
                Case Is > 1
                    dh = "+" & b.ToString & "×" & yh
            End Select
            ' y is substituted back into the first equation. Its x coefficient is 1, so the bare
            ' letter is used.
            stkota1 = m1 & dh & "=" & ans1
            stkota2 = m4
        Else
            cm1 = "+)"
            Select Case b + c
                Case Is < -1
                    cm0 = (b + c).ToString & m2
                Case -1
                    cm0 = "-" & m2
                Case 1
                    cm0 = m2
                Case Is > 1
                    cm0 = (b + c).ToString & m2
            End Select
            bm1 = cm0.PadLeft(8)
            am1 = e + f

            stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m9
            Select Case b
                Case Is < -1
                    dh = b.ToString & "×" & yh
                Case -1
                    dh = "-1×" & yh
                Case 1
                    dh = "+1×" & yh
                Case Is > 1
                    dh = "+" & b.ToString & "×" & yh
            End Select
            stkota1 = m1 & dh & "=" & ans1
            stkota2 = m4
        End If
        Return
    End Sub
    Sub HoSiki2()   '加減法   符合あり
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim h, i As Integer 'x,yの値
        Dim bio1, bio2, bm, cm, dm, m1, m2, m3, m4, ans1, ans2, ans3, m9, cm0 As String
        Dim x_ans, y_ans, ans As String
        Dim am1, bm1, cm1, dm1 As String
        Dim ah, bh, ch, dh As String
        Dim xh, yh As String
        bio1 = "" : bio2 = "" : bm = "" : cm = "" : dm = "" : m1 = "" : m2 = "" : m3 = "" : m4 = ""
        ans1 = "" : ans2 = "" : am1 = "" : bm1 = "" : cm1 = "" : dm1 = ""
        ah = "" : bh = "" : ch = "" : dh = "" : m9 = "" : cm0 = "" : xh = "" : yh = ""
        x_ans = "" : y_ans = "" : ans = ""
        m1 = "x" : m2 = "y"
Aa:
        ' This mirrors HoSiki1 with the roles swapped. The y coefficients b and c are ±1, so y is
        ' the unknown cancelled, while a and d run over ±1 to ±9.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        If rnd.Next(0, 2) < 1 Then
            b = 1
        Else
            b = -1
        End If
        If rnd.Next(0, 2) < 1 Then
            c = -1
        Else
            c = 1
        End If
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then d = -1 * d
        h = rnd.Next(1, 20) - 10
        i = rnd.Next(1, 20) - 10
        Select Case h
            Case Is < 0
                xh = "(" & h.ToString & ")"
            Case 0
                xh = "0"
            Case Is > 0
                xh = h.ToString
        End Select
        Select Case i
            Case Is < 0
                yh = "(" & i.ToString & ")"
            Case 0
                yh = "0"
            Case Is > 0
                yh = i.ToString
        End Select
        e = a * h + b * i
        f = d * h + c * i
        ' With b and c equal to ±1, rejecting a zero determinant also keeps a−d from being zero
        ' when b=c, and a+d when c=−b.
        If a * c = b * d Then GoTo Aa
        If Math.Abs(e) >= 30 Then GoTo Aa
        If Math.Abs(f) >= 30 Then GoTo Aa

        Select Case a
            Case Is < -1
                bio1 = a.ToString & m1
            Case -1
                bio1 = "-" & m1
            Case 1
                bio1 = m1
            Case Is > 1
                bio1 = a.ToString & m1
        End Select
        Select Case b
            Case Is < -1
                bio2 = b.ToString & m2
            Case -1
                bio2 = "-" & m2
            Case 1
                bio2 = "+" & m2
            Case Is > 1
                bio2 = "+" & b.ToString & m2
        End Select

        Select Case d
            Case Is < -1
                bm = d.ToString & m1
            Case -1
                bm = "-" & m1
            Case 1
                bm = m1
            Case Is > 1
                bm = d.ToString & m1
        End Select
        Select Case c
            Case Is < -1
                cm = c.ToString & m2
            Case -1
                cm = "-" & m2
            Case 1
                cm = "+" & m2
            Case Is > 1
                cm = "+" & c.ToString & m2
        End Select

        ans1 = e.ToString
        ans2 = f.ToString
        ans3 = bio1 & bio2 & "=" & ans1
        m3 = bm & cm & "=" & ans2
        monst0 = ans3 & "\" & m3
        m4 = "x=" & h.ToString
        m9 = "y=" & i.ToString
        mkota0 = m4 & "\" & m9
        ah = bio1.PadLeft(4)
        bh = bio2.PadLeft(4)
        ch = bm.PadLeft(4)
        dh = cm.PadLeft(4)
        ' y terms with the same sign cancel by subtraction and opposite signs by addition.
        ' Example: a=3, b=1, c=1, d=−2, h=2, i=−4 give "3x+y=2\-2x+y=-8", then "5x=10", "x=2",
        ' "3×2+y=2" and "y=-4".
        If b * c > 0 Then
            cm1 = "-)"
            Select Case a - d
                Case Is < -1
                    dm1 = (a - d).ToString & m1
                Case -1
                    dm1 = "-" & m1
                Case 1
                    dm1 = m1
                Case Is > 1
                    dm1 = (a - d).ToString & m1
            End Select
            ' The x term is padded to 4 and followed by four spaces, so the "=" stays in line with
            ' the equations above.
            bm1 = dm1.PadLeft(4) & "    "
            am1 = e - f
            stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m4
            ' x is substituted into the first equation with "×", and a coefficient of 1 is written
            ' out as "1×".
            Select Case a
                Case Is < -1
                    ah = a.ToString & "×" & xh
                Case -1
                    ah = "-1×" & xh
                Case 1
                    ah = "1×" & xh
                Case Is > 1
                    ah = a.ToString & "×" & xh
            End Select
            stkota1 = ah & bio2 & "=" & ans1
            stkota2 = m9
        Else
            cm1 = "+)"
            Select Case a + d
                Case Is < -1
                    dm1 = (a + d).ToString & m1
                Case -1
                    dm1 = "-" & m1
                Case 1
                    dm1 = m1
                Case Is > 1
                    dm1 = (a + d).ToString & m1
            End Select
            bm1 = dm1.PadLeft(4) & "    "
            am1 = e + f

            stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m4
            Select Case a
                Case Is < -1
                    ah = a.ToString & "×" & xh
                Case -1
                    ah = "-1×" & xh
                Case 1
                    ah = "1×" & xh
                Case Is > 1
                    ah = a.ToString & "×" & xh
            End Select
            stkota1 = ah & bio2 & "=" & ans1
            stkota2 = m9
        End If
        Return
    End Sub
    Sub HoSiki3()   '代入法   符合あり
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim h, i As Integer 'x,yの値
        Dim bio1, bio2, bm, cm, dm, m1, m2, m3, m4, ans1, ans2, ans3, m9, cm0 As String
        Dim x_ans, y_ans, ans As String
        Dim am1, bm1, cm1, dm1 As String
        Dim ah, bh, ch, dh As String
        Dim xh, yh As String
        ' moji records which unknown cancels. It is 1 when the x coefficients share a magnitude (d
        ' = ±a) and 2 when the y coefficients do (c = ±b).
        Dim moji As Integer
        moji = 0
        bio1 = "" : bio2 = "" : bm = "" : cm = "" : dm = "" : m1 = "" : m2 = "" : m3 = "" : m4 = ""
        ans1 = "" : ans2 = "" : am1 = "" : bm1 = "" : cm1 = "" : dm1 = ""
        ah = "" : bh = "" : ch = "" : dh = "" : m9 = "" : cm0 = "" : xh = "" : yh = ""
        x_ans = "" : y_ans = "" : ans = ""
        m1 = "x" : m2 = "y"

Aa:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = -1 * b
        ' A coin flip decides which pair of coefficients shares a magnitude.
        If rnd.Next(0, 2) < 1 Then
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = a
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            moji = 1
        Else
            c = b
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            moji = 2
        End If
        h = rnd.Next(1, 20) - 10
        i = rnd.Next(1, 20) - 10
        Select Case h
            Case Is < 0
                xh = "(" & h.ToString & ")"
            Case 0
                xh = "0"
            Case Is > 0
                xh = h.ToString
        End Select
        Select Case i
            Case Is < 0
                yh = "(" & i.ToString & ")"
            Case 0
                yh = "0"
            Case Is > 0
                yh = i.ToString
        End Select
        e = a * h + b * i
        f = d * h + c * i
        ' Because one pair of coefficients shares a magnitude, rejecting a zero determinant also
        ' keeps the combined coefficient, b∓c for moji 1 or a∓d for moji 2, from being zero.
        If a * c = b * d Then GoTo Aa
        If Math.Abs(e) >= 30 Then GoTo Aa
        If Math.Abs(f) >= 30 Then GoTo Aa

        Select Case a
            Case Is < -1
                bio1 = a.ToString & m1
            Case -1
                bio1 = "-" & m1
            Case 1
                bio1 = m1
            Case Is > 1
                bio1 = a.ToString & m1
        End Select
        Select Case b
            Case Is < -1
                bio2 = b.ToString & m2
            Case -1
                bio2 = "-" & m2
            Case 1
                bio2 = "+" & m2
            Case Is > 1
                bio2 = "+" & b.ToString & m2
        End Select

        Select Case d
            Case Is < -1
                bm = d.ToString & m1
            Case -1
                bm = "-" & m1
            Case 1
                bm = m1
            Case Is > 1
                bm = d.ToString & m1
        End Select
        Select Case c
            Case Is < -1
                cm = c.ToString & m2
            Case -1
                cm = "-" & m2
            Case 1
                cm = "+" & m2
            Case Is > 1
                cm = "+" & c.ToString & m2
        End Select

        ans1 = e.ToString
        ans2 = f.ToString
        ans3 = bio1 & bio2 & "=" & ans1
        m3 = bm & cm & "=" & ans2
        monst0 = ans3 & "\" & m3
        m4 = "x=" & h.ToString
        m9 = "y=" & i.ToString
        mkota0 = m4 & "\" & m9
        ah = bio1.PadLeft(4)
        bh = bio2.PadLeft(4)
        ch = bm.PadLeft(4)
        dh = cm.PadLeft(4)
        If moji = 1 Then
            ' x terms with the same sign cancel by subtraction, otherwise by addition, which
            ' leaves (b−c)y or (b+c)y.
            If a * d > 0 Then
                cm1 = "-)"
                Select Case b - c
                    Case Is < -1
                        dm1 = (b - c).ToString & m2
                    Case -1
                        dm1 = "-" & m2
                    Case 1
                        dm1 = m2
                    Case Is > 1
                        dm1 = (b - c).ToString & m2
                End Select
                bm1 = dm1.PadLeft(8)
                am1 = e - f
                stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m9
                Select Case b
                    Case Is < -1
                        bh = b.ToString & "×" & yh
                    Case -1
                        bh = "-1×" & yh
                    Case 1
                        bh = "+1×" & yh
                    Case Is > 1
                        bh = "+" & b.ToString & "×" & yh
                End Select
                stkota1 = bio1 & bh & "=" & ans1
                stkota2 = bio1 & "=" & (a * h).ToString
            Else
                ' Example: a=2, b=3, c=−1, d=−2, h=1, i=2 give "2x+3y=8\-2x-y=-4". Since a·d<0 the
                ' equations are added, giving "2y=4" and "y=2", then "2x+3×2=8" and "2x=2".
                cm1 = "+)"
                Select Case b + c
                    Case Is < -1
                        dm1 = (b + c).ToString & m2
                    Case -1
                        dm1 = "-" & m2
                    Case 1
                        dm1 = m2
                    Case Is > 1
                        dm1 = (b + c).ToString & m2
                End Select
                bm1 = dm1.PadLeft(8)
                am1 = e + f

                stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m9
                Select Case b
                    Case Is < -1
                        bh = b.ToString & "×" & yh
                    Case -1
                        bh = "-1×" & yh
                    Case 1
                        bh = "+1×" & yh
                    Case Is > 1
                        bh = "+" & b.ToString & "×" & yh
                End Select
                stkota1 = bio1 & bh & "=" & ans1
                ' The last step is the x term on its own, equal to a·h.
                stkota2 = bio1 & "=" & (a * h).ToString
            End If
        End If
        ' For moji 2 the y terms cancel, and the working ends with the value of x.
        If moji = 2 Then
            If b * c > 0 Then
                cm1 = "-)"
                Select Case a - d
                    Case Is < -1
                        dm1 = (a - d).ToString & m1
                    Case -1
                        dm1 = "-" & m1
                    Case 1
                        dm1 = m1
                    Case Is > 1
                        dm1 = (a - d).ToString & m1
                End Select
                bm1 = dm1.PadLeft(4) & "    "
                am1 = e - f
                stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m4
                Select Case a
                    Case Is < -1
                        ah = a.ToString & "×" & xh
                    Case -1
                        ah = "-1×" & xh
                    Case 1
                        ah = "1×" & xh
                    Case Is > 1
                        ah = a.ToString & "×" & xh
                End Select
                stkota1 = ah & bio2 & "=" & ans1
                ' Replace strips the leading plus so the y term can start the step. For example,
                ' b=4 and i=−3 give "4y=-12".
                stkota2 = bio2.Replace("+", "") & "=" & (b * i).ToString
            Else
                cm1 = "+)"
                Select Case a + d
                    Case Is < -1
                        dm1 = (a + d).ToString & m1
                    Case -1
                        dm1 = "-" & m1
                    Case 1
                        dm1 = m1
                    Case Is > 1
                        dm1 = (a + d).ToString & m1
                End Select
                bm1 = dm1.PadLeft(4) & "    "
                am1 = e + f
                stkota0 = ah & bh & "=" & ans1 & "\" & cm1 & "\" & ch & dh & "=" & ans2 & "\" & bm1 & "=" & am1.ToString & "\" & m4
                Select Case a
                    Case Is < -1
                        ah = a.ToString & "×" & xh
                    Case -1
                        ah = "-1×" & xh
                    Case 1
                        ah = "1×" & xh
                    Case Is > 1
                        ah = a.ToString & "×" & xh
                End Select
                stkota1 = ah & bio2 & "=" & ans1
                stkota2 = bio2.Replace("+", "") & "=" & (b * i).ToString
            End If
        End If
        Return
    End Sub
End Class
