' Builds one randomly generated simultaneous-equation exercise and stores it as text in the form's
' fields: the question, the answer, two worked elimination steps and the system in expanded form.
' HoSiki16 first draws integer coefficients until the system a·x+b·y=e, d·x+c·y=f has a single
' small integer solution. It then rescales each equation by a random factor, so the problem text
' can show fractional coefficients, and shows the second equation with a bracketed term. Fractions
' are written as "#num/den#" and separate lines are joined with "\". The integer locals x and y
' are coefficients, while the strings x1 and y1 are the variable names shown in the text.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Runs syoki before writing any output, then fills monst(0), monst0, mkota0, stkota0, stkota1
    ''' and stkota2 from one random draw.
    ''' </summary>
    Public Sub HoSiki16()
        Call syoki()

        miti(1) = 8
        ' monst(0) holds the fixed instruction shown above the problem: "solve the following
        ' simultaneous equations".
        monst(0) = "次の連立方程式を解きなさい。"

        Dim h As Integer = 0
        Dim a, b, c, d, k, l, n, o, p, q, m, r, s, t, e, f, j, x, y, z, w, u, v As Integer
        Dim k1, l1, e1, k2, l2, e2, k3, l3, e3 As String
        Dim x21, x22, x11, y21, y22, y11, x01, y01, e0, e23 As String
        Dim x31, x32, x33, x12, x13, x23, y31, y32, y33, y12, y13, y23 As String
        Dim x1, y1, e21, e22, e31, e32, e33 As String

        k1 = ""
        l1 = ""
        e1 = ""
        k2 = ""
        l2 = ""
        e2 = ""

        k3 = ""
        l3 = ""
        e3 = ""

        x21 = ""
        x22 = ""
        x11 = ""
        y21 = ""
        y22 = ""
        y11 = ""
        x01 = ""
        y01 = ""
        e0 = ""
        e23 = ""
        x31 = ""
        x32 = ""
        x33 = ""
        x12 = ""
        x13 = ""
        x23 = ""
        y31 = ""
        y32 = ""
        y33 = ""
        y12 = ""
        y13 = ""
        y23 = ""

        x1 = ""
        y1 = ""
        e21 = ""
        e22 = ""
        e31 = ""
        e32 = ""
        e33 = ""

        x1 = "x"
        y1 = "y"

        ' Retries the whole draw until all of these hold: the determinant a·c−b·d is nonzero, both
        ' solutions reduce to integers (q=1, t=1) with magnitude below 10 and are not zero, and
        ' |y|≠1. Only the x01 and y01 strings from the accepted pass are kept.
        Do
            ' The pattern Next(1, 10) followed by a coin flip from Next(0, 2) gives a nonzero
            ' value from −9 to 9 with a random sign. Every coefficient is drawn this way.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' The second equation's x and y coefficients are built as d = z + y·w and c = y·x.
            ' This lets the problem show them as z·x + y(w·x + x·y) = f. Zero values are rejected
            ' so both variables appear.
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

            ' Cramer's rule gives x = (e·c−b·f)/(a·c−b·d). For example, a=2, b=1, e=5, d=1, c=3,
            ' f=5 gives r=10 and q=5, so x=2.
            r = e * c - b * f
            q = a * c - b * d

            ' The denominator is made positive so the sign lives only in the numerator, and a
            ' reduced denominator of exactly 1 means an integer answer.
            If q < 0 Then
                q = -1 * q
                r = -1 * r
            End If

            m = 1

            ' Keeps the largest n up to 2000 that divides both values, which is their greatest
            ' common divisor, because the magnitudes here stay far below 2000.
            For n = 1 To 2000
                If r Mod n = 0 And q Mod n = 0 Then
                    m = n
                End If
            Next
            ' m divides both values exactly, so the division produces no rounding when the result
            ' is stored back as Integer.
            r = r / m
            q = q / m
            If q = 1 Then
                x01 = "x=" & r.ToString
            Else
                If r < 0 Then
                    x01 = "x=-" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    x01 = "x=" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If

            End If

            ' For y the numerator and denominator are e·d−a·f and b·d−a·c. With the sample numbers
            ' this gives s=−5 and t=−5, which are flipped to 5 and 5, so y=1.
            s = e * d - a * f
            t = b * d - a * c
            If t < 0 Then
                t = -1 * t
                s = -1 * s
            End If

            m = 1

            For o = 1 To 2000
                If s Mod o = 0 And t Mod o = 0 Then
                    m = o
                End If
            Next
            s = s / m
            t = t / m
            If t = 1 Then
                y01 = "y=" & s.ToString
            Else
                If s < 0 Then
                    y01 = "y=-" & "#" & Math.Abs(s).ToString & "/" & t.ToString & "#"
                Else
                    y01 = "y=" & "#" & Math.Abs(s).ToString & "/" & t.ToString & "#"
                End If

            End If

        Loop Until a * c <> b * d And Math.Abs(r) < 10 And Math.Abs(s) < 10 And q = 1 And t = 1 And Math.Abs(y) <> 1 And x01 <> "x=0" And y01 <> "y=0"
        ' Removes any common factor of a, b and e. Scaling an equation does not change the
        ' solution already checked.
        r = a
        s = b
        t = e

        m = 1

        For n = 1 To 10
            If r Mod n = 0 And s Mod n = 0 And t Mod n = 0 Then
                m = n
            End If
        Next
        a = r / m
        b = s / m
        e = t / m

        r = z
        s = y
        t = f

        m = 1

        For n = 1 To 10
            ' Divides z, y and f by their largest common factor, except for a factor equal to |y|,
            ' so y is never reduced to ±1. For example, z=4, y=2, f=6 keeps m=1. Because d and c
            ' scale with z and y, the equation stays equivalent.
            If r Mod n = 0 And s Mod n = 0 And t Mod n = 0 And Math.Abs(s) <> n Then
                m = n
            End If
        Next
        z = r / m
        y = s / m
        f = t / m

        ' Dividing z, w, x and f together also scales d = z+y·w and c = y·x by the same factor, so
        ' the second equation stays consistent.
        r = z
        s = w
        t = x
        u = f

        m = 1

        For n = 1 To 10
            If r Mod n = 0 And s Mod n = 0 And t Mod n = 0 And u Mod n = 0 Then
                m = n
            End If
        Next
        z = r / m
        w = s / m
        x = t / m
        f = u / m

        ' Splits the first equation's coefficients into an overall factor m and pairwise factors n
        ' (a,b), o (b,e) and p (a,e). These pieces are then used to build the random divisor u.
        r = a
        v = b
        s = e

        m = 1

        For n = 1 To 10
            If r Mod n = 0 And v Mod n = 0 And s Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        v = v / m
        s = s / m
        n = 1
        For k = 1 To 10
            If r Mod k = 0 And v Mod k = 0 Then
                n = k
            End If
        Next
        r = r / n
        v = v / n
        o = 1
        For l = 1 To 10
            If v Mod l = 0 And s Mod l = 0 Then
                o = l
            End If
        Next
        v = v / o
        s = s / o
        p = 1
        For k = 1 To 10
            If r Mod k = 0 And s Mod k = 0 Then
                p = k
            End If
        Next
        r = r / p
        s = s / p
        ' Picks one of seven products of the reduced pieces and removed factors as the divisor u,
        ' so each coefficient shown becomes a reduced fraction. For example, a=2, b=3, e=4 gives
        ' n=1, o=1, p=2, then r=1, v=3, s=2. Case 1 gives u=2 and the line "x+#3/2#y=2", while
        ' case 0 gives u=12 and "#1/6#x+#1/4#y=#1/3#".
        Select Case rnd.Next(0, 7)
            Case 0
                u = r * v * s * m * n * o * p
            Case 1
                u = r * m * n * o * p
            Case 2
                u = v * m * n * o * p
            Case 3
                u = s * m * n * o * p
            Case 4
                u = r * v * m * n * o * p
            Case 5
                u = r * s * m * n * o * p
            Case 6
                u = v * s * m * n * o * p
        End Select

        ' Forms a/u, moves any negative sign of u into the numerator, and reduces by the common
        ' divisor. A coefficient of ±1 is shown as a bare sign with no digit.
        r = a
        t = u
        If t < 0 Then
            r = -1 * r
            t = -1 * t
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And t Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        t = t / m
        Select Case t
            Case 1
                Select Case r
                    Case < -1
                        x21 = r.ToString & x1
                    Case -1
                        x21 = "-" & x1
                    Case 1
                        x21 = x1
                    Case > 1
                        x21 = r.ToString & x1
                End Select
            Case Else
                If r < 0 Then
                    x21 = "-" & "#" & Math.Abs(r).ToString & "/" & t.ToString & "#" & x1
                Else
                    x21 = "#" & Math.Abs(r).ToString & "/" & t.ToString & "#" & x1
                End If
        End Select
        r = b
        t = u
        If t < 0 Then
            r = -1 * r
            t = -1 * t
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And t Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        t = t / m
        Select Case t
            Case 1
                Select Case r
                    Case < -1
                        y21 = r.ToString & y1
                    Case -1
                        y21 = "-" & y1
                    ' Terms after the first carry an explicit "+" so they can be joined directly
                    ' behind the x term.
                    Case 1
                        y21 = "+" & y1
                    Case > 1
                        y21 = "+" & r.ToString & y1
                End Select
            Case Else
                If r < 0 Then
                    y21 = "-" & "#" & Math.Abs(r).ToString & "/" & t.ToString & "#" & y1
                Else
                    y21 = "+" & "#" & Math.Abs(r).ToString & "/" & t.ToString & "#" & y1
                End If
        End Select
        r = e
        t = u
        If t < 0 Then
            r = -1 * r
            t = -1 * t
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And t Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        t = t / m
        Select Case t
            Case 1
                Select Case r
                    Case < 0
                        e0 = r.ToString
                    Case 0
                        e0 = "0"
                    Case > 0
                        e0 = r.ToString
                End Select
            Case Else
                If r = 0 Then
                    e0 = "0"
                Else
                    If r < 0 Then
                        e0 = "-" & "#" & Math.Abs(r).ToString & "/" & t.ToString & "#"
                    Else
                        e0 = "#" & Math.Abs(r).ToString & "/" & t.ToString & "#"
                    End If
                End If
        End Select

        ' Repeats the same fraction-building steps for the second equation's outer coefficients z,
        ' y and f, with v as the divisor.
        r = z
        s = y
        t = f

        m = 1

        For n = 1 To 10
            If r Mod n = 0 And s Mod n = 0 And t Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        s = s / m
        t = t / m

        n = 1
        For k = 1 To 10
            If r Mod k = 0 And s Mod k = 0 Then
                n = k
            End If
        Next
        r = r / n
        s = s / n
        o = 1
        For l = 1 To 10
            If s Mod l = 0 And t Mod l = 0 Then
                o = l
            End If
        Next
        s = s / o
        t = t / o
        p = 1
        For k = 1 To 10
            If r Mod k = 0 And t Mod k = 0 Then
                p = k
            End If
        Next
        r = r / p
        t = t / p
        Select Case rnd.Next(0, 7)
            Case 0
                v = r * s * t * m * n * o * p
            Case 1
                v = r * m * n * o * p
            Case 2
                v = s * m * n * o * p
            Case 3
                v = t * m * n * o * p
            Case 4
                v = r * s * m * n * o * p
            Case 5
                v = r * t * m * n * o * p
            Case 6
                v = s * t * m * n * o * p
        End Select

        ' The x term outside the brackets is z/v. The factor before the brackets, k2, is y/v and
        ' is written as just a sign when it is ±1.
        r = z
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And q Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        q = q / m
        Select Case q
            Case 1
                Select Case r
                    Case < -1
                        x23 = r.ToString & x1
                    Case -1
                        x23 = "-" & x1
                    Case 1
                        x23 = x1
                    Case > 1
                        x23 = r.ToString & x1
                End Select
            Case Else
                If r < 0 Then
                    x23 = "-" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & x1
                Else
                    x23 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#" & x1
                End If
        End Select
        r = y
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And q Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        q = q / m
        Select Case q
            Case 1
                Select Case r
                    Case < -1
                        k2 = r.ToString
                    Case -1
                        k2 = "-"
                    Case 1
                        k2 = "+"
                    Case > 1
                        k2 = "+" & r.ToString
                End Select
            Case Else
                If r < 0 Then
                    k2 = "-" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    k2 = "+" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
        End Select
        ' Inside the brackets, w and x are shown undivided, so expanding y·(w·x + x·y) plus z·x
        ' gives back d·x + c·y.
        Select Case w
            Case < -1
                x22 = w.ToString & x1
            Case -1
                x22 = "-" & x1
            Case 1
                x22 = x1
            Case > 1
                x22 = w.ToString & x1
        End Select
        Select Case x
            Case < -1
                y22 = x.ToString & y1
            Case -1
                y22 = "-" & y1
            Case 1
                y22 = "+" & y1
            Case > 1
                y22 = "+" & x.ToString & y1
        End Select
        ' f is nonzero after every reduction, so only the negative and positive integer cases are
        ' needed here.
        r = f
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If

        m = 1

        For n = 1 To 1000
            If r Mod n = 0 And q Mod n = 0 Then
                m = n
            End If
        Next
        r = r / m
        q = q / m
        Select Case q
            Case 1
                Select Case r
                    Case < 0
                        e23 = r.ToString
                    Case > 0
                        e23 = r.ToString
                End Select
            Case Else
                If r < 0 Then
                    e23 = "-" & "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                Else
                    e23 = "#" & Math.Abs(r).ToString & "/" & q.ToString & "#"
                End If
        End Select

        ' The problem's first line is the rescaled first equation. The second line is the
        ' bracketed form, also divided by v.
        e21 = x21 & y21 & "=" & e0
        e22 = x23 & k2 & "(" & x22 & y22 & ")=" & e23


        ' The question and the answer are each stored as two lines joined by "\".
        monst0 = e21 & "\" & e22

        mkota0 = x01 & "\" & y01

        ' d and c are rebuilt from the reduced z, y, w and x, so the worked solution matches the
        ' equation shown.
        d = z + y * w
        c = y * x

        ' Eliminates x: the first equation is multiplied by k and the second by m, both taken from
        ' Smallbai(|a|, |d|). The rows are then subtracted ("-)") when a and d have the same sign
        ' and added ("+)") otherwise. The result line keeps only the y term and the constant.
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * k
            Case < -1
                x31 = (a * k).ToString & x1
            Case -1
                x31 = "-" & x1
            Case 1
                x31 = x1
            Case > 1
                x31 = (a * k).ToString & x1
        End Select
        Select Case b * k
            Case < -1
                y31 = (b * k).ToString & y1
            Case -1
                y31 = "-" & y1
            Case 1
                y31 = "+" & y1
            Case > 1
                y31 = "+" & (b * k).ToString & y1
        End Select
        e31 = (e * k).ToString
        m = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * m
            Case < -1
                x32 = (d * m).ToString & x1
            Case -1
                x32 = "-" & x1
            Case 1
                x32 = x1
            Case > 1
                x32 = (d * m).ToString & x1
        End Select
        Select Case c * m
            Case < -1
                y32 = (c * m).ToString & y1
            Case -1
                y32 = "-" & y1
            Case 1
                y32 = "+" & y1
            Case > 1
                y32 = "+" & (c * m).ToString & y1
        End Select
        e32 = (f * m).ToString
        If a * d > 0 Then
            x33 = "-)"
            n = k * b - m * c
            Select Case n
                Case < -1
                    y33 = (k * b - m * c).ToString & y1
                Case -1
                    y33 = "-" & y1
                Case 1
                    y33 = y1
                Case > 1
                    y33 = (k * b - m * c).ToString & y1
            End Select
            e33 = (e * k - f * m).ToString

        Else
            x33 = "+)"
            l = k * b + m * c
            Select Case l
                Case < -1
                    y33 = (k * b + m * c).ToString & y1
                Case -1
                    y33 = "-" & y1
                Case 1
                    y33 = y1
                Case > 1
                    y33 = (k * b + m * c).ToString & y1
            End Select
            e33 = (e * k + f * m).ToString
        End If
        ' Each term is padded to five characters so the two equations line up in columns. The
        ' result row is given five leading spaces so its y term sits under the y column.
        x31 = x31.PadLeft(5)
        y31 = y31.PadLeft(5)
        x32 = x32.PadLeft(5)
        y32 = y32.PadLeft(5)
        y33 = "     " & y33.PadLeft(5)

        ' The x-elimination is written as the scaled first row, the scaled second row, the
        ' operation sign, the combined row and the resulting y value, in that order.
        stkota0 = (x31 + y31 + "=" + e31 + "\" + x32 + y32 + "=" + e32 + "\" + x33 + "\" + y33 + "=" + e33 + "\" + y01)

        ' Eliminates y the same way, using multipliers j and l from Smallbai(|b|, |c|). The sign
        ' of b·c decides between subtracting and adding the rows, which leaves the x term and the
        ' constant.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case < -1
                x31 = (a * j).ToString & x1
            Case -1
                x31 = "-" & x1
            Case 1
                x31 = x1
            Case > 1
                x31 = (a * j).ToString & x1
        End Select
        Select Case b * j
            Case < -1
                y31 = (b * j).ToString & y1
            Case -1
                y31 = "-" & y1
            Case 1
                y31 = "+" & y1
            Case > 1
                y31 = "+" & (b * j).ToString & y1
        End Select
        e31 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case < -1
                x32 = (d * l).ToString & x1
            Case -1
                x32 = "-" & x1
            Case 1
                x32 = x1
            Case > 1
                x32 = (d * l).ToString & x1
        End Select
        Select Case c * l
            Case < -1
                y32 = (c * l).ToString & y1
            Case -1
                y32 = "-" & y1
            Case 1
                y32 = "+" & y1
            Case > 1
                y32 = "+" & (c * l).ToString & y1
        End Select
        e32 = (f * l).ToString
        If b * c > 0 Then
            x33 = "-)"
            m = j * a - l * d
            Select Case m
                Case < -1
                    y33 = (j * a - l * d).ToString & x1
                Case -1
                    y33 = "-" & x1
                Case 1
                    y33 = x1
                Case > 1
                    y33 = (j * a - l * d).ToString & x1
            End Select
            e33 = (e * j - f * l).ToString

        Else
            x33 = "+)"
            m = j * a + l * d
            Select Case m
                Case < -1
                    y33 = (j * a + l * d).ToString & x1
                Case -1
                    y33 = "-" & x1
                Case 1
                    y33 = x1
                Case > 1
                    y33 = (j * a + l * d).ToString & x1
            End Select
            e33 = (e * j + f * l).ToString
        End If

        x31 = x31.PadLeft(5)
        y31 = y31.PadLeft(5)
        x32 = x32.PadLeft(5)
        y32 = y32.PadLeft(5)
        ' Here the remaining term is x, so the five spaces go after it to keep it in the x column.
        y33 = y33.PadLeft(5) & "     "

        ' The y-elimination ends with the x value rather than the y value.
        stkota1 = (x31 + y31 + "=" + e31 + "\" + x32 + y32 + "=" + e32 + "\" + x33 + "\" + y33 + "=" + e33 + "\" + x01)

        ' The last worked step is the second equation multiplied out, shown under the rescaled
        ' first equation. Each uses integer coefficients written with the same sign rules.
        Select Case a
            Case < -1
                x11 = a.ToString & x1
            Case -1
                x11 = "-" & x1
            Case 1
                x11 = x1
            Case > 1
                x11 = a.ToString & x1
        End Select
        Select Case b
            Case < -1
                y11 = b.ToString & y1
            Case -1
                y11 = "-" & y1
            Case 1
                y11 = "+" & y1
            Case > 1
                y11 = "+" & b.ToString & y1
        End Select
        e1 = e.ToString
        Select Case d
            Case < -1
                x12 = d.ToString & x1
            Case -1
                x12 = "-" & x1
            Case 1
                x12 = x1
            Case > 1
                x12 = d.ToString & x1
        End Select
        Select Case c
            Case < -1
                y12 = c.ToString & y1
            Case -1
                y12 = "-" & y1
            Case 1
                y12 = "+" & y1
            Case > 1
                y12 = "+" & c.ToString & y1
        End Select
        e2 = f.ToString
        ' Both equations are stored as two "\"-joined lines using the reduced a, b, e, d, c and f.
        stkota2 = x11 & y11 & "=" & e1 & "\" & x12 & y12 & "=" & e2
    End Sub
End Class
