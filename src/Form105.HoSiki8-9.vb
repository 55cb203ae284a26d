' Generates practice problems made of two linear equations in x and y with random coefficients,
' solves them, and writes out the working for eliminating each variable as text pieces joined by
' backslashes. HoSiki8 builds systems with integer coefficients. HoSiki9 builds systems whose
' coefficients are shown divided by 10, then also gives their whole-number form. Both methods
' redraw until the determinant is nonzero and each reduced answer fraction has a denominator below
' 21 and a numerator below 20 in magnitude. The results are placed in shared fields: monst0 gets
' the equations, mkota0 the answers, and stkota0, stkota1 and stkota2 the working; each method
' first calls syoki.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The system is a x + b y = e and d x + c y = f. Note that c is the y coefficient of the
    ''' second equation, so the pairs (a, b) and (d, c) must stay together when this is edited.
    ''' </summary>
    Sub HoSiki8() '八字型の連立方程式
        Call syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer
        ' n and o hold the denominator and numerator of x, and p and q those of y; i, k, j and l
        ' are the elimination multipliers; m is the divisor found by each reduction loop.
        Dim i, j, k, l, m, n, o, p, q As Integer
        Dim xa, xb, xc, xd As String
        Dim vx, vy As String
        Dim ku, ky As String
        Dim ax, ay As String
        Dim ka, kb As String
        Dim sg, ke, kx, xe As String
        Dim aa, ab, ac, bx As String
        xa = ""
        xb = ""
        xc = ""
        vx = ""
        ku = ""
        vy = ""
        xd = ""
        ky = ""
        sg = ""
        aa = ""
        ab = ""
        ac = ""
        bx = ""
        kx = ""
        ke = ""
        xe = ""
        ax = ""
        ka = ""
        ay = ""
        kb = ""
        vx = "x"
        vy = "y"
        ' Redraws the whole system until a c <> b d (exactly one solution), both reduced
        ' denominators are below 21 and both reduced numerators are below 20 in magnitude. A
        ' rejected draw is discarded whole, so only values from the accepted pass are used below.
        Do
            Do
                ' rnd.Next(1, 21) gives 1 to 20, and 11, 13, 17 and 19 are redrawn. The coin flip
                ' on the next line makes about half of the coefficients negative, and no
                ' coefficient is ever zero.
                a = rnd.Next(1, 21)
            Loop Until a <> 11 And a <> 13 And a <> 17 And a <> 19
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Do
                b = rnd.Next(1, 21)
            Loop Until b <> 11 And b <> 13 And b <> 17 And b <> 19
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            Do
                c = rnd.Next(1, 21)
            Loop Until c <> 11 And c <> 13 And c <> 17 And c <> 19
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            Do
                d = rnd.Next(1, 21)
            Loop Until d <> 11 And d <> 13 And d <> 17 And d <> 19
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' rnd.Next(1, 60) gives 1 to 59, so e and f range from -29 to 29 and may be zero.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            ' Divides the first equation by the largest divisor up to 10 that a, b and e share;
            ' for example, 12x + 18y = 24 becomes 2x + 3y = 4 (divisor 6). When e = 0, only a and
            ' b limit the divisor. The division is exact, so storing the Double quotient back in
            ' an Integer loses nothing.
            m = 1
            For i = 1 To 10
                If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then m = i
            Next i
            a = a / m
            b = b / m
            e = e / m
            ' The same reduction is applied to the second equation, d x + c y = f.
            m = 1
            For i = 1 To 10
                If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then m = i
            Next i
            d = d / m
            c = c / m
            f = f / m
            ' Cramer's rule gives x = (e c - b f) / (a c - b d). The sign is moved onto the
            ' numerator so that the denominator n is positive before the fraction is reduced.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            ' The first pass divides by the largest common divisor, up to the denominator itself,
            ' so o/n is in lowest terms (34/34 gives 1, where divisors only up to 20 left 2/2).
            m = 1
            ' When n is 0 (a c = b d), this loop runs no times; the outer loop test rejects such a
            ' draw.
            For i = 1 To n
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next i
            o = o / m
            n = n / m
            m = 1
            For i = 1 To 20
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next i
            o = o / m
            n = n / m
            ' A whole answer is written plainly, such as x=-3. Otherwise the magnitude is wrapped
            ' in # markers, with any minus sign placed before the opening marker: o = -5 and n = 3
            ' give x=-#5/3#.
            If n = 1 Then '数字を文字列に直すとき
                ax = "x=" & o.ToString()
            Else
                If o < 0 Then
                    ax = "x=-#" & Math.Abs(o).ToString() & "/" & n.ToString & "#"
                Else
                    ax = "x=#" & Math.Abs(o).ToString() & "/" & n.ToString & "#"
                End If
            End If

            ' y = (e d - a f) / (b d - a c). This denominator is the negative of n's unreduced
            ' value, and it is made positive and reduced the same way as x's.
            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            m = 1
            For i = 1 To p
                If q Mod i = 0 And p Mod i = 0 Then m = i
            Next i
            q = q / m
            p = p / m
            m = 1
            For i = 1 To 20
                If q Mod i = 0 And p Mod i = 0 Then m = i
            Next i
            q = q / m
            p = p / m
            If p = 1 Then '数字を文字列に直すとき
                ay = "y=" & q.ToString()
            Else
                If q < 0 Then
                    ay = "y=-#" & Math.Abs(q).ToString() & "/" & p.ToString & "#"
                Else
                    ay = "y=#" & Math.Abs(q).ToString() & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 21 And p < 21 And Math.Abs(o) < 20 And Math.Abs(q) < 20
        '答えが整数でないとダメが解決
        Select Case a
            ' For a leading term, 1 prints as the bare letter and -1 as a minus sign alone. No
            ' Case handles 0 because a coefficient is never zero.
            Case Is < -1
                xa = a.ToString() & vx
            Case -1
                xa = "-" & vx
            Case 1
                xa = vx
            Case Is > 1
                xa = a.ToString() & vx
        End Select
        Select Case b
            ' A second term carries its own sign. A positive value gets an explicit +, and a
            ' negative value relies on the minus from ToString: b = -4 gives -4y, and b = 1 gives
            ' +y.
            Case Is < -1
                xb = b.ToString() & vy
            Case -1
                xb = "-" & vy
            Case 1
                xb = "+" & vy
            Case Is > 1
                xb = "+" & b.ToString() & vy
        End Select
        Select Case d
            Case Is < -1
                xc = d.ToString() & vx
            Case -1
                xc = "-" & vx
            Case 1
                xc = vx
            Case Is > 1
                xc = d.ToString() & vx
        End Select
        Select Case c
            Case Is < -1
                xd = c.ToString() & vy
            Case -1
                xd = "-" & vy
            Case 1
                xd = "+" & vy
            Case Is > 1
                xd = "+" & c.ToString() & vy
        End Select
        ' Constants are printed unchanged, so e = 0 shows as =0.
        ku = e.ToString()
        ky = f.ToString()
        ka = xa & xb & "=" & ku
        kb = xc & xd & "=" & ky
        ' The two equations, and then the two answers, are joined by a backslash, which separates
        ' the pieces of each of these strings.
        monst0 = ka & "\" & kb
        mkota0 = ax & "\" & ay

        ' Eliminating x: i and k scale the two equations so their x coefficients reach the same
        ' magnitude. For 2x + 3y = 8 and 3x - y = 1, taking Smallbai(2, 3) as 6 gives i = 3 and k
        ' = 2, so the equations become 6x + 9y = 24 and 6x - 2y = 2.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a) '最小公倍数を作る
        Select Case a * i
            Case Is < -1
                aa = (a * i).ToString() & vx
            Case -1
                aa = "-" & vx
            Case 1
                aa = vx
            Case Is > 1
                aa = (a * i).ToString() & vx
        End Select
        Select Case b * i
            Case Is < -1
                ab = (b * i).ToString() & vy
            Case -1
                ab = "-" & vy
            Case 1
                ab = "+" & vy
            Case Is > 1
                ab = "+" & (b * i).ToString() & vy
        End Select
        ke = (e * i).ToString()
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                ac = (d * k).ToString() & vx
            Case -1
                ac = "-" & vx
            Case 1
                ac = vx
            Case Is > 1
                ac = (d * k).ToString() & vx
        End Select
        Select Case c * k
            Case Is < -1
                bx = (c * k).ToString() & vy
            Case -1
                bx = "-" & vy
            Case 1
                bx = "+" & vy
            Case Is > 1
                bx = "+" & (c * k).ToString() & vy
        End Select
        kx = (f * k).ToString()
        '最後の行
        If a * d > 0 Then
            sg = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    xe = (i * b - k * c).ToString() & vy
                Case -1
                    xe = "-" & vy
                ' The y term stands alone on the result line, so it needs no leading +.
                Case 1
                    xe = vy
                Case Is > 1
                    xe = (i * b - k * c).ToString() & vy
            End Select
            ku = (e * i - f * k).ToString()
        Else
            sg = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    xe = (i * b + k * c).ToString() & vy
                Case -1
                    xe = "-" & vy
                Case 1
                    xe = vy
                Case Is > 1
                    xe = (i * b + k * c).ToString() & vy
            End Select
            ku = (e * i + f * k).ToString()
        End If
        '桁をそろえる
        aa = aa.PadLeft(5)
        ab = ab.PadLeft(5)
        ac = ac.PadLeft(5)
        bx = bx.PadLeft(5)
        xe = "     " & xe.PadLeft(5)
        ' In order, stkota0 holds the scaled first equation, the scaled second equation, the sign
        ' marker, the result line, and the y answer found by Cramer's rule.
        stkota0 = aa & ab & "=" & ke & "\" & ac & bx & "=" & kx & "\" & sg & "\" & xe & "=" & ku & "\" & ay

        ' Eliminating y mirrors the block above, with j and l taken from |b| and |c|. In the
        ' example, taking Smallbai(3, 1) as 3 gives j = 1 and l = 3, so the equations become 2x +
        ' 3y = 8 and 9x - 3y = 3.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b) '最小公倍数を作る
        Select Case a * j
            Case Is < -1
                aa = (a * j).ToString() & vx
            Case -1
                aa = "-" & vx
            Case 1
                aa = vx
            Case Is > 1
                aa = (a * j).ToString() & vx
        End Select
        Select Case b * j
            Case Is < -1
                ab = (b * j).ToString() & vy
            Case -1
                ab = "-" & vy
            Case 1
                ab = "+" & vy
            Case Is > 1
                ab = "+" & (b * j).ToString() & vy
        End Select
        ke = (e * j).ToString()
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                ac = (d * l).ToString() & vx
            Case -1
                ac = "-" & vx
            Case 1
                ac = vx
            Case Is > 1
                ac = (d * l).ToString() & vx
        End Select
        Select Case c * l
            Case Is < -1
                bx = (c * l).ToString() & vy
            Case -1
                bx = "-" & vy
            Case 1
                bx = "+" & vy
            Case Is > 1
                bx = "+" & (c * l).ToString() & vy
        End Select
        kx = (f * l).ToString()
        '最後の行
        If b * c > 0 Then
            sg = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    xe = (j * a - l * d).ToString() & vx
                Case -1
                    xe = "-" & vx
                Case 1
                    xe = vx
                Case Is > 1
                    xe = (j * a - l * d).ToString() & vx
            End Select
            ku = (e * j - f * l).ToString()
        Else
            sg = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    xe = (j * a + l * d).ToString() & vx
                Case -1
                    xe = "-" & vx
                Case 1
                    xe = vx
                Case Is > 1
                    xe = (j * a + l * d).ToString() & vx
            End Select
            ku = (e * j + f * l).ToString()
        End If
        aa = aa.PadLeft(5)
        ab = ab.PadLeft(5)
        ac = ac.PadLeft(5)
        bx = bx.PadLeft(5)
        ' Here the padding goes on the right, which keeps the x term in the x column and leaves
        ' the y column blank.
        xe = xe.PadLeft(5) & "     "
        stkota1 = aa & ab & "=" & ke & "\" & ac & bx & "=" & kx & "\" & sg & "\" & xe & "=" & ku & "\" & ax
        ' HoSiki8 produces no whole-number rewrite step, so stkota2 is emptied.
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds the same kind of system and working as HoSiki8, but the drawn coefficients are shown
    ''' divided by 10, as decimals. Here a, b, c and d are not reduced before solving.
    ''' </summary>
    Sub HoSiki9() '八字型の連立方程式
        Call syoki()
        miti(1) = 7

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim i, j, k, l, m, n, o, p, q As Integer
        Dim xa, xb, xc, xd As String
        Dim vx, vy As String
        Dim ku, ky As String
        Dim ax, ay As String
        Dim ka, kb As String
        Dim sg, ke, kx, xe As String
        Dim aa, ab, ac, bx As String
        xa = ""
        xb = ""
        xc = ""
        vx = ""
        ku = ""
        vy = ""
        xd = ""
        ky = ""
        sg = ""
        aa = ""
        ab = ""
        ac = ""
        bx = ""
        kx = ""
        ke = ""
        xe = ""
        ax = ""
        ka = ""
        ay = ""
        kb = ""
        vx = "x"
        vy = "y"
        Do
            Do
                a = rnd.Next(1, 21)
            Loop Until a <> 11 And a <> 13 And a <> 17 And a <> 19
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Do
                b = rnd.Next(1, 21)
            Loop Until b <> 11 And b <> 13 And b <> 17 And b <> 19
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            Do
                c = rnd.Next(1, 21)
            Loop Until c <> 11 And c <> 13 And c <> 17 And c <> 19
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            Do
                d = rnd.Next(1, 21)
            Loop Until d <> 11 And d <> 13 And d <> 17 And d <> 19
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' e runs from -90 to 90 in steps of 10 and is never 0. f has the same range but may be
            ' 0, so after division by 10 both constants are whole numbers from -9 to 9.
            Do
                e = (rnd.Next(1, 20) - 10) * 10
            Loop Until e <> 0
            f = (rnd.Next(1, 20) - 10) * 10
            ' The answers come from the unscaled integers. Dividing both equations by 10 does not
            ' change the solution, so these answers also hold for the decimal form shown.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            m = 1
            For i = 1 To n
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next i
            o = o / m
            n = n / m
            m = 1
            For i = 1 To 20
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next i
            o = o / m
            n = n / m

            If n = 1 Then '数字を文字列に直すとき
                ax = "x=" & o.ToString()
            Else
                If o < 0 Then
                    ax = "x=-#" & Math.Abs(o).ToString() & "/" & n.ToString & "#"
                Else
                    ax = "x=#" & Math.Abs(o).ToString() & "/" & n.ToString & "#"
                End If
            End If

            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            m = 1
            For i = 1 To p
                If q Mod i = 0 And p Mod i = 0 Then m = i
            Next i
            q = q / m
            p = p / m
            m = 1
            For i = 1 To 20
                If q Mod i = 0 And p Mod i = 0 Then m = i
            Next i
            q = q / m
            p = p / m
            If p = 1 Then '数字を文字列に直すとき
                ay = "y=" & q.ToString()
            Else
                If q < 0 Then
                    ay = "y=-#" & Math.Abs(q).ToString() & "/" & p.ToString & "#"
                Else
                    ay = "y=#" & Math.Abs(q).ToString() & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 21 And p < 21 And Math.Abs(o) < 20 And Math.Abs(q) < 20
        '答えが整数でないとダメが解決
        xa = (a / 10).ToString() & vx
        If a / 10 = 1 Then xa = vx
        If a / 10 = -1 Then xa = "-" & vx
        xb = (b / 10).ToString() & vy
        ' The + is added for any positive b, and the next two lines then overwrite the cases of
        ' exactly 1 and -1.
        If b > 0 Then xb = "+" & xb
        If b / 10 = 1 Then xb = "+" & vy
        If b / 10 = -1 Then xb = "-" & vy
        xc = (d / 10).ToString() & vx
        If d / 10 = 1 Then xc = vx
        If d / 10 = -1 Then xc = "-" & vx
        xd = (c / 10).ToString() & vy
        If c > 0 Then xd = "+" & xd
        If c / 10 = 1 Then xd = "+" & vy
        If c / 10 = -1 Then xd = "-" & vy
        ku = (e / 10).ToString()
        ky = (f / 10).ToString()
        ka = xa & xb & "=" & ku
        kb = xc & xd & "=" & ky
        monst0 = ka & "\" & kb
        mkota0 = ax & "\" & ay


        '別の解き方
        '係数を出す
        m = 1
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then m = i
        Next i
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then m = i
        Next i
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then m = i
        Next i
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 20
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then m = i
        Next i
        d = d / m
        c = c / m
        f = f / m
        m = 1
        For i = 1 To 20
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then m = i
        Next i
        d = d / m
        c = c / m
        f = f / m
        m = 1
        For i = 1 To 20
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then m = i
        Next i
        d = d / m
        c = c / m
        f = f / m

        ' The elimination below works on these reduced whole-number equations, not on the decimal
        ' ones shown as the problem.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a) '最小公倍数を作る
        Select Case a * i
            Case Is < -1
                aa = (a * i).ToString() & vx
            Case -1
                aa = "-" & vx
            Case 1
                aa = vx
            Case Is > 1
                aa = (a * i).ToString() & vx
        End Select
        Select Case b * i
            Case Is < -1
                ab = (b * i).ToString() & vy
            Case -1
                ab = "-" & vy
            Case 1
                ab = "+" & vy
            Case Is > 1
                ab = "+" & (b * i).ToString() & vy
        End Select
        ke = (e * i).ToString()
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                ac = (d * k).ToString() & vx
            Case -1
                ac = "-" & vx
            Case 1
                ac = vx
            Case Is > 1
                ac = (d * k).ToString() & vx
        End Select
        Select Case c * k
            Case Is < -1
                bx = (c * k).ToString() & vy
            Case -1
                bx = "-" & vy
            Case 1
                bx = "+" & vy
            Case Is > 1
                bx = "+" & (c * k).ToString() & vy
        End Select
        kx = (f * k).ToString()
        '最後の行
        If a * d > 0 Then
            sg = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    xe = (i * b - k * c).ToString() & vy
                Case -1
                    xe = "-" & vy
                Case 1
                    xe = vy
                Case Is > 1
                    xe = (i * b - k * c).ToString() & vy
            End Select
            ku = (e * i - f * k).ToString()
        Else
            sg = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    xe = (i * b + k * c).ToString() & vy
                Case -1
                    xe = "-" & vy
                Case 1
                    xe = vy
                Case Is > 1
                    xe = (i * b + k * c).ToString() & vy
            End Select
            ku = (e * i + f * k).ToString()
        End If
        '桁をそろえる
        aa = aa.PadLeft(5)
        ab = ab.PadLeft(5)
        ac = ac.PadLeft(5)
        bx = bx.PadLeft(5)
        xe = "     " & xe.PadLeft(5)
        ' The layout and order match stkota0 in HoSiki8.
        stkota0 = aa & ab & "=" & ke & "\" & ac & bx & "=" & kx & "\" & sg & "\" & xe & "=" & ku & "\" & ay

        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b) '最小公倍数を作る
        Select Case a * j
            Case Is < -1
                aa = (a * j).ToString() & vx
            Case -1
                aa = "-" & vx
            Case 1
                aa = vx
            Case Is > 1
                aa = (a * j).ToString() & vx
        End Select
        Select Case b * j
            Case Is < -1
                ab = (b * j).ToString() & vy
            Case -1
                ab = "-" & vy
            Case 1
                ab = "+" & vy
            Case Is > 1
                ab = "+" & (b * j).ToString() & vy
        End Select
        ke = (e * j).ToString()
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                ac = (d * l).ToString() & vx
            Case -1
                ac = "-" & vx
            Case 1
                ac = vx
            Case Is > 1
                ac = (d * l).ToString() & vx
        End Select
        Select Case c * l
            Case Is < -1
                bx = (c * l).ToString() & vy
            Case -1
                bx = "-" & vy
            Case 1
                bx = "+" & vy
            Case Is > 1
                bx = "+" & (c * l).ToString() & vy
        End Select
        kx = (f * l).ToString()
        '最後の行
        If b * c > 0 Then
            sg = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    xe = (j * a - l * d).ToString() & vx
                Case -1
                    xe = "-" & vx
                Case 1
                    xe = vx
                Case Is > 1
                    xe = (j * a - l * d).ToString() & vx
            End Select
            ku = (e * j - f * l).ToString()
        Else
            sg = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    xe = (j * a + l * d).ToString() & vx
                Case -1
                    xe = "-" & vx
                Case 1
                    xe = vx
                Case Is > 1
                    xe = (j * a + l * d).ToString() & vx
            End Select
            ku = (e * j + f * l).ToString()
        End If
        aa = aa.PadLeft(5)
        ab = ab.PadLeft(5)
        ac = ac.PadLeft(5)
        bx = bx.PadLeft(5)
        xe = xe.PadLeft(5) & "     "
        stkota1 = aa & ab & "=" & ke & "\" & ac & bx & "=" & kx & "\" & sg & "\" & xe & "=" & ku & "\" & ax

        ' The elimination leaves a through f unchanged, so these blocks format the reduced
        ' equations. stkota2 ends up holding the whole-number form of the decimal system.
        Select Case a
            Case Is < -1
                xa = a.ToString() & vx
            Case -1
                xa = "-" & vx
            Case 1
                xa = vx
            Case Is > 1
                xa = a.ToString() & vx
        End Select
        Select Case b
            Case Is < -1
                xb = b.ToString() & vy
            Case -1
                xb = "-" & vy
            Case 1
                xb = "+" & vy
            Case Is > 1
                xb = "+" & b.ToString() & vy
        End Select
        ku = e.ToString()
        Select Case d
            Case Is < -1
                xc = d.ToString() & vx
            Case -1
                xc = "-" & vx
            Case 1
                xc = vx
            Case Is > 1
                xc = d.ToString() & vx
        End Select
        Select Case c
            Case Is < -1
                xd = c.ToString() & vy
            Case -1
                xd = "-" & vy
            Case 1
                xd = "+" & vy
            Case Is > 1
                xd = "+" & c.ToString() & vy
        End Select
        ky = f.ToString()
        stkota2 = xa & xb & "=" & ku & "\" & xc & xd & "=" & ky

    End Sub
End Class
