' Builds two exercises in solving a pair of simultaneous equations in x and y, each as a public
' Sub on the form. Both call syoki and record the exercise number in miti(1). Each then draws
' random integer coefficients in a retry loop until the system has exactly one solution within set
' size limits. Each writes the prompt to monst(0), the equations to monst0, the answers to mkota0
' and worked steps to stkota0, stkota1 and stkota2, with a backslash between display lines.
' HoSiki6 poses a substitution problem with integer answers, and HoSiki7 a general pair solved by
' elimination with fractional answers.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form


    '------------------------------------------
    Public Sub HoSiki6()
        Call syoki()
        miti(1) = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f, i, j As Integer
        Dim xs As String = ""
        Dim ys As String = ""
        Dim as1 As String = ""
        Dim as2 As String = ""
        Dim bs As String
        Dim bs1 As String = ""
        Dim bs2 As String = ""
        bs = ""
        as1 = ""
        Dim cs As String = ""
        Dim cs1 As String
        Dim cs2 As String = ""
        Dim cs3 As String = ""
        Dim cs4 As String = ""
        Dim cs5 As String = ""
        Dim cs6 As String = ""
        Dim cs7 As String = ""
        Dim cs8 As String = ""
        Dim cs9 As String = ""
        Dim cs10 As String = ""
        cs1 = ""
        cs2 = ""
        bs1 = ""
        bs2 = ""
        xs = "x"
        ys = "y"

        ' Retries until the pair is solvable and both constants stay small. The answer (i, j) is
        ' picked first and e and f are computed from it, so the answers are always integers. a
        ' stays 1 so the first equation can be written already solved for x.
        Do
            a = 1
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' rnd.Next(1, 20) returns 1 to 19, so i and j range over -9 to 9, zero included. The
            ' coefficients b, c and d are 1 to 9 with a random sign and are never zero.
            i = rnd.Next(1, 20) - 10
            j = rnd.Next(1, 20) - 10
            ' The answers are kept with negatives in parentheses so they can follow a × sign; cs6
            ' is used for y in stkota1.
            Select Case i
                Case Is < 0
                    cs9 = "(" & i.ToString & ")"
                Case 0
                    cs9 = "0"
                Case Is > 0
                    cs9 = i.ToString
            End Select
            Select Case j
                Case Is < 0
                    cs6 = "(" & j.ToString & ")"
                Case 0
                    cs6 = "0"
                Case Is > 0
                    cs6 = j.ToString
            End Select

            ' e and f are the right-hand sides that make x = i, y = j solve x + b·y = e and d·x +
            ' c·y = f. For example, b = 2, c = 3, d = -1, i = 1, j = 2 gives e = 1 + 4 = 5 and f =
            ' -1 + 6 = 5.
            e = a * i + b * j
            f = d * i + c * j
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30
        Select Case a
            Case Is < -1
                as1 = a.ToString & xs
            Case -1
                as1 = "-" & xs
            Case 1
                as1 = xs
            Case Is > 1
                as1 = a.ToString & xs
        End Select
        ' The first equation is shown as x = -b·y + e, so the sign of b is flipped: b = 2 gives
        ' "-2y", b = -1 gives "y" and b = 1 gives "-y".
        Select Case b
            Case Is < -1
                as2 = (-1 * b).ToString & ys
            Case -1
                as2 = ys
            Case 1
                as2 = "-" & ys
            Case Is > 1
                as2 = (-1 * b).ToString & ys
        End Select
        ' bs is the x term of the second equation, and cs10 is the same coefficient followed by an
        ' opening parenthesis for the substitution step. d = -1 gives "-x" and "-(".
        Select Case d
            Case Is < -1
                bs = d.ToString & xs
                cs10 = d.ToString & "("
            Case -1
                bs = "-" & xs
                cs10 = "-("
            Case 1
                bs = xs
                cs10 = "("
            Case Is > 1
                bs = d.ToString & xs
                cs10 = d.ToString & "("
        End Select
        ' bs1 carries its own leading sign because it always follows another term, as in "-x+3y".
        Select Case c
            Case Is < -1
                bs1 = c.ToString & ys
            Case -1
                bs1 = "-" & ys
            Case 1
                bs1 = "+" & ys
            Case Is > 1
                bs1 = "+" & c.ToString & ys
        End Select
        ' bs2 is the constant after the y term. When e is 0 it is empty, so the first equation
        ' reads just x = -b·y.
        Select Case e
            Case Is < 0
                bs2 = e.ToString
            Case 0
                bs2 = ""
            Case Is > 0
                bs2 = "+" & e.ToString
        End Select

        cs = f.ToString
        cs1 = as1 & "=" & as2 & bs2
        cs2 = bs & bs1 & "=" & cs
        ' With the example the problem reads "x=-2y+5" and "-x+3y=5", and the answer is "x=1" and
        ' "y=2", each pair joined by a backslash.
        monst0 = cs1 & "\" & cs2
        cs3 = xs & "=" & i.ToString
        cs4 = ys & "=" & j.ToString
        mkota0 = cs3 & "\" & cs4

        ' The steps expand d·(-b·y + e) + c·y = f. cs8 is the y term -b·d·y, cs5 is the constant
        ' d·e with its sign, and cs7 below is the combined (c - b·d)·y.
        Select Case -1 * b * d
            Case Is < -1
                cs8 = (-1 * b * d).ToString & ys
            Case -1
                cs8 = "-" & ys
            Case 1
                cs8 = ys
            Case Is > 1
                cs8 = (-1 * b * d).ToString & ys
        End Select
        ' cs5 gets an explicit plus for a non-negative product. A zero product only arises with e
        ' = 0, and that case is rebuilt below.
        If d * e < 0 Then
            cs5 = (d * e).ToString
        Else
            cs5 = "+" & (d * e).ToString
        End If
        Select Case -1 * d * b + c
            Case Is < -1
                cs7 = (-1 * d * b + c) & ys
            Case -1
                cs7 = "-" & ys
            Case 1
                cs7 = ys
            Case Is > 1
                cs7 = (-1 * d * b + c).ToString & ys
        End Select
        ' The three steps are substitute, expand and collect. The example gives "-(-2y+5)+3y=5",
        ' "2y-5+3y=5" and "5y=10", where 10 is f - e·d = 5 + 5. The loop condition keeps c - b·d
        ' from being 0.
        stkota0 = cs10 & as2 & bs2 & ")" & bs1 & "=" & cs & "\" & cs8 & cs5 & bs1 & "=" & cs & "\" & cs7 & "=" & (f - e * d).ToString
        ' With e = 0 the constant vanishes, so the steps become -b·d·y + c·y = f, then (c -
        ' b·d)·y, then y = j. Here x = -b·j, so f equals (c - b·d)·j, the value printed on the
        ' right.
        If e = 0 Then
            Select Case -1 * d * b
                Case Is < -1
                    cs10 = (-1 * b * d).ToString & ys
                Case -1
                    cs10 = "-" & ys
                Case 1
                    cs10 = ys
                Case Is > 1
                    cs10 = (-1 * b * d).ToString & ys
            End Select
            Select Case -1 * d * b + c
                Case Is < -1
                    cs1 = (-1 * d * b + c).ToString & ys
                Case -1
                    cs1 = "-" & ys
                Case 1
                    cs1 = ys
                Case Is > 1
                    cs1 = (-1 * b * d + c).ToString & ys
            End Select
            stkota0 = cs10 & bs1 & "=" & cs & "\" & cs1 & "=" & ((-1 * b * d + c) * j).ToString & "\" & cs4
        End If


        ' This is the back-substitution line x = -b × j + e. stkota2 carries the x answer.
        stkota1 = xs & "=" & (-1 * b).ToString & "×" & cs6 & bs2
        stkota2 = cs3
    End Sub
    '------------------
    Public Sub HoSiki7()
        Call syoki()
        miti(1) = 7

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer

        Dim al, am As Integer
        Dim fug As Integer
        fug = 0
        Dim i, j, k, l, m1, m2, n1, n2 As Integer
        Dim xs As String = ""
        Dim ys As String = ""
        Dim as1 As String
        Dim as2 As String = ""
        Dim bs As String = ""
        as1 = ""
        Dim bs1 As String = ""
        Dim bs2 As String
        Dim bs3 As String
        bs2 = ""
        bs3 = ""

        Dim cs As String = ""
        Dim cs1 As String = ""
        Dim cs2, cs3, cs4, cs5 As String
        Dim cs6 As String = ""
        Dim cs7 As String = ""
        Dim cs8 As String = ""
        Dim cs9 As String = ""
        Dim cs10 As String = ""
        Dim cs11 As String = ""
        Dim cs12 As String = ""
        Dim ds As String = ""
        Dim ds1 As String = ""
        Dim ds2 As String = ""
        Dim ds3 As String = ""
        cs2 = ""
        cs3 = ""
        cs4 = ""
        cs5 = ""
        xs = "x"
        ys = "y"

        ' Retries until the system is solvable, both answer denominators are 2 to 20 and both
        ' numerators have absolute value below 20. The loop rejects a denominator of 1 and each
        ' fraction is reduced, so the accepted x and y are never integers.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' e and f range over -29 to 29, zero included.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            am = 1
            ' Each equation is divided by the largest number from 1 to 10 that divides all three
            ' of its coefficients, so it is shown in lowest terms; 4x - 6y = 10 becomes 2x - 3y =
            ' 5. A zero constant is divisible by every candidate, so then only a and b decide. The
            ' divisions are exact, so storing back into Integer loses nothing.
            For al = 1 To 10
                If a Mod al = 0 And b Mod al = 0 And e Mod al = 0 Then
                    am = al
                End If
            Next
            a = a / am
            b = b / am
            e = e / am
            am = 1
            For al = 1 To 10
                If d Mod al = 0 And c Mod al = 0 And f Mod al = 0 Then
                    am = al
                End If
            Next
            d = d / am
            c = c / am
            f = f / am
            ' x = (e·c - b·f) / (a·c - b·d) by Cramer's rule, kept as numerator m1 over
            ' denominator m2. The sign is then moved into the numerator so the denominator is
            ' positive.
            m1 = e * c - b * f
            m2 = a * c - b * d
            If m2 < 0 Then
                m2 = (-1 * m2)
                m1 = (-1 * m1)
            End If
            am = 1
            ' The fraction is reduced by the largest common divisor up to 200. |a·c - b·d| is at
            ' most 162, so every common divisor of a nonzero denominator lies within the scan. For
            ' 2x + 3y = 1 and x - y = 1, m1 = -4 and m2 = -5 become 4/5.
            For al = 1 To 200
                If m1 Mod al = 0 And m2 Mod al = 0 Then
                    am = al
                End If
            Next
            m1 = m1 / am
            m2 = m2 / am
            ' An integer prints plainly. Otherwise the absolute values are written as
            ' numerator/denominator inside # marks with any minus sign in front, so 4/5 becomes
            ' "x=#4/5#". cs4 is the labelled form and cs6 the bare one.
            If m2 = 1 Then
                cs4 = "x=" & m1.ToString
                cs6 = m1.ToString
            Else
                If m1 < 0 Then
                    cs4 = "x=-" + "#" + (Math.Abs(m1)).ToString + "/" + m2.ToString + "#"
                    cs6 = "-" + "#" + (Math.Abs(m1)).ToString + "/" + m2.ToString + "#"
                Else
                    cs4 = "x=" + "#" + (Math.Abs(m1)).ToString + "/" + m2.ToString + "#"
                    cs6 = "" + "#" + (Math.Abs(m1)).ToString + "/" + m2.ToString + "#"
                End If
            End If
            ' y = (e·d - a·f) / (b·d - a·c) is the same Cramer result with numerator and
            ' denominator both negated. It is normalized and reduced the same way, and the example
            ' gives n1 = -1, n2 = 5 and "y=-#1/5#".
            n1 = e * d - a * f
            n2 = b * d - a * c
            If n2 < 0 Then
                n2 = (-1 * n2)
                n1 = (-1 * n1)
            End If
            am = 1
            For al = 1 To 200
                If n1 Mod al = 0 And n2 Mod al = 0 Then
                    am = al
                End If
            Next
            n1 = n1 / am
            n2 = n2 / am
            If n2 = 1 Then
                cs5 = "y=" & n1.ToString
                cs7 = n1.ToString
            Else
                If n1 < 0 Then
                    cs5 = "y=-" + "#" + (Math.Abs(n1)).ToString + "/" + n2.ToString + "#"
                    cs7 = "-" + "#" + (Math.Abs(n1)).ToString + "/" + n2.ToString + "#"
                Else
                    cs5 = "y=" + "#" + (Math.Abs(n1)).ToString + "/" + n2.ToString + "#"
                    cs7 = "" + "#" + (Math.Abs(n1)).ToString + "/" + n2.ToString + "#"
                End If
            End If
        Loop Until a * c <> b * d And m2 < 21 And n2 < 21 And Math.Abs(m1) < 20 _
        And Math.Abs(n1) < 20 And m2 <> 1 And n2 <> 1
        ' The y terms carry their own sign because they follow the x term, and a coefficient of ±1
        ' is shown without the digit.
        Select Case a
            Case Is < -1
                as1 = a.ToString & xs
            Case -1
                as1 = "-" & xs
            Case 1
                as1 = xs
            Case Is > 1
                as1 = a.ToString & xs
        End Select
        Select Case b
            Case Is < -1
                as2 = b.ToString & ys
            Case -1
                as2 = "-" & ys
            Case 1
                as2 = "+" & ys
            Case Is > 1
                as2 = "+" & b.ToString & ys
        End Select
        Select Case d
            Case Is < -1
                bs = (d).ToString & xs
            Case -1
                bs = "-" & xs
            Case 1
                bs = xs
            Case Is > 1
                bs = d.ToString & xs
        End Select
        Select Case c
            Case Is < -1
                bs1 = c.ToString & ys
            Case -1
                bs1 = "-" & ys
            Case 1
                bs1 = "+" & ys
            Case Is > 1
                bs1 = "+" & c.ToString & ys
        End Select
        cs = e.ToString
        cs1 = f.ToString
        ' These are the equations as shown, "2x+3y=1" and "x-y=1" in the example, in reduced form.
        ds2 = as1 & as2 & "=" & cs
        ds3 = bs & bs1 & "=" & cs1
        monst0 = ds2 & "\" & ds3
        mkota0 = cs4 & "\" & cs5
        ' i and k scale the two equations so that |a·i| and |d·k| each equal Smallbai(|a|, |d|),
        ' which gives the x terms equal size. With a = 2 and d = 1, if Smallbai gives 2, then i =
        ' 1 and k = 2.
        i = (Smallbai(Math.Abs(a), Math.Abs(d))) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                cs9 = (a * i).ToString & xs
            Case -1
                cs9 = "-" & xs
            Case 1
                cs9 = xs
            Case Is > 1
                cs9 = (a * i).ToString & xs
        End Select
        Select Case b * i
            Case Is < -1
                cs10 = (b * i).ToString & ys
            Case -1
                cs10 = "-" & ys
            Case 1
                cs10 = "+" & ys
            Case Is > 1
                cs10 = "+" & (b * i).ToString & ys
        End Select
        ' cs2 and, below, cs3 are the scaled right-hand sides e·i and f·k.
        cs2 = (e * i).ToString
        k = (Smallbai(Math.Abs(a), Math.Abs(d))) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                cs11 = (d * k).ToString & xs
            Case -1
                cs11 = "-" & xs
            Case 1
                cs11 = xs
            Case Is > 1
                cs11 = (d * k).ToString & xs
        End Select
        Select Case c * k
            Case Is < -1
                cs12 = (c * k).ToString & ys
            Case -1
                cs12 = "-" & ys
            Case 1
                cs12 = "+" & ys
            Case Is > 1
                cs12 = ("+" & c * k).ToString & ys
        End Select
        cs3 = (f * k).ToString
        ' If a and d share a sign, the scaled x terms are equal and the second equation is
        ' subtracted ("-)"). Otherwise they are opposite and the two equations are added ("+)").
        ' The example subtracts 2x - 2y = 2 from 2x + 3y = 1, giving 5y = -1.
        If a * d > 0 Then
            ds = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    ds3 = (i * b - k * c).ToString & ys
                Case -1
                    ds3 = "-" & ys
                Case 1
                    ds3 = ys
                Case Is > 1
                    ds3 = (i * b - k * c).ToString & ys
            End Select
            cs = (e * i - f * k).ToString
        Else
            ds = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    ds3 = (i * b + k * c).ToString & ys
                Case -1
                    ds3 = "-" & ys
                Case 1
                    ds3 = ys
                Case Is > 1
                    ds3 = (i * b + k * c).ToString & ys
            End Select
            cs = (e * i + f * k).ToString
        End If
        ' Padding each term to five characters lines the scaled equations up in columns. The five
        ' spaces in front of the result put the y term under the y column.
        cs9 = cs9.PadLeft(5)
        cs10 = cs10.PadLeft(5)
        cs11 = cs11.PadLeft(5)
        cs12 = cs12.PadLeft(5)
        ds3 = "     " & ds3.PadLeft(5)
        ' The lines are the two scaled equations, the operator, the resulting y equation and the y
        ' answer from cs5.
        stkota0 = cs9 & cs10 & "=" & cs2 & "\" & cs11 & cs12 & "=" & cs3 & "\" & ds & "\" & ds3 & "=" & cs & "\" & cs5
        ' The same elimination is repeated for y, with j and l scaling by Smallbai(|b|, |c|). b
        ' and c of the same sign mean subtraction, and the result is an equation in x.
        j = (Smallbai(Math.Abs(b), Math.Abs(c))) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                cs9 = (a * j).ToString & xs
            Case -1
                cs9 = "-" & xs
            Case 1
                cs9 = xs
            Case Is > 1
                cs9 = (a * j).ToString & xs
        End Select
        Select Case b * j
            Case Is < -1
                cs10 = (b * j).ToString & ys
            Case -1
                cs10 = "-" & ys
            Case 1
                cs10 = "+" & ys
            Case Is > 1
                cs10 = ("+" & b * j).ToString & ys
        End Select
        cs2 = (e * j).ToString
        l = (Smallbai(Math.Abs(b), Math.Abs(c))) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                cs11 = (d * l).ToString & xs
            Case -1
                cs11 = "-" & xs
            Case 1
                cs11 = xs
            Case Is > 1
                cs11 = (d * l).ToString & xs
        End Select
        Select Case c * l
            Case Is < -1
                cs12 = (c * l).ToString & ys
            Case -1
                cs12 = "-" & ys
            Case 1
                cs12 = "+" & ys
            Case Is > 1
                cs12 = ("+" & c * l).ToString & ys
        End Select
        cs3 = (f * l).ToString
        If b * c > 0 Then
            ds = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    ds3 = (j * a - l * d).ToString & xs
                Case -1
                    ds3 = "-" & xs
                Case 1
                    ds3 = xs
                Case Is > 1
                    ds3 = (j * a - l * d).ToString & xs
            End Select
            cs = (e * j - f * l).ToString
        Else
            ds = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    ds3 = (j * a + l * d).ToString & xs
                Case -1
                    ds3 = "-" & xs
                Case 1
                    ds3 = xs
                Case Is > 1
                    ds3 = (j * a + l * d).ToString & xs
            End Select
            cs = (e * j + f * l).ToString
        End If
        cs9 = cs9.PadLeft(5)
        cs10 = cs10.PadLeft(5)
        cs11 = cs11.PadLeft(5)
        cs12 = cs12.PadLeft(5)
        ' The x result sits in the first column, so its five spaces trail instead of lead.
        ds3 = ds3.PadLeft(5) & "     "
        ' The steps end with the x answer from cs4, and stkota2 is cleared to empty.
        stkota1 = cs9 & cs10 & "=" & cs2 & "\" & cs11 & cs12 & "=" & cs3 & "\" & ds & "\" & ds3 & "=" & cs & "\" & cs4
        stkota2 = ""
    End Sub
    '-------------------

End Class
