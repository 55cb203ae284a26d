' Builds one random pair of linear equations in x and y whose answers are nonzero integers from -9
' to 9. It fills the form's shared output strings with the problem, the answer and the worked
' solutions. HoSiki17 first redraws coefficients until Cramer's rule gives acceptable answers. It
' then cancels common factors so each equation can be shown in a bracketed form, divided through
' by a factor built from those divisors so that coefficients may become fractions or decimals.
' Finally it writes monst0 (the equations), mkota0 (the answers), stkota0 and stkota1 (elimination
' of x, then of y) and stkota2 (the expanded integer form), each with its lines separated by a
' backslash.
Partial Public Class Form104
    Inherits Form


    '-----------------------------------------------------------------------------------
    Sub HoSiki17()

        syoki()
        miti(1) = 8

        ' The prompt reads "Solve the following simultaneous equations."
        monst(0) = "次の連立方程式を解きなさい。"

        ' as1, bs1, es1 are the x coefficient, y coefficient and right side of the first equation;
        ' ds1, cs1, fs1 are the x coefficient, y coefficient and right side of the second. Note
        ' the order: cs1 is the second equation's y coefficient.
        Dim as1, bs1, cs1, ds1, es1, fs1 As Integer
        Dim ms1 As Integer = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u, v, wari, w, x, y, z, j0, j1, j2, j3 As Integer

        Dim monst00 As String = ""
        Dim monst01 As String = ""
        Dim monst02 As String
        Dim monst03 As String = ""
        Dim monst04 As String = ""
        Dim monst05 As String
        Dim monst06 As String = ""
        monst05 = ""
        monst02 = ""
        Dim monst08 As String = ""
        Dim monst09, monst10, monst11, monst12 As String
        Dim monst13 As String = ""
        Dim monst14 As String = ""
        Dim monst15 As String = ""
        Dim monst16 As String = ""
        Dim monst17 As String = ""
        Dim monst18 As String = ""
        Dim monst19 As String = ""
        Dim monst20, monst21, monst22 As String
        Dim monst23 As String = ""
        monst20 = ""
        monst21 = ""
        monst22 = ""
        Dim monst30, monst31, monst32, monst33, monst34, monst35, monst36, monst37 As String
        Dim monst38 As String = ""
        Dim monst39 As String = ""

        monst09 = ""
        monst11 = ""
        monst10 = ""
        monst12 = ""
        monst33 = ""
        monst30 = ""
        monst32 = ""
        monst31 = ""
        monst34 = ""
        monst36 = ""
        monst35 = ""
        monst37 = ""
        ' Every term builder below appends monst04 or monst05, so these two letters are the only
        ' place the unknowns' names are set.
        monst04 = "x"
        monst05 = "y"

        ' The outer loop redraws everything until three things hold: the determinant is nonzero,
        ' both reduced answers have denominator 1, and both are between -9 and 9 and not 0.
        Do
            Do
                ' Each of x, w, z, y is drawn from 1 to 9 and negated on a coin flip, so it is
                ' never 0. Here they are generator parts of the first equation x(wX+zY)+yY=es1,
                ' not the unknowns.
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If
                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    w = -1 * w
                End If
                z = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    z = -1 * z
                End If
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If
                ' Expanding gives as1 = x*w and bs1 = x*z+y. as1 cannot be 0, so the inner loop
                ' repeats only when x*z equals -y, e.g. x=2, z=3, y=-6.
                as1 = x * w
                bs1 = x * z + y
            Loop Until as1 <> 0 And bs1 <> 0

            ' The same scheme builds the second equation uX+t(rX+sY)=fs1. Only ds1 = u+t*r can be
            ' 0 (e.g. u=6, t=2, r=-3), which forces a redraw, since cs1 = t*s never is.
            Do
                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    u = -1 * u
                End If
                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    t = -1 * t
                End If
                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    r = -1 * r
                End If
                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    s = -1 * s
                End If
                ds1 = u + t * r
                cs1 = t * s
            Loop Until ds1 <> 0 And cs1 <> 0

            ' The right sides are drawn freely; only the outer loop's test makes the answers
            ' integers.
            es1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                es1 = -1 * es1
            End If
            fs1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                fs1 = -1 * fs1
            End If

            ' Cramer's rule gives x = k/j0. Example: as1=2, bs1=1, es1=5, ds1=1, cs1=-1, fs1=1
            ' gives k=-6 and j0=-3, which becomes 6/3 and then x=2.
            k = es1 * cs1 - bs1 * fs1
            j0 = as1 * cs1 - bs1 * ds1
            ' Making the denominator positive moves any minus sign onto the numerator, so the text
            ' puts it before the fraction.
            If j0 < 0 Then
                j0 = -1 * j0
                k = -1 * k
            End If
            m = 1

            ' m ends as the largest i up to 2000 dividing both. If k is 0, every i divides it, so
            ' m becomes j0's largest divisor in range; that outcome is rejected by the "x=0" test
            ' or by the denominator test.
            For i = 1 To 2000
                If (k Mod i = 0) And (j0 Mod i = 0) Then
                    m = i
                End If
            Next
            k = k / m
            j0 = j0 / m
            ' A denominator of 1 prints a plain integer; any other prints #numerator/denominator#.
            ' The loop keeps only the integer form.
            If j0 = 1 Then
                monst09 = "x=" + k.ToString
            Else
                If k < 0 Then
                    monst09 = "x=-#" + Math.Abs(k).ToString + "/" + j0.ToString + "#"
                Else
                    monst09 = "x=#" + Math.Abs(k).ToString + "/" + j0.ToString + "#"
                End If
            End If

            ' This is the same rule for y, with numerator and denominator both negated. In the
            ' example, q=3 and j1=3, so y=1; check: 2*2+1=5 and 2-1=1.
            q = es1 * ds1 - as1 * fs1
            j1 = bs1 * ds1 - as1 * cs1
            If j1 < 0 Then
                j1 = -1 * j1
                q = -1 * q
            End If
            m = 1

            For i = 1 To 2000
                If (q Mod i = 0) And (j1 Mod i = 0) Then
                    m = i
                End If
            Next
            q = q / m
            j1 = j1 / m
            If j1 = 1 Then
                monst10 = "y=" + q.ToString
            Else
                If q < 0 Then
                    monst10 = "y=-#" + Math.Abs(q).ToString + "/" + j1.ToString + "#"
                Else
                    monst10 = "y=#" + Math.Abs(q).ToString + "/" + j1.ToString + "#"
                End If
            End If

        Loop While as1 * cs1 = bs1 * ds1 Or j0 <> 1 Or j1 <> 1 _
            Or Math.Abs(k) > 9 Or Math.Abs(q) > 9 Or monst09 = "x=0" Or monst10 = "y=0"

        ' Each of the next four blocks divides a whole equation by a common factor, so the answers
        ' stay the same. Here x, y and es1 share m across x(wX+zY)+yY=es1. Scanning 1 to 10
        ' suffices because every value is at most 9 in size.
        k = x
        q = y
        j0 = es1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) And (j0 Mod i = 0) Then
                m = i
            End If
        Next
        x = k / m
        y = q / m
        es1 = j0 / m

        ' Dividing w and z inside the bracket together with y and es1 also divides the first
        ' equation by m, e.g. w=4, z=2, y=6, es1=8 gives m=2.
        k = w
        q = z
        j0 = y
        j1 = es1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) And (j0 Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        w = k / m
        z = q / m
        y = j0 / m
        es1 = j1 / m

        ' These are the same two reductions for uX+t(rX+sY)=fs1: first u, t and fs1, then u, r, s
        ' and fs1.
        k = u
        q = t
        j0 = fs1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) And (j0 Mod i = 0) Then
                m = i
            End If
        Next
        u = k / m
        t = q / m
        fs1 = j0 / m

        k = u
        q = r
        j0 = s
        j1 = fs1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) And (j0 Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        u = k / m
        r = q / m
        s = j0 / m
        fs1 = j1 / m

        ' This splits the common factors of x, y and es1. m is shared by all three; n, o and p are
        ' then shared by each pair in turn. k, l and q are left holding the leftovers.
        k = x
        l = y
        q = es1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (l Mod i = 0) And (q Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        l = l / m
        q = q / m
        n = 1
        For i = 1 To 10
            If (k Mod i = 0) And (l Mod i = 0) Then
                n = i
            End If
        Next
        k = k / n
        l = l / n
        o = 1
        For i = 1 To 10
            If (l Mod i = 0) And (q Mod i = 0) Then
                o = i
            End If
        Next
        l = l / o
        q = q / o
        p = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) Then
                p = i
            End If
        Next
        k = k / p
        q = q / p
        ' v is a random product of these pieces and is used only as the display divisor. Example:
        ' x=2, y=3, es1=4 gives m=n=o=1, p=2, k=1, q=2. Case 5 then gives v=1*2*1*1*1*2=4.
        Select Case rnd.Next(0, 7)
            Case 0
                v = k * l * q * m * n * o * p
            Case 1
                v = k * m * n * o * p
            Case 2
                v = l * m * n * o * p
            Case 3
                v = q * m * n * o * p
            Case 4
                v = k * l * m * n * o * p
            Case 5
                v = k * q * m * n * o * p
            Case 6
                v = l * q * m * n * o * p
        End Select

        ' Each coefficient over v has its sign moved to the numerator and is reduced by the
        ' largest shared divisor up to 1000. Denominators 2, 4, 5, 8, 10, 20, 25, 40 and 50 print
        ' as the decimal k/j1; others print as #|k|/j1# with the sign outside. With the example,
        ' 2/4 gives "0.5".
        k = x
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        ' This coefficient stands before the bracket, so 1 prints nothing and -1 prints only "-".
        If j1 = 1 Then
            Select Case k
                Case Is < -1
                    monst34 = k.ToString
                Case -1
                    monst34 = "-"
                Case 1
                    monst34 = ""
                Case Is > 1
                    monst34 = k.ToString
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                monst34 = (k / j1).ToString
            Else
                If k < 0 Then
                    monst34 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                Else
                    monst34 = "#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                End If
            End If
        End If

        ' w and z stay inside the bracket and are not divided by v. z follows the x term, so a
        ' positive z gets an explicit "+".
        Select Case w
            Case Is < -1
                monst37 = w.ToString + monst04
            Case -1
                monst37 = "-" + monst04
            Case 1
                monst37 = monst04
            Case Is > 1
                monst37 = w.ToString + monst04
        End Select

        Select Case z
            Case Is < -1
                monst35 = z.ToString + monst05
            Case -1
                monst35 = "-" + monst05
            Case 1
                monst35 = "+" + monst05
            Case Is > 1
                monst35 = "+" + z.ToString + monst05
        End Select

        ' The y term follows the bracket, so it always carries a sign. In the example, 3/4 gives
        ' "+0.75y".
        k = y
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        If j1 = 1 Then
            Select Case k
                Case Is < -1
                    monst36 = k.ToString + monst05
                Case -1
                    monst36 = "-" + monst05
                Case 1
                    monst36 = "+" + monst05
                Case Is > 1
                    monst36 = "+" + k.ToString + monst05
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                If k < 0 Then
                    monst36 = (k / j1).ToString + monst05
                Else
                    monst36 = "+" + (k / j1).ToString + monst05
                End If
            Else
                If k < 0 Then
                    monst36 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#" + monst05
                Else
                    monst36 = "+#" + Math.Abs(k).ToString + "/" + j1.ToString + "#" + monst05
                End If
            End If
        End If

        ' es1 is never 0, so the two cases cover every integer result. In the example, 4/4 gives
        ' "1".
        k = es1
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        If j1 = 1 Then
            Select Case k
                Case Is < 0
                    monst06 = k.ToString
                Case Is > 0
                    monst06 = k.ToString
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                monst06 = (k / j1).ToString
            Else
                If k < 0 Then
                    monst06 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                Else
                    monst06 = "#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                End If
            End If
        End If

        ' This repeats the factor split and picks a new random v for the second equation's u, t
        ' and fs1.
        k = u
        l = t
        q = fs1
        m = 1
        For i = 1 To 10
            If (k Mod i = 0) And (l Mod i = 0) And (q Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        l = l / m
        q = q / m
        n = 1
        For i = 1 To 10
            If (k Mod i = 0) And (l Mod i = 0) Then
                n = i
            End If
        Next
        k = k / n
        l = l / n
        o = 1
        For i = 1 To 10
            If (l Mod i = 0) And (q Mod i = 0) Then
                o = i
            End If
        Next
        l = l / o
        q = q / o
        p = 1
        For i = 1 To 10
            If (k Mod i = 0) And (q Mod i = 0) Then
                p = i
            End If
        Next
        k = k / p
        q = q / p
        Select Case rnd.Next(0, 7)
            Case 0
                v = k * l * q * m * n * o * p
            Case 1
                v = k * m * n * o * p
            Case 2
                v = l * m * n * o * p
            Case 3
                v = q * m * n * o * p
            Case 4
                v = k * l * m * n * o * p
            Case 5
                v = k * q * m * n * o * p
            Case 6
                v = l * q * m * n * o * p
        End Select

        ' The leading x term of the second equation takes no sign when positive.
        k = u
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        If j1 = 1 Then
            Select Case k
                Case Is < -1
                    monst33 = k.ToString + monst04
                Case -1
                    monst33 = "-" + monst04
                Case 1
                    monst33 = monst04
                Case Is > 1
                    monst33 = k.ToString + monst04
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                monst33 = (k / j1).ToString + monst04
            Else
                If k < 0 Then
                    monst33 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#" + monst04
                Else
                    monst33 = "#" + Math.Abs(k).ToString + "/" + j1.ToString + "#" + monst04
                End If
            End If
        End If

        ' t multiplies the bracket after the x term, so positive values get "+" and plus or minus
        ' 1 leave only the sign, e.g. "3x+(...)".
        k = t
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        If j1 = 1 Then
            Select Case k
                Case Is < -1
                    monst30 = k.ToString
                Case -1
                    monst30 = "-"
                Case 1
                    monst30 = "+"
                Case Is > 1
                    monst30 = "+" + k.ToString
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                If k < 0 Then
                    monst30 = (k / j1).ToString
                Else
                    monst30 = "+" + (k / j1).ToString
                End If
            Else
                If k < 0 Then
                    monst30 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                Else
                    monst30 = "+#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                End If
            End If
        End If

        Select Case r
            Case Is < -1
                monst32 = r.ToString + monst04
            Case -1
                monst32 = "-" + monst04
            Case 1
                monst32 = monst04
            Case Is > 1
                monst32 = r.ToString + monst04
        End Select

        Select Case s
            Case Is < -1
                monst31 = s.ToString + monst05
            Case -1
                monst31 = "-" + monst05
            Case 1
                monst31 = "+" + monst05
            Case Is > 1
                monst31 = "+" + s.ToString + monst05
        End Select

        ' This is the second equation's right side over its own v.
        k = fs1
        j1 = v
        If j1 < 0 Then
            k = -1 * k
            j1 = -1 * j1
        End If
        m = 1
        For i = 1 To 1000
            If (k Mod i = 0) And (j1 Mod i = 0) Then
                m = i
            End If
        Next
        k = k / m
        j1 = j1 / m
        If j1 = 1 Then
            Select Case k
                Case Is < 0
                    monst08 = k.ToString
                Case Is > 0
                    monst08 = k.ToString
            End Select
        Else
            If j1 = 2 Or j1 = 4 Or j1 = 5 Or j1 = 8 Or j1 = 10 Or j1 = 20 Or j1 = 25 Or j1 = 40 Or j1 = 50 Then
                monst08 = (k / j1).ToString
            Else
                If k < 0 Then
                    monst08 = "-#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                Else
                    monst08 = "#" + Math.Abs(k).ToString + "/" + j1.ToString + "#"
                End If
            End If
        End If

        ' This gives, for example, "0.5(2x+3y)+0.75y=1". monst06 is overwritten later, so this
        ' assembly must come first.
        monst11 = monst34 + "(" + monst37 + monst35 + ")" + monst36 + "=" + monst06
        monst12 = monst33 + monst30 + "(" + monst32 + monst31 + ")=" + monst08
        monst0 = monst11 + "\" + monst12
        ' The answers joined here were fixed by the outer loop. The divisions that followed scaled
        ' whole equations, so the answers still hold.
        mkota0 = monst09 + "\" + monst10

        ' These are recomputed from the reduced parts. Each equals the first loop's coefficient
        ' divided by the factors cancelled from its equation, as do es1 and fs1.
        as1 = x * w
        bs1 = x * z + y
        ds1 = u + t * r
        cs1 = t * s

        ' Smallbai's result is divided by each absolute x coefficient to give the multipliers wari
        ' and j. Both scaled x terms then have the magnitude of that result.
        wari = Smallbai(Math.Abs(as1), Math.Abs(ds1)) / Math.Abs(as1)
        Select Case as1 * wari
            Case Is < -1
                monst14 = (as1 * wari).ToString + monst04
            Case -1
                monst14 = "-" + monst04
            Case 1
                monst14 = monst04
            Case Is > 1
                monst14 = (as1 * wari).ToString + monst04
        End Select

        Select Case bs1 * wari
            Case Is < -1
                monst15 = (bs1 * wari).ToString + monst05
            Case -1
                monst15 = "-" + monst05
            Case 1
                monst15 = "+" + monst05
            Case Is > 1
                monst15 = "+" + (bs1 * wari).ToString + monst05
        End Select

        monst23 = (es1 * wari).ToString

        j = Smallbai(Math.Abs(as1), Math.Abs(ds1)) / Math.Abs(ds1)
        Select Case ds1 * j
            Case Is < -1
                monst16 = (ds1 * j).ToString + monst04
            Case -1
                monst16 = "-" + monst04
            Case 1
                monst16 = monst04
            Case Is > 1
                monst16 = (ds1 * j).ToString + monst04
        End Select

        Select Case cs1 * j
            Case Is < -1
                monst17 = (cs1 * j).ToString + monst05
            Case -1
                monst17 = "-" + monst05
            Case 1
                monst17 = "+" + monst05
            Case Is > 1
                monst17 = "+" + (cs1 * j).ToString + monst05
        End Select

        monst19 = (fs1 * j).ToString

        ' Same-sign x coefficients are subtracted and opposite signs added, so that x drops out.
        ' The remaining y coefficient equals j*(bs1*ds1-as1*cs1)/as1, which is nonzero because the
        ' determinant is. It leads its line, so 1 prints a bare "y".
        If as1 * ds1 > 0 Then
            monst13 = "-)"
            Select Case wari * bs1 - j * cs1
                Case Is < -1
                    monst22 = (wari * bs1 - j * cs1).ToString + monst05
                Case -1
                    monst22 = "-" + monst05
                Case 1
                    monst22 = monst05
                Case Is > 1
                    monst22 = (wari * bs1 - j * cs1).ToString + monst05
            End Select
            ' monst06 now holds the right side after elimination.
            monst06 = (es1 * wari - fs1 * j).ToString
        Else
            monst13 = "+)"
            Select Case wari * bs1 + j * cs1
                Case Is < -1
                    monst22 = (wari * bs1 + j * cs1).ToString + monst05
                Case -1
                    monst22 = "-" + monst05
                Case 1
                    monst22 = monst05
                Case Is > 1
                    monst22 = (wari * bs1 + j * cs1).ToString + monst05
            End Select
            monst06 = (es1 * wari + fs1 * j).ToString
        End If
        ' PadLeft(5) keeps the terms of the working lines in columns.
        monst14 = monst14.PadLeft(5)
        monst15 = monst15.PadLeft(5)
        monst16 = monst16.PadLeft(5)
        monst17 = monst17.PadLeft(5)
        ' The five leading spaces stand in for the removed x column, so the y term sits under the
        ' y terms above.
        monst22 = "     " + monst22.PadLeft(5)
        ' The layout is: scaled first equation, scaled second equation, the operator, the result
        ' in y, then the y answer.
        stkota0 = monst14 + monst15 + "=" + monst23 + "\" + monst16 + monst17 + "=" + monst19 + "\" + monst13 + "\" + monst22 + "=" + monst06 + "\" + monst10

        ' This does the same for y. j2 and j3 scale the y coefficients, and the resulting x line
        ' is padded on the right, where the y column would be.
        j2 = Smallbai(Math.Abs(bs1), Math.Abs(cs1)) / Math.Abs(bs1)
        Select Case as1 * j2
            Case Is < -1
                monst14 = (as1 * j2).ToString + monst04
            Case -1
                monst14 = "-" + monst04
            Case 1
                monst14 = monst04
            Case Is > 1
                monst14 = (as1 * j2).ToString + monst04
        End Select

        Select Case bs1 * j2
            Case Is < -1
                monst15 = (bs1 * j2).ToString + monst05
            Case -1
                monst15 = "-" + monst05
            Case 1
                monst15 = "+" + monst05
            Case Is > 1
                monst15 = "+" + (bs1 * j2).ToString + monst05
        End Select

        monst23 = (es1 * j2).ToString

        j3 = Smallbai(Math.Abs(bs1), Math.Abs(cs1)) / Math.Abs(cs1)
        Select Case ds1 * j3
            Case Is < -1
                monst16 = (ds1 * j3).ToString + monst04
            Case -1
                monst16 = "-" + monst04
            Case 1
                monst16 = monst04
            Case Is > 1
                monst16 = (ds1 * j3).ToString + monst04
        End Select

        Select Case cs1 * j3
            Case Is < -1
                monst17 = (cs1 * j3).ToString + monst05
            Case -1
                monst17 = "-" + monst05
            Case 1
                monst17 = "+" + monst05
            Case Is > 1
                monst17 = "+" + (cs1 * j3).ToString + monst05
        End Select

        monst19 = (fs1 * j3).ToString

        If bs1 * cs1 > 0 Then
            monst13 = "-)"
            Select Case j2 * as1 - j3 * ds1
                Case Is < -1
                    monst22 = (j2 * as1 - j3 * ds1).ToString + monst04
                Case -1
                    monst22 = "-" + monst04
                Case 1
                    monst22 = monst04
                Case Is > 1
                    monst22 = (j2 * as1 - j3 * ds1).ToString + monst04
            End Select
            monst06 = (es1 * j2 - fs1 * j3).ToString
        Else
            monst13 = "+)"
            Select Case j2 * as1 + j3 * ds1
                Case Is < -1
                    monst22 = (j2 * as1 + j3 * ds1).ToString + monst04
                Case -1
                    monst22 = "-" + monst04
                Case 1
                    monst22 = monst04
                Case Is > 1
                    monst22 = (j2 * as1 + j3 * ds1).ToString + monst04
            End Select
            monst06 = (es1 * j2 + fs1 * j3).ToString
        End If
        monst14 = monst14.PadLeft(5)
        monst15 = monst15.PadLeft(5)
        monst16 = monst16.PadLeft(5)
        monst17 = monst17.PadLeft(5)
        monst22 = monst22.PadLeft(5) + "     "
        ' This layout ends with the x answer, since this elimination leaves x.
        stkota1 = monst14 + monst15 + "=" + monst23 + "\" + monst16 + monst17 + "=" + monst19 + "\" + monst13 + "\" + monst22 + "=" + monst06 + "\" + monst09

        ' stkota2 shows both equations expanded with the reduced integer coefficients, not divided
        ' by v.
        Select Case as1
            Case Is < -1
                monst00 = as1.ToString + monst04
            Case -1
                monst00 = "-" + monst04
            Case 1
                monst00 = monst04
            Case Is > 1
                monst00 = as1.ToString + monst04
        End Select

        Select Case bs1
            Case Is < -1
                monst01 = bs1.ToString + monst05
            Case -1
                monst01 = "-" + monst05
            Case 1
                monst01 = "+" + monst05
            Case Is > 1
                monst01 = "+" + bs1.ToString + monst05
        End Select

        ' monst06 is reset to the plain right side after its use in stkota1.
        monst06 = es1.ToString

        Select Case ds1
            Case Is < -1
                monst03 = ds1.ToString + monst04
            Case -1
                monst03 = "-" + monst04
            Case 1
                monst03 = monst04
            Case Is > 1
                monst03 = ds1.ToString + monst04
        End Select

        Select Case cs1
            Case Is < -1
                monst02 = cs1.ToString + monst05
            Case -1
                monst02 = "-" + monst05
            Case 1
                monst02 = "+" + monst05
            Case Is > 1
                monst02 = "+" + cs1.ToString + monst05
        End Select

        monst08 = fs1.ToString
        stkota2 = monst00 + monst01 + "=" + monst06 + "\" + monst03 + monst02 + "=" + monst08

    End Sub

End Class
