' Generates a random pair of linear equations in x and y whose solution is a small fraction, and
' stores the problem text, the answer and worked elimination steps in shared form fields. monst0
' receives the problem, mkota0 the answer, stkota0 and stkota1 the two elimination walk-throughs,
' and stkota2 a further step. Rows inside each field are separated by "\", and fractions are
' written as "#num/den#". HoSiki8 shows integer coefficients. HoSiki9 shows coefficients as tenths
' and adds the reduced integer system as its extra step. Both start by calling syoki and draw from
' rnd.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one problem with integer coefficients: it draws coefficients until the solution is a
    ''' small fraction, formats the equations and answers, and writes two walk-throughs, one that
    ''' drops x and one that drops y.
    ''' </summary>
    Sub HoSiki8()

        Call syoki()

        miti(1) = 7

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q As Integer

        Dim r As String = ""
        Dim s As String = ""
        Dim t As String
        Dim u As String = ""
        Dim v As String = ""
        Dim w As String
        Dim x As String = ""
        w = ""
        t = ""
        Dim y As String = ""
        Dim z, aa, ab, ac As String
        Dim ad As String = ""
        Dim ae As String = ""
        Dim af As String = ""
        Dim ag As String = ""
        Dim ah As String = ""
        Dim ai As String = ""
        Dim aj As String = ""
        Dim ak, al, am As String
        Dim an As String = ""

        ak = ""
        al = ""
        am = ""

        z = ""
        ab = ""
        aa = ""
        ac = ""

        v = "x"
        w = "y"

        ' Each pass draws a system a·x + b·y = e, d·x + c·y = f and solves it by Cramer's rule.
        ' The pass repeats until the determinant a·c − b·d is nonzero, both reduced denominators
        ' are below 21, and both reduced numerators are below 20 in magnitude.
        Do

            ' rnd.Next(1, 21) yields 1 to 20, and the loop rejects 11, 13, 17 and 19. The next
            ' line flips the sign with even odds, so each coefficient is nonzero and lies in
            ' ±1..±20 without those four values.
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

            ' rnd.Next(1, 60) yields 1 to 59, so each constant lies in −29..29 and may be zero.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30

            ' Divides the first equation by the largest i up to 10 that divides a, b and e, so
            ' 4x+6y=10 is shown as 2x+3y=5. When e is 0, every i divides it and only a and b
            ' decide. Each division is exact, so the "/" result converts back to Integer without
            ' loss.
            m = 1
            For i = 1 To 10
                If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then m = i
            Next i
            a = a / m
            b = b / m
            e = e / m

            m = 1
            For i = 1 To 10
                If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then m = i
            Next i
            d = d / m
            c = c / m
            f = f / m

            ' x = (e·c − b·f)/(a·c − b·d), with o holding the numerator and n the denominator.
            ' Flipping both signs when n is negative keeps the sign on the numerator. For example,
            ' 2x+3y=7 and 4x+5y=13 give n=−2 and o=−4, which become 2 and 4 and reduce to x=2.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If

            ' The first pass divides by the largest common divisor, up to the denominator itself,
            ' so the fraction is in lowest terms (154/77 gives 2, where divisors only up to 20
            ' left 6/3).
            m = 1
            ' When n is 0 the loop body never runs and m stays 1; the loop-until test then rejects
            ' this singular draw. When o is 0, every i divides it, so m becomes n and the result
            ' is 0/1, written as "x=0".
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

            ' A denominator of 1 prints a plain integer. Otherwise the fraction sits between "#"
            ' marks with any minus sign before the first mark, so −3/4 becomes "x=-#3/4#". z
            ' carries the "x=" prefix, and ak holds the same value without it.
            If n = 1 Then
                z = "x=" & o.ToString
                ak = o.ToString
            Else
                If o < 0 Then
                    z = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    ak = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    z = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    ak = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            ' y = (a·f − e·d)/(a·c − b·d), and q and p are that numerator and denominator both
            ' negated, which leaves the quotient unchanged. For 2x+3y=7 and 4x+5y=13, q=28−26=2
            ' and p=12−10=2, so y=1.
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

            If p = 1 Then
                aa = "y=" & q.ToString
                al = q.ToString
            Else
                If q < 0 Then
                    aa = "y=-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                    al = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    aa = "y=#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                    al = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 21 And p < 21 And Math.Abs(o) < 20 And Math.Abs(q) < 20

        ' A leading coefficient of 1 is dropped and −1 becomes a bare minus, so −1·x prints as
        ' "-x". a is never 0 here, because m always divides it exactly.
        Select Case a
            Case Is < -1
                r = a.ToString & v
            Case -1
                r = "-" & v
            Case 1
                r = v
            Case Is > 1
                r = a.ToString & v
        End Select

        ' Second terms get an explicit "+" when positive, since ToString writes only the minus
        ' sign: b=1 gives "+y" and b=−3 gives "-3y".
        Select Case b
            Case Is < -1
                s = b.ToString & w
            Case -1
                s = "-" & w
            Case 1
                s = "+" & w
            Case Is > 1
                s = "+" & b.ToString & w
        End Select

        Select Case d
            Case Is < -1
                u = d.ToString & v
            Case -1
                u = "-" & v
            Case 1
                u = v
            Case Is > 1
                u = d.ToString & v
        End Select

        Select Case c
            Case Is < -1
                t = c.ToString & w
            Case -1
                t = "-" & w
            Case 1
                t = "+" & w
            Case Is > 1
                t = "+" & c.ToString & w
        End Select

        x = e.ToString
        y = f.ToString

        ab = r & s & "=" & x
        ac = u & t & "=" & y

        ' "\" separates rows within one field: monst0 holds the two equations and mkota0 the two
        ' answers.
        monst0 = ab & "\" & ac
        mkota0 = z & "\" & aa

        '加減法(x)
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        ' i and k scale the first and second equation. The combined row written below shows only a
        ' y term, so it relies on a·i and d·k having equal magnitude. With i=2 and k=1, 2x+3y=7
        ' and 4x+5y=13 become 4x+6y=14 and 4x+5y=13.
        Select Case a * i
            Case Is < -1
                ae = (a * i).ToString & v
            Case -1
                ae = "-" & v
            Case 1
                ae = v
            Case Is > 1
                ae = (a * i).ToString & v
        End Select
        Select Case b * i
            Case Is < -1
                af = (b * i).ToString & w
            Case -1
                af = "-" & w
            Case 1
                af = "+" & w
            Case Is > 1
                af = "+" & (b * i).ToString & w
        End Select
        an = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                ag = (d * k).ToString & v
            Case -1
                ag = "-" & v
            Case 1
                ag = v
            Case Is > 1
                ag = (d * k).ToString & v
        End Select
        Select Case c * k
            Case Is < -1
                ah = (c * k).ToString & w
            Case -1
                ah = "-" & w
            Case 1
                ah = "+" & w
            Case Is > 1
                ah = "+" & (c * k).ToString & w
        End Select
        aj = (f * k).ToString

        ' x terms with the same sign mean the rows are subtracted ("-)"), and opposite signs mean
        ' they are added ("+)"). am and x then hold the y coefficient and constant of the result;
        ' in the example, 6y−5y and 14−13 give y=1. A coefficient of 1 has no "+" because this row
        ' starts with the y term.
        If a * d > 0 Then
            ad = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    am = (i * b - k * c).ToString & w
                Case -1
                    am = "-" & w
                Case 1
                    am = w
                Case Is > 1
                    am = (i * b - k * c).ToString & w
            End Select
            x = (e * i - f * k).ToString
        Else
            ad = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    am = (i * b + k * c).ToString & w
                Case -1
                    am = "-" & w
                Case 1
                    am = w
                Case Is > 1
                    am = (i * b + k * c).ToString & w
            End Select
            x = (e * i + f * k).ToString
        End If

        ' Each term is padded to five characters so the scaled rows line up by column. The five
        ' leading spaces on am fill the width of the x column, putting its y term under the y
        ' terms above.
        ae = ae.PadLeft(5)
        af = af.PadLeft(5)
        ag = ag.PadLeft(5)
        ah = ah.PadLeft(5)
        am = "     " & am.PadLeft(5)

        ' The walk-through has five rows: the two scaled equations, the add/subtract mark, the
        ' combined row, and the y answer taken from the Cramer step.
        stkota0 = ae & af & "=" & an & "\" & ag & ah & "=" & aj & "\" & ad & "\" & am & "=" & x & "\" & aa

        '加減法(y)
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        ' The second walk-through scales by j and l and keeps only an x term in its combined row,
        ' so it relies on b·j and c·l having equal magnitude. It ends with the x answer z.
        Select Case a * j
            Case Is < -1
                ae = (a * j).ToString & v
            Case -1
                ae = "-" & v
            Case 1
                ae = v
            Case Is > 1
                ae = (a * j).ToString & v
        End Select
        Select Case b * j
            Case Is < -1
                af = (b * j).ToString & w
            Case -1
                af = "-" & w
            Case 1
                af = "+" & w
            Case Is > 1
                af = "+" & (b * j).ToString & w
        End Select
        an = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                ag = (d * l).ToString & v
            Case -1
                ag = "-" & v
            Case 1
                ag = v
            Case Is > 1
                ag = (d * l).ToString & v
        End Select
        Select Case c * l
            Case Is < -1
                ah = (c * l).ToString & w
            Case -1
                ah = "-" & w
            Case 1
                ah = "+" & w
            Case Is > 1
                ah = "+" & (c * l).ToString & w
        End Select
        aj = (f * l).ToString

        ' The y terms cancel by subtraction when b and c share a sign, and by addition otherwise.
        If b * c > 0 Then
            ad = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    am = (j * a - l * d).ToString & v
                Case -1
                    am = "-" & v
                Case 1
                    am = v
                Case Is > 1
                    am = (j * a - l * d).ToString & v
            End Select
            x = (e * j - f * l).ToString
        Else
            ad = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    am = (j * a + l * d).ToString & v
                Case -1
                    am = "-" & v
                Case 1
                    am = v
                Case Is > 1
                    am = (j * a + l * d).ToString & v
            End Select
            x = (e * j + f * l).ToString
        End If

        ae = ae.PadLeft(5)
        af = af.PadLeft(5)
        ag = ag.PadLeft(5)
        ah = ah.PadLeft(5)
        ' The spaces go after the term here, because the surviving x term already belongs in the
        ' first column.
        am = am.PadLeft(5) & "     "

        stkota1 = ae & af & "=" & an & "\" & ag & ah & "=" & aj & "\" & ad & "\" & am & "=" & x & "\" & z

        ' HoSiki8 has no third step, so this field is cleared.
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds a problem whose shown coefficients are tenths (such as 0.4x). It solves the matching
    ''' integer system, reduces each equation to lowest terms, writes both walk-throughs on the
    ''' reduced system, and stores that system as a third step.
    ''' </summary>
    Sub HoSiki9()

        Call syoki()

        miti(1) = 7

        ' Paints the 600 by 610 area at the origin of g white before the new problem is written.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q As Integer

        Dim r As String = ""
        Dim s As String = ""
        Dim t As String
        Dim u As String = ""
        Dim v As String = ""
        Dim w As String
        Dim x As String = ""
        w = ""
        t = ""
        Dim y As String = ""
        Dim z, aa, ab, ac As String
        Dim ad As String = ""
        Dim ae As String = ""
        Dim af As String = ""
        Dim ag As String = ""
        Dim ah As String = ""
        Dim ai As String = ""
        Dim aj As String = ""
        Dim ak, al, am As String
        Dim an As String = ""

        ak = ""
        al = ""
        am = ""

        z = ""
        ab = ""
        aa = ""
        ac = ""

        v = "x"
        w = "y"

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

            ' Constants are multiples of 10 from −90 to 90, so e/10 and f/10 print as whole
            ' numbers. e is redrawn when 0, while f may be 0.
            Do
                e = (rnd.Next(1, 20) - 10) * 10
            Loop While e = 0
            f = (rnd.Next(1, 20) - 10) * 10

            ' The solution comes from a·x + b·y = e, which is the shown system multiplied by 10
            ' and has the same x and y. Unlike HoSiki8, nothing is reduced before solving, which
            ' does not change the quotients.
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

            If n = 1 Then
                z = "x=" & o.ToString
                ak = o.ToString
            Else
                If o < 0 Then
                    z = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    ak = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    z = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                    ak = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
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

            If p = 1 Then
                aa = "y=" & q.ToString
                al = q.ToString
            Else
                If q < 0 Then
                    aa = "y=-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                    al = "-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    aa = "y=#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                    al = "#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 21 And p < 21 And Math.Abs(o) < 20 And Math.Abs(q) < 20

        ' "/" yields a Double, so a=4 prints "0.4x" and a=15 prints "1.5x", with the decimal
        ' separator of the current culture. a=10 or −10 gives "x" or "-x". The "+" on b and c
        ' comes from a sign test, because ToString writes only the minus sign.
        r = (a / 10).ToString & v
        If a / 10 = 1 Then r = v
        If a / 10 = -1 Then r = "-" & v
        s = (b / 10).ToString & w
        If b > 0 Then s = "+" & s
        If b / 10 = 1 Then s = "+" & w
        If b / 10 = -1 Then s = "-" & w
        u = (d / 10).ToString & v
        If d / 10 = 1 Then u = v
        If d / 10 = -1 Then u = "-" & v
        t = (c / 10).ToString & w
        If c > 0 Then t = "+" & t
        If c / 10 = 1 Then t = "+" & w
        If c / 10 = -1 Then t = "-" & w

        x = (e / 10).ToString
        y = (f / 10).ToString

        ab = r & s & "=" & x
        ac = u & t & "=" & y

        monst0 = ab & "\" & ac
        mkota0 = z & "\" & aa

        '10で割る
        m = 1
        ' Divides a, b and e by the largest i up to 20 that divides all three, giving the shown
        ' equation as integers in lowest terms. For example, 0.4x+0.6y=2 (a=4, b=6, e=20) becomes
        ' 2x+3y=10. The same steps follow for d, c and f.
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

        '加減法(x)
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        ' The walk-throughs use the reduced coefficients, so their rows match the equations stored
        ' in stkota2, not the tenths shown in monst0.
        Select Case a * i
            Case Is < -1
                ae = (a * i).ToString & v
            Case -1
                ae = "-" & v
            Case 1
                ae = v
            Case Is > 1
                ae = (a * i).ToString & v
        End Select
        Select Case b * i
            Case Is < -1
                af = (b * i).ToString & w
            Case -1
                af = "-" & w
            Case 1
                af = "+" & w
            Case Is > 1
                af = "+" & (b * i).ToString & w
        End Select
        an = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                ag = (d * k).ToString & v
            Case -1
                ag = "-" & v
            Case 1
                ag = v
            Case Is > 1
                ag = (d * k).ToString & v
        End Select
        Select Case c * k
            Case Is < -1
                ah = (c * k).ToString & w
            Case -1
                ah = "-" & w
            Case 1
                ah = "+" & w
            Case Is > 1
                ah = "+" & (c * k).ToString & w
        End Select
        aj = (f * k).ToString

        If a * d > 0 Then
            ad = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    am = (i * b - k * c).ToString & w
                Case -1
                    am = "-" & w
                Case 1
                    am = w
                Case Is > 1
                    am = (i * b - k * c).ToString & w
            End Select
            x = (e * i - f * k).ToString
        Else
            ad = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    am = (i * b + k * c).ToString & w
                Case -1
                    am = "-" & w
                Case 1
                    am = w
                Case Is > 1
                    am = (i * b + k * c).ToString & w
            End Select
            x = (e * i + f * k).ToString
        End If

        ae = ae.PadLeft(5)
        af = af.PadLeft(5)
        ag = ag.PadLeft(5)
        ah = ah.PadLeft(5)
        am = "     " & am.PadLeft(5)

        stkota0 = ae & af & "=" & an & "\" & ag & ah & "=" & aj & "\" & ad & "\" & am & "=" & x & "\" & aa

        '加減法(y)
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                ae = (a * j).ToString & v
            Case -1
                ae = "-" & v
            Case 1
                ae = v
            Case Is > 1
                ae = (a * j).ToString & v
        End Select
        Select Case b * j
            Case Is < -1
                af = (b * j).ToString & w
            Case -1
                af = "-" & w
            Case 1
                af = "+" & w
            Case Is > 1
                af = "+" & (b * j).ToString & w
        End Select
        an = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                ag = (d * l).ToString & v
            Case -1
                ag = "-" & v
            Case 1
                ag = v
            Case Is > 1
                ag = (d * l).ToString & v
        End Select
        Select Case c * l
            Case Is < -1
                ah = (c * l).ToString & w
            Case -1
                ah = "-" & w
            Case 1
                ah = "+" & w
            Case Is > 1
                ah = "+" & (c * l).ToString & w
        End Select
        aj = (f * l).ToString

        If b * c > 0 Then
            ad = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    am = (j * a - l * d).ToString & v
                Case -1
                    am = "-" & v
                Case 1
                    am = v
                Case Is > 1
                    am = (j * a - l * d).ToString & v
            End Select
            x = (e * j - f * l).ToString
        Else
            ad = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    am = (j * a + l * d).ToString & v
                Case -1
                    am = "-" & v
                Case 1
                    am = v
                Case Is > 1
                    am = (j * a + l * d).ToString & v
            End Select
            x = (e * j + f * l).ToString
        End If

        ae = ae.PadLeft(5)
        af = af.PadLeft(5)
        ag = ag.PadLeft(5)
        ah = ah.PadLeft(5)
        am = am.PadLeft(5) & "     "

        stkota1 = ae & af & "=" & an & "\" & ag & ah & "=" & aj & "\" & ad & "\" & am & "=" & x & "\" & z

        ' Rebuilds the term strings from the reduced integers with the same sign and
        ' unit-coefficient rules as before. stkota2 then holds the two reduced equations as its
        ' rows.
        Select Case a
            Case Is < -1
                r = a.ToString & v
            Case -1
                r = "-" & v
            Case 1
                r = v
            Case Is > 1
                r = a.ToString & v
        End Select

        Select Case b
            Case Is < -1
                s = b.ToString & w
            Case -1
                s = "-" & w
            Case 1
                s = "+" & w
            Case Is > 1
                s = "+" & b.ToString & w
        End Select

        x = e.ToString

        Select Case d
            Case Is < -1
                u = d.ToString & v
            Case -1
                u = "-" & v
            Case 1
                u = v
            Case Is > 1
                u = d.ToString & v
        End Select

        Select Case c
            Case Is < -1
                t = c.ToString & w
            Case -1
                t = "-" & w
            Case 1
                t = "+" & w
            Case Is > 1
                t = "+" & c.ToString & w
        End Select

        y = f.ToString

        stkota2 = r & s & "=" & x & "\" & u & t & "=" & y

    End Sub

End Class
