' Builds one random problem of two simultaneous linear equations in x and y, together with its
' answer and two worked elimination solutions, all as text. Random coefficients are redrawn until
' the system has a unique solution made of small reduced fractions. The problem is then shown with
' each equation scaled by a random divisor, so its coefficients can appear as fractions. Results
' go to monst0 (problem), mkota0 (answer), stkota0 and stkota1 (eliminating x and then y) and
' stkota2 (integer form), with "\" separating display lines and "#n/d#" marking a fraction. Option
' Strict Off lets the Double results of "/" be assigned back to Integer variables throughout.
Option Strict Off

Imports VB = Microsoft.VisualBasic
Partial Public Class Form111
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The system is a x + b y = e and d x + c y = f, so c is the y coefficient of the second
    ''' equation and the determinant is a*c - b*d. Calls syoki first, then sets miti(1), paints a
    ''' white 600 by 610 area on g and puts the prompt in monst(0) before generating.
    ''' </summary>
    Sub HoSiki10()
        syoki()
        miti(1) = 7
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        ' Single-letter integers are reused as scratch: q, p, s, u and t hold numerators,
        ' denominators or reduced coefficients, m, n, k and j hold common divisors, and w is the
        ' loop counter; h and k later hold the elimination multipliers.
        Dim a, b, c, d, e, f, h, j, k, m, n, p, q, s, t, u, w, r As Integer
        Dim ww, pk, ms, mk1, mk2, ms0, AS1, yi, BB, CC, qk, yr, DD As String
        Dim ms11, ms12, ms13, mk11, mk12 As String
        Dim ms21, ms22, ms23, mk21, mk22 As String

        h = 0
        ms11 = ""
        ms12 = ""
        mk11 = ""
        mk12 = ""
        ms = ""
        ms21 = ""
        ms22 = ""
        mk21 = ""
        mk22 = ""
        yi = ""
        mk1 = ""
        ms13 = ""
        ms23 = ""
        BB = ""
        AS1 = ""
        mk2 = ""
        ms0 = ""
        pk = ""
        CC = ""
        DD = ""
        qk = ""
        ww = ""
        yr = ""

        ' BB and CC are the variable letters appended to every x and y coefficient.
        BB = "x"
        CC = "y"

        ' Redraws all six coefficients, each nonzero with a random sign (a, b, c, d and f from 1
        ' to 9, e from 1 to 29 in magnitude), until the determinant is nonzero, both reduced
        ' denominators are below 11 and both numerators are below 20 in magnitude.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            e = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then f = -1 * f


            ' Cramer's rule for x gives numerator e*c - b*f over the determinant a*c - b*d; the
            ' sign is moved to the numerator so the denominator ends non-negative.
            q = e * c - b * f
            p = a * c - b * d
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If

            ' Keeps the largest w up to 200 dividing both, which is the full common divisor since
            ' |p| is at most 162. VB's Mod keeps the sign of the dividend, so the zero test also
            ' works for negative q. When q is 0 and p is positive, m becomes p, giving "x=0".
            m = 1
            For w = 1 To 200
                If q Mod w = 0 And p Mod w = 0 Then m = w

            Next

            ' Dividing by a common divisor is exact, so the Double from "/" converts back to
            ' Integer unchanged.
            q = q / m
            p = p / m
            ' A denominator of 1 prints as a whole number; otherwise the fraction is wrapped in
            ' "#...#" with the minus sign outside, e.g. q=-3, p=4 gives "x=-#3/4#".
            If p = 1 Then
                ms11 = "x=" & q.ToString
            Else
                If q < 0 Then '負の数で
                    ms11 = "x=-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else

                    ms11 = "x=#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

            ' y uses the opposite-sign determinant b*d - a*c, so s/u equals (a*f - e*d)/(a*c -
            ' b*d) after the same sign normalization.
            s = e * d - a * f
            u = b * d - a * c
            If u < 0 Then
                u = -1 * u
                s = -1 * s
            End If


            m = 1
            For w = 1 To 200
                If s Mod w = 0 And u Mod w = 0 Then m = w
            Next
            s = s / m
            u = u / m
            If u = 1 Then
                ms21 = "y=" & s.ToString
            Else
                If s < 0 Then
                    ms21 = "y=-#" & Math.Abs(s).ToString & "/" & u.ToString & "#"
                Else
                    ms21 = "y=#" & Math.Abs(s).ToString & "/" & u.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And p < 11 And u < 11 And Math.Abs(q) < 20 And Math.Abs(s) < 20

        ' Splits a, b and e into factors: m is the common divisor of all three (up to 10), then n,
        ' k and j are pairwise divisors left over. For example a=2, b=4, e=6 gives m=2, leaving
        ' q=1, s=2, t=3 with n=k=j=1.
        q = a
        s = b
        t = e
        ''''''''3つの約分
        m = 1
        For w = 1 To 10
            If q Mod w = 0 And s Mod w = 0 And t Mod w = 0 Then m = w

        Next
        q = q / m
        s = s / m
        t = t / m
        ''''''''2つの約分
        n = 1
        For w = 1 To 10
            If q Mod w = 0 And s Mod w = 0 Then n = w
        Next
        q = q / n
        s = s / n
        k = 1
        For w = 1 To 10
            If s Mod w = 0 And t Mod w = 0 Then k = w
        Next
        s = s / k
        t = t / k
        j = 1
        For w = 1 To 10
            If q Mod w = 0 And t Mod w = 0 Then j = w
        Next
        q = q / j
        t = t / j

        ' Picks the scale r for the displayed first equation from seven products of these factors;
        ' r is never 0 because a, b and e are nonzero. In the example case 1 gives r=2 and
        ' "x+2y=3", while case 0 gives r=12 and "#1/6#x+#1/3#y=#1/2#".
        Select Case rnd.Next(0, 7)
            Case 0
                r = q * s * t * m * n * k * j
            Case 1
                r = q * m * n * k * j
            Case 2
                r = s * m * n * k * j
            Case 3
                r = t * m * n * k * j
            Case 4
                r = q * s * m * n * k * j
            Case 5
                r = q * t * m * n * k * j
            Case 6
                r = s * t * m * n * k * j
        End Select
        '途中式　一つ目行目　X前の数字を出す
        q = a
        ' Shows a/r as a reduced coefficient, with a negative r's sign moved to the numerator. The
        ' 1000 bound on w is ample because |q| is at most 29 in these reductions.
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next

        q = q / m
        p = p / m
        ' As the leading term, the x coefficient gets no "+"; 1 prints as just "x" and -1 as "-x".
        If p = 1 Then

            Select Case q
                Case Is < -1
                    mk11 = q.ToString + BB

                Case -1
                    mk11 = "-" & BB
                Case 1
                    mk11 = BB
                Case Is > 1
                    mk11 = q.ToString + BB
            End Select
        Else
            If q < 0 Then
                mk11 = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & BB
            Else
                mk11 = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & BB
            End If
        End If


        '途中式　一つ目行目　Y前の数字を出す  
        q = b
        ' The y term follows the x term, so positive coefficients also get a leading "+".
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next

        q = q / m
        p = p / m
        If p = 1 Then

            Select Case q
                Case Is < -1
                    mk21 = q.ToString + CC

                Case -1
                    mk21 = "-" & CC
                Case 1
                    mk21 = "+" & CC
                Case Is > 1
                    mk21 = "+" & q.ToString + CC
            End Select
        Else
            If q < 0 Then
                mk21 = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & CC
            Else
                mk21 = "+#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & CC
            End If
        End If

        '最終途中式　一つ目行目　ｊ
        q = e
        ' The right-hand side e/r carries no variable letter and prints as a whole number or a
        ' "#n/d#" fraction.
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next


        q = q / m
        p = p / m
        If p = 1 Then

            Select Case q
                Case Is < 0
                    pk = q.ToString
                Case 0
                    pk = "0"
                Case Is > 0
                    pk = q.ToString
            End Select
        Else
            If q = 0 Then
                pk = "0"
            Else
                If q < 0 Then
                    pk = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    pk = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

        End If


        '計算途中　2行目を作る
        q = d
        ' Repeats the factor split and random scaling for the second equation d x + c y = f, with
        ' an independent draw of r.
        s = c
        t = f
        ''''''''3つの約分
        m = 1
        For w = 1 To 10
            If q Mod w = 0 And s Mod w = 0 And t Mod w = 0 Then m = w

        Next
        q = q / m
        s = s / m
        t = t / m
        ''''''''2つの約分
        n = 1
        For w = 1 To 10
            If q Mod w = 0 And s Mod w = 0 Then n = w
        Next
        q = q / n
        s = s / n
        k = 1
        For w = 1 To 10
            If s Mod w = 0 And t Mod w = 0 Then k = w
        Next
        s = s / k
        t = t / k
        j = 1
        For w = 1 To 10
            If q Mod w = 0 And t Mod w = 0 Then j = w
        Next
        q = q / j
        t = t / j

        Select Case rnd.Next(0, 7)
            Case 0
                r = q * s * t * m * n * k * j
            Case 1
                r = q * m * n * k * j
            Case 2
                r = s * m * n * k * j
            Case 3
                r = t * m * n * k * j
            Case 4
                r = q * s * m * n * k * j
            Case 5
                r = q * t * m * n * k * j
            Case 6
                r = s * t * m * n * k * j
        End Select
        '途中式の2行目最終で中段の数を求める　まず左辺の最終ジッシキ　
        q = d
        ' The second equation's terms go to ms13, ms23 and mk1 under the same formatting rules as
        ' the first.
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next

        q = q / m
        p = p / m
        If p = 1 Then

            Select Case q
                Case Is < -1
                    ms13 = q.ToString + BB
                Case -1
                    ms13 = "-" & BB
                Case 1
                    ms13 = BB
                Case Is > 1
                    ms13 = q.ToString + BB
            End Select
        Else
            If q < 0 Then
                ms13 = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & BB
            Else
                ms13 = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & BB
            End If
        End If


        '途中式の2行目最終で中段の数を求める　左辺の最終ジッシキ　Y
        q = c
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next

        q = q / m
        p = p / m
        If p = 1 Then

            Select Case q
                Case Is < -1
                    ms23 = q.ToString + CC
                Case -1
                    ms23 = "-" & CC
                Case 1
                    ms23 = "+" & CC
                Case Is > 1
                    ms23 = "+" & q.ToString + CC
            End Select
        Else
            If q < 0 Then
                ms23 = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & CC
            Else
                ms23 = "+#" & Math.Abs(q).ToString & "/" & p.ToString & "#" & CC
            End If
        End If


        '途中式の2行目すうじ
        q = f
        p = r
        If p < 0 Then
            q = -1 * q
            p = -1 * p
        End If

        m = 1
        For w = 1 To 1000
            If q Mod w = 0 And p Mod w = 0 Then m = w

        Next

        q = q / m
        p = p / m
        If p = 1 Then

            Select Case q
                Case Is < 0
                    mk1 = q.ToString
                Case 0
                    mk1 = "0"

                Case Is > 0
                    mk1 = q.ToString
            End Select
        Else
            If q = 0 Then
                mk1 = "0" '式の時
            Else
                If q < 0 Then
                    mk1 = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    mk1 = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If
        End If


        ' The problem is the two scaled equations on separate lines; the answer pairs the reduced
        ' x and y values.
        ms0 = mk11 + mk21 & "=" & pk
        mk2 = ms13 + ms23 & "=" & mk1
        monst0 = ms0 & "\" & mk2
        mkota0 = ms11 & "\" & ms21

        '計算式　二つ目　3行目　まず、Xとyの前項を求める　3行目の計算方法　十字交差、

        ''''''''''''''''''3つの約分
        m = 1
        ' The working uses integers only: each equation is divided by the largest common divisor
        ' of its three coefficients (searched up to 20), which leaves the solution unchanged.
        For w = 1 To 20
            If a Mod w = 0 And b Mod w = 0 And e Mod w = 0 Then m = w
        Next
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For w = 1 To 20
            If a Mod w = 0 And b Mod w = 0 And e Mod w = 0 Then m = w

        Next

        a = a / m
        b = b / m
        e = e / m

        ''''''''''''''''''3つの約分
        m = 1
        For w = 1 To 20
            If d Mod w = 0 And c Mod w = 0 And f Mod w = 0 Then m = w
        Next
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For w = 1 To 20
            If d Mod w = 0 And c Mod w = 0 And f Mod w = 0 Then m = w
        Next
        d = d / m
        c = c / m
        f = f / m

        ' h and k multiply the two equations to eliminate x: a*h and d*k share the magnitude
        ' returned by Smallbai whenever that value is a multiple of both |a| and |d|. For example,
        ' if Smallbai(2, 3) returns 6, then h=3, k=2 and both lines start with 6x.
        h = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        Select Case a * h
            Case Is < -1
                ms12 = (a * h).ToString & BB
            Case -1
                ms12 = "-" & BB
            Case 1
                ms12 = BB
            Case Is > 1
                ms12 = (a * h).ToString & BB
        End Select

        Select Case b * h
            Case Is < -1
                ms22 = (b * h).ToString & CC
            Case -1
                ms22 = "-" & CC
            Case 1
                ms22 = "+" & CC
            Case Is > 1
                ms22 = "+" & (b * h).ToString & CC
        End Select

        ' AS1 is the multiplied right-hand side, written as a plain integer.
        AS1 = (e * h).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

        Select Case d * k
            Case Is < -1
                mk12 = (d * k).ToString & BB
            Case -1
                mk12 = "-" & BB
            Case 1
                mk12 = BB
            Case Is > 1
                mk12 = (d * k).ToString & BB
        End Select

        Select Case c * k
            Case Is < -1
                mk22 = (c * k).ToString & CC
            Case -1
                mk22 = "-" & CC
            Case 1
                mk22 = "+" & CC
            Case Is > 1
                mk22 = "+" & (c * k).ToString & CC
        End Select
        mk1 = (f * k).ToString

        ' With equal x signs (a*d > 0) the second line is subtracted, marked "-)", otherwise
        ' added, marked "+)"; yr and pk are the resulting y coefficient and constant. With a=2,
        ' b=1, d=3, c=2 and h=3, k=2, subtraction gives 3 - 4 = -1, written "-y".
        Select Case a * d
            Case Is > 0
                '計算式　4つ目

                ms = "-)"
                Select Case h * b - k * c
                    Case Is < -1
                        yr = (h * b - k * c).ToString & CC
                    Case -1
                        yr = "-" & CC
                    Case 1
                        yr = CC
                    Case Is > 1
                        yr = (h * b - k * c).ToString & CC
                End Select
                pk = (e * h - f * k).ToString
            Case Else
                '計算式　4つ目

                ms = "+)"
                Select Case h * b + k * c
                    Case Is < -1
                        yr = (h * b + k * c).ToString & CC
                    Case -1
                        yr = "-" & CC
                    Case 1
                        yr = CC
                    Case Is > 1
                        yr = (h * b + k * c).ToString & CC
                End Select
                pk = (e * h + f * k).ToString
        End Select
        ' Each term is padded to five characters so the columns line up; the five leading spaces
        ' on yr fill the x column, placing the result under the y terms.
        ms12 = ms12.PadLeft(5)
        ms22 = ms22.PadLeft(5)
        mk12 = mk12.PadLeft(5)
        mk22 = mk22.PadLeft(5)
        yr = "     " & yr.PadLeft(5)
        ' stkota0 lists the two multiplied equations, the operator line and the result line, and
        ' ends with the y answer from ms21.
        stkota0 = ms12 & ms22 & "=" & AS1 & "\" & mk12 & mk22 & "=" & mk1 & "\" &
                ms & "\" & yr & "=" & pk & "\" & ms21

        ' The same steps now eliminate y, with h and k based on |b| and |c|; the sign test uses
        ' b*c because those are the two y coefficients.
        h = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        Select Case a * h
            Case Is < -1
                ms12 = (a * h).ToString & BB
            Case -1
                ms12 = "-" & BB
            Case 1
                ms12 = BB
            Case Is > 1
                ms12 = (a * h).ToString & BB
        End Select

        Select Case b * h
            Case Is < -1
                ms22 = (b * h).ToString & CC
            Case -1
                ms22 = "-" & CC
            Case 1
                ms22 = "+" & CC
            Case Is > 1
                ms22 = "+" & (b * h).ToString & CC
        End Select

        AS1 = (e * h).ToString

        k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

        Select Case d * k
            Case Is < -1
                mk12 = (d * k).ToString & BB
            Case -1
                mk12 = "-" & BB
            Case 1
                mk12 = BB
            Case Is > 1
                mk12 = (d * k).ToString & BB
        End Select

        Select Case c * k
            Case Is < -1
                mk22 = (c * k).ToString & CC
            Case -1
                mk22 = "-" & CC
            Case 1
                mk22 = "+" & CC
            Case Is > 1
                mk22 = "+" & (c * k).ToString & CC
        End Select
        mk1 = (f * k).ToString

        Select Case b * c
            Case Is > 0
                '計算式　4つ目

                ms = "-)"
                Select Case h * a - k * d
                    Case Is < -1
                        yr = (h * a - k * d).ToString & BB
                    Case -1
                        yr = "-" & BB
                    Case 1
                        yr = BB
                    Case Is > 1
                        yr = (h * a - k * d).ToString & BB
                End Select
                pk = (e * h - f * k).ToString
            Case Else
                '計算式　4つ目

                ms = "+)"
                Select Case h * a + k * d
                    Case Is < -1
                        yr = (h * a + k * d).ToString & BB
                    Case -1
                        yr = "-" & BB
                    Case 1
                        yr = BB
                    Case Is > 1
                        yr = (h * a + k * d).ToString & BB
                End Select
                pk = (e * h + f * k).ToString
        End Select

        ms12 = ms12.PadLeft(5)
        ms22 = ms22.PadLeft(5)
        mk12 = mk12.PadLeft(5)
        mk22 = mk22.PadLeft(5)
        ' The result here is an x term, so it is padded on the left and followed by five spaces
        ' standing in for the empty y column.
        yr = yr.PadLeft(5) & "     "
        ' stkota1 ends with the x answer from ms11.
        stkota1 = ms12 & ms22 & "=" & AS1 & "\" & mk12 & mk22 & "=" & mk1 & "\" &
                ms & "\" & yr & "=" & pk & "\" & ms11

        ' Rebuilds both equations from the reduced integer coefficients as stkota2, following the
        ' same leading-term and "+" rules.
        Select Case a
            Case Is < -1
                ww = a.ToString + BB

            Case -1
                ww = "-" & BB
            Case 1
                ww = BB
            Case Is > 1
                ww = a.ToString + BB
        End Select

        Select Case b
            Case Is < -1
                yi = b.ToString + CC

            Case -1
                yi = "-" & CC
            Case 1
                yi = "+" & CC
            Case Is > 1
                yi = "+" & b.ToString + CC
        End Select
        pk = e.ToString

        Select Case d
            Case Is < -1
                DD = d.ToString + BB

            Case -1
                DD = "-" & BB
            Case 1
                DD = BB
            Case Is > 1
                DD = d.ToString + BB
        End Select

        Select Case c
            Case Is < -1
                qk = c.ToString + CC

            Case -1
                qk = "-" & CC
            Case 1
                qk = "+" & CC
            Case Is > 1
                qk = "+" & c.ToString + CC
        End Select
        mk2 = f.ToString
        stkota2 = ww & yi & "=" & pk & "\" & DD & qk & "=" & mk2
    End Sub

End Class
