' Builds one randomly generated exercise on solving two linear equations in x and y, along with
' its answer and worked steps. HoSiki11 draws integer coefficients for a·x+b·y=e and d·x+c·y=f and
' redraws until the solution has small reduced fractions. It then shows the first equation with
' decimal coefficients (everything divided by 10) and the second with fraction coefficients
' (everything divided by a random integer s). The question goes to monst0 and the answer to
' mkota0; two elimination walkthroughs go to stkota0 and stkota1, and the integer system goes to
' stkota2, with lines joined by a backslash. Fractions are written as "#numerator/denominator#",
' and any minus sign is placed before the first #.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' The whole exercise is built in one pass, so the order of sections matters: a, b, c, d, e and
    ''' f are divided down in place after the answer is computed, and later sections read the
    ''' reduced values.
    ''' </summary>
    Public Sub HoSiki11() '連立方程式
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        '式１：a・x+b・y=e
        '式２：d・x+c・y=f
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, g As Integer = 0
        ' Most single letters are reused scratch integers: o/n and r/p hold numerator/denominator
        ' pairs, m, t, u and v hold common divisors, and g counts every divisor search.
        Dim h As Integer = 0, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, o As Integer, p As Integer, q As Integer, r As Integer, s As Integer, t As Integer, u As Integer, v As Integer
        ' s0 and s1 hold the variable names; s3, s4 and s5 are overwritten by a later section
        ' after their first use.
        Dim s0 As String = "", s1 As String = "", s2 As String = "", s3 As String = "", s4 As String = "", s5 As String = "", s6 As String = "", s7 As String = "", s8 As String = "", s9 As String = "", s10 As String = "", s11 As String = "", s12 As String = "", s13 As String = "", s14 As String = ""
        Dim s15 As String = "", s16 As String = "", s17 As String = "", s18 As String = "", s19 As String = "", s20 As String = "", s21 As String = "", s22 As String = "", s23 As String = "", s24 As String = "", s25 As String = ""
        Dim s26 As String = "", s27 As String = "", s28 As String = "", s29 As String = "", s30 As String = ""
        Dim ss0 As String = "", ss1 As String = "", ss2 As String = "", ss3 As String = "", ss4 As String = "", ss5 As String = "", ss6 As String = ""

        s0 = "x"
        s1 = "y"
        Do

            ' Random.Next(1, 10) yields 1 to 9, and the coin flip Next(0, 2) < 1 negates it half
            ' the time, so a, b, c and d are never zero; e and f range over ±1 to ±29.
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
            e = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If
            ' Cramer's rule gives x = (e·c − b·f)/(a·c − b·d), and the denominator is made
            ' positive so the sign sits only in the numerator. Example: a=2, b=3, e=7, d=1, c=−1,
            ' f=1 gives o=−10 and n=−5, flipped to o=10 and n=5, then reduced to x=2.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            m = 1
            ' Brute-force greatest common divisor: m ends as the largest g up to 2000 dividing
            ' both values, and |o| is at most 9·29+9·29=522, so every divisor is covered. When o
            ' is 0, m becomes n and the fraction reduces to 0/1, printing "x=0".
            For g = 1 To 2000
                If o Mod g = 0 And n Mod g = 0 Then
                    m = g
                End If
            Next g
            ' Integer "/" gives a Double that is converted back to Integer on assignment; m
            ' divides both values exactly, so nothing is rounded.
            o = o / m
            n = n / m
            ' A denominator of 1 prints as a plain integer; otherwise the sign goes outside the
            ' markup, so −3/4 becomes "x=-#3/4#".
            If n = 1 Then
                s14 = "x=" & o.ToString
            Else
                If o < 0 Then
                    s14 = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    s14 = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If

            ' y = (e·d − a·f)/(b·d − a·c) is reduced and formatted just like x; in the example
            ' above r=5 and p=5, giving "y=1".
            r = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                r = -1 * r
            End If
            m = 1
            For g = 1 To 2000
                If r Mod g = 0 And p Mod g = 0 Then
                    m = g
                End If
            Next g
            r = r / m
            p = p / m
            If p = 1 Then
                s15 = "y=" & r.ToString
            Else
                If r < 0 Then
                    s15 = "y=-#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                Else
                    s15 = "y=#" & Math.Abs(r).ToString & "/" & p.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 20 And Math.Abs(r) < 20

        ' Dividing a, b and e by their largest common divisor up to 10 puts equation 1 in lowest
        ' integer terms (2, 4, 6 becomes 1, 2, 3). The solution already found is unchanged because
        ' the whole equation is scaled.
        o = a
        q = b
        r = e
        m = 1
        For g = 1 To 10
            If o Mod g = 0 And q Mod g = 0 And r Mod g = 0 Then
                m = g
            End If
        Next g
        a = o / m
        b = q / m
        e = r / m

        ' Equation 1 is shown divided by s=10. Because |a| and |b| are 1 to 9, their reduced
        ' denominators are at least 2, so they print as decimals through Double.ToString (a=−5
        ' reduces to −1/2 and prints "-0.5x"). That text follows the current culture's number
        ' format.
        s = 10
        '式１の計算
        o = a
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < -1
                    s10 = o.ToString & s0
                Case -1
                    s10 = "-" & s0
                Case 1
                    s10 = s0
                Case Is > 1
                    s10 = o.ToString & s0
            End Select
        Else
            s10 = ((o / n).ToString & s0)
        End If
        ' The y term carries its own leading "+" when positive, so it can be appended straight
        ' after the x term.
        o = b
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < -1
                    s11 = o.ToString & s1
                Case -1
                    s11 = "-" & s1
                Case 1
                    s11 = "+" & s1
                Case Is > 1
                    s11 = "+" & o.ToString & s1
            End Select
        Else
            If o < 0 Then
                s11 = ((o / n).ToString & s1)
            Else
                s11 = "+" & ((o / n).ToString & s1)
            End If
        End If
        ' e is never 0 here; when it is ±10 or ±20 it reduces to a denominator of 1 and prints as
        ' an integer.
        o = e
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < 0
                    s2 = o.ToString
                Case 0
                    s2 = "0"
                Case Is > 0
                    s2 = (o.ToString & s2)
            End Select
        Else
            If o = 0 Then
                s2 = "0"
            Else
                s2 = (o / n).ToString
            End If
        End If

        ' Equation 2's common divisor is removed from the copies o, q and r, so d, c and f keep
        ' their drawn values for the sections below.
        o = d
        q = c
        r = f
        m = 1
        For g = 1 To 10
            If o Mod g = 0 And q Mod g = 0 And r Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        q = q / m
        r = r / m

        ' t, u and v take out the pairwise common divisors of (d,c), (c,f) and (d,f) in turn,
        ' leaving o, q and r as residual factors. Example: d=6, c=10, f=15 gives m=1, t=2 (leaving
        ' 3, 5, 15), u=5 (leaving 3, 1, 3) and v=3 (leaving 1, 1, 1).
        t = 1
        For g = 1 To 10
            If o Mod g = 0 And q Mod g = 0 Then
                t = g
            End If
        Next g
        o = o / t
        q = q / t
        u = 1
        For g = 1 To 10
            If q Mod g = 0 And r Mod g = 0 Then
                u = g
            End If
        Next g
        q = q / u
        r = r / u
        v = 1
        For g = 1 To 10
            If o Mod g = 0 And r Mod g = 0 Then
                v = g
            End If
        Next g
        o = o / v
        r = r / v

        ' Every case multiplies m·t·u·v by at least one of o, q and r, so s shares factors with
        ' the coefficients: some reduce to integers and others stay fractions. s is nonzero
        ' because d, c and f are. Example: d=2, c=4, f=6 with case 3 gives m=2, r=3 and s=6,
        ' displayed as "#1/3#x+#2/3#y=1".
        Select Case rnd.Next(0, 7)
            Case 0
                s = o * q * r * m * t * u * v
            Case 1
                s = o * m * t * u * v
            Case 2
                s = q * m * t * u * v
            Case 3
                s = r * m * t * u * v
            Case 4
                s = o * q * m * t * u * v
            Case 5
                s = o * r * m * t * u * v
            Case 6
                s = q * r * m * t * u * v
        End Select

        '式２の計算
        o = d
        ' A negative s is moved onto the numerator so each denominator is positive before the
        ' fraction text is built.
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < -1
                    s3 = o.ToString & s0
                Case -1
                    s3 = "-" & s0
                Case 1
                    s3 = s0
                Case Is > 1
                    s3 = o.ToString & s0
            End Select
        Else
            If o < 0 Then
                s3 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s0
            Else
                s3 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s0
            End If
        End If
        o = c
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < -1
                    s4 = o.ToString & s1
                Case -1
                    s4 = "-" & s1
                Case 1
                    s4 = "+" & s1
                Case Is > 1
                    s4 = "+" & o.ToString & s1
            End Select
        Else
            If o < 0 Then
                s4 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s1
            Else
                s4 = "+#" & Math.Abs(o).ToString & "/" & n.ToString & "#" & s1
            End If
        End If
        ' f is nonzero, so only the signed integer or signed fraction branches apply to the
        ' right-hand side.
        o = f
        n = s
        If n < 0 Then
            o = -1 * o
            n = -1 * n
        End If
        m = 1
        For g = 1 To 1000
            If o Mod g = 0 And n Mod g = 0 Then
                m = g
            End If
        Next g
        o = o / m
        n = n / m
        If n = 1 Then
            Select Case o
                Case Is < 0
                    s5 = o.ToString
                Case 0
                    s5 = "0"
                Case Is > 0
                    s5 = o.ToString
            End Select
        Else
            If o = 0 Then
                s5 = "0"
            Else
                If o < 0 Then
                    s5 = "-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    s5 = "#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
        End If

        ' The question joins the two displayed equations with a backslash; the answer joins the x
        ' and y lines produced by the redraw loop.
        s8 = (s10 + s11 + "=" + s2)
        s9 = s3 + s4 + "=" + s5
        monst0 = s8 & "\" & s9
        mkota0 = s14 & "\" & s15

        '消去法1

        m = 1
        ' Elimination uses the integer forms, so these passes bring equation 1 and equation 2 to
        ' lowest terms. A bound of 20 covers every common divisor because |a|, |b|, |c| and |d|
        ' are at most 9.
        For g = 1 To 20
            If a Mod g = 0 And b Mod g = 0 And e Mod g = 0 Then
                m = g
            End If
        Next g
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For g = 1 To 20
            If a Mod g = 0 And b Mod g = 0 And e Mod g = 0 Then
                m = g
            End If
        Next g
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For g = 1 To 20
            If d Mod g = 0 And c Mod g = 0 And f Mod g = 0 Then
                m = g
            End If
        Next g
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For g = 1 To 20
            If d Mod g = 0 And c Mod g = 0 And f Mod g = 0 Then
                m = g
            End If
        Next g
        d = d / m
        c = c / m
        f = f / m

        ' i is the Smallbai result for |a| and |d| divided by |a|, and k is that result divided by
        ' |d|. When that result is divisible by both, a·i and d·k have equal magnitude and the x
        ' terms cancel.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                ss0 = (a * i).ToString & s0
            Case -1
                ss0 = "-" & s0
            Case 1
                ss0 = s0
            Case Is > 1
                ss0 = (a * i).ToString & s0
        End Select
        Select Case b * i
            Case Is < -1
                ss1 = (b * i).ToString & s1
            Case -1
                ss1 = "-" & s1
            Case 1
                ss1 = "+" & s1
            Case Is > 1
                ss1 = "+" & (b * i).ToString & s1
        End Select
        ss2 = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                ss3 = (d * k).ToString & s0
            Case -1
                ss3 = "-" & s0
            Case 1
                ss3 = s0
            Case Is > 1
                ss3 = (d * k).ToString & s0
        End Select
        Select Case c * k
            Case Is < -1
                ss4 = (c * k).ToString & s1
            Case -1
                ss4 = "-" & s1
            Case 1
                ss4 = "+" & s1
            Case Is > 1
                ss4 = "+" & (c * k).ToString & s1
        End Select
        ss5 = (f * k).ToString
        ' Same-sign x coefficients are subtracted ("-)") and opposite signs are added ("+)").
        ' Example: a=2, b=3, e=7, d=1, c=−1, f=1 with a Smallbai result of 2 gives i=1 and k=2, so
        ' the scaled equations are 2x+3y=7 and 2x−2y=2. Subtracting them gives 5y=5.
        If a * d > 0 Then
            ss6 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    s19 = (i * b - k * c).ToString & s1
                Case -1
                    s19 = "-" & s1
                Case 1
                    s19 = s1
                Case Is > 1
                    s19 = (i * b - k * c).ToString & s1
            End Select
            s7 = (e * i - f * k).ToString
        Else
            ss6 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    s19 = (i * b + k * c).ToString & s1
                Case -1
                    s19 = "-" & s1
                Case 1
                    s19 = s1
                Case Is > 1
                    s19 = (i * b + k * c).ToString & s1

            End Select
            s7 = (e * i + f * k).ToString
        End If
        ' PadLeft(5) puts each term in a five-character column so the scaled equations line up,
        ' and the five extra leading spaces keep s19 under the y column. stkota0 lists both scaled
        ' equations, the operator, the y equation and the y answer.
        ss0 = ss0.PadLeft(5)
        ss1 = ss1.PadLeft(5)
        ss3 = ss3.PadLeft(5)
        ss4 = ss4.PadLeft(5)
        s19 = "     " + s19.PadLeft(5)
        stkota0 = ss0 + ss1 + "=" + ss2 + "\" + ss3 + ss4 + "=" + ss5 + "\" + ss6 + "\" + s19 + "=" + s7 + "\" + s15

        ' The second walkthrough eliminates y instead. j and l come from Smallbai of |b| and |c|,
        ' and the signs of b and c choose subtraction or addition in the same way, leaving an x
        ' equation.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                ss0 = (a * j).ToString & s0
            Case -1
                ss0 = "-" & s0
            Case 1
                ss0 = s0
            Case Is > 1
                ss0 = (a * j).ToString & s0
        End Select
        Select Case b * j
            Case Is < -1
                ss1 = (b * j).ToString & s1
            Case -1
                ss1 = "-" & s1
            Case 1
                ss1 = "+" & s1
            Case Is > 1
                ss1 = "+" & (b * j).ToString & s1
        End Select
        ss2 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                ss3 = (d * l).ToString & s0
            Case -1
                ss3 = "-" & s0
            Case 1
                ss3 = s0
            Case Is > 1
                ss3 = (d * l).ToString & s0
        End Select
        Select Case c * l
            Case Is < -1
                ss4 = (c * l).ToString & s1
            Case -1
                ss4 = "-" & s1
            Case 1
                ss4 = "+" & s1
            Case Is > 1
                ss4 = "+" & (c * l).ToString & s1
        End Select
        ss5 = (f * l).ToString
        If b * c > 0 Then
            ss6 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    s24 = (j * a - l * d).ToString & s0
                Case -1
                    s24 = "-" & s0
                Case 1
                    s24 = s0
                Case Is > 1
                    s24 = (j * a - l * d).ToString & s0
            End Select
            s20 = (e * j - f * l).ToString
        Else
            ss6 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    s24 = (j * a + l * d).ToString & s0
                Case -1
                    s24 = "-" & s0
                Case 1
                    s24 = s0
                Case Is > 1
                    s24 = (j * a + l * d).ToString & s0
            End Select
            s20 = (e * j + f * l).ToString
        End If
        ss0 = ss0.PadLeft(5)
        ss1 = ss1.PadLeft(5)
        ss3 = ss3.PadLeft(5)
        ss4 = ss4.PadLeft(5)
        ' The remaining x term is padded on the right so it stays in the x column, and stkota1
        ' ends with the x answer.
        s24 = s24.PadLeft(5) + "     "
        stkota1 = ss0 + ss1 + "=" + ss2 + "\" + ss3 + ss4 + "=" + ss5 + "\" + ss6 + "\" + s24 + "=" + s20 + "\" + s14

        '代入法

        Select Case a
            Case Is < -1
                s3 = a.ToString & s0
            Case -1
                s3 = "-" & s0
            Case 1
                s3 = s0
            Case Is > 1
                s3 = a.ToString & s0
        End Select
        Select Case b
            Case Is < -1
                s4 = b.ToString & s1
            Case -1
                s4 = "-" & s1
            Case 1
                s4 = "+" & s1
            Case Is > 1
                s4 = "+" & b.ToString & s1
        End Select
        s5 = e.ToString
        Select Case d
            Case Is < -1
                s21 = d.ToString & s0
            Case -1
                s21 = "-" & s0
            Case 1
                s21 = s0
            Case Is > 1
                s21 = d.ToString & s0
        End Select
        Select Case c
            Case Is < -1
                s22 = c.ToString & s1
            Case -1
                s22 = "-" & s1
            Case 1
                s22 = "+" & s1
            Case Is > 1
                s22 = "+" & c.ToString & s1
        End Select
        s23 = f.ToString

        ' stkota2 holds the two integer equations separated by a backslash.
        stkota2 = s3 & s4 & "=" & s5 & "\" & s21 & s22 & "=" & s23

    End Sub
End Class
