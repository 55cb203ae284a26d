' Builds one random practice problem: two linear equations in x and y, one written as
' c1(d1x+b1y)+a1y=e and the other as z2x+y2(z3x+y3y)=f. Random numbers are redrawn until the
' expanded system has a single solution whose x and y are non-zero integers below 10 in magnitude.
' The coefficients are then reduced, and each equation may be divided by a random factor kei so
' the problem shows fractions or decimals. The results go into shared fields: monst0 holds the
' problem, mkota0 the answer, stkota0 and stkota1 the elimination of x and of y, and stkota2 the
' expanded system. In every one of these strings "\" separates rows, and fractions are written as
' #numerator/denominator#.
Partial Public Class Form101
    Inherits Form

#Region "方程式"
    ''' <summary>
    ''' Relies on syoki, rnd, miti, monst and Smallbai from elsewhere in Form101; syoki is called
    ''' first, before any field is filled in.
    ''' </summary>
    Public Sub HoSiki17()
        ' After expansion the system is a·x + b·y = e and d·x + c·y = f, so b and c are y
        ' coefficients and d is the x coefficient of the second equation.
        Dim a, b, c, d, e, f As Integer
        syoki()
        miti(1) = 8
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a1, b1, c1, d1, z2, y2, z3, y3 As Integer
        Dim h, i, j, l, m, n, o, p, q, r, s, t, u, k As Integer
        Dim kei As Integer = 0
        Dim xa1 As String = ""
        Dim ya1 As String = ""
        Dim za1 As String = ""
        Dim xa2 As String = ""
        Dim ya2 As String = ""
        Dim za2 As String = ""
        Dim xb2 As String = ""
        Dim yb2 As String = ""
        Dim xa3, ya3 As String
        xa3 = ""
        ya3 = ""
        Dim as1, as3 As String
        Dim as4 As String = ""
        Dim as5 As String = ""
        Dim as6, as7 As String
        as6 = ""
        as7 = ""
        as1 = ""
        as3 = ""
        Dim as8 As String = ""
        Dim as9 As String = ""
        Dim bs1, bs2, bs3, bs6, bs7 As String
        Dim bs8, bs9, bs10 As String
        bs8 = ""
        Dim bs12 As String = ""
        Dim bs13 As String = ""
        bs1 = ""
        bs2 = ""
        bs3 = ""
        bs6 = ""
        bs7 = ""
        bs9 = ""
        bs10 = ""
        ' Every term string below appends these variable letters, so changing them renames the
        ' unknowns everywhere in the output.
        xa2 = "x"
        ya2 = "y"
        ' Repeats the whole draw until a·c ≠ b·d (a unique solution), both reduced denominators
        ' are 1, |x| and |y| are below 10, and neither answer is 0.
        Do
            Do
                ' rnd.Next(1, 10) gives 1..9 and rnd.Next(0, 2) is 0 half the time, so each drawn
                ' coefficient lies in ±1..±9 and is never zero.
                c1 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    c1 = -1 * c1
                End If
                d1 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    d1 = -1 * d1
                End If
                b1 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    b1 = -1 * b1
                End If
                a1 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    a1 = -1 * a1
                End If
                ' Expands c1(d1x+b1y)+a1y. Here a can never be 0, but b can, for example c1=2,
                ' b1=-1, a1=2, which is why the loop retries.
                a = c1 * d1
                b = c1 * b1 + a1
            Loop While Not (a <> 0 And b <> 0)
            Do
                z2 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    z2 = -1 * z2
                End If
                y2 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    y2 = -1 * y2
                End If
                z3 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    z3 = -1 * z3
                End If
                y3 = rnd.Next(1, 10)
                If rnd.Next(0, 1 + 1) < 1 Then
                    y3 = -1 * y3
                End If
                ' Expands z2x+y2(z3x+y3y). Here c is never 0, but d is 0 for z2=2, y2=1, z3=-2.
                d = z2 + y2 * z3
                c = y2 * y3
            Loop While Not (d <> 0 And c <> 0)
            ' e and f are the right-hand sides of the two equations, also drawn from ±1..±9.
            e = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then
                f = -1 * f
            End If
            ' Cramer's rule gives x = (e·c − b·f)/(a·c − b·d). For 2x+3y=8 and x−y=−1, r=−5 and
            ' q=−5.
            r = e * c - b * f
            q = a * c - b * d
            ' Moves the sign into the numerator so the denominator is positive. In the example
            ' both values flip, giving r=5 and q=5.
            If q < 0 Then
                q = -1 * q
                r = -1 * r
            End If
            m = 1
            ' Brute-force common divisor: it tests every k up to 2000 and keeps the last k that
            ' divides both. If r is 0, any k divides r, so only q decides. In the example m=5.
            For k = 1 To 20 * 100
                If r Mod k = 0 And q Mod k = 0 Then
                    m = k
                End If
            Next
            ' VB's "/" produces a Double, and it is stored back into an Integer. The result is
            ' exact here because m divides both values, so 5/5 gives x=1.
            r = r / m
            q = q / m
            ' Only a denominator of 1 satisfies the outer loop, but the fraction text is still
            ' built on each rejected pass.
            If q = 1 Then
                xa3 = "x=" & r.ToString
            Else
                If r < 0 Then
                    xa3 = "x=-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    xa3 = "x=#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If

            ' y = (e·d − a·f)/(b·d − a·c). In the example t=10 and s=5, which reduces to y=2.
            t = e * d - a * f
            s = b * d - a * c

            If s < 0 Then
                s = -1 * s
                t = -1 * t
            End If

            m = 1
            For k = 1 To 20 * 100
                If t Mod k = 0 And s Mod k = 0 Then
                    m = k
                End If
            Next
            t = t / m
            s = s / m
            If s = 1 Then
                ya3 = "y=" & t.ToString
            Else
                If t < 0 Then
                    ya3 = "y=-#" & Math.Abs(t).ToString & "/" & s.ToString & "#"
                Else
                    ya3 = "y=#" & Math.Abs(t).ToString & "/" & s.ToString & "#"
                End If
            End If
        Loop While Not (a * c <> b * d _
                And q = 1 And s = 1 And
            Math.Abs(r) < 10 And Math.Abs(t) < 10 And xa3 <> "x=0" And ya3 <> "y=0")
        ' Dividing c1, a1 and e by a shared factor up to 10 scales the whole first equation, so
        ' its solution is unchanged. For example c1=4, a1=6, e=8 become 2, 3, 4.
        r = c1
        t = a1
        q = e
        m = 1
        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        c1 = r / m
        a1 = t / m
        e = q / m
        ' Divides d1 and b1 inside the parentheses together with the trailing a1 and the right
        ' side e. Since c1 multiplies the parentheses, this again scales the whole equation. a1
        ' and e are already reduced at this point.
        r = d1
        t = b1
        q = a1
        s = e
        m = 1

        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 And q Mod k = 0 And s Mod k = 0 Then
                m = k
            End If
        Next
        d1 = r / m
        b1 = t / m
        a1 = q / m
        e = s / m

        ' The second equation gets the same treatment: z2, the multiplier y2 and f share a factor.
        r = z2
        t = y2
        q = f
        m = 1

        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next

        z2 = r / m
        y2 = t / m
        f = q / m

        ' z2, the inner z3 and y3, and f are divided together, which keeps z2x+y2(z3x+y3y)=f
        ' equivalent.
        r = z2
        t = z3
        q = y3
        s = f
        m = 1

        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 And q Mod k = 0 And s Mod k = 0 Then
                m = k
            End If
        Next
        z2 = r / m
        z3 = t / m
        y3 = q / m
        f = s / m
        ' Splits c1, a1 and e into factors. m is common to all three, n is shared by c1 and a1
        ' only, o by a1 and e, and p by c1 and e. The leftover parts stay in r, u and t. Only
        ' divisors up to 10 are found.
        r = c1
        u = a1
        t = e
        m = 1
        For k = 1 To 10
            If r Mod k = 0 And u Mod k = 0 And t Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        u = u / m
        t = t / m
        n = 1
        For k = 1 To 10
            If r Mod k = 0 And u Mod k = 0 Then
                n = k
            End If
        Next
        r = r / n
        u = u / n
        o = 1
        For k = 1 To 10
            If u Mod k = 0 And t Mod k = 0 Then
                o = k
            End If
        Next
        u = u / o
        t = t / o
        p = 1
        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 Then
                p = k
            End If
        Next
        r = r / p
        t = t / p
        ' kei is a random product of these factors, and every term of the equation is later
        ' divided by it. For c1=6, a1=4, e=9: m=1, n=2, p=3, so r=1, u=2, t=3, and case 0 gives
        ' kei=36.
        Select Case rnd.Next(0, 6 + 1)
            Case 0
                kei = r * u * t * m * n * o * p
            Case 1
                kei = r * m * n * o * p
            Case 2
                kei = u * m * n * o * p
            Case 3
                kei = t * m * n * o * p
            Case 4
                kei = r * u * m * n * o * p
            Case 5
                kei = r * t * m * n * o * p
            Case 6
                kei = u * t * m * n * o * p
        End Select
        ' Divides c1 by kei and reduces the fraction (common divisors up to 1000). A negative kei
        ' moves its sign to the numerator. In the example 6/36 becomes 1/6.
        r = c1
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m
        ' A whole multiplier of 1 is omitted and −1 is shown as just "-", so "1(" and "-1(" are
        ' never printed.
        If q = 1 Then
            Select Case r
                Case Is < -1
                    bs6 = r.ToString
                Case -1
                    bs6 = "-"
                Case 1
                    bs6 = ""
                Case Is > 1
                    bs6 = r.ToString
            End Select
        Else
            ' Denominators from this list are printed as a decimal using Double division; any
            ' other denominator is written as #r/q#. In the example 1/6 becomes "#1/6#".
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
                Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                bs6 = (r / q).ToString
            Else
                If r < 0 Then
                    bs6 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    bs6 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If
        End If
        ' d1x leads inside the parentheses, so it gets no "+". b1y always carries its sign.
        ' Neither is divided by kei.
        Select Case d1
            Case Is < -1
                bs13 = d1.ToString & xa2
            Case -1
                bs13 = "-" & xa2
            Case 1
                bs13 = xa2
            Case Is > 1
                bs13 = d1.ToString & xa2
        End Select
        Select Case b1
            Case Is < -1
                bs7 = b1.ToString & ya2
            Case -1
                bs7 = "-" & ya2
            Case 1
                bs7 = "+" & ya2
            Case Is > 1
                bs7 = "+" & b1.ToString & ya2
        End Select
        ' The trailing y term of the first equation is a1/kei, and it always carries a sign
        ' because it follows the parentheses. In the example 4/36 becomes "+#1/9#y".
        r = a1
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m

        If q = 1 Then
            Select Case r
                Case Is < -1
                    bs8 = r.ToString & ya2
                Case -1
                    bs8 = "-" & ya2
                Case 1
                    bs8 = "+" & ya2
                Case Is > 1
                    bs8 = "+" & r.ToString & ya2
            End Select
        Else
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
                Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                If r < 0 Then
                    bs8 = (r / q).ToString & ya2
                Else
                    bs8 = "+" & (r / q).ToString & ya2
                End If
            Else
                If r < 0 Then
                    bs8 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & ya2
                Else
                    bs8 = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & ya2
                End If
            End If
        End If
        ' The right side is e/kei. e is never 0, so there is no zero case. In the example 9/36
        ' reduces to 1/4, and since 4 is in the list it prints as "0.25".
        r = e
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < 0
                    za1 = r.ToString
                Case Is > 0
                    za1 = r.ToString
            End Select
        Else
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
                Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                za1 = (r / q).ToString
            Else
                If r < 0 Then
                    za1 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    za1 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If
        End If
        ' Repeats the factor split for z2, y2 and f, and draws a new kei independent of the first
        ' equation's kei.
        r = z2
        u = y2
        t = f
        m = 1
        For k = 1 To 10

            If r Mod k = 0 And u Mod k = 0 And t Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        u = u / m
        t = t / m
        n = 1
        For k = 1 To 10
            If r Mod k = 0 And u Mod k = 0 Then
                n = k
            End If
        Next
        r = r / n
        u = u / n
        o = 1
        For k = 1 To 10
            If u Mod k = 0 And t Mod k = 0 Then
                o = k
            End If
        Next
        u = u / o
        t = t / o
        p = 1
        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 Then
                p = k
            End If
        Next
        r = r / p
        t = t / p
        Select Case rnd.Next(0, 6 + 1)
            Case 0
                kei = r * u * t * m * n * o * p
            Case 1
                kei = r * m * n * o * p
            Case 2
                kei = u * m * n * o * p
            Case 3
                kei = t * m * n * o * p
            Case 4
                kei = r * u * m * n * o * p
            Case 5
                kei = r * t * m * n * o * p
            Case 6
                kei = u * t * m * n * o * p
        End Select
        ' z2/kei is the leading x term of the second equation, so a positive value gets no "+".
        r = z2
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    bs2 = r.ToString & xa2
                Case -1
                    bs2 = "-" & xa2
                Case 1
                    bs2 = xa2
                Case Is > 1
                    bs2 = r.ToString & xa2
            End Select
        Else
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
                Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                bs2 = (r / q).ToString & xa2
            Else
                If r < 0 Then
                    bs2 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xa2
                Else
                    bs2 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xa2
                End If
            End If
        End If
        ' y2/kei multiplies the parentheses and follows the x term, so it always carries a sign. 1
        ' gives "+" and −1 gives "-".
        r = y2
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    bs3 = r.ToString
                Case -1
                    bs3 = "-"
                Case 1
                    bs3 = "+"
                Case Is > 1
                    bs3 = "+" & r.ToString
            End Select
        Else
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
                Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                If r < 0 Then
                    bs3 = (r / q).ToString
                Else
                    bs3 = "+" & (r / q).ToString
                End If
            Else
                If r < 0 Then
                    bs3 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    bs3 = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If
        End If
        ' The terms inside the parentheses, z3x+y3y, are not divided by kei. z3x leads, so it gets
        ' no plus sign.
        Select Case z3
            Case Is < -1
                bs10 = z3.ToString & xa2
            Case -1
                bs10 = "-" & xa2
            Case 1
                bs10 = xa2
            Case Is > 1
                bs10 = z3.ToString & xa2
        End Select
        Select Case y3
            Case Is < -1
                bs9 = y3.ToString & ya2
            Case -1
                bs9 = "-" & ya2
            Case 1
                bs9 = "+" & ya2
            Case Is > 1
                bs9 = "+" & y3.ToString & ya2
        End Select
        ' The right side f/kei follows the same integer, decimal or fraction rules as za1.
        r = f
        q = kei
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For k = 1 To 10 * 100
            If r Mod k = 0 And q Mod k = 0 Then
                m = k
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < 0
                    za2 = r.ToString
                Case Is > 0
                    za2 = r.ToString
            End Select
        Else
            If q = 2 Or q = 4 Or q = 5 Or q = 8 Or q = 10 _
            Or q = 20 Or q = 25 Or q = 40 Or q = 50 Then
                za2 = (r / q).ToString
            Else
                If r < 0 Then
                    za2 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    za2 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If
        End If
        ' Assembles the two problem equations. The "\" between them separates the rows.
        bs1 = bs6 & "(" & bs13 & bs7 & ")" & bs8 & "=" & za1
        bs12 = bs2 & bs3 & "(" & bs10 & bs9 & ")=" & za2
        monst0 = bs1 & "\" & bs12
        ' Holds the answer as two rows: the x result, then the y result.
        mkota0 = xa3 & "\" & ya3
        ' The common-factor reductions changed the drawn coefficients, so the expanded
        ' coefficients are rebuilt to match them. Those scalings leave x and y unchanged.
        a = c1 * d1
        b = c1 * b1 + a1
        d = z2 + y2 * z3
        c = y2 * y3
        ' h·|a| and i·|d| both equal Smallbai(|a|, |d|) when it is divisible by both, so the
        ' scaled x terms have the same magnitude. In the example, if Smallbai(2,1) returns 2, then
        ' h=1 and i=2.
        h = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * h
            Case Is < -1
                as4 = (a * h).ToString & xa2
            Case -1
                as4 = "-" & xa2
            Case 1
                as4 = xa2
            Case Is > 1
                as4 = (a * h).ToString & xa2
        End Select
        Select Case b * h
            Case Is < -1
                as5 = (b * h).ToString & ya2
            Case -1
                as5 = "-" & ya2
            Case 1
                as5 = "+" & ya2
            Case Is > 1
                as5 = "+" & (b * h).ToString & ya2
        End Select
        ' The scaled right sides are plain integers and are printed without any sign prefix.
        as8 = (e * h).ToString
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * i
            Case Is < -1
                as6 = (d * i).ToString & xa2
            Case -1
                as6 = "-" & xa2
            Case 1
                as6 = xa2
            Case Is > 1
                as6 = (d * i).ToString & xa2
        End Select
        Select Case c * i
            Case Is < -1
                as7 = (c * i).ToString & ya2
            Case -1
                as7 = "-" & ya2
            Case 1
                as7 = "+" & ya2
            Case Is > 1
                as7 = "+" & (c * i).ToString & ya2
        End Select
        as9 = (f * i).ToString
        ' If the scaled x terms have the same sign they are subtracted (a "-)" row); otherwise
        ' they are added. Either way x drops out. In the example the y coefficient is 3−2·(−1)=5
        ' and the right side is 8−(−2)=10, giving y=2.
        If a * d > 0 Then
            as1 = "-)"
            Select Case h * b - i * c
                Case Is < -1
                    as3 = (h * b - i * c).ToString & ya2
                Case -1
                    as3 = "-" & ya2
                Case 1
                    as3 = ya2
                Case Is > 1
                    as3 = (h * b - i * c).ToString & ya2
            End Select
            za1 = (e * h - f * i).ToString
        Else
            as1 = "+)"
            Select Case h * b + i * c
                Case Is < -1
                    as3 = (h * b + i * c).ToString & ya2
                Case -1
                    as3 = "-" & ya2
                Case 1
                    as3 = ya2
                Case Is > 1
                    as3 = (h * b + i * c).ToString & ya2
            End Select
            za1 = (e * h + f * i).ToString
        End If
        ' Padding each term to 5 characters lines up the x and y columns of the stacked rows. The
        ' 5 leading spaces put the remaining y term under the y column.
        as4 = as4.PadLeft(5)
        as5 = as5.PadLeft(5)
        as6 = as6.PadLeft(5)
        as7 = as7.PadLeft(5)
        as3 = "     " & as3.PadLeft(5)
        ' The rows are: scaled equation 1, scaled equation 2, the add/subtract marker, the
        ' remaining y equation, and the y answer.
        stkota0 = as4 & as5 & "=" & as8 & "\" & as6 & as7 & "=" _
            & as9 & "\" & as1 & "\" & as3 & "=" & za1 & "\" & ya3
        ' j and l mirror h and i for the y coefficients b and c, so this second path eliminates y
        ' instead of x.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                as4 = (a * j).ToString & xa2
            Case -1
                as4 = "-" & xa2
            Case 1
                as4 = xa2
            Case Is > 1
                as4 = (a * j).ToString & xa2
        End Select
        Select Case b * j
            Case Is < -1
                as5 = (b * j).ToString & ya2
            Case -1
                as5 = "-" & ya2
            Case 1
                as5 = "+" & ya2
            Case Is > 1
                as5 = "+" & (b * j).ToString & ya2
        End Select
        as8 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                as6 = (d * l).ToString & xa2
            Case -1
                as6 = "-" & xa2
            Case 1
                as6 = xa2
            Case Is > 1
                as6 = (d * l).ToString & xa2
        End Select
        Select Case c * l
            Case Is < -1
                as7 = (c * l).ToString & ya2
            Case -1
                as7 = "-" & ya2
            Case 1
                as7 = "+" & ya2
            Case Is > 1
                as7 = "+" & (c * l).ToString & ya2
        End Select
        as9 = (f * l).ToString
        ' The signs of b and c decide whether the scaled equations are subtracted or added.
        If b * c > 0 Then
            as1 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    as3 = (j * a - l * d).ToString & xa2
                Case -1
                    as3 = "-" & xa2
                Case 1
                    as3 = xa2
                Case Is > 1
                    as3 = (j * a - l * d).ToString & xa2
            End Select
            za1 = (e * j - f * l).ToString
        Else
            as1 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    as3 = (j * a + l * d).ToString & xa2
                Case -1
                    as3 = "-" & xa2
                Case 1
                    as3 = xa2
                Case Is > 1
                    as3 = (j * a + l * d).ToString & xa2

            End Select
            za1 = (e * j + f * l).ToString
        End If
        as4 = as4.PadLeft(5)
        as5 = as5.PadLeft(5)
        as6 = as6.PadLeft(5)
        as7 = as7.PadLeft(5)
        ' The remaining x term already sits under the x column, so the spaces go after it to keep
        ' the row width.
        as3 = as3.PadLeft(5) & "     "
        ' This path ends with the x answer instead of the y answer.
        stkota1 = as4 & as5 & "=" & as8 & "\" & as6 & as7 & "=" _
            & as9 & "\" & as1 & "\" & as3 & "=" & za1 & "\" & xa3
        ' Writes the expanded system a·x + b·y = e, d·x + c·y = f using the reduced integer
        ' coefficients. za1 and za2 are reused here for plain right sides.
        Select Case a
            Case Is < -1
                xa1 = a.ToString & xa2
            Case -1
                xa1 = "-" & xa2
            Case 1
                xa1 = xa2
            Case Is > 1
                xa1 = a.ToString & xa2
        End Select
        Select Case b
            Case Is < -1
                ya1 = b.ToString & ya2
            Case -1
                ya1 = "-" & ya2
            Case 1
                ya1 = "+" & ya2
            Case Is > 1
                ya1 = "+" & b.ToString & ya2
        End Select
        za1 = e.ToString
        Select Case d
            Case Is < -1
                xb2 = d.ToString & xa2
            Case -1
                xb2 = "-" & xa2
            Case 1
                xb2 = xa2
            Case Is > 1
                xb2 = d.ToString & xa2
        End Select
        Select Case c
            Case Is < -1
                yb2 = c.ToString & ya2
            Case -1
                yb2 = "-" & ya2
            Case 1
                yb2 = "+" & ya2
            Case Is > 1
                yb2 = "+" & c.ToString & ya2
        End Select
        za2 = f.ToString
        ' Stored as two rows separated by "\", one row for each expanded equation.
        stkota2 = xa1 & ya1 & "=" & za1 & "\" & xb2 & yb2 & "=" & za2

    End Sub
#End Region
End Class
