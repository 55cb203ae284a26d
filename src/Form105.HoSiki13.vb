' Generates a random pair of linear equations in x and y that has a unique, small rational
' solution, and builds display text for the problem, its answer and two worked elimination
' solutions. Each equation is drawn in a bracketed form that expands to ax+by=e and dx+cy=f. The
' solution comes from Cramer's rule, and the whole draw repeats until the determinant is nonzero
' and the reduced answers are small. After common factors are divided out of each equation, the
' text is stored in monst0 (problem), mkota0 (answer), stkota0 (eliminating x), stkota1
' (eliminating y) and stkota2 (expanded system). Lines within each string are separated by
' backslashes.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    Sub HoSiki13()
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        Dim om As Integer
        Dim p As Integer = 0
        Dim a, b, c, d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim g, h, i, j, k, l, n, m As Integer
        Dim o, p1, q, r, s, t, u, v, w, x, y As Integer
        Dim mojix As String = ""
        Dim moji1x As String = ""
        Dim mojiycc As String = ""
        Dim mojiyc As String = ""
        Dim mojiy As String = ""
        Dim mojix2 As String = ""
        Dim mojiy2 As String = ""
        Dim mojix3 As String = ""
        Dim mojix1 As String = ""
        Dim mojiy1 As String = ""
        Dim mojix1k As String = ""
        Dim moji1y As String = ""
        Dim moji1ycc As String = ""
        Dim moji1yc As String = ""
        Dim mkotax, mkotay, mkotax10, mkotay10 As String
        Dim mkotax1 As String = ""
        Dim mkotay1 As String = ""
        Dim mkotax2 As String = ""
        Dim mkotay2 As String = ""
        Dim ma3 As String = ""
        Dim mb3 As String = ""
        Dim mc3 As String = ""
        Dim md3 As String = ""
        Dim awk, awy As String
        Dim aw As String = ""
        Dim awyy As String = ""
        Dim aw2 As String = ""
        Dim awkk As String = ""
        Dim mojicc As String = ""
        Dim mojib, mojic As String
        Dim mojid As String = ""
        Dim mojic3 As String = ""
        Dim moji1 As String = ""
        Dim moji As String = ""
        Dim bb As String = ""
        Dim cc As String = ""
        ' mojiycc holds the letter x and moji1ycc the letter y; every term built below appends one
        ' of them.
        mojiycc = "x"
        moji1ycc = "y"
        ' Each pass draws both equations and solves them by Cramer's rule. A pass is kept only
        ' when a·c differs from b·d, so a unique solution exists, and when the reduced answers
        ' have denominators below 11 and numerators below 10 in size.
        Do
            ' Equation one reads v(yX + xY) + wY = e for the printed unknowns X and Y, which
            ' expands to aX + bY = e. a is never 0 because v and y come from ±1..±9, but b is 0
            ' when v·x = -w (for example v=2, x=3, w=-6), so this loop redraws.
            Do
                v = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then v = -1 * v
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then y = -1 * y
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then x = -1 * x
                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then w = -1 * w
                a = v * y
                b = v * x + w
            Loop Until a <> 0 And b <> 0
            ' Equation two reads sX + r(uX + tY) = f, which is dX + cY = f. d is 0 when s = -r·u
            ' (for example s=4, r=2, u=-2), so this loop redraws until d and c are both nonzero.
            Do
                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then s = -1 * s
                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then r = -1 * r
                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then u = -1 * u
                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then t = -1 * t
                d = s + r * u
                c = r * t
            Loop Until d <> 0 And c <> 0
            ' Right-hand sides fall in -29..29, since Next(1, 60) yields 1..59.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            ' By Cramer's rule X = (e·c - b·f)/(a·c - b·d), and the sign is moved to the numerator
            ' so the denominator n is positive. Example: a=2, b=1, e=5, d=1, c=-1, f=1 gives n=-3
            ' and o=-6, which are flipped to 3 and 6.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            m = 1
            ' m ends as the largest common divisor, trying divisors up to n. When o is 0, m
            ' equals n, so the answer prints as x=0.
            For p1 = 1 To n
                If o Mod p1 = 0 And n Mod p1 = 0 Then m = p1
            Next
            ' m divides both values exactly, so the Double from / converts back to an integer
            ' without loss; the example reduces to o=2, n=1. If n is 0, the loop above never runs
            ' and the outer condition rejects the pass.
            o = o / m
            n = n / m
            ' A denominator of 1 prints as a plain integer. Otherwise the fraction is wrapped in #
            ' marks with any minus sign placed before the first #; for example, o=-4 and n=6
            ' reduce to 2/3 and print as x=-#2/3#.
            If n = 1 Then
                mkotax1 = "x=" + o.ToString
            Else
                If o < 0 Then
                    mkotax1 = "x=-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                Else
                    mkotax1 = "x=#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                End If
            End If
            ' Y = (e·d - a·f)/(b·d - a·c) uses the same determinant with its sign reversed. In the
            ' example q=3 and p=3, which reduce to y=1, and x=2, y=1 satisfies both 2x+y=5 and
            ' x-y=1.
            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            ' Same divisor search and sign handling as for X; p is nonzero whenever the outer loop
            ' keeps the pass.
            m = 1
            For p1 = 1 To p
                If q Mod p1 = 0 And p Mod p1 = 0 Then m = p1
            Next
            q = q / m
            p = p / m
            If p = 1 Then
                mkotay1 = "y=" + q.ToString
            Else
                If q < 0 Then
                    mkotay1 = "y=-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                Else
                    mkotay1 = "y=#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                End If
            End If
        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10
        ' Dividing v, w and e by a common factor divides every term of equation one, so the
        ' solution already found stays valid; for example, v=2, w=4, e=6 become 1, 2, 3. Trying
        ' factors up to 10 covers every possible common factor, because v is at most 9 in size.
        m = 1
        For om = 1 To 10
            If v Mod om = 0 And w Mod om = 0 And e Mod om = 0 Then m = om
        Next
        v = v / m
        w = w / m
        e = e / m
        ' The inner coefficients y and x scale the whole bracketed term, so dividing them together
        ' with w and e again scales the equation evenly.
        m = 1
        For om = 1 To 10
            If y Mod om = 0 And x Mod om = 0 And w Mod om = 0 And e Mod om = 0 Then m = om
        Next
        y = y / m
        x = x / m
        w = w / m
        e = e / m
        ' Equation two is reduced the same way, first through s, r and f, then through s, u, t and
        ' f. s is divided in both steps because it stands outside the bracket.
        m = 1
        For om = 1 To 10
            If s Mod om = 0 And r Mod om = 0 And f Mod om = 0 Then m = om
        Next
        s = s / m
        r = r / m
        f = f / m
        m = 1
        For om = 1 To 10
            If s Mod om = 0 And u Mod om = 0 And t Mod om = 0 And f Mod om = 0 Then m = om
        Next
        s = s / m
        u = u / m
        t = t / m
        f = f / m
        ' Each Select Case turns a coefficient into text, where ±1 drops the digit and a positive
        ' term that follows another gets an explicit +. v leads the line, so 1 gives an empty
        ' prefix and -1 a bare minus. Zero matches no case, but none of these coefficients can be
        ' 0.
        Select Case v
            Case Is < -1
                mojicc = v.ToString
            Case -1
                mojicc = "-"
            Case 1
                mojicc = ""
            Case Is > 1
                mojicc = v.ToString
        End Select
        Select Case y
            Case Is < -1
                moji1x = y.ToString + mojiycc
            Case -1
                moji1x = "-" + mojiycc
            Case 1
                moji1x = mojiycc
            Case Is > 1
                moji1x = y.ToString + mojiycc
        End Select
        Select Case x
            Case Is < -1
                moji1y = x.ToString + moji1ycc
            Case -1
                moji1y = "-" + moji1ycc
            Case 1
                moji1y = "+" + moji1ycc
            Case Is > 1
                moji1y = "+" + x.ToString + moji1ycc
        End Select
        Select Case w
            Case Is < -1
                mojic3 = w.ToString + moji1ycc
            Case -1
                mojic3 = "-" + moji1ycc
            Case 1
                mojic3 = "+" + moji1ycc
            Case Is > 1
                mojic3 = "+" + w.ToString + moji1ycc
        End Select
        Select Case s
            Case Is < -1
                mojix3 = s.ToString + mojiycc
            Case -1
                mojix3 = "-" + mojiycc
            Case 1
                mojix3 = mojiycc
            Case Is > 1
                mojix3 = s.ToString + mojiycc
        End Select
        Select Case r
            Case Is < -1
                aw = r.ToString
            Case -1
                aw = "-"
            Case 1
                aw = "+"
            Case Is > 1
                aw = "+" + r.ToString
        End Select
        Select Case u
            Case Is < -1
                mojiy2 = u.ToString + mojiycc
            Case -1
                mojiy2 = "-" + mojiycc
            Case 1
                mojiy2 = mojiycc
            Case Is > 1
                mojiy2 = u.ToString + mojiycc
        End Select
        Select Case t
            Case Is < -1
                mojix2 = t.ToString + moji1ycc
            Case -1
                mojix2 = "-" + moji1ycc
            Case 1
                mojix2 = "+" + moji1ycc
            Case Is > 1
                mojix2 = "+" + t.ToString + moji1ycc
        End Select
        moji1 = e.ToString
        moji = f.ToString
        ' For v=2, y=3, x=-1, w=4, e=5, equation one prints as 2(3x-y)+4y=5. The order of the two
        ' equations is random, but both lines are built from the same parts.
        If rnd.Next(0, 2) < 1 Then
            mojib = mojicc + "(" + moji1x + moji1y + ")" + mojic3 + "=" + moji1
            mojic = mojix3 + aw + "(" + mojiy2 + mojix2 + ")=" + moji
        Else
            mojic = mojicc + "(" + moji1x + moji1y + ")" + mojic3 + "=" + moji1
            mojib = mojix3 + aw + "(" + mojiy2 + mojix2 + ")=" + moji
        End If
        ' Problem and answer each hold two lines split by a backslash; the answer always lists x
        ' before y.
        monst0 = mojib + "\" + mojic
        mkota0 = mkotax1 + "\" + mkotay1
        ' Coefficients are recomputed from the reduced values, so the worked solutions use the
        ' same equations as the problem text. They always take equation one first, whatever order
        ' the problem shows.
        a = v * y
        b = v * x + w
        d = s + r * u
        c = r * t
        ' g and h multiply equations one and two by Smallbai(|a|,|d|) divided by |a| and by |d|.
        ' When that value is a multiple of both, g·|a| equals h·|d|, so the x terms cancel: equal
        ' signs of a and d call for subtraction, different signs for addition.
        g = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * g
            Case Is < -1
                mojix = (a * g).ToString + mojiycc
            Case -1
                mojix = "-" + mojiycc
            Case 1
                mojix = mojiycc
            Case Is > 1
                mojix = (a * g).ToString + mojiycc
        End Select
        Select Case b * g
            Case Is < -1
                mojiy = (b * g).ToString + moji1ycc
            Case -1
                mojiy = "-" + moji1ycc
            Case 1
                mojiy = "+" + moji1ycc
            Case Is > 1
                mojiy = "+" + (b * g).ToString + moji1ycc
        End Select
        ma3 = (e * g).ToString
        h = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * h
            Case Is < -1
                mojix1 = (d * h).ToString + mojiycc
            Case -1
                mojix1 = "-" + mojiycc
            Case 1
                mojix1 = mojiycc
            Case Is > 1
                mojix1 = (d * h).ToString + mojiycc
        End Select
        Select Case c * h
            Case Is < -1
                mojiy1 = (c * h).ToString + moji1ycc
            Case -1
                mojiy1 = "-" + moji1ycc
            Case 1
                mojiy1 = "+" + moji1ycc
            Case Is > 1
                mojiy1 = "+" + (c * h).ToString + moji1ycc
        End Select
        mb3 = (f * h).ToString
        ' The remaining y coefficient g·b ∓ h·c is a nonzero multiple of the determinant, so some
        ' case always matches. A value of 1 prints as a bare y because this term starts the line,
        ' and moji1 receives the matching right side e·g ∓ f·h.
        If a * d > 0 Then
            mojiyc = "-)"
            om = g * b - h * c
            Select Case om
                Case Is < -1
                    md3 = (g * b - h * c).ToString + moji1ycc
                Case -1
                    md3 = "-" + moji1ycc
                Case 1
                    md3 = moji1ycc
                Case Is > 1
                    md3 = (g * b - h * c).ToString + moji1ycc
            End Select
            moji1 = (e * g - f * h).ToString
        Else
            mojiyc = "+)"
            om = g * b + h * c
            Select Case om
                Case Is < -1
                    md3 = (g * b + h * c).ToString + moji1ycc
                Case -1
                    md3 = "-" + moji1ycc
                Case 1
                    md3 = moji1ycc
                Case Is > 1
                    md3 = (g * b + h * c).ToString + moji1ycc
            End Select
            moji1 = (e * g + f * h).ToString
        End If
        ' Padding each term to five characters lines up the columns of the two scaled equations.
        ' The five leading spaces put the result's y term under the y column.
        mojix = mojix.PadLeft(5)
        mojiy = mojiy.PadLeft(5)
        mojix1 = mojix1.PadLeft(5)
        mojiy1 = mojiy1.PadLeft(5)
        md3 = "     " + md3.PadLeft(5)
        ' stkota0 holds five lines: scaled equation one, scaled equation two, the operator mark,
        ' the result, and the y answer.
        stkota0 = mojix + mojiy + "=" + ma3 + "\" + mojix1 + mojiy1 + "=" + mb3 _
            + "\" + mojiyc + "\" + md3 + "=" + moji1 + "\" + mkotay1
        ' The second worked solution cancels y instead: i and j come from Smallbai(|b|,|c|), and a
        ' shared sign of b and c means subtraction.
        i = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * i
            Case Is < -1
                mojix = (a * i).ToString + mojiycc
            Case -1
                mojix = "-" + mojiycc
            Case 1
                mojix = mojiycc
            Case Is > 1
                mojix = (a * i).ToString + mojiycc
        End Select
        Select Case b * i
            Case Is < -1
                mojiy = (b * i).ToString + moji1ycc
            Case -1
                mojiy = "-" + moji1ycc
            Case 1
                mojiy = "+" + moji1ycc
            Case Is > 1
                mojiy = "+" + (b * i).ToString + moji1ycc
        End Select
        ma3 = (e * i).ToString
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * j
            Case Is < -1
                mojix1 = (d * j).ToString + mojiycc
            Case -1
                mojix1 = "-" + mojiycc
            Case 1
                mojix1 = mojiycc
            Case Is > 1
                mojix1 = (d * j).ToString + mojiycc
        End Select
        Select Case c * j
            Case Is < -1
                mojiy1 = (c * j).ToString + moji1ycc
            Case -1
                mojiy1 = "-" + moji1ycc
            Case 1
                mojiy1 = "+" + moji1ycc
            Case Is > 1
                mojiy1 = "+" + (c * j).ToString + moji1ycc
        End Select
        mb3 = (f * j).ToString
        ' The leftover x coefficient i·a ∓ j·d is nonzero for the same determinant reason, and e·i
        ' ∓ f·j is its right side.
        If b * c > 0 Then
            mojiyc = "-)"
            om = i * a - j * d
            Select Case om
                Case Is < -1
                    md3 = (i * a - j * d).ToString + mojiycc
                Case -1
                    md3 = "-" + mojiycc
                Case 1
                    md3 = mojiycc
                Case Is > 1
                    md3 = (i * a - j * d).ToString + mojiycc
            End Select
            moji1 = (e * i - f * j).ToString
        Else
            mojiyc = "+)"
            om = i * a + j * d
            Select Case om
                Case Is < -1
                    md3 = (i * a + j * d).ToString + mojiycc
                Case -1
                    md3 = "-" + mojiycc
                Case 1
                    md3 = mojiycc
                Case Is > 1
                    md3 = (i * a + j * d).ToString + mojiycc
            End Select
            moji1 = (e * i + f * j).ToString
        End If
        mojix = mojix.PadLeft(5)
        mojiy = mojiy.PadLeft(5)
        mojix1 = mojix1.PadLeft(5)
        mojiy1 = mojiy1.PadLeft(5)
        ' Here the five spaces trail the term, so the x term stays in the x column under the
        ' equations above; the final line of stkota1 is the x answer.
        md3 = md3.PadLeft(5) + "     "
        stkota1 = mojix + mojiy + "=" + ma3 + "\" + mojix1 + mojiy1 + "=" + mb3 _
            + "\" + mojiyc + "\" + md3 + "=" + moji1 + "\" + mkotax1
        ' stkota2 holds the system expanded to aX + bY = e and dX + cY = f, with equation one
        ' always first.
        Select Case a           'ここから
            Case Is < -1
                mojix = a.ToString + mojiycc
            Case -1
                mojix = "-" + mojiycc
            Case 1
                mojix = mojiycc
            Case Is > 1
                mojix = a.ToString + mojiycc
        End Select
        Select Case b
            Case Is < -1
                mojiy = b.ToString + moji1ycc
            Case -1
                mojiy = "-" + moji1ycc
            Case 1
                mojiy = "+" + moji1ycc
            Case Is > 1
                mojiy = "+" + b.ToString + moji1ycc
        End Select
        moji1 = e.ToString
        Select Case d
            Case Is < -1
                mojix1 = d.ToString + mojiycc
            Case -1
                mojix1 = "-" + mojiycc
            Case 1
                mojix1 = mojiycc
            Case Is > 1
                mojix1 = d.ToString + mojiycc
        End Select
        Select Case c
            Case Is < -1
                mojiy1 = c.ToString + moji1ycc
            Case -1
                mojiy1 = "-" + moji1ycc
            Case 1
                mojiy1 = "+" + moji1ycc
            Case Is > 1
                mojiy1 = "+" + c.ToString + moji1ycc
        End Select
        moji = f.ToString
        stkota2 = mojix + mojiy + "=" + moji1 + "\" + mojix1 + mojiy1 + "=" + moji


    End Sub


End Class
