' Builds one random problem of two linear equations in x and y that has small nonzero integer
' solutions, along with its answer and worked steps, and stores them in the form's shared string
' fields. HoSiki16 draws coefficients until Cramer's rule gives integer solutions. It then reduces
' the coefficients and divides each equation by a random factor v, so the equations may show
' fractions; the second is written as z·x + y(w·x + x·y) = f. Fractions are written as
' #numerator/denominator#, with any minus sign outside the marks, and a backslash separates lines.
' Working strings are reused, so each result field must be assembled before its parts are
' overwritten.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    Sub HoSiki16() '中2 連立方程式の基本

        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        Dim l As Integer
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
        Dim w As Integer
        Dim x As Integer
        Dim y As Integer
        Dim z As Integer
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer

        Dim x1 As String
        Dim y1 As String
        Dim x1a As String
        Dim y1a As String
        Dim xmoji As String
        Dim ymoji As String
        Dim x2 As String
        Dim y2 As String
        Dim xyssk1 As String
        Dim xyssk2 As String
        Dim kr0 As String
        Dim kr00 As String
        Dim kr2 As String
        Dim krx2i As String
        Dim y2yi As String
        Dim ax0 As String
        Dim by0 As String
        Dim ax0a As String
        Dim at0 As String
        Dim x4 As String
        Dim y4 As String
        Dim xs1 As String
        Dim ys1 As String
        Dim mj2 As String

        syoki()
        miti(1) = 8

        ' The prompt asks the student to solve the following simultaneous equations.
        monst(0) = "次の連立方程式を解きなさい。"

        x1 = ""
        y1 = ""
        x1a = ""
        xmoji = ""
        kr0 = ""
        ymoji = ""
        y1a = ""
        kr2 = ""
        mj2 = ""
        ax0 = ""
        by0 = ""
        ax0a = ""
        at0 = ""
        krx2i = ""
        kr00 = ""
        y2yi = ""
        x2 = ""
        xyssk1 = ""
        y2 = ""
        xyssk2 = ""
        x4 = ""
        y4 = ""
        xs1 = ""
        ys1 = ""

        ' The letters used for the unknowns in every generated term.
        xmoji = "x"
        ymoji = "y"


        ' Retries the whole draw until the determinant a·c − b·d is nonzero, both solutions reduce
        ' to integers that are nonzero and below 10 in absolute value, and the multiplier y before
        ' the parentheses is not ±1.
        Do

            ' Each coefficient is drawn from 1 to 9 and then negated with even odds, so it is
            ' never zero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            Do

                z = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    z = -1 * z
                End If

                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If

                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    w = -1 * w
                End If

                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If


                ' Expanding z·x + y(w·x + x·y) gives (z + y·w)x + (y·x)y, so d and c are the
                ' expanded coefficients; the integer x here is a coefficient, not the unknown.
                ' Example: z=1, y=2, w=1, x=1 gives d=3, c=2.
                d = z + y * w
                c = y * x

            Loop Until d <> 0 And c <> 0

            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If

            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If


            'xの計算

            r = e * c - b * f
            ' Cramer's rule gives x = (e·c − b·f)/(a·c − b·d). With a=2, b=3, e=7, d=3, c=2, f=8
            ' this gives r=14−24=−10 and q=4−9=−5.
            q = a * c - b * d

            ' Moving the sign to the numerator keeps the denominator positive; the example becomes
            ' r=10, q=5.
            If q < 0 Then
                q = -1 * q
                r = -1 * r
            End If

            m = 1

            ' Keeps the last g that divides both, which is their greatest common divisor up to
            ' 2000. The magnitudes stay below that bound (|q| ≤ 9·81 + 9·90 = 1539), so the
            ' reduction is complete: the example gets m=5, r=2, q=1 and x2 = "x=2". When q is 0,
            ' only r is tested, q stays 0 and the outer loop rejects the draw.
            For g As Integer = 1 To 2000

                If (r Mod g = 0) And (q Mod g = 0) Then
                    m = g
                End If
            Next

            ' The division is exact because m divides both, so converting back to Integer loses
            ' nothing.
            r = r / m
            q = q / m

            If q = 1 Then
                x2 = "x=" & r.ToString
            Else
                If r < 0 Then
                    x2 = "x=-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else ' r>0
                    x2 = "x=#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
            End If

            'yの計算

            t = e * d - a * f
            ' y = (e·d − a·f)/(b·d − a·c) is found the same way; the example gives t=21−16=5 and
            ' s=9−4=5, which reduce to y=1.
            s = b * d - a * c

            If s < 0 Then
                s = -1 * s
                t = -1 * t
            End If

            m = 1

            For g As Integer = 1 To 2000

                If t Mod g = 0 And s Mod g = 0 Then
                    m = g
                End If
            Next

            t = t / m
            s = s / m

            If s = 1 Then
                y2 = "y=" & t.ToString
            Else
                If t < 0 Then
                    y2 = "y=-#" & Math.Abs(t).ToString & "/" & s.ToString & "#"

                Else 't>0

                    y2 = "y=#" & Math.Abs(t).ToString & "/" & s.ToString & "#"

                End If
            End If

        Loop Until (a * c <> b * d) And Math.Abs(r) < 10 And Math.Abs(t) < 10 And q = 1 And s = 1 And Math.Abs(y) <> 1 And x2 <> "x=0" And y2 <> "y=0"


        'ここから文字式

        r = a
        ' Divides a, b and e by their greatest common divisor, which leaves the solution
        ' unchanged. Every value is at most 9, so a bound of 10 is enough.
        t = b
        q = e
        m = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And t Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        a = r / m
        b = t / m
        e = q / m


        r = z
        t = y
        q = f
        m = 1

        For g As Integer = 1 To 10
            ' Dividing z, y and f by a common factor keeps z·x + y(...) = f equivalent. Skipping g
            ' = |y| stops y from being reduced to ±1, which matches the loop's |y| ≠ 1 rule.
            If r Mod g = 0 And t Mod g = 0 And q Mod g = 0 And Math.Abs(t) <> g Then
                m = g
            End If
        Next

        z = r / m
        y = t / m
        f = q / m

        r = z
        t = w
        q = x
        s = f
        m = 1

        For g As Integer = 1 To 10
            ' A common factor of z, w, x and f scales both the term outside and the terms inside
            ' the parentheses equally, so the equation stays equivalent.
            If r Mod g = 0 And t Mod g = 0 And q Mod g = 0 And s Mod g = 0 Then
                m = g
            End If
        Next

        z = r / m
        w = t / m
        x = q / m
        f = s / m

        ' Splits a, b and e into a common factor m, pairwise factors n (a,b), o (b,e), p (a,e) and
        ' leftovers r, u, t, so that a = m·n·p·r, b = m·n·o·u and e = m·o·p·t.
        r = a
        u = b
        t = e
        m = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And u Mod g = 0 And t Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        u = u / m
        t = t / m
        n = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And u Mod g = 0 Then
                n = g
            End If
        Next

        r = r / n
        u = u / n
        o = 1

        For g As Integer = 1 To 10
            If u Mod g = 0 And t Mod g = 0 Then
                o = g
            End If
        Next

        u = u / o
        t = t / o
        p = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And t Mod g = 0 Then
                p = g
            End If
        Next

        r = r / p
        t = t / p

        ' v is a random product of these factors and is nonzero because each factor is. Its size
        ' is at most |a·b·e| ≤ 729, so the bounds of 1000 below find exact divisors. For 2, 3, 7
        ' every factor of 1 is 1, so v is one of 42, 2, 3, 7, 6, 14 or 21.
        Select Case rnd.Next(0, 7)
            Case 0
                v = r * u * t * m * n * o * p
            Case 1
                v = r * m * n * o * p
            Case 2
                v = u * m * n * o * p
            Case 3
                v = t * m * n * o * p
            Case 4
                v = r * u * m * n * o * p
            Case 5
                v = r * t * m * n * o * p
            Case 6
                v = u * t * m * n * o * p

        End Select


        'xの計算1

        r = a
        ' x1 is a/v in lowest terms, with the sign moved onto the numerator; with v=2 the fraction
        ' is 1/1 and prints as plain x.
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m


        ' A coefficient of ±1 prints only its sign, and the leading x term gets no plus sign.
        If q = 1 Then
            Select Case r
                Case Is < -1
                    x1 = r.ToString & xmoji


                Case -1
                    x1 = "-" & xmoji

                Case 1
                    x1 = xmoji

                Case Is > 1
                    x1 = r.ToString & xmoji

            End Select
        Else
            If r < 0 Then
                x1 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xmoji
            Else ' r>0
                x1 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xmoji
            End If
        End If

        'xの計算2

        r = b
        ' b/v gives the y term, which always shows its sign because it follows the x term; with
        ' v=2, 3/2 prints as +#3/2#y.
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If


        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m

        If q = 1 Then

            Select Case r
                Case Is < -1
                    y1 = r.ToString & ymoji


                Case -1
                    y1 = "-" & ymoji

                Case 1
                    y1 = "+" & ymoji

                Case Is > 1
                    y1 = "+" & r.ToString & ymoji

            End Select
        Else
            If r < 0 Then
                y1 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & ymoji

            Else ' r>0

                y1 = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & ymoji

            End If
        End If


        'xの計算3

        r = e
        ' e/v is the right-hand side; with v=2 it is #7/2#, giving x+#3/2#y=#7/2#.
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m

        If q = 1 Then
            Select Case r
                Case Is < 0
                    kr0 = r.ToString


                Case 0
                    kr0 = "0"

                Case Is > 0
                    kr0 = r.ToString

            End Select
        Else
            If r = 0 Then
                kr0 = "0"

            Else
                If r < 0 Then

                    kr0 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

                Else

                    kr0 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

                End If
            End If
        End If


        'y^2の計算

        r = z
        ' The same factor split and a new random v apply to the second equation's outside parts z,
        ' y and f; w and x inside the parentheses stay integers.
        u = y
        t = f
        m = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And u Mod g = 0 And t Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        u = u / m
        t = t / m
        n = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And u Mod g = 0 Then
                n = g
            End If
        Next

        r = r / n
        u = u / n
        o = 1

        For g As Integer = 1 To 10
            If u Mod g = 0 And t Mod g = 0 Then
                o = g
            End If
        Next

        u = u / o
        t = t / o
        p = 1

        For g As Integer = 1 To 10
            If r Mod g = 0 And t Mod g = 0 Then
                p = g
            End If
        Next

        r = r / p
        t = t / p

        Select Case rnd.Next(0, 7)
            Case 0
                v = r * u * t * m * n * o * p
            Case 1
                v = r * m * n * o * p
            Case 2
                v = u * m * n * o * p
            Case 3
                v = t * m * n * o * p
            Case 4
                v = r * u * m * n * o * p
            Case 5
                v = r * t * m * n * o * p
            Case 6
                v = u * t * m * n * o * p
        End Select


        'y^2の計算1

        r = z
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m


        If q = 1 Then
            Select Case r
                Case Is < -1
                    x4 = r.ToString & xmoji


                Case -1
                    x4 = "-" & xmoji

                Case 1
                    x4 = xmoji

                Case Is > 1
                    x4 = r.ToString & xmoji

            End Select
        Else
            If r < 0 Then
                x4 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xmoji
            Else ' r>0
                x4 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & xmoji
            End If
        End If

        'y^2の計算2

        r = y
        ' y/v is the multiplier before the parentheses, so ±1 prints as a bare sign, as in
        ' x+(x+y).
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m

        If q = 1 Then

            Select Case r
                Case Is < -1
                    y4 = r.ToString


                Case -1
                    y4 = "-"

                Case 1
                    y4 = "+"

                Case Is > 1
                    y4 = "+" & r.ToString

            End Select
        Else
            If r < 0 Then
                y4 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

            Else ' r>0

                y4 = "+#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

            End If
        End If


        ' The terms in the parentheses are not divided by v, because scaling the outer factor
        ' already scales the whole product.
        Select Case w
            Case Is < -1
                xs1 = w.ToString & xmoji


            Case -1
                xs1 = "-" & xmoji

            Case 1
                xs1 = xmoji

            Case Is > 1
                xs1 = w.ToString & xmoji

        End Select

        Select Case x
            Case Is < -1
                ys1 = x.ToString & ymoji


            Case -1
                ys1 = "-" & ymoji

            Case 1
                ys1 = "+" & ymoji

            Case Is > 1
                ys1 = "+" & x.ToString & ymoji

        End Select


        'y^2の計算5

        r = f
        ' f/v is the right-hand side; f is nonzero, so no zero case is needed.
        q = v

        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For g As Integer = 1 To 1000
            If r Mod g = 0 And q Mod g = 0 Then
                m = g
            End If
        Next

        r = r / m
        q = q / m

        If q = 1 Then
            Select Case r
                Case Is < 0
                    kr2 = r.ToString

                Case Is > 0
                    kr2 = r.ToString


            End Select
        Else

            If r < 0 Then

                kr2 = "-#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

            Else

                kr2 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"

            End If
        End If


        ' Built now, before x1, y1, kr0 and kr2 are reused for the steps below. With both v = 1
        ' the example gives 2x+3y=7\x+2(x+y)=8, and mkota0 is x=2\y=1.
        xyssk1 = x1 & y1 & "=" & kr0
        xyssk2 = x4 & y4 & "(" & xs1 & ys1 & ")=" & kr2
        monst0 = xyssk1 & "\" & xyssk2
        mkota0 = x2 & "\" & y2

        ' Recomputes d and c from the reduced z, y, w and x, so the steps use the equation as
        ' displayed.
        d = z + y * w
        c = y * x


        'xの計算&yの計算
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        ' i and k are Smallbai(|a|,|d|) divided by |a| and |d|, so when that value is a multiple
        ' of both, |a·i| and |d·k| are equal. If Smallbai(2,3) returns 6, the example gets i=3 and
        ' k=2, giving 6x+9y=21 and 6x+4y=16.
        Select Case a * i
            Case Is < -1
                ax0 = (a * i).ToString & xmoji


            Case -1
                ax0 = "-" & xmoji

            Case 1
                ax0 = xmoji

            Case Is > 1
                ax0 = (a * i).ToString & xmoji

        End Select


        Select Case b * i

            Case Is < -1
                by0 = (b * i).ToString & ymoji


            Case -1
                by0 = "-" & ymoji

            Case 1
                by0 = "+" & ymoji

            Case Is > 1
                by0 = "+" & (b * i).ToString & ymoji

        End Select

        kr00 = (e * i).ToString

        'xの計算&y^2の計算
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

        Select Case d * k

            Case Is < -1
                ax0a = (d * k).ToString & xmoji


            Case -1
                ax0a = "-" & xmoji

            Case 1
                ax0a = xmoji

            Case Is > 1
                ax0a = (d * k).ToString & xmoji

        End Select

        Select Case c * k

            Case Is < -1
                at0 = (c * k).ToString & ymoji


            Case -1
                at0 = "-" & ymoji

            Case 1
                at0 = "+" & ymoji

            Case Is > 1
                at0 = "+" & (c * k).ToString & ymoji

        End Select

        krx2i = (f * k).ToString

        ' x coefficients of the same sign are subtracted and of opposite signs added, so x
        ' cancels. The remaining y coefficient is nonzero because the determinant is; the example
        ' gives 9−4 = 5y and 21−16 = 5.
        If a * d > 0 Then

            mj2 = "-)"

            Select Case i * b - k * c

                Case Is < -1
                    y2yi = (i * b - k * c).ToString & ymoji

                Case -1
                    y2yi = "-" & ymoji

                Case 1
                    y2yi = ymoji

                Case Is > 1
                    y2yi = (i * b - k * c).ToString & ymoji

            End Select

            kr0 = (e * i - f * k).ToString
        Else

            mj2 = "+)"

            Select Case i * b + k * c

                Case Is < -1
                    y2yi = (i * b + k * c).ToString & ymoji

                Case -1
                    y2yi = "-" & ymoji

                Case 1
                    y2yi = ymoji

                Case Is > 1
                    y2yi = (i * b + k * c).ToString & ymoji

            End Select

            kr0 = (e * i + f * k).ToString
        End If


        ' Padding to width 5 lines up the columns of the two scaled equations, and the five
        ' leading spaces put the result row under the y column.
        ax0 = ax0.PadLeft(5)
        by0 = by0.PadLeft(5)
        ax0a = ax0a.PadLeft(5)
        at0 = at0.PadLeft(5)
        y2yi = "     " & y2yi.PadLeft(5)
        ' The lines are the two scaled equations, the operation sign, the result row and the y
        ' solution.
        stkota0 = ax0 & by0 & "=" & kr00 & "\" & ax0a & at0 & "=" & krx2i & "\" & mj2 & "\" & y2yi & "=" & kr0 & "\" & y2


        'yの計算&xの計算

        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        ' The same working, now cancelling y with multipliers from |b| and |c|; the example gets
        ' j=2 and l=3, giving 4x+6y=14 and 9x+6y=24.
        Select Case a * j
            Case Is < -1
                ax0 = (a * j).ToString & xmoji


            Case -1
                ax0 = "-" & xmoji

            Case 1
                ax0 = xmoji

            Case Is > 1
                ax0 = (a * j).ToString & xmoji

        End Select


        Select Case b * j

            Case Is < -1
                by0 = (b * j).ToString & ymoji


            Case -1
                by0 = "-" & ymoji

            Case 1
                by0 = "+" & ymoji

            Case Is > 1
                by0 = "+" & (b * j).ToString & ymoji

        End Select

        kr00 = (e * j).ToString


        'xの計算&y^2の計算

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

        Select Case d * l

            Case Is < -1
                ax0a = (d * l).ToString & xmoji


            Case -1
                ax0a = "-" & xmoji

            Case 1
                ax0a = xmoji

            Case Is > 1
                ax0a = (d * l).ToString & xmoji

        End Select

        Select Case c * l

            Case Is < -1
                at0 = (c * l).ToString & ymoji


            Case -1
                at0 = "-" & ymoji

            Case 1
                at0 = "+" & ymoji

            Case Is > 1
                at0 = "+" & (c * l).ToString & ymoji

        End Select

        krx2i = (f * l).ToString


        ' Here y2yi holds the remaining x term; the example subtracts to get −5x = −10.
        If b * c > 0 Then

            mj2 = "-)"

            Select Case j * a - l * d

                Case Is < -1
                    y2yi = (j * a - l * d).ToString & xmoji

                Case -1
                    y2yi = "-" & xmoji

                Case 1
                    y2yi = xmoji

                Case Is > 1
                    y2yi = (j * a - l * d).ToString & xmoji

            End Select

            kr0 = (e * j - f * l).ToString
        Else

            mj2 = "+)"

            Select Case j * a + l * d

                Case Is < -1
                    y2yi = (j * a + l * d).ToString & xmoji

                Case -1
                    y2yi = "-" & xmoji

                Case 1
                    y2yi = xmoji

                Case Is > 1
                    y2yi = (j * a + l * d).ToString & xmoji

            End Select

            kr0 = (e * j + f * l).ToString
        End If


        ax0 = ax0.PadLeft(5)
        by0 = by0.PadLeft(5)
        ax0a = ax0a.PadLeft(5)
        at0 = at0.PadLeft(5)
        ' Trailing spaces instead of leading ones keep the result row under the x column, and the
        ' block ends with the x solution.
        y2yi = y2yi.PadLeft(5) & "     "
        stkota1 = ax0 & by0 & "=" & kr00 & "\" & ax0a & at0 & "=" & krx2i & "\" & mj2 & "\" & y2yi & "=" & kr0 & "\" & x2

        'x y に （-）をつける

        Select Case a

            ' Rebuilds both equations in expanded integer form from a, b, e and d, c, f.
            Case Is < -1
                x1 = a.ToString & xmoji


            Case -1
                x1 = "-" & xmoji

            Case 1
                x1 = xmoji

            Case Is > 1
                x1 = a.ToString & xmoji

        End Select

        Select Case b

            Case Is < -1
                y1 = b.ToString & ymoji


            Case -1
                y1 = "-" & ymoji

            Case 1
                y1 = "+" & ymoji

            Case Is > 1
                y1 = "+" & b.ToString & ymoji

        End Select

        kr0 = e.ToString

        Select Case d

            Case Is < -1
                x1a = d.ToString & xmoji


            Case -1
                x1a = "-" & xmoji

            Case 1
                x1a = xmoji

            Case Is > 1
                x1a = d.ToString & xmoji

        End Select

        Select Case c

            Case Is < -1
                y1a = c.ToString & ymoji


            Case -1
                y1a = "-" & ymoji

            Case 1
                y1a = "+" & ymoji

            Case Is > 1
                y1a = "+" & c.ToString & ymoji

        End Select

        kr2 = f.ToString

        ' In the example this is 2x+3y=7\3x+2y=8.
        stkota2 = x1 & y1 & "=" & kr0 & "\" & x1a & y1a & "=" & kr2

    End Sub

End Class
