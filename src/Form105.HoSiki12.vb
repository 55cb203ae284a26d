' Builds one random practice problem: a pair of linear equations in x and y with small integer or
' fractional answers, plus worked solution text. HoSiki12 picks coefficients, solves the system by
' the determinant formula, and reduces the answer fractions. It then divides each equation by a
' small common factor and renders the equations, the answers and three solution layouts as
' strings. The results are stored in the form's shared fields monst0, mkota0, stkota0, stkota1 and
' stkota2, with "\" between lines and #numerator/denominator# marking fractions. It uses the
' form's rnd generator and the Smallbai helper.
Partial Public Class Form105
    Inherits Form

    '方程式の利用
#Region "方程式"

    ''' <summary>
    ''' The second equation is generated as sx + r(ux + ty) = f, so the learner must expand it to dx
    ''' + cy = f, where d = s + r*u and c = r*t, before solving.
    ''' </summary>
    Sub HoSiki12()

        ' Runs syoki first, then sets miti(1) and the instruction line monst(0), which asks the
        ' learner to solve the simultaneous equations.
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, g, h, i As Integer

        h = 0
        Dim j, k, l, m, n, o, p, q, r, s, t, u As Integer

        Dim kigou1, kigou2 As String

        kigou1 = ""
        kigou2 = ""

        Dim moziA, moziB, moziC, moziD, moziE, moziF As String

        moziC = ""
        moziE = ""
        moziA = ""

        Dim moziD3, moziE3 As String

        moziD3 = ""
        moziE3 = ""

        Dim moziG As String

        Dim moziH, moziI, moziJ, moziK As String

        Dim moziL As String

        Dim moziMA, moziNA, moziOA, s1kotaA As String
        Dim moziMA0, moziNA0, moziOA0, s2kotaA As String
        Dim moziMB, moziNB, moziOB, s1kotaB As String
        Dim moziMB0, moziNB0, moziOB0, s2kotaB As String
        Dim moziMC, moziNC, s1kotaC, s2kotaC As String
        Dim moziMC0, moziNC0, moziOC0, s3kotaC As String
        Dim moziME, moziNE, moziOE, s1kotaE As String
        Dim moziME0, moziNE0, moziOE0, s2kotaE As String

        moziMA = ""
        moziMA0 = ""
        moziNA = ""
        moziNA0 = ""
        moziOA = ""
        moziOA0 = ""
        moziMB = ""
        moziMB0 = ""
        moziNB = ""
        moziNB0 = ""
        moziOB = ""
        moziOB0 = ""
        moziMC = ""
        moziMC0 = ""
        moziNC = ""
        moziNC0 = ""
        moziOC0 = ""
        moziME = ""
        moziME0 = ""
        moziNE = ""
        moziNE0 = ""
        moziOE = ""
        moziOE0 = ""

        Dim moziMX, moziMY, moziMZ, moziSS As String
        Dim moziNX, moziNY, moziNZ, moziTS As String

        moziMX = ""
        moziMY = ""
        moziMZ = ""
        moziSS = ""

        moziNX = ""
        moziNY = ""
        moziNZ = ""
        moziTS = ""

        moziA = "x"
        moziC = "y"

        ' The outer loop retries until the determinant is nonzero, both reduced denominators are
        ' at most 10 and both numerators have magnitude at most 9. A zero determinant leaves n and
        ' p at 0 and is rejected by the a*c <> b*d test.
        Do
            Do
                ' Each of a, b, s, r, u and t is drawn from 1 to 9 with a random sign, so none is
                ' ever zero; e and f fall in -29 to 29 and may be zero.
                a = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    b = -1 * b
                End If
                s = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    s = -1 * s
                End If
                r = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    r = -1 * r
                End If
                u = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    u = -1 * u
                End If
                t = rnd.Next(1, 10)
                If (rnd.Next(0, 2) < 1) Then
                    t = -1 * t
                End If
                ' d and c are the expanded x and y coefficients of the second equation. The inner
                ' loop rejects draws where either is 0, which also keeps the later divisions by
                ' |d| and |c| from failing.
                d = s + r * u
                c = r * t
                e = rnd.Next(1, 60) - 30
                f = rnd.Next(1, 60) - 30
            Loop Until (d <> 0 And c <> 0)

            ' Cramer's rule gives x = (e*c - b*f)/(a*c - b*d). Example: a=2, b=1, e=5, d=1, c=-1,
            ' f=1 gives o=-6 and n=-3, which are flipped below to o=6 and n=3.
            o = e * c - b * f
            n = a * c - b * d

            ' Moving the sign to the numerator keeps the denominator positive, so the fraction's
            ' sign can be read from o alone.
            If (n < 0) Then
                n = -1 * n
                o = -1 * o
            End If

            ' Brute-force greatest common divisor: m ends as the largest i up to 2000 that divides
            ' both. When o is 0, every i divides it, so m becomes n and x reduces to 0/1. In the
            ' example m=3, giving x=2.
            m = 1
            For i = 1 To 2000
                If (o Mod i = 0 And n Mod i = 0) Then
                    m = i
                End If
            Next i
            ' The division yields a Double that is converted back to Integer; the result is exact
            ' because m divides both values.
            o = o / m
            n = n / m

            ' A denominator of 1 prints as a plain integer. Otherwise the minus sign goes before
            ' the #num/den# fraction, and the magnitude goes inside it.
            If (n = 1) Then
                moziD3 = "x=" + o.ToString
            Else
                If (o < 0) Then
                    moziD3 = "x=-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                Else
                    moziD3 = "x=#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                End If
            End If


            ' y = (e*d - a*f)/(b*d - a*c) by the same steps. In the example q=3 and p=3, which
            ' reduce to y=1; the check 2*2+1=5 and 2-1=1 holds.
            q = e * d - a * f
            p = b * d - a * c

            If (p < 0) Then
                p = -1 * p
                q = -1 * q
            End If

            m = 1
            For i = 1 To 2000
                If (q Mod i = 0 And p Mod i = 0) Then
                    m = i
                End If
            Next i
            q = q / m
            p = p / m

            If (p = 1) Then
                moziE3 = "y=" + q.ToString
            Else
                If (q < 0) Then
                    moziE3 = "y=-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                Else
                    moziE3 = "y=#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10

        ' Divides the first equation's a, b and e by their largest common factor up to 10. An e of
        ' 0 does not block this, because 0 Mod i is 0. The solution is unchanged because the whole
        ' equation is scaled.
        o = a
        q = b
        n = e
        m = 1
        For i = 1 To 10
            If (o Mod i = 0 And q Mod i = 0 And n Mod i = 0) Then
                m = i
            End If
        Next i
        a = o / m
        b = q / m
        e = n / m

        ' Reduces s, r and f together, then s, u, t and f together. Dividing u and t scales
        ' r(ux+ty) by the same factor as s and f, so both steps keep the equation equivalent and
        ' its coefficients nonzero.
        o = s
        q = r
        n = f
        m = 1

        For i = 1 To 10
            If (o Mod i = 0 And q Mod i = 0 And n Mod i = 0) Then
                m = i
            End If
        Next i
        s = o / m
        r = q / m
        f = n / m

        o = s
        q = u
        n = t
        p = f
        m = 1

        For i = 1 To 10
            If (o Mod i = 0 And q Mod i = 0 And n Mod i = 0 And p Mod i = 0) Then
                m = i
            End If
        Next i
        s = o / m
        u = q / m
        t = n / m
        f = p / m

        ' A coefficient of 1 or -1 drops its digit, and every term after the first on a side gets
        ' an explicit plus sign. Zero matches no case; that cannot occur here because these
        ' coefficients stay nonzero.
        Select Case a
            Case Is < -1
                kigou1 = a.ToString + moziA
            Case -1
                kigou1 = "-" + moziA
            Case 1
                kigou1 = moziA
            Case Is > 1
                kigou1 = a.ToString + moziA
        End Select
        Select Case b
            Case Is < -1
                kigou2 = b.ToString + moziC
            Case -1
                kigou2 = "-" + moziC
            Case 1
                kigou2 = "+" + moziC
            Case Is > 1
                kigou2 = "+" + b.ToString + moziC
        End Select

        Select Case s
            Case Is < -1
                moziMX = s.ToString + moziA
            Case -1
                moziMX = "-" + moziA
            Case 1
                moziMX = moziA
            Case Is > 1
                moziMX = s.ToString + moziA
        End Select
        ' r multiplies the parenthesis, so it prints as just a sign when it is 1 or -1. For
        ' example, s=2, r=-3, u=1, t=4, f=7 renders as 2x-3(x+4y)=7.
        Select Case r
            Case Is < -1
                moziMY = r.ToString
            Case -1
                moziMY = "-"
            Case 1
                moziMY = "+"
            Case Is > 1
                moziMY = "+" + r.ToString
        End Select
        Select Case u
            Case Is < -1
                moziMZ = u.ToString + moziA
            Case -1
                moziMZ = "-" + moziA
            Case 1
                moziMZ = moziA
            Case Is > 1
                moziMZ = u.ToString + moziA
        End Select
        Select Case t
            Case Is < -1
                moziSS = t.ToString + moziC
            Case -1
                moziSS = "-" + moziC
            Case 1
                moziSS = "+" + moziC
            Case Is > 1
                moziSS = "+" + t.ToString + moziC
        End Select

        moziB = e.ToString
        moziD = f.ToString

        ' The order of the two equations is random; the answers do not depend on it.
        If (rnd.Next(0, 2) < 1) Then
            moziOA = kigou1 + kigou2 + "=" + moziB
            moziOB = moziMX + moziMY +
             "(" + moziMZ + moziSS + ")=" + moziD
        Else
            moziOB = kigou1 + kigou2 + "=" + moziB
            moziOA = moziMX + moziMY +
             "(" + moziMZ + moziSS + ")=" + moziD
        End If

        ' The problem text and the answer text each hold two lines separated by a backslash.
        monst0 = moziOA + "\" + moziOB

        mkota0 = moziD3 + "\" + moziE3

        '係数
        d = s + r * u
        ' Together with the line above, this recomputes d and c from the reduced s, r, u and t, so
        ' the solution layouts match the displayed equations. Both stay nonzero because the
        ' reduction only divided by common factors.
        c = r * t

        ' To eliminate x, i and k scale the first and second equations so that a*i and d*k share
        ' the magnitude Smallbai returns for |a| and |d|. The Double quotient is rounded to
        ' Integer on assignment.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                moziH = (a * i).ToString + moziA
            Case -1
                moziH = "-" + moziA
            Case 1
                moziH = moziA
            Case Is > 1
                moziH = (a * i).ToString + moziA
        End Select
        Select Case b * i
            Case Is < -1
                moziI = (b * i).ToString + moziC
            Case -1
                moziI = "-" + moziC
            Case 1
                moziI = "+" + moziC
            Case Is > 1
                moziI = "+" + (b * i).ToString + moziC
        End Select

        moziMA0 = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

        Select Case d * k
            Case Is < -1
                moziJ = (d * k).ToString + moziA
            Case -1
                moziJ = "-" + moziA
            Case 1
                moziJ = moziA
            Case Is > 1
                moziJ = (d * k).ToString + moziA
        End Select
        Select Case c * k
            Case Is < -1
                moziK = (c * k).ToString + moziC
            Case -1
                moziK = "-" + moziC
            Case 1
                moziK = "+" + moziC
            Case Is > 1
                moziK = "+" + (c * k).ToString + moziC
        End Select

        moziNA0 = (f * k).ToString
        ' When a and d have the same sign, the scaled x terms are equal, so the equations are
        ' subtracted with "-)". Otherwise the terms are opposite and the equations are added with
        ' "+)". Either way the resulting y coefficient equals i*(b*d - a*c)/d, which is nonzero
        ' because the determinant is nonzero.
        If (a * d > 0) Then
            moziTS = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    moziNB0 = (i * b - k * c).ToString + moziC
                Case -1
                    moziNB0 = "-" + moziC
                Case 1
                    moziNB0 = moziC
                Case Is > 1
                    moziNB0 = (i * b - k * c).ToString + moziC
            End Select
            moziOA0 = (e * i - f * k).ToString
        Else
            moziTS = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    moziNB0 = (i * b + k * c).ToString + moziC
                Case -1
                    moziNB0 = "-" + moziC
                Case 1
                    moziNB0 = moziC
                Case Is > 1
                    moziNB0 = (i * b + k * c).ToString + moziC
            End Select
            moziOA0 = (e * i + f * k).ToString
        End If

        ' Padding every term to five characters lines up the x and y columns. The result line gets
        ' five leading spaces because x has been eliminated and only the y column remains.
        moziH = moziH.PadLeft(5)
        moziI = moziI.PadLeft(5)
        moziJ = moziJ.PadLeft(5)
        moziK = moziK.PadLeft(5)
        moziNB0 = "     " + moziNB0.PadLeft(5)

        ' stkota0 holds five lines: the scaled first equation, the scaled second equation, the
        ' operator, the y-only result, and the reduced y answer.
        stkota0 = moziH + moziI + "=" + moziMA0 + "\" + moziJ + moziK + "=" + moziNA0 + "\" + moziTS + "\" + moziNB0 + "=" + moziOA0 + "\" + moziE3

        ' Builds the same layout but eliminates y, with j and l scaling the equations so that b*j
        ' and c*l share one magnitude.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                moziH = (a * j).ToString + moziA
            Case -1
                moziH = "-" + moziA
            Case 1
                moziH = moziA
            Case Is > 1
                moziH = (a * j).ToString + moziA
        End Select
        Select Case b * j
            Case Is < -1
                moziI = (b * j).ToString + moziC
            Case -1
                moziI = "-" + moziC
            Case 1
                moziI = "+" + moziC
            Case Is > 1
                moziI = "+" + (b * j).ToString + moziC
        End Select
        moziMB0 = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                moziJ = (d * l).ToString + moziA
            Case -1
                moziJ = "-" + moziA
            Case 1
                moziJ = moziA
            Case Is > 1
                moziJ = (d * l).ToString + moziA
        End Select
        Select Case c * l
            Case Is < -1
                moziK = (c * l).ToString + moziC
            Case -1
                moziK = "-" + moziC
            Case 1
                moziK = "+" + moziC
            Case Is > 1
                moziK = "+" + (c * l).ToString + moziC
        End Select
        ' moziNB0 is reused here as the right side of the scaled second equation.
        moziNB0 = (f * l).ToString
        If (b * c > 0) Then
            moziTS = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    moziNC0 = (j * a - l * d).ToString + moziA
                Case -1
                    moziNC0 = "-" + moziA
                Case 1
                    moziNC0 = moziA
                Case Is > 1
                    moziNC0 = (j * a - l * d).ToString + moziA
            End Select
            moziOB0 = (e * j - f * l).ToString
        Else
            moziTS = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    moziNC0 = (j * a + l * d).ToString + moziA
                Case -1
                    moziNC0 = "-" + moziA
                Case 1
                    moziNC0 = moziA
                Case Is > 1
                    moziNC0 = (j * a + l * d).ToString + moziA
            End Select
            moziOB0 = (e * j + f * l).ToString
        End If

        moziH = moziH.PadLeft(5)
        moziI = moziI.PadLeft(5)
        moziJ = moziJ.PadLeft(5)
        moziK = moziK.PadLeft(5)

        ' The x-only result is padded on the right instead, so it stays under the x column.
        ' stkota1 ends with the x answer.
        moziNC0 = moziNC0.PadLeft(5) & "     "
        stkota1 = moziH + moziI + "=" + moziMB0 + "\" + moziJ + moziK + "=" + moziNB0 + "\" + moziTS + "\" + moziNC0 + "=" + moziOB0 + "\" + moziD3

        '代入してみる
        Select Case a
            Case Is < -1
                kigou1 = a.ToString + moziA
            Case -1
                kigou1 = "-" + moziA
            Case 1
                kigou1 = moziA
            Case Is > 1
                kigou1 = a.ToString + moziA
        End Select
        Select Case b
            Case Is < -1
                kigou2 = b.ToString + moziC
            Case -1
                kigou2 = "-" + moziC
            Case 1
                kigou2 = "+" + moziC
            Case Is > 1
                kigou2 = "+" + b.ToString + moziC
        End Select

        moziOE = e.ToString

        ' stkota2 pairs the first equation with the second one expanded to dx + cy = f, using the
        ' reduced coefficients.
        Select Case d
            Case Is < -1
                moziB = d.ToString + moziA
            Case -1
                moziB = "-" + moziA
            Case 1
                moziB = moziA
            Case Is > 1
                moziB = d.ToString + moziA
        End Select
        Select Case c
            Case Is < -1
                moziD = c.ToString + moziC
            Case -1
                moziD = "-" + moziC
            Case 1
                moziD = "+" + moziC
            Case Is > 1
                moziD = "+" + c.ToString + moziC
        End Select

        moziNE = f.ToString
        stkota2 = kigou1 + kigou2 + "=" + moziOE + "\" + moziB + moziD + "=" + moziNE
    End Sub
#End Region


End Class
