' Builds one random problem of two linear equations in x and y, with its answer and two worked
' elimination steps, and stores each as a backslash-separated string in form-level fields.
' HoSiki10 first draws integer coefficients for ax+by=e and dx+cy=f. It retries until Cramer's
' rule gives a unique solution with small reduced fractions. Each equation is then shown divided
' by a randomly chosen product of its coefficients' common factors, so the printed problem can
' carry fractions written as #numerator/denominator#. Next the coefficients are cut to lowest
' integer form and eliminated twice, once cancelling x and once cancelling y. The steps must stay
' in this order because later stages overwrite a..f and reuse the same scratch variables.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    Sub HoSiki10()
        Call syoki()
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim i As Integer
        Dim k As Integer
        Dim m As Integer
        Dim n As Integer
        Dim o As Integer
        Dim p As Integer
        Dim q As Integer
        Dim r As Integer
        Dim s As Integer
        Dim t As Integer
        Dim u As Integer
        Dim v As Integer
        Dim gi As Integer
        Dim ai1 As String
        Dim ai2 As String
        Dim ai3 As String
        Dim ai4 As String
        Dim pstr1 As String
        Dim pstr2 As String
        Dim pstr3 As String
        Dim pstr4 As String
        Dim qstr2 As String
        Dim qstr3 As String
        Dim qstr4 As String
        Dim qstr5 As String

        '変数と定数を含む文字列
        Dim xstrA As String
        Dim xstrB As String
        Dim ystrA As String
        Dim ystrB As String
        Dim ystrC As String

        '定数を含む文字列
        Dim zstrA As String
        Dim zstrB As String
        Dim zstrC As String
        Dim zstrD As String
        Dim zstrE As String
        Dim zstrF As String

        miti(1) = 7

        ' Paints a 600 by 610 area of g white so nothing from the previous problem stays visible
        ' under the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"

        Dim h As Integer
        h = 0

        Dim j As Integer
        Dim l As Integer

        ai1 = ""
        ai2 = ""
        pstr1 = ""
        xstrA = ""
        pstr3 = ""
        xstrB = ""
        pstr2 = ""
        pstr4 = ""
        ai3 = ""
        ystrA = ""
        ystrB = ""
        zstrA = ""
        zstrB = ""
        ystrC = ""
        zstrF = ""
        zstrE = ""
        zstrC = ""
        zstrD = ""
        ai4 = ""
        qstr2 = ""
        qstr4 = ""
        qstr3 = ""
        qstr5 = ""

        '使用文字
        xstrA = "x"
        ' Every term below is built from these two letters, so changing them renames the unknowns
        ' everywhere, including the answer strings.
        xstrB = "y"

        ' The loop exits only when a*c differs from b*d, so the determinant is nonzero and the
        ' solution is unique. It also needs both reduced denominators below 11 and both reduced
        ' numerators below 20 in absolute value. Otherwise fresh coefficients are drawn.
        Do

            ' rnd.Next(1, 10) yields 1 to 9, so a, b, c, d and f are never zero. This is why the
            ' term formatters below need no case for a zero coefficient.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            ' The right-hand side of the first equation gets a wider range, 1 to 29 in absolute
            ' value.
            e = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If

            ' Cramer's rule for ax+by=e, dx+cy=f gives x = (ec - bf) / (ac - bd); o is the
            ' numerator and n the denominator.
            o = e * c - b * f
            n = a * c - b * d

            'ｎは正（ｏの符号をはっきりさせる）
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If

            ' Keeps the largest gi up to 200 that divides both, which reduces the fraction to
            ' lowest terms. If o is 0, every gi divides it, so m ends as n and the answer prints
            ' as "x=0".
            m = 1
            For gi = 1 To 200
                If o Mod gi = 0 And n Mod gi = 0 Then
                    m = gi
                End If
            Next gi

            'x
            o = o / m
            n = n / m
            ' A denominator of 1 prints as a plain integer. Otherwise the magnitude is wrapped as
            ' #num/den#, with any minus sign outside the markers.
            If n = 1 Then
                qstr2 = "x=" & o.ToString
            Else
                If o < 0 Then
                    qstr2 = "x=-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    qstr2 = "x=#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            ' The same rule for y gives (ed - af) / (bd - ac), with r as the numerator and p as
            ' the denominator.
            r = e * d - a * f
            p = b * d - a * c

            'ｎは正（ｒの符号をはっきりさせる）
            If p < 0 Then
                p = -1 * p
                r = -1 * r
            End If

            'y
            m = 1
            For gi = 1 To 200
                If r Mod gi = 0 And p Mod gi = 0 Then
                    m = gi
                End If
            Next gi

            r = r / m
            p = p / m
            If p = 1 Then
                qstr3 = "y=" & r.ToString
            Else
                If r < 0 Then
                    qstr3 = "y=-#" & System.Math.Abs(r).ToString & "/" & p.ToString & "#"
                Else
                    qstr3 = "y=#" & System.Math.Abs(r).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 11 And p < 11 And System.Math.Abs(o) < 20 And System.Math.Abs(r) < 20

        ' The next four searches pull the common factors out of a, b and e. First comes the factor
        ' m shared by all three, then s, u and v shared by each remaining pair. The bound of 10 is
        ' enough because |a| and |b| are at most 9.
        o = a
        q = b
        r = e

        m = 1
        For gi = 1 To 10
            If o Mod gi = 0 And q Mod gi = 0 And r Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        q = q / m
        r = r / m

        s = 1
        For gi = 1 To 10
            If o Mod gi = 0 And q Mod gi = 0 Then
                s = gi
            End If
        Next gi
        o = o / s
        q = q / s

        u = 1
        For gi = 1 To 10
            If q Mod gi = 0 And r Mod gi = 0 Then
                u = gi
            End If
        Next gi
        q = q / u
        r = r / u

        v = 1
        For gi = 1 To 10
            If o Mod gi = 0 And r Mod gi = 0 Then
                v = gi
            End If
        Next gi
        o = o / v
        r = r / v

        ' t picks one of seven products of the coefficients and their shared factors. The first
        ' equation is later divided by t. For a=2, b=4, e=6: m=2, leaving o=1, q=2, r=3 with
        ' s=u=v=1. Case 0 gives t=12, and the equation prints as #1/6#x+#1/3#y=#1/2#. Case 1 gives
        ' t=2, and it prints as x+2y=3.
        Select Case rnd.Next(0, 7)
            Case 0
                t = o * q * r * m * s * u * v
            Case 1
                t = o * m * s * u * v
            Case 2
                t = q * m * s * u * v
            Case 3
                t = r * m * s * u * v
            Case 4
                t = o * q * m * s * u * v
            Case 5
                t = o * r * m * s * u * v
            Case 6
                t = q * r * m * s * u * v
        End Select

        ' Because t is built from the coefficients' own factors, a/t, b/t and e/t reduce to small
        ' fractions. t may be negative; the sign flip below moves its sign onto each numerator.
        o = a
        n = t

        'ｎは正
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    ai1 = o.ToString & xstrA
                Case -1
                    ai1 = "-" & xstrA
                Case 1
                    ai1 = xstrA
                Case Is > 1
                    ai1 = o.ToString & xstrA
            End Select
        Else
            If o < 0 Then
                ai1 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrA
            Else
                ai1 = "#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrA
            End If
        End If

        o = b
        n = t

        'ｎは正
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        n = n / m

        ' The y term follows the x term, so positive values get an explicit "+". A bare
        ' coefficient of 1 or -1 is written as just the sign and the letter.
        If n = 1 Then
            Select Case o
                Case Is < -1
                    ai2 = o.ToString & xstrB
                Case -1
                    ai2 = "-" & xstrB
                Case 1
                    ai2 = "+" & xstrB
                Case Is > 1
                    ai2 = "+" & o.ToString & xstrB
            End Select
        Else
            If o < 0 Then
                ai2 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrB
            Else
                ai2 = "+#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrB
            End If
        End If

        o = e
        n = t

        'ｎは正
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        n = n / m

        ' The right-hand side is a constant, so it is printed without a letter. It also keeps a
        ' "0" case even though e is never zero.
        If n = 1 Then
            Select Case o
                Case Is < 0
                    pstr3 = o.ToString
                Case 0
                    pstr3 = "0"
                Case Is > 0
                    pstr3 = o.ToString
            End Select
        Else
            If o = 0 Then
                pstr3 = "0"
            ElseIf o < 0 Then
                pstr3 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
            Else
                pstr3 = "#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
            End If
        End If

        ' Repeats the factor extraction and random choice of t for the second equation, dx+cy=f.
        ' It reuses the same scratch variables, which is why the first equation's strings had to
        ' be finished first.
        o = d
        q = c
        r = f

        m = 1
        For gi = 1 To 10
            If o Mod gi = 0 And q Mod gi = 0 And r Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        q = q / m
        r = r / m

        s = 1
        For gi = 1 To 10
            If o Mod gi = 0 And q Mod gi = 0 Then
                s = gi
            End If
        Next gi
        o = o / s
        q = q / s

        u = 1
        For gi = 1 To 10
            If q Mod gi = 0 And r Mod gi = 0 Then
                u = gi
            End If
        Next gi
        q = q / u
        r = r / u

        v = 1
        For gi = 1 To 10
            If o Mod gi = 0 And r Mod gi = 0 Then
                v = gi
            End If
        Next gi
        o = o / v
        r = r / v

        Select Case rnd.Next(0, 7)
            Case 0
                t = o * q * r * m * s * u * v
            Case 1
                t = o * m * s * u * v
            Case 2
                t = q * m * s * u * v
            Case 3
                t = r * m * s * u * v
            Case 4
                t = o * q * m * s * u * v
            Case 5
                t = o * r * m * s * u * v
            Case 6
                t = q * r * m * s * u * v
        End Select

        o = d
        n = t
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    pstr1 = o.ToString & xstrA
                Case -1
                    pstr1 = "-" & xstrA
                Case 1
                    pstr1 = xstrA
                Case Is > 1
                    pstr1 = o.ToString & xstrA
            End Select
        Else
            If o < 0 Then
                pstr1 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrA
            Else
                pstr1 = "#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrA
            End If
        End If

        o = c
        n = t
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If

        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi

        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < -1
                    pstr2 = o.ToString & xstrB
                Case -1
                    pstr2 = "-" & xstrB
                Case 1
                    pstr2 = "+" & xstrB
                Case Is > 1
                    pstr2 = "+" & o.ToString & xstrB
            End Select
        Else
            If o < 0 Then
                pstr2 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrB
            Else
                pstr2 = "+#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#" & xstrB
            End If
        End If

        o = f
        n = t
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For gi = 1 To 1000
            If o Mod gi = 0 And n Mod gi = 0 Then
                m = gi
            End If
        Next gi
        o = o / m
        n = n / m

        If n = 1 Then
            Select Case o
                Case Is < 0
                    pstr4 = o.ToString
                Case 0
                    pstr4 = "0"
                Case Is > 0
                    pstr4 = o.ToString
            End Select
        Else
            If o = 0 Then
                pstr4 = "0"
            ElseIf o < 0 Then
                pstr4 = "-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
            Else
                pstr4 = "#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
            End If

        End If

        ' Each equation is joined from its x term, y term and right side. The two equations, and
        ' the two answers, are each joined with "\" into a single field.
        qstr4 = ai1 & ai2 & "=" & pstr3
        qstr5 = pstr1 & pstr2 & "=" & pstr4
        monst0 = qstr4 & "\" & qstr5
        mkota0 = qstr2 & "\" & qstr3

        ' Divides a, b and e by their largest common factor up to 20, leaving the first equation
        ' in lowest integer form for the elimination steps. The second identical pass then finds m
        ' = 1.
        m = 1
        For gi = 1 To 20
            If a Mod gi = 0 And b Mod gi = 0 And e Mod gi = 0 Then
                m = gi
            End If
        Next gi
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For gi = 1 To 20
            If a Mod gi = 0 And b Mod gi = 0 And e Mod gi = 0 Then
                m = gi
            End If
        Next gi
        a = a / m
        b = b / m
        e = e / m

        ' The same reduction for d, c and f on the second equation.
        m = 1
        For gi = 1 To 20
            If d Mod gi = 0 And c Mod gi = 0 And f Mod gi = 0 Then
                m = gi
            End If
        Next gi
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For gi = 1 To 20
            If d Mod gi = 0 And c Mod gi = 0 And f Mod gi = 0 Then
                m = gi
            End If
        Next gi
        d = d / m
        c = c / m
        f = f / m

        ' i is Smallbai's result divided by |a|, and k below is the same result divided by |d|.
        ' When that result is a common multiple of both, a*i and d*k share a magnitude, so the x
        ' terms cancel. Example: with a=2, b=3, e=7, d=3, c=-1, f=5 and a result of 6, i=3 and
        ' k=2, giving 6x+9y=21 and 6x-2y=10.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        Select Case a * i
            Case Is < -1
                ystrA = (a * i).ToString & xstrA
            Case -1
                ystrA = "-" & xstrA
            Case 1
                ystrA = xstrA
            Case Is > 1
                ystrA = (a * i).ToString & xstrA
        End Select

        Select Case b * i
            Case Is < -1
                ystrB = (b * i).ToString & xstrB
            Case -1
                ystrB = "-" & xstrB
            Case 1
                ystrB = "+" & xstrB
            Case Is > 1
                ystrB = "+" & (b * i).ToString & xstrB
        End Select

        ' The scaled right-hand side needs no sign handling, because it follows "=" directly.
        zstrE = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

        Select Case d * k
            Case Is < -1
                zstrA = (d * k).ToString & xstrA
            Case -1
                zstrA = "-" & xstrA
            Case 1
                zstrA = xstrA
            Case Is > 1
                zstrA = (d * k).ToString & xstrA
        End Select

        Select Case c * k
            Case Is < -1
                zstrB = (c * k).ToString & xstrB
            Case -1
                zstrB = "-" & xstrB
            Case 1
                zstrB = "+" & xstrB
            Case Is > 1
                zstrB = "+" & (c * k).ToString & xstrB
        End Select

        zstrF = (f * k).ToString

        ' When a and d have the same sign, the scaled x terms are equal and the equations are
        ' subtracted; otherwise they are added. In the example, a*d=6, so "-)" is chosen, leaving
        ' 9-(-2)=11 for y and 21-10=11 on the right. Because a*c differs from b*d, the remaining y
        ' coefficient is nonzero.
        If a * d > 0 Then
            ai3 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    ai4 = (i * b - k * c).ToString & xstrB
                Case -1
                    ai4 = "-" & xstrB
                Case 1
                    ai4 = xstrB
                Case Is > 1
                    ai4 = (i * b - k * c).ToString & xstrB
            End Select

            pstr3 = (e * i - f * k).ToString
        Else
            ai3 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    ai4 = (i * b + k * c).ToString & xstrB
                Case -1
                    ai4 = "-" & xstrB
                Case 1
                    ai4 = xstrB
                Case Is > 1
                    ai4 = (i * b + k * c).ToString & xstrB
            End Select

            pstr3 = (e * i + f * k).ToString
        End If

        ' Padding each term to five characters lines up the x and y columns of the two scaled
        ' equations when the lines are stacked.
        ystrA = ystrA.PadLeft(5)
        ystrB = ystrB.PadLeft(5)
        zstrA = zstrA.PadLeft(5)
        zstrB = zstrB.PadLeft(5)

        ' The five leading spaces fill the empty x column, so the lone y term sits under the y
        ' terms above it.
        ai4 = "     " & ai4.PadLeft(5)

        ' The first worked step holds, in order: both scaled equations, the operator line, the
        ' equation left in y and the y answer, each separated by "\".
        stkota0 = ystrA & ystrB & "=" & zstrE & "\" & zstrA & zstrB & "=" & zstrF & "\" & ai3 & "\" & ai4 & "=" & pstr3 & "\" & qstr3

        ' The second elimination uses j and l from |b| and |c| so that the y terms match in
        ' magnitude. Subtraction is chosen when b and c have the same sign, and addition
        ' otherwise.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        Select Case a * j
            Case Is < -1
                ystrA = (a * j).ToString & xstrA
            Case -1
                ystrA = "-" & xstrA
            Case 1
                ystrA = xstrA
            Case Is > 1
                ystrA = (a * j).ToString & xstrA
        End Select

        Select Case b * j
            Case Is < -1
                ystrB = (b * j).ToString & xstrB
            Case -1
                ystrB = "-" & xstrB
            Case 1
                ystrB = "+" & xstrB
            Case Is > 1
                ystrB = "+" & (b * j).ToString & xstrB
        End Select

        zstrE = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

        Select Case d * l
            Case Is < -1
                zstrA = (d * l).ToString & xstrA
            Case -1
                zstrA = "-" & xstrA
            Case 1
                zstrA = xstrA
            Case Is > 1
                zstrA = (d * l).ToString & xstrA
        End Select

        Select Case c * l
            Case Is < -1
                zstrB = (c * l).ToString & xstrB
            Case -1
                zstrB = "-" & xstrB
            Case 1
                zstrB = "+" & xstrB
            Case Is > 1
                zstrB = "+" & (c * l).ToString & xstrB
        End Select

        zstrF = (f * l).ToString

        If b * c > 0 Then
            ai3 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    ai4 = (j * a - l * d).ToString & xstrA
                Case -1
                    ai4 = "-" & xstrA
                Case 1
                    ai4 = xstrA
                Case Is > 1
                    ai4 = (j * a - l * d).ToString & xstrA
            End Select

            pstr3 = (e * j - f * l).ToString

        Else
            ai3 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    ai4 = (j * a + l * d).ToString & xstrA
                Case -1
                    ai4 = "-" & xstrA
                Case 1
                    ai4 = xstrA
                Case Is > 1
                    ai4 = (j * a + l * d).ToString & xstrA
            End Select

            pstr3 = (e * j + f * l).ToString
        End If

        ystrA = ystrA.PadLeft(5)
        ystrB = ystrB.PadLeft(5)
        zstrA = zstrA.PadLeft(5)
        zstrB = zstrB.PadLeft(5)

        ' Here the spaces trail instead, because the remaining x term belongs in the left column.
        ai4 = ai4.PadLeft(5) & "     "

        ' Same layout as the first step, but it ends with the x answer, because this elimination
        ' solves for x.
        stkota1 = ystrA & ystrB & "=" & zstrE & "\" & zstrA & zstrB & "=" & zstrF & "\" & ai3 & "\" & ai4 & "=" & pstr3 & "\" & qstr2

        ' a through f now hold the lowest-terms integers, so this rebuilds the problem as plain
        ' integer equations, equivalent to the possibly fractional form in monst0.
        Select Case a
            Case Is < -1
                ai1 = a.ToString & xstrA
            Case -1
                ai1 = "-" & xstrA
            Case 1
                ai1 = xstrA
            Case Is > 1
                ai1 = a.ToString & xstrA
        End Select

        Select Case b
            Case Is < -1
                ai2 = b.ToString & xstrB
            Case -1
                ai2 = "-" & xstrB
            Case 1
                ai2 = "+" & xstrB
            Case Is > 1
                ai2 = "+" & b.ToString & xstrB
        End Select

        pstr3 = e.ToString

        Select Case d
            Case Is < -1
                pstr1 = d.ToString & xstrA
            Case -1
                pstr1 = "-" & xstrA
            Case 1
                pstr1 = xstrA
            Case Is > 1
                pstr1 = d.ToString & xstrA
        End Select

        Select Case c
            Case Is < -1
                pstr2 = c.ToString & xstrB
            Case -1
                pstr2 = "-" & xstrB
            Case 1
                pstr2 = "+" & xstrB
            Case Is > 1
                pstr2 = "+" & c.ToString & xstrB
        End Select

        pstr4 = f.ToString

        ' The integer form is stored in its own field, apart from the fractional problem and the
        ' two elimination steps.
        stkota2 = ai1 & ai2 & "=" & pstr3 & "\" & pstr1 & pstr2 & "=" & pstr4
    End Sub

End Class
