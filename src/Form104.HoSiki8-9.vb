' Builds random exercises of two linear equations in x and y. Each method draws integer
' coefficients and redraws until the system has one solution whose reduced numerator and
' denominator are small. It then fills monst0 with the problem, mkota0 with the answer, and
' stkota0 and stkota1 with elimination working. Solutions come from Cramer's rule, with each
' denominator made positive and each fraction written as #numerator/denominator# with any minus
' sign in front. stkota0 eliminates x and ends with the y answer, while stkota1 eliminates y and
' ends with the x answer. HoSiki9 shows the problem with coefficients in tenths and puts the
' integer form of the system in stkota2, while HoSiki8 leaves stkota2 empty.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Draws a x + b y = e and d x + c y = f, with a, b and e forming the first equation and d, c
    ''' and f the second, so the determinant is a*c - b*d.
    ''' </summary>
    Public Sub HoSiki8()

        '連立方程式

        Call syoki()
        miti(1) = 7

        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim bb As Integer = 0
        Dim i, j, k, l As Integer
        Dim m, n, o, p, q As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String
        Dim s7 As String = ""
        s6 = ""
        s3 = ""
        Dim s8 As String = ""
        Dim s21, s22, s23, s24 As String
        Dim s9 As String = ""
        Dim s10 As String = ""
        Dim s11 As String = ""
        Dim s12 As String = ""
        Dim s13 As String = ""
        Dim s14 As String = ""
        Dim s15 As String = ""
        Dim s25, s26, s27 As String
        Dim s16 As String = ""
        s25 = ""
        s26 = ""
        s27 = ""

        s21 = ""
        s23 = ""
        s22 = ""
        s24 = ""
        s5 = "x"
        s6 = "y"
