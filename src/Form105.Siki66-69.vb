' Generates random practice problems in which three monomials with fractional coefficients are
' multiplied and divided, storing the problem text, an intermediate step and the answer in
' form-level fields. Each of the four methods calls syoki first, then picks a letter set and draws
' signed numerators and positive denominators until the answer's reduced numerator and denominator
' are both below 100 in absolute value. Each method then formats each factor and picks one of four
' orderings for the problem. The intermediate step repeats the same ordering with the division
' replaced by multiplication by the divisor's reciprocal. Fractions are written as
' #numerator/denominator#, negative fractional terms are wrapped in Í and Ì, and negative integer
' coefficients in parentheses; the methods differ only in which letters each factor carries and so
' in the formula for the answer's coefficient.
Partial Public Class Form105
    Inherits Form

#Region "四則（分数係数2,3文字定数項1）"
    ''' <summary>
    ''' Builds (x/a)·ku·kx^ ÷ (y/b)·ku × (z/c)·kx, so the answer's coefficient is x·z·b/(a·c·y) and
    ''' ku cancels; the letters agree when ^ is read as a square and ~ as a cube. Worked case used
    ''' below: x=-6, a=4, y=3, b=2, z=5, c=9 with letters x and y gives the answer "-#5/9#y~".
    ''' </summary>
    Public Sub Siki66()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim x, a, y, b, z, c, m, n As Integer
        Dim ks$ = ""
        Dim kt$ = ""
        Dim ku$ = ""
        Dim kx, ky As String
        Dim kz$ = ""
        Dim ks0$ = ""
        Dim kt0$ = ""
        Dim su$ = ""
        Dim zs$ = ""
        Dim qx$ = ""
        Dim qy$ = ""
        Dim sx$ = ""
        Dim sy$ = ""
        Dim sz$ = ""
        Dim tx$ = ""
        Dim ty$ = ""
        Dim rx$ = ""
        ' rnd.Next(0, 10) yields 0 through 9, so exactly one of the two branches runs and kx is
        ' always assigned; each letter set has an even chance.
        Dim hr% = rnd.Next(0, 10)
        If 0 <= hr% AndAlso hr% <= 4 Then
            ku$ = "x" : kx = "y" : ky = "z"
        ElseIf 5 <= hr% AndAlso hr% <= 9 Then
            ku$ = "a" : kx = "b" : ky = "c"
        End If
        ' igr% is an Integer: True stores -1, which the loop treats as non-zero, and assigning
        ' False stores 0, which ends the loop.
        Dim igr% = True
        Do While igr%
            ' Numerators x, y, z take values -9..-1 or 1..9 with a coin-flip sign, and
            ' denominators a, b, c take 1..9, so no factor or product is ever zero.
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            a = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y = -1 * y
            b = rnd.Next(1, 10)
            z = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z = -1 * z
            c = rnd.Next(1, 10)
            ' Trial coefficient of the answer: dividing by y/b inverts it, so the numerator
            ' collects x, z and b and the denominator collects a, c and y.
            m = x * z * b
            n = a * c * y
            Dim r As Integer = 1
            ' The loop keeps the last divisor that divides both, which is the greatest common
            ' divisor; each product is at most 9·9·9 = 729 in absolute value, so 1000 is always
            ' enough, and Mod gives 0 for negative multiples as well.
            For sho = 1 To 1000 '約分のステップ
                If m Mod sho = 0 And n Mod sho = 0 Then r = sho
            Next
            ' Both values are exact multiples of r, so the Double produced by / converts back to
            ' Integer without rounding.
            m = m / r
            n = n / r
            ' Example: -60 and 108 reduce by 12 to -5 and 9, both under 100, so this draw is kept;
            ' otherwise all six numbers are drawn again.
            If Math.Abs(m) < 100 And Math.Abs(n) < 100 Then igr% = False '整数が大きすぎるのをふるい落とす
        Loop
        ' Each factor is reduced separately for display, which leaves its value unchanged, so the
        ' answer computed later from the reduced numbers is the same fraction that passed the size
        ' test. Example: -6/4 reduces by 2 to -3/2.
        Dim p As Integer = x
        Dim q As Integer = a
        Dim r1 As Integer = 1
        ' |x| and a are at most 9, so divisors up to 10 are enough to find their greatest common
        ' one.
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        x = p / r1
        a = q / r1
        ' A denominator of 1 gives an integer coefficient: 1 prints nothing and -1 only a minus,
        ' and negatives go in parentheses so they read correctly after × or ÷.
        If a = 1 Then
            Select Case x
                Case Is < -1
                    ks$ = "(" & x.ToString & ku$ & kx & "^)"
                Case -1
                    ks$ = "(-" & ku$ & kx & "^)"
                Case 1
                    ks$ = ku$ & kx & "^"
                Case Is > 1
                    ks$ = x.ToString & ku$ & kx & "^"
            End Select
        Else
            ' A negative fraction puts its minus and the whole term inside Í…Ì. Example: -3/2 with
            ' letters x and y gives "Í-#3/2#xy^Ì".
            If x < 0 Then
                ks$ = "Í-#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx & "^Ì"
            Else
                ks$ = "#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx & "^"
            End If
        End If
        ' The divisor's coefficient y/b gets the same reduction; kt is how it appears after ÷ in
        ' the problem.
        p = y
        q = b
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        y = p / r1
        b = q / r1
        If b = 1 Then
            Select Case y
                Case Is < -1
                    kt$ = "(" & y.ToString & ku$ & ")"
                Case -1
                    kt$ = "(-" & ku$ & ")"
                Case 1
                    kt$ = ku$
                Case Is > 1
                    kt$ = y.ToString & ku$
            End Select
        Else
            If y < 0 Then
                kt$ = "Í-#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$ & "Ì"
            Else
                kt$ = "#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$
            End If
        End If
        'ステップ　モンスターの問題文
        If b = 1 Then
            ' qy is the reciprocal of kt for the intermediate step, with the letter moved under
            ' the fraction bar: y=3, b=1 gives "#1/3x#", and y=-1 gives "Í-#1/x#Ì".
            Select Case y
                Case Is < -1
                    qy$ = "Í-#1/" & (-1 * y).ToString & ku$ & "#Ì"
                Case -1
                    qy$ = "Í-#1/" & ku$ & "#Ì"
                Case 1
                    qy$ = "#1/" & ku$ & "#"
                Case Is > 1
                    qy$ = "#1/" & y.ToString & ku$ & "#"
            End Select
        Else
            ' For a fraction, numerator and denominator swap. Example: y=3, b=2 gives "#2/3x#";
            ' when |y| is 1 the next line drops the 1 so only the letter stands under b.
            If y < 0 Then
                qy$ = "Í-#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & "#Ì"
                If Math.Abs(y) = 1 Then qy$ = "Í-#" & b.ToString & "/" & ku$ & "#Ì"
            Else
                qy$ = "#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & "#"
                If Math.Abs(y) = 1 Then qy$ = "#" & b.ToString & "/" & ku$ & "#"
            End If
        End If
        ' The multiplier z/c is reduced and formatted like the first factor but carries only kx.
        p = z
        q = c
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        z = p / r1
        c = q / r1
        If c = 1 Then
            Select Case z
                Case Is < -1
                    zs$ = "(" & z.ToString & kx & ")"
                Case -1
                    zs$ = "(-" & kx & ")"
                Case 1
                    zs$ = kx
                Case Is > 1
                    zs$ = z.ToString & kx
            End Select
        Else
            If z < 0 Then
                zs$ = "Í-#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & kx & "Ì"
            Else
                zs$ = "#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & kx
            End If
        End If
        ' Four orderings with equal chance. In each one kt is the divisor, and stkota0 is the same
        ' sequence with ÷kt replaced by ×qy, so the two strings stay in step.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = ks$ & "÷" & kt$ & "×" & zs$
                stkota0 = ks$ & "×" & qy$ & "×" & zs$
            Case 1
                monst0 = ks$ & "×" & zs$ & "÷" & kt$
                stkota0 = ks$ & "×" & zs$ & "×" & qy$
            Case 2
                monst0 = zs$ & "÷" & kt$ & "×" & ks$
                stkota0 = zs$ & "×" & qy$ & "×" & ks$
            Case 3
                monst0 = zs$ & "×" & ks$ & "÷" & kt$
                stkota0 = zs$ & "×" & ks$ & "×" & qy$
        End Select
        ' Recomputed from the per-factor reduced values, which describe the same fraction as in
        ' the loop. Example: -3·5·2 = -30 over 2·9·3 = 54.
        m = x * z * b
        n = a * c * y
        ' Moves any minus sign to the numerator so the printed denominator is positive; y is the
        ' only signed value in n.
        If n < 0 Then
            m = -1 * m
            n = -1 * n
        End If
        ' Same greatest-common-divisor search as in the loop: -30 and 54 reduce by 6 to -5/9.
        r1 = 1
        For sho = 1 To 1000 '約分のステップ
            If m Mod sho = 0 And n Mod sho = 0 Then r1 = sho
        Next
        p = m / r1
        q = n / r1
        ' Integer answers: 1 prints no coefficient and -1 only a minus in front of the letters.
        If q = 1 Then
            Select Case p
                Case Is < -1
                    kz = p.ToString
                Case -1
                    kz = "-"
                Case 1
                    kz = ""
                Case Is > 1
                    kz = p.ToString
            End Select
        Else
            ' Unlike the factors, a negative answer gets a leading minus with no Í…Ì wrapping, for
            ' example "-#5/9#".
            If p < 0 Then
                kz = "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            Else
                kz = "#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            End If
        End If
        ' ku cancels between the first factor and the divisor, and the kx of the first factor
        ' combines with the kx of the multiplier, so only kx remains, marked with ~.
        mkota0 = kz & kx & "~"
        ' The final answer is also stored as the step after stkota0, and stkota2 is set empty.
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same procedure as Siki66 with different letters: the first factor carries ku·kx~, the
    ''' divisor ku·kx and the multiplier ku. One ku and one kx cancel, so the answer ends in ku kx^,
    ''' and its coefficient is still x·z·b/(a·c·y).
    ''' </summary>
    Public Sub Siki67()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim x, a, y, b, z, c, m, n As Integer
        Dim ks$ = ""
        Dim kt$ = ""
        Dim ku$ = ""
        Dim kx, ky As String
        Dim kz$ = ""
        Dim ks0$ = ""
        Dim kt0$ = ""
        Dim su$ = ""
        Dim zs$ = ""
        Dim qx$ = ""
        Dim qy$ = ""
        Dim sx$ = ""
        Dim sy$ = ""
        Dim sz$ = ""
        Dim tx$ = ""
        Dim ty$ = ""
        Dim rx$ = ""
        Dim hr% = rnd.Next(0, 10)
        If 0 <= hr% AndAlso hr% <= 4 Then
            ku$ = "x" : kx = "y" : ky = "z"
        ElseIf 5 <= hr% AndAlso hr% <= 9 Then
            ku$ = "a" : kx = "b" : ky = "c"
        End If
        Dim igr% = True
        Do While igr%
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            a = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y = -1 * y
            b = rnd.Next(1, 10)
            z = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z = -1 * z
            c = rnd.Next(1, 10)
            ' Same trial coefficient as Siki66, since the letters do not affect it.
            m = x * z * b
            n = a * c * y
            Dim r As Integer = 1
            For sho = 1 To 1000 '約分のステップ
                If m Mod sho = 0 And n Mod sho = 0 Then r = sho
            Next
            m = m / r
            n = n / r
            If Math.Abs(m) < 100 And Math.Abs(n) < 100 Then igr% = False '整数が大きすぎるのをふるい落とす
        Loop
        Dim p As Integer = x
        Dim q As Integer = a
        Dim r1 As Integer = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        x = p / r1
        a = q / r1
        If a = 1 Then
            Select Case x
                Case Is < -1
                    ' Here ~ follows kx and stays inside the parentheses of a negative integer
                    ' coefficient.
                    ks$ = "(" & x.ToString & ku$ & kx & "~)"
                Case -1
                    ks$ = "(-" & ku$ & kx & "~)"
                Case 1
                    ks$ = ku$ & kx & "~"
                Case Is > 1
                    ks$ = x.ToString & ku$ & kx & "~"
            End Select
        Else
            If x < 0 Then
                ks$ = "Í-#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx & "~Ì"
            Else
                ks$ = "#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx & "~"
            End If
        End If
        p = y
        q = b
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        y = p / r1
        b = q / r1
        If b = 1 Then
            Select Case y
                Case Is < -1
                    ' The divisor carries both letters, so the reciprocal built next puts ku kx
                    ' under the fraction bar.
                    kt$ = "(" & y.ToString & ku$ & kx & ")"
                Case -1
                    kt$ = "(-" & ku$ & kx & ")"
                Case 1
                    kt$ = ku$ & kx
                Case Is > 1
                    kt$ = y.ToString & ku$ & kx
            End Select
        Else
            If y < 0 Then
                kt$ = "Í-#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$ & kx & "Ì"
            Else
                kt$ = "#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$ & kx
            End If
        End If
        'ステップ　モンスターの問題文
        If b = 1 Then
            ' Example: y=-2, b=1 with letters a and b gives "Í-#1/2ab#Ì".
            Select Case y
                Case Is < -1
                    qy$ = "Í-#1/" & (-1 * y).ToString & ku$ & kx & "#Ì"
                Case -1
                    qy$ = "Í-#1/" & ku$ & kx & "#Ì"
                Case 1
                    qy$ = "#1/" & ku$ & kx & "#"
                Case Is > 1
                    qy$ = "#1/" & y.ToString & ku$ & kx & "#"
            End Select
        Else
            If y < 0 Then
                qy$ = "Í-#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & kx & "#Ì"
                If Math.Abs(y) = 1 Then qy$ = "Í-#" & b.ToString & "/" & ku$ & kx & "#Ì"
            Else
                qy$ = "#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & kx & "#"
                If Math.Abs(y) = 1 Then qy$ = "#" & b.ToString & "/" & ku$ & kx & "#"
            End If
        End If
        p = z
        q = c
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        z = p / r1
        c = q / r1
        If c = 1 Then
            Select Case z
                Case Is < -1
                    ' The multiplier carries ku only.
                    zs$ = "(" & z.ToString & ku$ & ")"
                Case -1
                    zs$ = "(-" & ku$ & ")"
                Case 1
                    zs$ = ku$
                Case Is > 1
                    zs$ = z.ToString & ku$
            End Select
        Else
            If z < 0 Then
                zs$ = "Í-#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & ku$ & "Ì"
            Else
                zs$ = "#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & ku$
            End If
        End If
        ' The orderings work as in Siki66: kt is the divisor and qy replaces it in stkota0.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = ks$ & "÷" & kt$ & "×" & zs$
                stkota0 = ks$ & "×" & qy$ & "×" & zs$
            Case 1
                monst0 = ks$ & "×" & zs$ & "÷" & kt$
                stkota0 = ks$ & "×" & zs$ & "×" & qy$
            Case 2
                monst0 = zs$ & "÷" & kt$ & "×" & ks$
                stkota0 = zs$ & "×" & qy$ & "×" & ks$
            Case 3
                monst0 = zs$ & "×" & ks$ & "÷" & kt$
                stkota0 = zs$ & "×" & ks$ & "×" & qy$
        End Select
        m = x * z * b
        n = a * c * y
        ' y is the only signed value in n, so this leaves the answer's denominator positive.
        If n < 0 Then
            m = -1 * m
            n = -1 * n
        End If
        r1 = 1
        For sho = 1 To 1000 '約分のステップ
            If m Mod sho = 0 And n Mod sho = 0 Then r1 = sho
        Next
        p = m / r1
        q = n / r1
        If q = 1 Then
            Select Case p
                Case Is < -1
                    kz = p.ToString
                Case -1
                    kz = "-"
                Case 1
                    kz = ""
                Case Is > 1
                    kz = p.ToString
            End Select
        Else
            If p < 0 Then
                kz = "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            Else
                kz = "#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            End If
        End If
        ' The answer keeps ku, and kx carries the ^ marker.
        mkota0 = kz & ku$ & kx & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds (x/a)·ku^kx ÷ (z/c)·ku·kx × (y/b)·kx. Here the third factor is the divisor, so the
    ''' answer's coefficient is x·y·c/(a·b·z) and the letters reduce to ku kx.
    ''' </summary>
    Public Sub Siki68()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim x, a, y, b, z, c, m, n As Integer
        Dim ks$ = ""
        Dim kt$ = ""
        Dim ku$ = ""
        Dim kx, ky As String
        Dim kz$ = ""
        Dim ks0$ = ""
        Dim kt0$ = ""
        Dim su$ = ""
        Dim zs$ = ""
        Dim qx$ = ""
        Dim qy$ = ""
        Dim sx$ = ""
        Dim sy$ = ""
        Dim sz$ = ""
        Dim tx$ = ""
        Dim ty$ = ""
        Dim rx$ = ""
        Dim hr% = rnd.Next(0, 10)
        If 0 <= hr% AndAlso hr% <= 4 Then
            ku$ = "x" : kx = "y" : ky = "z"
        ElseIf 5 <= hr% AndAlso hr% <= 9 Then
            ku$ = "a" : kx = "b" : ky = "c"
        End If
        Dim igr% = True
        Do While igr%
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            a = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y = -1 * y
            b = rnd.Next(1, 10)
            z = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z = -1 * z
            c = rnd.Next(1, 10)
            ' The divisor's coefficient is z/c, so c joins the numerator and z the denominator;
            ' the size test is otherwise the same as in the other methods.
            m = x * y * c
            n = a * b * z
            Dim r As Integer = 1
            For sho = 1 To 1000 '約分のステップ
                If m Mod sho = 0 And n Mod sho = 0 Then r = sho
            Next
            m = m / r
            n = n / r
            If Math.Abs(m) < 100 And Math.Abs(n) < 100 Then igr% = False '整数が大きすぎるのをふるい落とす
        Loop
        Dim p As Integer = x
        Dim q As Integer = a
        Dim r1 As Integer = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        x = p / r1
        a = q / r1
        If a = 1 Then
            Select Case x
                Case Is < -1
                    ' Here ^ follows ku, before kx.
                    ks$ = "(" & x.ToString & ku$ & "^" & kx & ")"
                Case -1
                    ks$ = "(-" & ku$ & "^" & kx & ")"
                Case 1
                    ks$ = ku$ & "^" & kx
                Case Is > 1
                    ks$ = x.ToString & ku$ & "^" & kx
            End Select
        Else
            If x < 0 Then
                ks$ = "Í-#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & "^" & kx & "Ì"
            Else
                ks$ = "#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & "^" & kx
            End If
        End If
        p = y
        q = b
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        y = p / r1
        b = q / r1
        If b = 1 Then
            Select Case y
                Case Is < -1
                    ' kt carries kx alone and is only ever multiplied in this method.
                    kt$ = "(" & y.ToString & kx & ")"
                Case -1
                    kt$ = "(-" & kx & ")"
                Case 1
                    kt$ = kx
                Case Is > 1
                    kt$ = y.ToString & kx
            End Select
        Else
            If y < 0 Then
                kt$ = "Í-#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & kx & "Ì"
            Else
                kt$ = "#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & kx
            End If
        End If
        p = z
        q = c
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        z = p / r1
        c = q / r1
        If c = 1 Then
            Select Case z
                Case Is < -1
                    ' zs is the divisor here and carries both letters.
                    zs$ = "(" & z.ToString & ku$ & kx & ")"
                Case -1
                    zs$ = "(-" & ku$ & kx & ")"
                Case 1
                    zs$ = ku$ & kx
                Case Is > 1
                    zs$ = z.ToString & ku$ & kx
            End Select
        Else
            If z < 0 Then
                zs$ = "Í-#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & ku$ & kx & "Ì"
            Else
                zs$ = "#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & ku$ & kx
            End If
        End If
        ' sx is the reciprocal of zs and takes the place qy has in the other methods. Example:
        ' z=-1, c=2 gives "Í-#2/ab#Ì" with letters a and b.
        If c = 1 Then
            Select Case z
                Case Is < -1
                    sx$ = "Í-#1/" & (-1 * z).ToString & ku$ & kx & "#Ì"
                Case -1
                    sx$ = "Í-#1/" & ku$ & kx & "#Ì"
                Case 1
                    sx$ = "#1/" & ku$ & kx & "#"
                Case Is > 1
                    sx$ = "#1/" & z.ToString & ku$ & kx & "#"
            End Select
        Else
            If z < 0 Then
                sx$ = "Í-#" & c.ToString & "/" & Math.Abs(z).ToString & ku$ & kx & "#Ì"
                If Math.Abs(z) = 1 Then sx$ = "Í-#" & c.ToString & "/" & ku$ & kx & "#Ì"
            Else
                sx$ = "#" & c.ToString & "/" & Math.Abs(z).ToString & ku$ & kx & "#"
                If Math.Abs(z) = 1 Then sx$ = "#" & c.ToString & "/" & ku$ & kx & "#"
            End If
        End If
        ' zs is the divisor in every ordering, and stkota0 substitutes ×sx for ÷zs in the same
        ' position.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = ks$ & "÷" & zs$ & "×" & kt$
                stkota0 = ks$ & "×" & sx$ & "×" & kt$
            Case 1
                monst0 = ks$ & "×" & kt$ & "÷" & zs$
                stkota0 = ks$ & "×" & kt$ & "×" & sx$
            Case 2
                monst0 = kt$ & "÷" & zs$ & "×" & ks$
                stkota0 = kt$ & "×" & sx$ & "×" & ks$
            Case 3
                monst0 = kt$ & "×" & ks$ & "÷" & zs$
                stkota0 = kt$ & "×" & ks$ & "×" & sx$
        End Select
        m = x * y * c
        n = a * b * z
        ' z is the only signed value in n here, so a negative z moves its sign to the numerator.
        If n < 0 Then
            m = -1 * m
            n = -1 * n
        End If
        r1 = 1
        For sho = 1 To 1000 '約分のステップ
            If m Mod sho = 0 And n Mod sho = 0 Then r1 = sho
        Next
        p = m / r1
        q = n / r1
        If q = 1 Then
            Select Case p
                Case Is < -1
                    kz = p.ToString
                Case -1
                    kz = "-"
                Case 1
                    kz = ""
                Case Is > 1
                    kz = p.ToString
            End Select
        Else
            If p < 0 Then
                kz = "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            Else
                kz = "#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            End If
        End If
        ' No exponent marker: ku^ and kx from the first factor times kx from the multiplier,
        ' divided by ku kx, leave ku kx.
        mkota0 = kz & ku$ & kx
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same as Siki66 except that the first factor carries ku·kx with no exponent marker. Dividing
    ''' by (y/b)·ku and multiplying by (z/c)·kx therefore leaves kx with ^, and the coefficient
    ''' formula x·z·b/(a·c·y) is unchanged.
    ''' </summary>
    Public Sub Siki69()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim x, a, y, b, z, c, m, n As Integer
        Dim ks$ = ""
        Dim kt$ = ""
        Dim ku$ = ""
        Dim kx, ky As String
        Dim kz$ = ""
        Dim ks0$ = ""
        Dim kt0$ = ""
        Dim su$ = ""
        Dim zs$ = ""
        Dim qx$ = ""
        Dim qy$ = ""
        Dim sx$ = ""
        Dim sy$ = ""
        Dim sz$ = ""
        Dim tx$ = ""
        Dim ty$ = ""
        Dim rx$ = ""
        Dim hr% = rnd.Next(0, 10)
        If 0 <= hr% AndAlso hr% <= 4 Then
            ku$ = "x" : kx = "y" : ky = "z"
        ElseIf 5 <= hr% AndAlso hr% <= 9 Then
            ku$ = "a" : kx = "b" : ky = "c"
        End If
        Dim igr% = True
        Do While igr%
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            a = rnd.Next(1, 10)
            y = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y = -1 * y
            b = rnd.Next(1, 10)
            z = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z = -1 * z
            c = rnd.Next(1, 10)
            m = x * z * b
            n = a * c * y
            Dim r As Integer = 1
            For sho = 1 To 1000 '約分のステップ
                If m Mod sho = 0 And n Mod sho = 0 Then r = sho
            Next
            m = m / r
            n = n / r
            If Math.Abs(m) < 100 And Math.Abs(n) < 100 Then igr% = False '整数が大きすぎるのをふるい落とす
        Loop
        Dim p As Integer = x
        Dim q As Integer = a
        Dim r1 As Integer = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        x = p / r1
        a = q / r1
        If a = 1 Then
            Select Case x
                Case Is < -1
                    ' The first factor has no exponent marker in this method.
                    ks$ = "(" & x.ToString & ku$ & kx & ")"
                Case -1
                    ks$ = "(-" & ku$ & kx & ")"
                Case 1
                    ks$ = ku$ & kx
                Case Is > 1
                    ks$ = x.ToString & ku$ & kx
            End Select
        Else
            If x < 0 Then
                ks$ = "Í-#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx & "Ì"
            Else
                ks$ = "#" & Math.Abs(x).ToString & "/" & a.ToString & "#" & ku$ & kx
            End If
        End If
        p = y
        q = b
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        y = p / r1
        b = q / r1
        If b = 1 Then
            Select Case y
                Case Is < -1
                    kt$ = "(" & y.ToString & ku$ & ")"
                Case -1
                    kt$ = "(-" & ku$ & ")"
                Case 1
                    kt$ = ku$
                Case Is > 1
                    kt$ = y.ToString & ku$
            End Select
        Else
            If y < 0 Then
                kt$ = "Í-#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$ & "Ì"
            Else
                kt$ = "#" & Math.Abs(y).ToString & "/" & b.ToString & "#" & ku$
            End If
        End If
        'ステップ　モンスターの問題文
        If b = 1 Then
            Select Case y
                Case Is < -1
                    ' The reciprocal of the divisor holds ku alone under the fraction bar, as in
                    ' Siki66.
                    qy$ = "Í-#1/" & (-1 * y).ToString & ku$ & "#Ì"
                Case -1
                    qy$ = "Í-#1/" & ku$ & "#Ì"
                Case 1
                    qy$ = "#1/" & ku$ & "#"
                Case Is > 1
                    qy$ = "#1/" & y.ToString & ku$ & "#"
            End Select
        Else
            If y < 0 Then
                qy$ = "Í-#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & "#Ì"
                If Math.Abs(y) = 1 Then qy$ = "Í-#" & b.ToString & "/" & ku$ & "#Ì"
            Else
                qy$ = "#" & b.ToString & "/" & Math.Abs(y).ToString & ku$ & "#"
                If Math.Abs(y) = 1 Then qy$ = "#" & b.ToString & "/" & ku$ & "#"
            End If
        End If
        p = z
        q = c
        r1 = 1
        For sho = 1 To 10 '約分のステップ
            If p Mod sho = 0 And q Mod sho = 0 Then r1 = sho
        Next
        z = p / r1
        c = q / r1
        If c = 1 Then
            Select Case z
                Case Is < -1
                    zs$ = "(" & z.ToString & kx & ")"
                Case -1
                    zs$ = "(-" & kx & ")"
                Case 1
                    zs$ = kx
                Case Is > 1
                    zs$ = z.ToString & kx
            End Select
        Else
            If z < 0 Then
                zs$ = "Í-#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & kx & "Ì"
            Else
                zs$ = "#" & Math.Abs(z).ToString & "/" & c.ToString & "#" & kx
            End If
        End If
        ' The divisor is kt in every ordering, and qy replaces it in stkota0.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = ks$ & "÷" & kt$ & "×" & zs$
                stkota0 = ks$ & "×" & qy$ & "×" & zs$
            Case 1
                monst0 = ks$ & "×" & zs$ & "÷" & kt$
                stkota0 = ks$ & "×" & zs$ & "×" & qy$
            Case 2
                monst0 = zs$ & "÷" & kt$ & "×" & ks$
                stkota0 = zs$ & "×" & qy$ & "×" & ks$
            Case 3
                monst0 = zs$ & "×" & ks$ & "÷" & kt$
                stkota0 = zs$ & "×" & ks$ & "×" & qy$
        End Select
        m = x * z * b
        n = a * c * y
        If n < 0 Then
            m = -1 * m
            n = -1 * n
        End If
        r1 = 1
        For sho = 1 To 1000 '約分のステップ
            If m Mod sho = 0 And n Mod sho = 0 Then r1 = sho
        Next
        p = m / r1
        q = n / r1
        If q = 1 Then
            Select Case p
                Case Is < -1
                    kz = p.ToString
                Case -1
                    kz = "-"
                Case 1
                    kz = ""
                Case Is > 1
                    kz = p.ToString
            End Select
        Else
            If p < 0 Then
                kz = "-#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            Else
                kz = "#" & Math.Abs(p).ToString & "/" & q.ToString & "#"
            End If
        End If
        ' ku cancels, and the two single kx factors combine into kx^.
        mkota0 = kz & kx & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

#End Region

End Class
