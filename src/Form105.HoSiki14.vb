' Generates one random pair of linear equations in x and y with a single solution, and stores the
' problem, its answer and worked elimination steps in the form's shared string fields. HoSiki14
' draws integer coefficients until the solution found by Cramer's rule reduces to fractions with
' small numerators and denominators. It then cancels common factors in each equation and turns
' every term into text. The first equation is shown unrearranged as px+qy=qax+qby+e and the second
' as cx+dy=f. Lines inside each result string are separated by a backslash.
Partial Public Class Form105
    Inherits Form

    Public Sub HoSiki14()
        syoki()
        ' syoki runs first, so these assignments and the later fields are set after it.
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, la, miti0, k, h, i, g As Integer
        Dim p, q, qa, qb, p2, q2, m1, m2, m3, m4 As Integer
        Dim ha, hb As String
        Dim aa As String
        Dim ab As String
        Dim ae As String
        Dim af As String
        Dim ag As String
        Dim ah As String
        Dim ai As String
        Dim aj As String
        Dim ak As String
        Dim al As String
        Dim a1 As String
        Dim an As String
        Dim ao As String
        Dim ap As String
        Dim aq As String
        Dim ar As String
        Dim az, stk, aw, ax, ay As String
        ha = ""
        hb = ""
        aa = ""
        ab = ""
        ae = ""
        af = ""
        ag = ""
        ah = ""
        ai = ""
        aj = ""
        ak = ""
        al = ""
        an = ""
        ao = ""
        a1 = ""
        ap = ""
        aq = ""
        ar = ""
        az = ""
        stk = ""
        aw = ""
        ax = ""
        ay = ""
        aa = "x"
        ab = "y"
        Do
            ' Every coefficient is a nonzero integer from -15 to 15. Requiring p<>qa and q<>qb
            ' makes a=p-qa and b=q-qb nonzero, so both unknowns stay in the first equation.
            Do
                p = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    p = -1 * p
                End If
                q = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    q = -1 * q
                End If
                qa = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    qa = -1 * qa
                End If
                qb = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    qb = -1 * qb
                End If
            Loop Until p <> qa And q <> qb
            c = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            d = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            ' After rearranging, the first equation is a*x + b*y = e. Example: p=3, q=2, qa=1,
            ' qb=-1 gives a=2, b=3.
            a = p - qa
            b = q - qb
            ' rnd.Next(1, 60) returns 1 to 59, so e and f fall in -29..29 and may be zero.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            ' By Cramer's rule x = (e*d - b*f) / (a*d - b*c). Flipping both signs keeps the
            ' denominator k positive, so any minus sign ends up in the numerator.
            la = e * d - b * f
            k = a * d - b * c
            If k < 0 Then
                k = -1 * k
                la = -1 * la
            End If
            h = 1
            ' h ends up as the largest number up to 2000 that divides both values. If la is 0, h
            ' is the largest such divisor of k, so k becomes 1 and the answer prints as x=0.
            ' Example: la=6, k=4 gives h=2 and x=#3/2#.
            For i = 1 To 2000
                If la Mod i = 0 And k Mod i = 0 Then
                    h = i
                End If
            Next
            la = la / h
            k = k / h
            ' A denominator of 1 prints as a plain integer. Otherwise the sign goes before the
            ' '#'-wrapped fraction, e.g. la=-3, k=4 gives "x=-#3/4#".
            If k = 1 Then
                ae = "x=" & la.ToString
            Else
                If la < 0 Then
                    ae = "x=-#" & Math.Abs(la).ToString & "/" & k.ToString & "#"
                Else
                    ae = "x=#" & Math.Abs(la).ToString & "/" & k.ToString & "#"
                End If
            End If
            ' y = (e*c - a*f) / (b*c - a*d), with the same sign rule and reduction as x. With a=2,
            ' b=3, c=1, d=1, e=7, f=3 this gives x=2 and y=1.
            p2 = e * c - a * f
            q2 = b * c - a * d
            If q2 < 0 Then
                q2 = -1 * q2
                p2 = -1 * p2
            End If
            h = 1
            For i = 1 To 2000
                If p2 Mod i = 0 And q2 Mod i = 0 Then
                    h = i
                End If
            Next
            p2 = p2 / h
            q2 = q2 / h
            If q2 = 1 Then
                af = "y=" & p2.ToString
            Else
                If p2 < 0 Then
                    af = "y=-#" & Math.Abs(p2).ToString & "/" & q2.ToString & "#"
                Else
                    af = "y=#" & Math.Abs(p2).ToString & "/" & q2.ToString & "#"
                End If
            End If
        Loop Until a * d <> b * c And k < 11 And q2 < 11 And Math.Abs(la) < 10 And Math.Abs(p2) < 10
        ' The second equation is divided by the common factor of c, d and f, searched up to 20.
        ' Since |c| and |d| are at most 15, any such factor is found. A zero f divides by every i,
        ' so it does not limit the factor.
        la = c
        p2 = d
        k = f
        h = 1
        For i = 1 To 20
            If la Mod i = 0 And p2 Mod i = 0 And k Mod i = 0 Then
                h = i
            End If
        Next
        c = la / h
        d = p2 / h
        f = k / h
        ' All five terms of the first equation share one divisor, so the equation is scaled as a
        ' whole and x and y do not change. miti0 serves only as scratch space here.
        la = p
        miti0 = q
        p2 = qa
        k = qb
        q2 = e
        h = 1
        For i = 1 To 20
            If la Mod i = 0 And p2 Mod i = 0 And k Mod i = 0 And miti0 Mod i = 0 And q2 Mod _
                i = 0 Then
                h = i
            End If
        Next
        p = la / h
        q = miti0 / h
        qa = p2 / h
        qb = k / h
        e = q2 / h
        ' The leading x term omits the coefficient 1 and writes -1 as a bare minus. The y terms
        ' that follow get an explicit "+" when positive. These branches leave no text for a zero
        ' coefficient, but the generation loop guarantees these coefficients are nonzero.
        Select Case p
            Case Is < -1
                az = p.ToString & aa
            Case -1
                az = "-" & aa
            Case 1
                az = "" & aa
            Case Is > 1
                az = p.ToString & aa
        End Select
        Select Case q
            Case Is < -1
                stk = q.ToString & ab
            Case -1
                stk = "-" & ab
            Case 1
                stk = "+" & ab
            Case Is > 1
                stk = "+" & q.ToString & ab
        End Select
        Select Case qa
            Case Is < -1
                aw = qa.ToString & aa
            Case -1
                aw = "-" & aa
            Case 1
                aw = "" & aa
            Case Is > 1
                aw = qa.ToString & aa
        End Select
        Select Case qb
            Case Is < -1
                ax = qb.ToString & ab
            Case -1
                ax = "-" & ab
            Case 1
                ax = "+" & ab
            Case Is > 1
                ax = "+" & qb.ToString & ab
        End Select
        Select Case c
            Case Is < -1
                aq = c.ToString & aa
            Case -1
                aq = "-" & aa
            Case 1
                aq = "" & aa
            Case Is > 1
                aq = c.ToString & aa
        End Select
        Select Case d
            Case Is < -1
                ap = d.ToString & ab
            Case -1
                ap = "-" & ab
            Case 1
                ap = "+" & ab
            Case Is > 1
                ap = "+" & d.ToString & ab
        End Select
        ' A zero constant is left out, so the right side then ends with the y term. With the
        ' example values the first equation reads 3x+2y=x-y+7.
        Select Case e
            Case Is < 0
                ay = e.ToString
            Case 0
                ay = ""
            Case Is > 0
                ay = "+" & e.ToString
        End Select
        ar = f.ToString
        ax = az & stk & "=" & aw & ax & ay
        aq = aq & ap & "=" & ar
        ' The problem text lists the second equation first and the first equation second.
        monst0 = aq & "\" & ax
        mkota0 = ae & "\" & af
        ' a and b are recomputed from the reduced p, q, qa and qb. They then match the divided e
        ' used in the elimination steps.
        a = p - qa
        b = q - qb
        ' m1 and m2 multiply the first and second equations, built from Smallbai's result over |a|
        ' and over |c|. The scaled x coefficients are a*m1 and c*m2.
        m1 = Smallbai(Math.Abs(a), Math.Abs(c)) / Math.Abs(a)
        Select Case a * m1
            Case Is < -1
                ai = (a * m1).ToString & aa
            Case -1
                ai = "-" & aa
            Case 1
                ai = "" & aa
            Case Is > 1
                ai = (a * m1).ToString & aa
        End Select
        Select Case b * m1
            Case Is < -1
                aj = (b * m1).ToString & ab
            Case -1
                aj = "-" & ab
            Case 1
                aj = "+" & ab
            Case Is > 1
                aj = "+" & (b * m1).ToString & ab
        End Select
        an = (e * m1).ToString
        m2 = Smallbai(Math.Abs(a), Math.Abs(c)) / Math.Abs(c)
        Select Case c * m2
            Case Is < -1
                ak = (c * m2).ToString & aa
            Case -1
                ak = "-" & aa
            Case 1
                ak = "" & aa
            Case Is > 1
                ak = (c * m2).ToString & aa
        End Select
        Select Case d * m2
            Case Is < -1
                al = (d * m2).ToString & ab
            Case -1
                al = "-" & ab
            Case 1
                al = "+" & ab
            Case Is > 1
                al = "+" & (d * m2).ToString & ab
        End Select
        ao = (f * m2).ToString
        ' When a and c have the same sign, the scaled equations are subtracted to cancel x.
        ' Otherwise they are added. ah holds the operator label shown between the scaled equations
        ' and the result.
        If a * c > 0 Then
            ah = "-)"
            g = (m1 * b - m2 * d)
            Select Case g
                Case Is < -1
                    a1 = (m1 * b - m2 * d).ToString & ab
                Case -1
                    a1 = "-" & ab
                Case 1
                    a1 = "" & ab
                Case Is > 1
                    a1 = (m1 * b - m2 * d).ToString & ab
            End Select
            ag = (e * m1 - f * m2).ToString
        Else
            ah = "+)"
            g = (m1 * b + m2 * d)
            Select Case g
                Case Is < -1
                    a1 = (m1 * b + m2 * d).ToString & ab
                Case -1
                    a1 = "-" & ab
                Case 1
                    a1 = "" & ab
                Case Is > 1
                    a1 = (m1 * b + m2 * d).ToString & ab
            End Select
            ag = (e * m1 + f * m2).ToString
        End If
        ' Each term is padded to width 5 so the x and y columns line up when the lines are
        ' displayed.
        ai = ai.PadLeft(5)
        aj = aj.PadLeft(5)
        ak = ak.PadLeft(5)
        al = al.PadLeft(5)
        ' The five leading spaces fill the empty x column, so the remaining y term sits under the
        ' y terms above it.
        a1 = "     " & a1.PadLeft(5)
        ' The steps for eliminating x are: scaled first equation, scaled second equation,
        ' operator, resulting y-only equation, then the y answer.
        stkota0 = ai & aj & "=" & an & "\" & ak & al & "=" & ao & "\" & ah & "\" & a1 & "=" & ag & "\" & af
        ' The same procedure cancels y instead, using multipliers derived from Smallbai over |b|
        ' and |d|.
        m3 = Smallbai(Math.Abs(b), Math.Abs(d)) / Math.Abs(b)
        Select Case a * m3
            Case Is < -1
                ai = (a * m3).ToString & aa
            Case -1
                ai = "-" & aa
            Case 1
                ai = "" & aa
            Case Is > 1
                ai = (a * m3).ToString & aa
        End Select
        Select Case b * m3
            Case Is < -1
                aj = (b * m3).ToString & ab
            Case -1
                aj = "-" & ab
            Case 1
                aj = "+" & ab
            Case Is > 1
                aj = "+" & (b * m3).ToString & ab
        End Select
        an = (e * m3).ToString
        m4 = Smallbai(Math.Abs(b), Math.Abs(d)) / Math.Abs(d)
        Select Case c * m4
            Case Is < -1
                ak = (c * m4).ToString & aa
            Case -1
                ak = "-" & aa
            Case 1
                ak = "" & aa
            Case Is > 1
                ak = (c * m4).ToString & aa
        End Select
        Select Case d * m4
            Case Is < -1
                al = (d * m4).ToString & ab
            Case -1
                al = "-" & ab
            Case 1
                al = "+" & ab
            Case Is > 1
                al = "+" & (d * m4).ToString & ab
        End Select
        ao = (f * m4).ToString
        If b * d > 0 Then
            ah = "-)"
            g = (m3 * a - m4 * c)
            Select Case g
                Case Is < -1
                    a1 = (m3 * a - m4 * c).ToString & aa
                Case -1
                    a1 = "-" & aa
                Case 1
                    a1 = "" & aa
                Case Is > 1
                    a1 = (m3 * a - m4 * c).ToString & aa
            End Select
            ag = (e * m3 - f * m4).ToString
        Else
            ah = "+)"
            g = (m3 * a + m4 * c)
            Select Case g
                Case Is < -1
                    a1 = (m3 * a + m4 * c).ToString & aa
                Case -1
                    a1 = "-" & aa
                Case 1
                    a1 = "" & aa
                Case Is > 1
                    a1 = (m3 * a + m4 * c).ToString & aa
            End Select
            ag = (e * m3 + f * m4).ToString
        End If
        ai = ai.PadLeft(5)
        aj = aj.PadLeft(5)
        ak = ak.PadLeft(5)
        al = al.PadLeft(5)
        ' Here the trailing spaces stand in for the empty y column, so the x term stays in the x
        ' column.
        a1 = a1.PadLeft(5) & "     "
        ' The y-elimination steps end with the x answer.
        stkota1 = ai & aj & "=" & an & "\" & ak & al & "=" & ao & "\" & ah & "\" & a1 & "=" & ag & "\" & ae
        ' stkota2 holds the system after moving everything in the first equation to the left side,
        ' i.e. a*x + b*y = e above c*x + d*y = f, using the reduced coefficients.
        Select Case a
            Case Is < -1
                ha = a.ToString & aa
            Case -1
                ha = "-" & aa
            Case 1
                ha = "" & aa
            Case Is > 1
                ha = a.ToString & aa
        End Select
        Select Case b
            Case Is < -1
                hb = b.ToString & ab
            Case -1
                hb = "-" & ab
            Case 1
                hb = "+" & ab
            Case Is > 1
                hb = "+" & b.ToString & ab
        End Select
        ag = (e).ToString
        Select Case c
            Case Is < -1
                aq = c.ToString & aa
            Case -1
                aq = "-" & aa
            Case 1
                aq = "" & aa
            Case Is > 1
                aq = c.ToString & aa
        End Select
        Select Case d
            Case Is < -1
                ap = d.ToString & ab
            Case -1
                ap = "-" & ab
            Case 1
                ap = "+" & ab
            Case Is > 1
                ap = "+" & d.ToString & ab
        End Select
        ar = f.ToString
        stkota2 = ha & hb & "=" & ag & "\" & aq & ap & "=" & ar
    End Sub
End Class
