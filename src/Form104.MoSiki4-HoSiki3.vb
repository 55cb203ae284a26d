' Generates random algebra practice problems and stores each one in shared fields of the form
' instead of returning it. MoSiki4 to MoSiki8 build a literal equation to be solved for the letter
' shown in brackets, and HoSiki1 to HoSiki3 build a pair of simultaneous linear equations in x and
' y from a chosen integer solution. Every method first calls syoki and sets miti(1), then writes
' the instruction to monst(0), the problem text to monst0, the final answer to mkota0 and the
' worked steps to stkota0, stkota1 and stkota2, using an empty string where there is no step. In
' this text, # marks enclose a numerator/denominator fraction and a backslash joins separate
' lines, so callers read these fields after the call.
Partial Public Class Form104
    Inherits Form


    ''' <summary>
    ''' Builds a one-step literal equation of the form str1 = k·str2·strx and asks for strx. Because
    ''' solving only needs a division by k·str2, it gives two step strings and leaves stkota2 empty.
    ''' </summary>
    Sub MoSiki4()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim a As Integer
        Dim s1, s2, s3, str1, str2, strx As String
        s1 = ""
        s2 = ""
        s3 = ""
        str1 = ""
        str2 = ""
        strx = ""
        Dim i As Integer
        ' rnd.Next(0, 16) yields 0 to 15, so each of the four letter sets is picked by four of the
        ' sixteen values, giving them equal chances.
        i = rnd.Next(0, 16)
        Select Case i
            Case 0 To 3
                str1 = "ℓ"
                strx = "r"
                str2 = "π"
            Case 4 To 7
                str1 = "S"
                str2 = "a"
                strx = "b"
            Case 8 To 11
                str1 = "V"
                str2 = "a"
                strx = "S"
            Case 12 To 15
                str1 = "V"
                str2 = "r^"
                strx = "x"
        End Select

        ' The coefficient runs from 1 to 9, and a 1 is dropped so the text never reads "1πr". For
        ' example, a=3 with the first set gives monst0 "ℓ=3πr    [r]".
        a = rnd.Next(1, 10)
        s1 = a.ToString
        If a = 1 Then s1 = ""
        monst0 = str1 & "=" & s1 & str2 & strx & "    [" & strx & "]"

        ' The answer divides both sides by the coefficient and str2, so a=3 with the first set
        ' gives "r=#ℓ/3π#".
        mkota0 = strx & "=#" & str1 & "/" & s1 & str2 & "#"

        ' The first step only swaps the two sides, as in "3πr=ℓ", and the second step is the
        ' answer itself.
        stkota0 = s1 & str2 & strx & "=" & str1
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds str1 = str2(b + a·strx) and asks for strx, whose answer is str1/(a·str2) − b/a with
    ''' the constant fraction in lowest terms. The steps show dividing by str2 and then moving b
    ''' across, with mkota0 repeated as the third step.
    ''' </summary>
    Sub MoSiki5()

        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b, c, d, e As Integer
        Dim s1, s2, s3, s4, str1, str2, str3, strx As String
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        str1 = ""
        str2 = ""
        str3 = ""
        strx = ""
        Dim i As Integer
        ' The values 0 to 11 fall into three groups of four, one group per letter set.
        i = rnd.Next(0, 12)
        Select Case i
            Case 0 To 3
                str1 = "a"
                str2 = "b"
                strx = "x"
            Case 4 To 7
                str1 = "S"
                str2 = "a"
                strx = "r"
            Case 8 To 11
                str1 = "a"
                str2 = "b"
                strx = "c"
        End Select
        ' a is the coefficient of strx and b is the constant inside the parentheses, both from 1
        ' to 9. s1 becomes the signed term written after b (such as "+3x", or "+x" for 1), and
        ' str3 holds the same term without the plus for lines that begin with it.
        a = rnd.Next(1, 10)
        b = rnd.Next(1, 10)
        Select Case a
            Case Is < -1
                s1 = a.ToString & strx
                str3 = s1
            Case -1
                s1 = "-" & strx
                str3 = s1
            Case 1
                s1 = "+" & strx
                str3 = strx
            Case Is > 1
                s1 = "+" & a.ToString & strx
                str3 = a.ToString & strx
        End Select
        s2 = b.ToString
        s4 = s2
        ' With a=3, b=2 and the set "a","b","x", the problem text is "a=b(2+3x)    [x]".
        monst0 = str1 & "=" & str2 & "(" & s2 & s1 & ")    [" & strx & "]"
        ' With a=1 the constant needs no fraction, since strx = str1/str2 − b, so s2 is just b
        ' negated, as in "-2".
        If a = 1 Then
            s1 = "#" & str1 & "/" & str2 & "#"
            s2 = (-1 * b).ToString
        Else
            s1 = "#" & str1 & "/" & a.ToString & str2 & "#"

            ' This reduces b/a by keeping the largest i from 1 to 10 that divides both; since both
            ' are at most 9, that is their greatest common divisor. For example, a=6, b=4 ends
            ' with e=2, which gives 2/3, and a=2, b=4 gives e=2 with d=1.
            c = b
            d = a
            e = 1
            For i = 1 To 10
                If c Mod i = 0 And d Mod i = 0 Then
                    e = i
                End If
            Next
            ' e divides both values exactly, so they stay whole numbers when stored back into the
            ' Integer variables.
            c = c / e
            d = d / e
            ' A reduced denominator of 1 is written as a whole number such as "-2", and any other
            ' denominator as a fraction such as "-#2/3#". For a=3, b=2 the answer is
            ' "x=#a/3b#-#2/3#".
            If (d = 1) Then
                s2 = "-" & c.ToString
            Else
                s2 = "-#" & c.ToString & "/" & d.ToString & "#"
            End If
        End If
        mkota0 = strx & "=" & s1 & s2

        ' For a=3, b=2 the steps are "3x+2=#a/b#" after dividing by str2, then "3x=#a/b#-2" after
        ' moving b, and finally the answer.
        stkota0 = str3 & "+" & s4 & "=#" & str1 & "/" & str2 & "#"
        stkota1 = str3 & "=#" & str1 & "/" & str2 & "#-" & s4
        stkota2 = mkota0

    End Sub
    ''' <summary>
    ''' Builds a(str1+str2)/(b·str3) = c and asks for str1, whose answer is str1 = (c·b/a)·str3 −
    ''' str2 with c·b/a in lowest terms. When the second step would only repeat the first, the
    ''' answer moves up into stkota1.
    ''' </summary>
    Sub MoSiki6()

        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim s0, s1, s2, s3, s4, str0, str1, str2, str3, str4 As String
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        str0 = ""
        str1 = ""
        str2 = ""
        str3 = ""
        str4 = ""
        Dim i As Integer
        i = rnd.Next(0, 12)
        Select Case i
            Case 0 To 3
                str1 = "x"
                str2 = "y"
                str3 = "a"
            Case 4 To 7
                str1 = "a"
                str2 = "b"
                str3 = "c"
            Case 8 To 11
                str1 = "x"
                str2 = "y"
                str3 = "r"
        End Select
        ' Draws a and b and divides both by their common divisor, repeating while the reduced b is
        ' 1, so a/b ends in lowest terms with a denominator of at least 2. For example, 4 and 6
        ' become 2/3 and are kept, while 3 and 3 become 1/1 and are drawn again.
        Do
            a = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            d = a
            e = b
            f = 1
            For i = 1 To 10
                If d Mod i = 0 And e Mod i = 0 Then
                    f = i
                End If
            Next
            a = d / f
            b = e / f
        Loop While b = 1
        ' The right-hand side c runs from 1 to 9, and a coefficient a of 1 drops the parentheses,
        ' leaving "x+y".
        c = rnd.Next(1, 10)
        If a = 1 Then
            s0 = str1 & "+" & str2
        Else
            s0 = a.ToString & "(" & str1 & "+" & str2 & ")"
        End If
        ' With a=2, b=3, c=4 and the set "x","y","a", the problem text is "#2(x+y)/3a#=4    [x]"
        ' and the first step is "2(x+y)=12a".
        monst0 = "#" & s0 & "/" & b.ToString & str3 & "#=" & c.ToString & "    [" & str1 & "]"
        If c * b = 1 Then
            stkota0 = s0 & "=" & str3
        Else
            stkota0 = s0 & "=" & (c * b).ToString & str3
        End If

        ' Reduces c·b over a with the same loop. Because a is at most 9, checking divisors up to
        ' 10 still finds the greatest common one, even though c·b can reach 81. For example, 12
        ' over 2 becomes 6 over 1, so s4 is "6a".
        d = c * b
        e = a
        f = 1
        For i = 1 To 10
            If d Mod i = 0 And e Mod i = 0 Then
                f = i
            End If
        Next
        d = d / f
        e = e / f
        ' A whole result is written as a plain number before str3 (just str3 for 1), and any other
        ' result as "#d/e#" before str3.
        If e = 1 Then
            Select Case d
                Case 1
                    s4 = str3
                Case Is > 1
                    s4 = d.ToString & str3
            End Select
        Else
            s4 = "#" & d.ToString & "/" & e.ToString & "#" & str3
        End If


        ' In the running example, the answer is "x=6a-y" and the second step is "x+y=6a".
        mkota0 = str1 & "=" & s4 & "-" & str2
        stkota1 = str1 & "+" & str2 & "=" & s4
        ' When a=1, stkota0 already reads "x+y=" followed by c·b and str3, which is the same text
        ' as stkota1. The repeated step is therefore replaced by the answer and stkota2 is
        ' cleared.
        If stkota0 = stkota1 Then
            stkota1 = mkota0
            stkota2 = ""
        Else
            stkota2 = mkota0

        End If
    End Sub
    ''' <summary>
    ''' Builds s3 = (1/b)·h·(s4 + a·str3) and asks for h, whose answer multiplies by b and divides
    ''' by the sum in parentheses. It gives one rearranged equation and then the answer.
    ''' </summary>
    Sub MoSiki7()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b As Integer
        Dim s1, s2, s3, s4, str1, str2, str3 As String

        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        str1 = ""
        str2 = ""
        str3 = ""
        Dim i As Integer
        i = rnd.Next(0, 12)
        Select Case i
            Case 0 To 3
                s3 = "S"
                s4 = "x"
                str3 = "y"
            Case 4 To 7
                s3 = "a"
                s4 = "b"
                str3 = "c"
            Case 8 To 11
                s3 = "S"
                s4 = "a"
                str3 = "b"
        End Select
        ' b runs from 2 to 9, so the 1/b factor is a real fraction. a runs from 1 to 9 with a
        ' random sign, and the Select turns it into a signed term such as "+2y", "-y" or "-5y".
        b = rnd.Next(2, 10)
        s2 = b.ToString

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case a
            Case Is < -1
                s1 = a.ToString & str3
            Case -1
                s1 = "-" & str3
            Case 1
                s1 = "+" & str3
            Case Is > 1
                s1 = "+" & a.ToString & str3
        End Select
        ' With b=3, a=2 and the set "S","x","y", the problem is "S=#1/3#h(x+2y)    [h]", the first
        ' step is "h(x+2y)=3S" and the answer is "h=#3S/x+2y#".
        monst0 = s3 & "=#1/" & s2 & "#h(" & s4 & s1 & ")    [h]"
        mkota0 = "h=#" & s2 & s3 & "/" & s4 & s1 & "#"
        stkota0 = "h(" & s4 & s1 & ")=" & s2 & s3
        stkota1 = "h=#" & s2 & s3 & "/" & s4 & s1 & "#"
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same drawing and signed term as MoSiki7, but puts π into the 1/b factor and writes
    ''' "^" after the parentheses on every line.
    ''' </summary>
    Sub MoSiki8()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b As Integer
        Dim s1, s2, s3, s4, str1, str2, str3 As String

        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        str1 = ""
        str2 = ""
        str3 = ""
        Dim i As Integer
        i = rnd.Next(0, 12)
        Select Case i
            Case 0 To 3
                s3 = "S"
                s4 = "x"
                str3 = "y"
            Case 4 To 7
                s3 = "a"
                s4 = "b"
                str3 = "c"
            Case 8 To 11
                s3 = "S"
                s4 = "a"
                str3 = "b"
        End Select
        b = rnd.Next(2, 10)
        s2 = b.ToString

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = -1 * a
        Select Case a
            Case Is < -1
                s1 = a.ToString & str3
            Case -1
                s1 = "-" & str3
            Case 1
                s1 = "+" & str3
            Case Is > 1
                s1 = "+" & a.ToString & str3
        End Select
        ' With b=3, a=-4 and the set "a","b","c", the problem is "a=#1/3π#h(b-4c)^    [h]" and the
        ' answer is "h=#3π a/(b-4c)^#", which the second step repeats.
        monst0 = s3 & "=#1/" & s2 & "π#h(" & s4 & s1 & ")^    [h]"
        mkota0 = "h=#" & s2 & "π " & s3 & "/(" & s4 & s1 & ")^#"
        stkota0 = "h(" & s4 & s1 & ")^=" & s2 & "π" & s3
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds x + b·y = Y and d·x + c·y = Z, with d equal to 1 or -1, from a chosen solution (g,
    ''' h). Because both x coefficients have size 1, the steps eliminate x by subtracting or adding
    ''' the equations, solve for y, and then substitute h back to get x.
    ''' </summary>
    Sub HoSiki1()
        syoki()
        miti(1) = 5

        monst(0) = "次の連立方程式を解きなさい。"
        Dim n0, k1 As String
        Dim a, b, c, d, y, z As Integer
        Dim yy As String
        Dim s1, s2, s3, s4, s5, str1, str2, str1x, str2x, st1, st2, str1xx, str2xx As String
        Dim g, h As Integer
        s1 = ""
        s2 = ""
        s3 = ""
        str2 = ""
        str1 = ""
        s4 = ""
        str2x = ""
        str1x = ""
        s5 = ""
        str1xx = ""
        str2xx = ""
        st1 = ""
        st2 = ""
        yy = ""
        n0 = ""
        k1 = ""
        n0 = "x"
        ' a is fixed at 1, b and c run from 1 to 9 with random signs, and g and h run from -9 to
        ' 9, so the solution is exact integers. The loop retries until a·c differs from b·d and
        ' both right-hand sides are below 30 in size. The nonzero determinant also keeps b−c (when
        ' d=1) and b+c (when d=-1) from being 0.
        Do

            a = 1
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            If rnd.Next(0, 2) < 1 Then d = 1 Else d = -1
            g = rnd.Next(1, 20) - 10
            h = rnd.Next(1, 20) - 10
            y = a * g + b * h
            z = d * g + c * h
            ' Negative values are wrapped in parentheses, as in "(-3)", so they can follow a ×
            ' sign in the substitution step. They are recomputed on each pass so they match the
            ' final g and h.
            Select Case g
                Case Is < 0
                    str1xx = "(" & g.ToString & ")"
                Case 0
                    str1xx = "0"
                Case Is > 0
                    str1xx = g.ToString
            End Select

            Select Case h
                Case Is < 0
                    str2xx = "(" & h.ToString & ")"
                Case 0
                    str2xx = "0"
                Case Is > 0
                    str2xx = h.ToString
            End Select

        Loop Until Not (a * c = b * d) And Math.Abs(y) < 30 And Math.Abs(z) < 30
        'x上段 ()付き
        Select Case a
            Case Is < -1
                s1 = a.ToString & "x"        '=1*xのとき、"4x"になる
            Case -1
                s1 = "-" & "x"
            Case 1
                s1 = "x"
            Case Is > 1
                s1 = a.ToString & "x"
        End Select
        ' Each term is left-padded to four characters so the two equations line up column by
        ' column in the elimination layout.
        str1 = s1.PadLeft(4)

        'y上段 ()付き
        Select Case b
            Case Is < -1
                s2 = b.ToString & "y"
            Case -1
                s2 = "-" & "y"
            Case 1
                s2 = "+" & "y"
            Case Is > 1
                s2 = "+" & b.ToString & "y"

        End Select
        str2 = s2.PadLeft(4)

        'x中段 ()付き
        Select Case d

            Case Is < -1
                s4 = d.ToString & "x"
            Case -1
                s4 = "-" & "x"
            Case 1
                s4 = "x"
            Case Is > 1
                s4 = d.ToString & "x"

        End Select
        str1x = s4.PadLeft(4)  '中段は4文字にする



        'y中段 ()付き
        Select Case c

            Case Is < -1
                s3 = c.ToString & "y"
            Case -1
                s3 = "-" & "y"
            Case 1
                s3 = "+" & "y"
            Case Is > 1
                s3 = "+" & c.ToString & "y"

        End Select
        str2x = s3.PadLeft(4)  '中段は4文字にする


        'monst用下段 ()なし
        s5 = y.ToString
        st1 = z.ToString
        ' For b=2, c=-3, d=1, g=4, h=-1, Y is 4−2=2 and Z is 4+3=7, so the problem text is
        ' "x+2y=2\x-3y=7".
        st2 = s1 & s2 & "=" & s5
        k1 = s4 & s3 & "=" & st1
        monst0 = st2 & "\" & k1

        '解答のx,yの値
        s1 = "x=" & g.ToString
        s2 = "y=" & h.ToString
        mkota0 = s1 & "\" & s2

        ' With d=1 the x coefficients are equal, so the second equation is subtracted ("-)"). With
        ' d=-1 they are opposite, so the equations are added ("+)").
        If d > 0 Then
            yy = "-)"
            Select Case b - c
                Case Is < -1
                    str1xx = (b - c).ToString & "y"
                Case -1
                    str1xx = "-y"
                Case 1
                    str1xx = "y"
                Case Is > 1
                    str1xx = (b - c).ToString & "y"
            End Select

            ' Eight characters cover the x and y columns together, so the y term sits under the y
            ' column. In the example, b−c=5 gives "5y" and s4 is 2−7=-5.
            str1xx = str1xx.PadLeft(8)
            s4 = y - z
            ' The rows are the first equation, the operator, the second equation, the result of
            ' the elimination, and then "y=-1".
            stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str1xx & "=" & s4.ToString & "\" & s2
            ' The substitution step writes b times the parenthesised h after "x", giving
            ' "x+2×(-1)=2" in the example, and the last step is "x=4".
            Select Case b

                Case Is < -1
                    str2 = b.ToString & "×" & str2xx
                Case -1
                    str2 = "-1×" & str2xx
                Case 1
                    str2 = "+1×" & str2xx
                Case Is > 1
                    str2 = "+" & b.ToString & "×" & str2xx

            End Select

            stkota1 = n0 & str2 & "=" & s5

            stkota2 = s1

        Else

            yy = "+)"
            Select Case b + c
                Case Is < -1
                    str1xx = (b + c).ToString & "y"
                Case -1
                    str1xx = "-y"
                Case 1
                    str1xx = "y"
                Case Is > 1
                    str1xx = (b + c).ToString & "y"
            End Select

            str1xx = str1xx.PadLeft(8)
            s4 = y + z
            stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str1xx & "=" & s4.ToString & "\" & s2
            Select Case b

                Case Is < -1
                    str2 = b.ToString & "×" & str2xx
                Case -1
                    str2 = "-1×" & str2xx
                Case 1
                    str2 = "+1×" & str2xx
                Case Is > 1
                    str2 = "+" & b.ToString & "×" & str2xx

            End Select

            stkota1 = n0 & str2 & "=" & s5

            stkota2 = s1
        End If


    End Sub
    ''' <summary>
    ''' Builds the same kind of pair as HoSiki1, but with the y coefficients b and c each 1 or -1
    ''' and the x coefficients a and d from 1 to 9 with signs. The steps therefore eliminate y,
    ''' solve for x, and then substitute g into the first equation.
    ''' </summary>
    Sub HoSiki2()
        syoki()
        miti(1) = 5

        monst(0) = "次の連立方程式を解きなさい。"
        Dim k1 As String
        Dim a, b, c, d, y, z As Integer
        Dim yy As String
        Dim s1, s2, s3, s4, s5, str1, str2, str1x, str2x, st1, st2, str1xx, str2xx As String
        Dim g, h As Integer
        Dim gx, hx As String

        s1 = ""
        s2 = ""
        s3 = ""
        str2 = ""
        str1 = ""
        s4 = ""
        str2x = ""
        str1x = ""
        s5 = ""
        str1xx = ""
        str2xx = ""
        st1 = ""
        st2 = ""
        gx = ""
        hx = ""
        yy = ""
        k1 = ""
        ' Uses the same retry rule as HoSiki1. Here b and c have size 1, so a nonzero determinant
        ' means a≠d when b=c and a≠−d when b=−c, and the x coefficient left after elimination is
        ' never 0.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            If rnd.Next(0, 2) < 1 Then b = 1 Else b = -1
            If rnd.Next(0, 2) < 1 Then c = -1 Else c = 1
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            g = rnd.Next(1, 20) - 10
            h = rnd.Next(1, 20) - 10
            y = a * g + b * h
            z = d * g + c * h
            Select Case g
                Case Is < 0
                    str1xx = "(" & g.ToString & ")"
                Case 0
                    str1xx = "0"
                Case Is > 0
                    str1xx = g.ToString
            End Select

            Select Case h
                Case Is < 0
                    str2xx = "(" & h.ToString & ")"
                Case 0
                    str2xx = "0"
                Case Is > 0
                    str2xx = h.ToString
            End Select
        Loop Until Not (a * c = b * d) And Math.Abs(y) < 30 And Math.Abs(z) < 30
        'x上段 ()付き
        Select Case a
            Case Is < -1
                s1 = a.ToString & "x"        '=1*xのとき、"4x"になる
            Case -1
                s1 = "-" & "x"
            Case 1
                s1 = "x"
            Case Is > 1
                s1 = a.ToString & "x"
        End Select

        'y上段 ()付き
        Select Case b
            Case Is < -1
                s2 = b.ToString & "y"
            Case -1
                s2 = "-" & "y"
            Case 1
                s2 = "+" & "y"
            Case Is > 1
                s2 = "+" & b.ToString & "y"
        End Select

        'x中段 ()付き
        Select Case d
            Case Is < -1
                s4 = d.ToString & "x"
            Case -1
                s4 = "-" & "x"
            Case 1
                s4 = "x"
            Case Is > 1
                s4 = d.ToString & "x"
        End Select
        'y中段 ()付き
        Select Case c
            Case Is < -1
                s3 = c.ToString & "y"
            Case -1
                s3 = "-" & "y"
            Case 1
                s3 = "+" & "y"
            Case Is > 1
                s3 = "+" & c.ToString & "y"
        End Select
        'monst用下段 ()なし
        s5 = y.ToString
        st1 = z.ToString

        st2 = s1 & s2 & "=" & s5
        k1 = s4 & s3 & "=" & st1
        monst0 = st2 & "\" & k1

        '解答のx,yの値
        gx = "x=" & g.ToString
        hx = "y=" & h.ToString
        mkota0 = gx & "\" & hx

        str1 = s1.PadLeft(4)
        str2 = s2.PadLeft(4)
        str1x = s4.PadLeft(4)
        str2x = s3.PadLeft(4)

        ' Equal y coefficients (b·c>0) are subtracted, and opposite ones are added.
        If b * c > 0 Then
            yy = "-)"

            Select Case a - d
                Case Is < -1
                    str2xx = (a - d).ToString & "x"
                Case -1
                    str2xx = "-x"
                Case 1
                    str2xx = "x"
                Case Is > 1
                    str2xx = (a - d).ToString & "x"
            End Select

            ' The x term is padded to the four-character x column and followed by four spaces in
            ' place of the empty y column. For example, a=3, d=5, b=c=1 gives a−d=-2, so the term
            ' is "-2x".
            str2xx = str2xx.PadLeft(4) & "    "
            s4 = y - z
            ' The layout ends with "x=g". The next step replaces the x term with a×(g), as in
            ' "-1×(-2)" for a=-1, g=-2, and the last step is "y=h".
            stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str2xx & "=" & s4.ToString & "\" & gx
            Select Case a

                Case Is < -1
                    str1 = a.ToString & "×" & str1xx
                Case -1
                    str1 = "-1×" & str1xx
                Case 1
                    str1 = "1×" & str1xx
                Case Is > 1
                    str1 = a.ToString & "×" & str1xx

            End Select
            stkota1 = str1 & s2 & "=" & s5

            stkota2 = hx
        Else  '上と＊と＋を入れ替え
            yy = "+)"

            Select Case a + d
                Case Is < -1
                    str2xx = (a + d).ToString & "x"
                Case -1
                    str2xx = "-x"
                Case 1
                    str2xx = "x"
                Case Is > 1
                    str2xx = (a + d).ToString & "x"

            End Select

            str2xx = str2xx.PadLeft(4) & "    "
            s4 = y + z
            stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str2xx & "=" & s4.ToString & "\" & gx
            Select Case a

                Case Is < -1
                    str1 = a.ToString & "×" & str1xx
                Case -1
                    str1 = "-1×" & str1xx
                Case 1
                    str1 = "1×" & str1xx
                Case Is > 1
                    str1 = a.ToString & "×" & str1xx

            End Select
            stkota1 = str1 & s2 & "=" & s5
            stkota2 = hx
        End If


    End Sub
    ''' <summary>
    ''' Chooses at random which variable to eliminate. mm=1 gives x coefficients of equal size
    ''' (d=±a) and eliminates x to reach y, while mm=2 gives y coefficients of equal size (c=±b) and
    ''' eliminates y to reach x. The last step isolates the term of the other variable, as in
    ''' "3x=12".
    ''' </summary>
    Sub HoSiki3()
        syoki()
        miti(1) = 5

        monst(0) = "次の連立方程式を解きなさい。"
        ' Both loop branches set mm, so after the loop it matches the final coefficients.
        Dim mm As Integer = 0
        Dim a, b, c, d, y, z As Integer
        Dim yy As String
        Dim s1, s2, s3, s4, s5, str1, str2, str1x, str2x, st1, st2, st3, str1xx, str2xx As String
        Dim g, h As Integer
        s1 = ""
        s2 = ""
        s3 = ""
        str2 = ""
        str1 = ""
        s4 = ""
        str2x = ""
        str1x = ""
        s5 = ""
        str1xx = ""
        str2xx = ""
        st1 = ""
        st2 = ""
        st3 = ""
        yy = ""
        Do

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            ' With d=±a, a nonzero a·c−b·d means c≠b when a·d>0 and c≠−b otherwise. With c=±b it
            ' likewise rules out a=d or a=−d, so the coefficient left after elimination is never
            ' 0.
            If rnd.Next(0, 2) < 1 Then
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                d = a
                If rnd.Next(0, 2) < 1 Then d = -1 * d
                mm = 1
            Else
                c = b
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                d = rnd.Next(1, 10)

                If rnd.Next(0, 2) < 1 Then d = -1 * d

                mm = 2
            End If
            g = rnd.Next(1, 20) - 10
            h = rnd.Next(1, 20) - 10
            y = a * g + b * h
            z = d * g + c * h
            Select Case g
                Case Is < 0
                    str1xx = "(" & g.ToString & ")"
                Case 0
                    str1xx = "0"
                Case Is > 0
                    str1xx = g.ToString
            End Select

            Select Case h
                Case Is < 0
                    str2xx = "(" & h.ToString & ")"
                Case 0
                    str2xx = "0"
                Case Is > 0
                    str2xx = h.ToString
            End Select

        Loop Until Not (a * c = b * d) And Math.Abs(y) < 30 And Math.Abs(z) < 30
        'x上段 ()付き
        Select Case a
            Case Is < -1
                s1 = a.ToString & "x"        '=1*xのとき、"4x"になる
            Case -1
                s1 = "-" & "x"
            Case 1
                s1 = "x"
            Case Is > 1
                s1 = a.ToString & "x"
        End Select

        'y上段 ()付き
        Select Case b
            Case Is < -1
                s2 = b.ToString & "y"
            Case -1
                s2 = "-" & "y"
            Case 1
                s2 = "+" & "y"
            Case Is > 1
                s2 = "+" & b.ToString & "y"
        End Select

        'x中段 ()付き
        Select Case d
            Case Is < -1
                s4 = d.ToString & "x"
            Case -1
                s4 = "-" & "x"
            Case 1
                s4 = "x"
            Case Is > 1
                s4 = d.ToString & "x"
        End Select
        'y中段 ()付き
        Select Case c
            Case Is < -1
                s3 = c.ToString & "y"
            Case -1
                s3 = "-" & "y"
            Case 1
                s3 = "+" & "y"
            Case Is > 1
                s3 = "+" & c.ToString & "y"
        End Select

        'monst用下段 ()なし
        s5 = y.ToString
        st1 = z.ToString

        st2 = s1 & s2 & "=" & s5
        st3 = s4 & s3 & "=" & st1
        monst0 = st2 & "\" & st3

        '解答のx,yの値
        st2 = "x=" & g.ToString
        st3 = "y=" & h.ToString
        mkota0 = st2 & "\" & st3


        str1 = s1.PadLeft(4)
        str2 = s2.PadLeft(4)
        str1x = s4.PadLeft(4)
        str2x = s3.PadLeft(4)

        If mm = 1 Then
            ' The same sign on the x coefficients means subtract and opposite signs mean add. The
            ' result row is a y term, and the layout ends with "y=h".
            If a * d > 0 Then
                yy = "-)"

                Select Case b - c
                    Case Is < -1
                        str1xx = (b - c).ToString & "y"
                    Case -1
                        str1xx = "-y"
                    Case 1
                        str1xx = "y"
                    Case Is > 1
                        str1xx = (b - c).ToString & "y"
                End Select

                str1xx = str1xx.PadLeft(8)
                s4 = y - z
                stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str1xx & "=" & s4.ToString & "\" & st3
                Select Case b

                    Case Is < -1
                        str2x = b.ToString & "×" & str2xx
                    Case -1
                        str2x = "-1×" & str2xx
                    Case 1
                        str2x = "+1×" & str2xx
                    Case Is > 1
                        str2x = "+" & b.ToString & "×" & str2xx

                End Select
                ' Substitutes h into the first equation, as in "3x+2×(-1)=...", and the next step
                ' sets the x term equal to a·g.
                stkota1 = s1 & str2x & "=" & s5
                stkota2 = s1 & "=" & (a * g).ToString
            Else
                yy = "+)"

                Select Case b + c
                    Case Is < -1
                        str1xx = (b + c).ToString & "y"
                    Case -1
                        str1xx = "-y"
                    Case 1
                        str1xx = "y"
                    Case Is > 1
                        str1xx = (b + c).ToString & "y"

                End Select

                str1xx = str1xx.PadLeft(8)
                s4 = y + z
                stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str1xx & "=" & s4.ToString & "\" & st3
                Select Case b

                    Case Is < -1
                        str2x = b.ToString & "×" & str2xx
                    Case -1
                        str2x = "-1×" & str2xx
                    Case 1
                        str2x = "+1×" & str2xx
                    Case Is > 1
                        str2x = "+" & b.ToString & "×" & str2xx

                End Select
                stkota1 = s1 & str2x & "=" & s5

                stkota2 = s1 & "=" & (a * g).ToString
            End If
        End If

        If mm = 2 Then
            ' Equal signs on the y terms mean subtract. For example, a=3, b=2, c=-2, d=5, g=1,
            ' h=-2 gives Y=-1 and Z=9, which are added to give "8x=8", then "x=1", "3×1+2y=-1" and
            ' "2y=-4".
            If b * c > 0 Then
                yy = "-)"
                'x単位
                Select Case a - d
                    Case Is < -1
                        str2xx = (a - d).ToString & "x"
                    Case -1
                        str2xx = "-x"
                    Case 1
                        str2xx = "x"
                    Case Is > 1
                        str2xx = (a - d).ToString & "x"
                End Select

                str2xx = str2xx.PadLeft(4) & "    "
                s4 = y - z
                stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str2xx & "=" & s4.ToString & "\" & st2
                Select Case a

                    Case Is < -1
                        str1 = a.ToString & "×" & str1xx
                    Case -1
                        str1 = "-1×" & str1xx
                    Case 1
                        str1 = "1×" & str1xx
                    Case Is > 1
                        str1 = a.ToString & "×" & str1xx
                End Select

                stkota1 = str1 & s2 & "=" & s5

                ' The leading "+" of the y term is removed so the step reads "2y=-4" rather than
                ' "+2y=-4", while a negative term such as "-3y" keeps its sign.
                stkota2 = s2.Replace("+", "") & "=" & (b * h).ToString

            Else

                yy = "+)"
                'x単位
                Select Case a + d
                    Case Is < -1
                        str2xx = (a + d).ToString & "x"
                    Case -1
                        str2xx = "-x"
                    Case 1
                        str2xx = "x"
                    Case Is > 1
                        str2xx = (a + d).ToString & "x"
                End Select

                str2xx = str2xx.PadLeft(4) & "    "
                s4 = y + z
                stkota0 = str1 & str2 & "=" & s5 & "\" & yy & "\" & str1x & str2x & "=" & st1 & "\" & str2xx & "=" & s4.ToString & "\" & st2
                Select Case a

                    Case Is < -1
                        str1 = a.ToString & "×" & str1xx
                    Case -1
                        str1 = "-1×" & str1xx

                    Case 1
                        str1 = "1×" & str1xx
                    Case Is > 1
                        str1 = a.ToString & "×" & str1xx
                End Select

                stkota1 = str1 & s2 & "=" & s5
                stkota2 = s2.Replace("+", "") & "=" & (b * h).ToString

            End If

        End If

    End Sub

End Class