' Every value below is redrawn after each jump back here, so a rejected system leaves nothing
' behind; control passes on only once both checks after the solution are met.
Label1:
        ' Coefficient magnitudes come from 1 to 20, with 11, 13, 17 and 19 redrawn, so none is
        ' ever zero; a coin flip then makes each one negative half the time.
        Do
            a = rnd.Next(1, 21)
        Loop While (a = 11) Or (a = 13) Or (a = 17) Or (a = 19)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        Do
            b = rnd.Next(1, 21)
        Loop While (b = 11) Or (b = 13) Or (b = 17) Or (b = 19)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        Do
            c = rnd.Next(1, 21)
        Loop While (c = 11) Or (c = 13) Or (c = 17) Or (c = 19)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        Do
            d = rnd.Next(1, 21)
        Loop While (d = 11) Or (d = 13) Or (d = 17) Or (d = 19)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        ' The constants run from -29 to 29 and may be zero, and a zero constant passes every Mod
        ' test below.
        e = rnd.Next(1, 60) - 30
        f = rnd.Next(1, 60) - 30
        ' m ends as the largest i from 1 to 10 that divides a, b and e, so the first equation is
        ' scaled down without changing its solution; for a=12, b=-8 and e=20 it is 4, giving
        ' 3x-2y=5.
        m = 1
        For i = 1 To 10
            If (a Mod i = 0) And (b Mod i = 0) And (e Mod i = 0) Then
                m = i
            End If
        Next i
        ' In VB, / yields a Double and assigning it to an Integer rounds the result; this is exact
        ' here because m divides each value.
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 10
            If (d Mod i = 0) And (c Mod i = 0) And (f Mod i = 0) Then
                m = i
            End If
        Next i
        d = d / m
        c = c / m
        f = f / m
        ' By Cramer's rule x = (e*c - b*f)/(a*c - b*d), with o as the numerator and n as the
        ' denominator.
        o = e * c - b * f
        n = a * c - b * d
        ' Flipping both signs keeps the value but makes the denominator positive, so a negative
        ' answer carries its sign on the numerator.
        If n < 0 Then
            n = -1 * n
            o = -1 * o
        End If
        m = 1
        ' m becomes the largest i up to n that divides both values. When n is zero the loop does
        ' not run and m stays 1, and that case is rejected later. For 2x+y=5 and x-y=1, o=-6 and
        ' n=-3 become 6 and 3 after the sign flip, and m=3 leaves x=2 over 1.
        For i = 1 To n
            If (o Mod i = 0) And (n Mod i = 0) Then
                m = i
            End If
        Next i
        o = o / m
        n = n / m
        ' The first pass already takes the whole common divisor, up to the denominator itself
        ' (divisors only up to 20 left 12/3 for x=4), so this pass finds nothing more.
        m = 1
        For i = 1 To 20
            If (o Mod i = 0) And (n Mod i = 0) Then
                m = i
            End If
        Next i
        o = o / m
        n = n / m
        ' A denominator of 1 prints a plain integer. Otherwise the fraction is wrapped in # marks
        ' with the minus sign outside, so o=-6 and n=4 reduce to -3/2 and print as x=-#3/2#. s25
        ' holds the same value without the x= prefix.
        If n = 1 Then
            s21 = "x=" + o.ToString
            s25 = o.ToString
        Else
            If o < 0 Then
                s21 = "x=" + "-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                s25 = "-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
            Else
                s21 = "x=" + "#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                s25 = "#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
            End If
        End If
        ' y = (e*d - a*f)/(b*d - a*c), whose denominator is the negated determinant; in the 2x+y=5
        ' example q=3 and p=3, which reduce to y=1. The sign and reduction steps match those for
        ' x.
        q = e * d - a * f
        p = b * d - a * c
        If p < 0 Then
            p = -1 * p
            q = -1 * q
        End If
        m = 1
        For i = 1 To p
            If (q Mod i = 0) And (p Mod i = 0) Then
                m = i
            End If
        Next i
        q = q / m
        p = p / m
        m = 1
        For i = 1 To 20
            If (q Mod i = 0) And (p Mod i = 0) Then
                m = i
            End If
        Next i
        q = q / m
        p = p / m
        If p = 1 Then
            s22 = "y=" + q.ToString
            s26 = q.ToString
        Else
            If q < 0 Then
                s22 = "y=" + "-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                s26 = "-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
            Else
                s22 = "y=" + "#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                s26 = "#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
            End If
        End If

        ' Equal products mean a zero determinant, so the system has no single solution and is
        ' redrawn; the fraction strings built from it above are discarded.
        If a * c = b * d Then
            GoTo Label1
        End If
        ' Only answers with a denominator of at most 20 and a numerator of magnitude at most
        ' 19 pass.
        If (n >= 21) Or (p >= 21) Or (Math.Abs(o) >= 20) Or (Math.Abs(q) >= 20) Then
            GoTo Label1
        End If
        ' Coefficients of 1 and -1 are written as just the variable or its minus sign. The first
        ' term of a row carries no plus sign, while the y term gets + when positive, giving rows
        ' such as 3x-2y=5. No case matches zero, which cannot occur.
        Select Case a
            Case Is < -1
                s1 = a.ToString + s5
            Case -1
                s1 = "-" + s5
            Case 1
                s1 = s5
            Case Is > 1
                s1 = a.ToString + s5
        End Select
        Select Case b
            Case Is < -1
                s2 = b.ToString + s6
            Case -1
                s2 = "-" + s6
            Case 1
                s2 = "+" + s6
            Case Is > 1
                s2 = "+" + b.ToString + s6
        End Select
        Select Case d
            Case Is < -1
                s4 = d.ToString + s5
            Case -1
                s4 = "-" + s5
            Case 1
                s4 = s5
            Case Is > 1
                s4 = d.ToString + s5
        End Select
        Select Case c
            Case Is < -1
                s3 = c.ToString + s6
            Case -1
                s3 = "-" + s6
            Case 1
                s3 = "+" + s6
            Case Is > 1
                s3 = "+" + c.ToString + s6
        End Select
        ' s7 holds the first constant only until monst0 is built; it is reused below for the
        ' combined constant of the elimination.
        s7 = e.ToString
        s8 = f.ToString
        s23 = s1 + s2 + "=" + s7
        s24 = s4 + s3 + "=" + s8
        ' The problem and the answer are each two parts joined by a backslash, with the first
        ' equation or x first.
        monst0 = s23 + "\" + s24
        mkota0 = s21 + "\" + s22
        ' i and k are Smallbai's result divided by |a| and |d|, and the first row is multiplied by
        ' i and the second by k. When that result is a multiple of both, |a*i| and |d*k| both
        ' equal it; for example, 6 with a=2 and d=-3 gives i=3 and k=2.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                s10 = (a * i).ToString + s5
            Case -1
                s10 = "-" + s5
            Case 1
                s10 = s5
            Case Is > 1
                s10 = (a * i).ToString + s5
        End Select
        Select Case b * i
            Case Is < -1
                s11 = (b * i).ToString + s6
            Case -1
                s11 = "-" + s6
            Case 1
                s11 = "+" + s6
            Case Is > 1
                s11 = "+" + (b * i).ToString + s6
        End Select
        s16 = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                s12 = (d * k).ToString + s5
            Case -1
                s12 = "-" + s5
            Case 1
                s12 = s5
            Case Is > 1
                s12 = (d * k).ToString + s5
        End Select
        Select Case c * k
            Case Is < -1
                s13 = (c * k).ToString + s6
            Case -1
                s13 = "-" + s6
            Case 1
                s13 = "+" + s6
            Case Is > 1
                s13 = "+" + (c * k).ToString + s6
        End Select
        s15 = (f * k).ToString
        ' When a and d share a sign, the scaled rows are subtracted and marked -); otherwise they
        ' are added and marked +). Only the y term and the constant of the combined row are
        ' written, and a y coefficient of 1 shows as a bare y because it leads the row.
        If a * d > 0 Then
            s9 = "-)"
            Select Case (i * b - k * c)
                Case Is < -1
                    s27 = (i * b - k * c).ToString + s6
                Case -1
                    s27 = "-" + s6
                Case 1
                    s27 = s6
                Case Is > 1
                    s27 = (i * b - k * c).ToString + s6
            End Select
            s7 = (e * i - f * k).ToString
        Else
            s9 = "+)"
            Select Case (i * b + k * c)
                Case Is < -1
                    s27 = (i * b + k * c).ToString + s6
                Case -1
                    s27 = "-" + s6
                Case 1
                    s27 = s6
                Case Is > 1
                    s27 = (i * b + k * c).ToString + s6
            End Select
            s7 = (e * i + f * k).ToString
        End If
        ' PadLeft(5) right-aligns each term in a five-character column, so -x gets three leading
        ' spaces; longer terms are not cut. The five spaces before s27 skip the x column, which
        ' puts the combined y term under the y terms.
        s10 = s10.PadLeft(5)
        s11 = s11.PadLeft(5)
        s12 = s12.PadLeft(5)
        s13 = s13.PadLeft(5)
        s27 = "     " + s27.PadLeft(5)
        ' The parts are the scaled first equation, the scaled second equation, the operator, the
        ' combined row, and then the y answer that this row yields.
        stkota0 = s10 + s11 + "=" + s16 + "\" + s12 + s13 + "=" + s15 + "\" + s9 + "\" + s27 + "=" + s7 + "\" + s22


        ' The same working is repeated with y eliminated: j and l come from Smallbai on |b| and
        ' |c|, the rows are scaled by j and l, and the sign of b*c chooses subtraction or
        ' addition.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        Select Case a * j
            Case Is < -1
                s10 = (a * j).ToString + s5
            Case -1
                s10 = "-" + s5
            Case 1
                s10 = s5
            Case Is > 1
                s10 = (a * j).ToString + s5
        End Select
        Select Case b * j
            Case Is < -1
                s11 = (b * j).ToString + s6
            Case -1
                s11 = "-" + s6
            Case 1
                s11 = "+" + s6
            Case Is > 1
                s11 = "+" + (b * j).ToString + s6
        End Select
        s16 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                s12 = (d * l).ToString + s5
            Case -1
                s12 = "-" + s5
            Case 1
                s12 = s5
            Case Is > 1
                s12 = (d * l).ToString + s5
        End Select
        Select Case c * l
            Case Is < -1
                s13 = (c * l).ToString + s6
            Case -1
                s13 = "-" + s6
            Case 1
                s13 = "+" + s6
            Case Is > 1
                s13 = "+" + (c * l).ToString + s6
        End Select
        s15 = (f * l).ToString
        If b * c > 0 Then
            s9 = "-)"
            Select Case (j * a - l * d)
                Case Is < -1
                    s27 = (j * a - l * d).ToString + s5
                Case -1
                    s27 = "-" + s5
                Case 1
                    s27 = s5
                Case Is > 1
                    s27 = (j * a - l * d).ToString + s5
            End Select
            s7 = (e * j - f * l).ToString
        Else
            s9 = "+)"
            Select Case (j * a + l * d)
                Case Is < -1
                    s27 = (j * a + l * d).ToString + s5
                Case -1
                    s27 = "-" + s5
                Case 1
                    s27 = s5
                Case Is > 1
                    s27 = (j * a + l * d).ToString + s5
            End Select
            s7 = (e * j + f * l).ToString
        End If

        s10 = s10.PadLeft(5)
        s11 = s11.PadLeft(5)
        s12 = s12.PadLeft(5)
        s13 = s13.PadLeft(5)
        ' Here the five spaces follow the x term to keep it in the x column, and stkota1 ends with
        ' the x answer.
        s27 = s27.PadLeft(5) + "     "

        stkota1 = s10 + s11 + "=" + s16 + "\" + s12 + s13 + "=" + s15 + "\" + s9 + "\" + s27 + "=" + s7 + "\" + s21
        ' HoSiki8 builds no third block of working, so stkota2 is cleared.
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Uses the same drawing and solving as HoSiki8, but e and f are multiples of ten. Dividing
    ''' every number by ten gives an equivalent problem with decimal coefficients and whole
    ''' constants, which is the form that is shown.
    ''' </summary>
    Public Sub HoSiki9()
        '連立方程式

        Call syoki()
        miti(1) = 7

        ' Paints a white 600 by 610 rectangle from the top-left corner before the new problem is
        ' set.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim bb As Integer = 0
        Dim i, j, k, l As Integer
        Dim m, n, o, p, q As Integer

        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String
        Dim s4 As String = ""
        Dim s5 As String = ""

        Dim s6 As String
        Dim s7 As String = ""


        s6 = ""
        s3 = ""


        Dim s8 As String = ""
        Dim s21, s22, s23, s24 As String
        Dim s9 As String = ""
        Dim s10 As String = ""
        Dim s11 As String = ""
        Dim s12 As String = ""
        Dim s13 As String = ""
        Dim s14 As String = ""
        Dim s15 As String = ""
        Dim s25, s26, s27 As String
        Dim s16 As String = ""

        s25 = ""
        s26 = ""
        s27 = ""

        s21 = ""
        s23 = ""
        s22 = ""
        s24 = ""

        s5 = "x"
        s6 = "y"

Label1:

        Do
            a = rnd.Next(1, 21)
        Loop While (a = 11) Or (a = 13) Or (a = 17) Or (a = 19)

        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If

        Do
            b = rnd.Next(1, 21)
        Loop While (b = 11) Or (b = 13) Or (b = 17) Or (b = 19)

        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Do
            c = rnd.Next(1, 21)
        Loop While (c = 11) Or (c = 13) Or (c = 17) Or (c = 19)

        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        Do
            d = rnd.Next(1, 21)
        Loop While (d = 11) Or (d = 13) Or (d = 17) Or (d = 19)

        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If

        ' e runs from -90 to 90 in steps of ten and is redrawn when zero, while f is drawn the
        ' same way but may be zero.
        Do
            e = (rnd.Next(1, 20) - 10) * 10
        Loop While e = 0

        f = (rnd.Next(1, 20) - 10) * 10


        ' Unlike HoSiki8, the rows are not reduced before solving; the answer is the same because
        ' scaling a row does not change the solution.
        o = e * c - b * f
        n = a * c - b * d

        If n < 0 Then
            n = -1 * n
            o = -1 * o
        End If

        m = 1
        For i = 1 To n
            If (o Mod i = 0) And (n Mod i = 0) Then
                m = i
            End If
        Next i
        o = o / m
        n = n / m

        m = 1
        For i = 1 To 20
            If (o Mod i = 0) And (n Mod i = 0) Then
                m = i
            End If
        Next i
        o = o / m
        n = n / m

        If n = 1 Then
            s21 = "x=" + o.ToString
            s25 = o.ToString
        Else
            If o < 0 Then
                s21 = "x=" + "-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                s25 = "-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
            Else
                s21 = "x=" + "#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                s25 = "#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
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
            If (q Mod i = 0) And (p Mod i = 0) Then
                m = i
            End If
        Next i
        q = q / m
        p = p / m

        m = 1
        For i = 1 To 20
            If (q Mod i = 0) And (p Mod i = 0) Then
                m = i
            End If
        Next i
        q = q / m
        p = p / m

        If p = 1 Then
            s22 = "y=" + q.ToString
            s26 = q.ToString
        Else
            If q < 0 Then
                s22 = "y=" + "-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                s26 = "-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
            Else
                s22 = "y=" + "#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                s26 = "#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
            End If
        End If

        If a * c = b * d Then
            GoTo Label1
        End If

        If (n >= 21) Or (p >= 21) Or (Math.Abs(o) >= 20) Or (Math.Abs(q) >= 20) Then
            GoTo Label1
        End If

        ' The shown coefficient is a/10 as a Double, so a=3 shows 0.3x and a=12 shows 1.2x; only
        ' a=10 or -10 collapses to x or -x. Double.ToString uses the current culture's decimal
        ' separator.
        s1 = (a / 10).ToString + s5
        If a / 10 = 1 Then
            s1 = s5
        End If
        If a / 10 = -1 Then
            s1 = "-" + s5
        End If
        ' b keeps its own minus sign and gets + when positive, and b equal to 10 or -10 replaces
        ' the text with +y or -y.
        s2 = (b / 10).ToString + s6
        If b > 0 Then
            s2 = "+" + s2
        End If
        If b / 10 = 1 Then
            s2 = "+" + s6
        End If
        If b / 10 = -1 Then
            s2 = "-" + s6
        End If

        s4 = (d / 10).ToString + s5
        If d / 10 = 1 Then
            s4 = s5
        End If
        If d / 10 = -1 Then
            s4 = "-" + s5
        End If
        s3 = (c / 10).ToString + s6
        If c > 0 Then
            s3 = "+" + s3
        End If
        If c / 10 = 1 Then
            s3 = "+" + s6
        End If
        If c / 10 = -1 Then
            s3 = "-" + s6
        End If

        ' Because e and f are multiples of ten, the shown constants are whole numbers from -9 to
        ' 9.
        s7 = (e / 10).ToString
        s8 = (f / 10).ToString
        s23 = s1 + s2 + "=" + s7
        s24 = s4 + s3 + "=" + s8
        ' monst0 must be built before the loops below divide a through f, because the problem text
        ' uses the values as drawn.
        monst0 = s23 + "\" + s24
        mkota0 = s21 + "\" + s22
        ' Each pass divides a, b and e by the largest i up to 20 that divides all three. For a=12,
        ' b=8 and e=40, m=4 gives 3x+2y=10, which is the shown 1.2x+0.8y=4 multiplied by 10 and
        ' divided by 4.
        m = 1
        For i = 1 To 20
            If (a Mod i = 0) And (b Mod i = 0) And (e Mod i = 0) Then
                m = i
            End If
        Next i
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 20
            If (a Mod i = 0) And (b Mod i = 0) And (e Mod i = 0) Then
                m = i
            End If
        Next i
        a = a / m
        b = b / m
        e = e / m
        m = 1
        For i = 1 To 20
            If (a Mod i = 0) And (b Mod i = 0) And (e Mod i = 0) Then
                m = i
            End If
        Next i
        a = a / m
        b = b / m
        e = e / m

        ' The second equation's d, c and f are reduced in the same way.
        m = 1
        For i = 1 To 20
            If (d Mod i = 0) And (c Mod i = 0) And (f Mod i = 0) Then
                m = i
            End If
        Next i
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For i = 1 To 20
            If (d Mod i = 0) And (c Mod i = 0) And (f Mod i = 0) Then
                m = i
            End If
        Next i
        d = d / m
        c = c / m
        f = f / m

        m = 1
        For i = 1 To 20
            If (d Mod i = 0) And (c Mod i = 0) And (f Mod i = 0) Then
                m = i
            End If
        Next i
        d = d / m
        c = c / m
        f = f / m


        ' From here the working matches HoSiki8 but uses the reduced integer rows, so stkota0 and
        ' stkota1 show whole-number arithmetic rather than decimals.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        Select Case a * i
            Case Is < -1
                s10 = (a * i).ToString + s5
            Case -1
                s10 = "-" + s5
            Case 1
                s10 = s5
            Case Is > 1
                s10 = (a * i).ToString + s5
        End Select
        Select Case b * i
            Case Is < -1
                s11 = (b * i).ToString + s6
            Case -1
                s11 = "-" + s6
            Case 1
                s11 = "+" + s6
            Case Is > 1
                s11 = "+" + (b * i).ToString + s6
        End Select
        s16 = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                s12 = (d * k).ToString + s5
            Case -1
                s12 = "-" + s5
            Case 1
                s12 = s5
            Case Is > 1
                s12 = (d * k).ToString + s5
        End Select
        Select Case c * k
            Case Is < -1
                s13 = (c * k).ToString + s6
            Case -1
                s13 = "-" + s6
            Case 1
                s13 = "+" + s6
            Case Is > 1
                s13 = "+" + (c * k).ToString + s6
        End Select
        s15 = (f * k).ToString
        If a * d > 0 Then
            s9 = "-)"
            Select Case (i * b - k * c)
                Case Is < -1
                    s27 = (i * b - k * c).ToString + s6
                Case -1
                    s27 = "-" + s6
                Case 1
                    s27 = s6
                Case Is > 1
                    s27 = (i * b - k * c).ToString + s6
            End Select
            s7 = (e * i - f * k).ToString
        Else
            s9 = "+)"
            Select Case (i * b + k * c)
                Case Is < -1
                    s27 = (i * b + k * c).ToString + s6
                Case -1
                    s27 = "-" + s6
                Case 1
                    s27 = s6
                Case Is > 1
                    s27 = (i * b + k * c).ToString + s6
            End Select
            s7 = (e * i + f * k).ToString
        End If
        s10 = s10.PadLeft(5)
        s11 = s11.PadLeft(5)
        s12 = s12.PadLeft(5)
        s13 = s13.PadLeft(5)
        s27 = "     " + s27.PadLeft(5)
        stkota0 = s10 + s11 + "=" + s16 + "\" + s12 + s13 + "=" + s15 + "\" + s9 + "\" + s27 + "=" + s7 + "\" + s22

        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        Select Case a * j
            Case Is < -1
                s10 = (a * j).ToString + s5
            Case -1
                s10 = "-" + s5
            Case 1
                s10 = s5
            Case Is > 1
                s10 = (a * j).ToString + s5
        End Select
        Select Case b * j
            Case Is < -1
                s11 = (b * j).ToString + s6
            Case -1
                s11 = "-" + s6
            Case 1
                s11 = "+" + s6
            Case Is > 1
                s11 = "+" + (b * j).ToString + s6
        End Select
        s16 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                s12 = (d * l).ToString + s5
            Case -1
                s12 = "-" + s5
            Case 1
                s12 = s5
            Case Is > 1
                s12 = (d * l).ToString + s5
        End Select
        Select Case c * l
            Case Is < -1
                s13 = (c * l).ToString + s6
            Case -1
                s13 = "-" + s6
            Case 1
                s13 = "+" + s6
            Case Is > 1
                s13 = "+" + (c * l).ToString + s6
        End Select
        s15 = (f * l).ToString
        If b * c > 0 Then
            s9 = "-)"
            Select Case (j * a - l * d)
                Case Is < -1
                    s27 = (j * a - l * d).ToString + s5
                Case -1
                    s27 = "-" + s5
                Case 1
                    s27 = s5
                Case Is > 1
                    s27 = (j * a - l * d).ToString + s5
            End Select
            s7 = (e * j - f * l).ToString
        Else
            s9 = "+)"
            Select Case (j * a + l * d)
                Case Is < -1
                    s27 = (j * a + l * d).ToString + s5
                Case -1
                    s27 = "-" + s5
                Case 1
                    s27 = s5
                Case Is > 1
                    s27 = (j * a + l * d).ToString + s5
            End Select
            s7 = (e * j + f * l).ToString
        End If

        s10 = s10.PadLeft(5)
        s11 = s11.PadLeft(5)
        s12 = s12.PadLeft(5)
        s13 = s13.PadLeft(5)
        s27 = s27.PadLeft(5) + "     "
        stkota1 = s10 + s11 + "=" + s16 + "\" + s12 + s13 + "=" + s15 + "\" + s9 + "\" + s27 + "=" + s7 + "\" + s21

        ' The reduced rows are formatted like the HoSiki8 problem text and stored in stkota2,
        ' giving the integer system that the decimal problem turns into.
        Select Case a
            Case Is < -1
                s1 = a.ToString + s5
            Case -1
                s1 = "-" + s5
            Case 1
                s1 = s5
            Case Is > 1
                s1 = a.ToString + s5
        End Select
        Select Case b
            Case Is < -1
                s2 = b.ToString + s6
            Case -1
                s2 = "-" + s6
            Case 1
                s2 = "+" + s6
            Case Is > 1
                s2 = "+" + b.ToString + s6
        End Select
        s7 = e.ToString
        Select Case d
            Case Is < -1
                s4 = d.ToString + s5
            Case -1
                s4 = "-" + s5
            Case 1
                s4 = s5
            Case Is > 1
                s4 = d.ToString + s5
        End Select
        Select Case c
            Case Is < -1
                s3 = c.ToString + s6
            Case -1
                s3 = "-" + s6
            Case 1
                s3 = "+" + s6
            Case Is > 1
                s3 = "+" + c.ToString + s6
        End Select
        s8 = f.ToString
        stkota2 = s1 + s2 + "=" + s7 + "\" + s4 + s3 + "=" + s8

    End Sub
End Class
