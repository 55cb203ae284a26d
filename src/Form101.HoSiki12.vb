' Builds one random practice problem of two linear equations in x and y, where the second equation
' has a bracket to expand. It fills shared strings with the problem text, its answer and the
' worked steps. A retry loop draws coefficients, solves the system by Cramer's rule, and keeps
' only systems with a nonzero determinant and small reduced fractions. The surviving coefficients
' are then divided by small common factors and turned into text. Results go to miti(1), monst(0),
' monst0, mkota0 and stkota0 to stkota2, with a backslash separating rows inside each string.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    Public Sub HoSiki12()
        Call syoki()
        miti(1) = 7


        monst(0) = "次の連立方程式を解きなさい。"


        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u As Integer
        Dim A0 As String = ""
        Dim B0 As String = ""
        Dim C0 As String = ""
        Dim D0 As String = ""
        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""
        Dim A5 As String = ""
        Dim A6 As String = ""
        Dim A7 As String = ""
        Dim A8, A9, AA As String
        Dim AB As String = ""
        Dim B8, B9, BA As String
        Dim C1 As String
        Dim C2 As String
        Dim C3 As String
        Dim C4 As String
        A0 = ""
        B0 = ""
        C0 = ""
        D0 = ""
        A8 = ""
        AA = ""
        A9 = ""
        BA = ""
        Dim D1, D2, D3 As String
        Dim D4 As String = ""
        D1 = ""
        D2 = ""
        D3 = ""
        D4 = ""
        ' C1 and C2 are the variable letters that every term formatter below appends.
        C1 = "x"
        C2 = "y"

        ' The outer loop repeats until the determinant is nonzero, both reduced denominators are
        ' below 11 and both reduced numerators are below 10 in size.
        Do
            ' The second equation is s*x + r*(u*x + t*y) = f, so its expanded x and y coefficients
            ' are d = s + r*u and c = r*t. The values a, b, s, r, u and t are nonzero and lie in
            ' -9..9, while e and f lie in -29..29. The inner loop redraws until neither expanded
            ' coefficient is zero.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b

                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then s = -1 * s

                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then r = -1 * r

                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then u = -1 * u

                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then t = -1 * t

                ' Example: s=1, r=2, u=1, t=1 gives d=3 and c=2, so x+2(x+y) expands to 3x+2y.
                d = s + r * u

                c = r * t
                e = rnd.Next(1, 60) - 30
                f = rnd.Next(1, 60) - 30
            Loop Until d <> 0 And c <> 0



            ' This is Cramer's rule for x: the numerator is e*c - b*f and the determinant is a*c -
            ' b*d. Any minus sign is moved onto the numerator so that the denominator n stays
            ' positive.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            ' m ends as the largest i up to 2000 that divides both values. The size of n is at
            ' most 729+810, so m is always their full common divisor. When o is 0, every i divides
            ' o, so m becomes n and the answer prints as x=0.
            m = 1
            For i = 1 To 2000
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next
            o = o / m
            n = n / m

            ' A whole answer prints plainly. Otherwise the fraction is wrapped in # marks with any
            ' minus sign placed outside, so o=-3, n=4 gives x=-#3/4#.
            If n = 1 Then
                A8 = "x=" & o.ToString
            Else
                If o < 0 Then
                    A8 = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    A8 = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If


            ' For y, the numerator is e*d - a*f and the denominator is b*d - a*c, the negated x
            ' determinant. Example: a=2, b=3, e=5, d=3, c=2, f=5 gives n=-5 and o=-5, which flip
            ' to 5 and 5 for x=1, and p=5, q=5 for y=1.
            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            m = 1
            For j = 1 To 2000
                If q Mod j = 0 And p Mod j = 0 Then m = j
            Next
            q = q / m
            p = p / m
            If p = 1 Then
                A9 = "y=" & q.ToString
            Else
                If q < 0 Then
                    A9 = "y=-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    A9 = "y=#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10


        ' Divides a, b and e by their largest common divisor up to 10. Since a and b are at most 9
        ' in size, this is their full common divisor, and the solution is unchanged. Each m
        ' divides exactly, so the Double produced by / converts back to Integer without rounding.
        o = a
        q = b
        n = e
        m = 1
        For i = 1 To 10
            If o Mod i = 0 And q Mod i = 0 And n Mod i = 0 Then m = i
        Next
        a = o / m
        b = q / m
        e = n / m

        ' Dividing s, r and f together keeps the bracketed equation equivalent.
        o = s
        q = r
        n = f
        m = 1
        For j = 1 To 10
            If o Mod j = 0 And q Mod j = 0 And n Mod j = 0 Then m = j
        Next
        s = o / m
        r = q / m
        f = n / m

        ' Dividing s, u, t and f together also keeps the equation equivalent while r is left
        ' alone, because u and t sit inside the bracket that r multiplies.
        o = s
        q = u
        n = t
        p = f
        m = 1
        For k = 1 To 10
            If o Mod k = 0 And q Mod k = 0 And n Mod k = 0 And p Mod k = 0 Then m = k
        Next
        s = o / m
        u = q / m
        t = n / m
        f = p / m


        ' A leading term gets no plus sign, a coefficient of 1 shows as the bare letter, and -1
        ' shows as a minus sign. A value of 0 matches no case, but a is never zero here.
        Select Case a
            Case Is < -1
                A0 = a.ToString & C1
            Case Is = -1
                A0 = "-" & C1
            Case 1
                A0 = C1
            Case Is > 1
                A0 = a.ToString & C1
        End Select

        ' A non-leading term carries an explicit plus when positive.
        Select Case b
            Case Is < -1
                B0 = b.ToString & C2
            Case Is = -1
                B0 = "-" & C2
            Case Is = 1
                B0 = "+" & C2
            Case Is > 1
                B0 = "+" & b.ToString & C2
        End Select

        Select Case s
            Case Is < -1
                D1 = s.ToString & C1
            Case Is = -1
                D1 = "-" & C1
            Case 1
                D1 = C1
            Case Is > 1
                D1 = s.ToString & C1
        End Select

        ' D2 is r with no letter, placed before the bracket, so r=1 prints + and r=-1 prints -, as
        ' in x+(x+y)=5.
        Select Case r
            Case Is < -1
                D2 = r.ToString
            Case Is = -1
                D2 = "-"
            Case 1
                D2 = "+"
            Case Is > 1
                D2 = "+" & r.ToString
        End Select

        Select Case u
            Case Is < -1
                D3 = u.ToString & C1
            Case Is = -1
                D3 = "-" & C1
            Case 1
                D3 = C1
            Case Is > 1
                D3 = u.ToString & C1
        End Select

        Select Case t
            Case Is < -1
                D4 = t.ToString & C2
            Case Is = -1
                D4 = "-" & C2
            Case Is = 1
                D4 = "+" & C2
            Case Is > 1
                D4 = "+" & t.ToString & C2
        End Select

        C0 = e.ToString
        D0 = f.ToString


        ' The two equations appear in random order; the answer strings do not depend on that
        ' order.
        If rnd.Next(0, 2) < 1 Then
            B8 = A0 & B0 & "=" & C0
            BA = D1 & D2 & "(" & D3 & D4 & ")" & "=" & D0
        Else
            BA = A0 & B0 & "=" & C0
            B8 = D1 & D2 & "(" & D3 & D4 & ")" & "=" & D0
        End If


        ' The problem string holds the two equations, and the answer string holds x then y.
        monst0 = B8 & "\" & BA
        mkota0 = A8 & "\" & A9


        ' d and c are recomputed because s, r, u and t may have been divided above. The worked
        ' steps use this expanded second equation.
        d = s + r * u
        c = r * t

        ' i scales the first equation and k scales the expanded second one. The combined row is
        ' written with only a y term, so x drops out when a*i and d*k have equal size.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        Select Case a * i
            Case Is < -1
                A1 = (a * i).ToString & C1
            Case Is = -1
                A1 = "-" & C1
            Case 1
                A1 = C1
            Case Is > 1
                A1 = (a * i).ToString & C1
        End Select

        Select Case b * i
            Case Is < -1
                A2 = (b * i).ToString & C2
            Case Is = -1
                A2 = "-" & C2
            Case Is = 1
                A2 = "+" & C2
            Case Is > 1
                A2 = "+" & (b * i).ToString & C2
        End Select


        A7 = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                A3 = (d * k).ToString & C1
            Case Is = -1
                A3 = "-" & C1
            Case 1
                A3 = C1
            Case Is > 1
                A3 = (d * k).ToString & C1
        End Select

        Select Case c * k
            Case Is < -1
                A4 = (c * k).ToString & C2
            Case Is = -1
                A4 = "-" & C2
            Case Is = 1
                A4 = "+" & C2
            Case Is > 1
                A4 = "+" & (c * k).ToString & C2
        End Select

        A5 = (f * k).ToString


        ' If the x coefficients have like signs, the scaled rows are subtracted; if unlike, they
        ' are added. AA and AB then hold the combined y coefficient and constant.
        If a * d > 0 Then
            A6 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    AA = (i * b - k * c).ToString & C2
                Case Is = -1
                    AA = "-" & C2
                Case 1
                    AA = C2
                Case Is > 1
                    AA = (i * b - k * c).ToString & C2
            End Select

            AB = (e * i - f * k).ToString

        Else
            A6 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    AA = (i * b + k * c).ToString & C2
                Case Is = -1
                    AA = "-" & C2
                Case 1
                    AA = C2
                Case Is > 1
                    AA = (i * b + k * c).ToString & C2
            End Select

            AB = (e * i + f * k).ToString
        End If

        ' Each term is padded to five characters so the rows line up in columns. The five leading
        ' spaces on AA put the lone y term under the y column.
        A1 = A1.PadLeft(5)
        A2 = A2.PadLeft(5)
        A3 = A3.PadLeft(5)
        A4 = A4.PadLeft(5)
        AA = "     " & AA.PadLeft(5)

        ' The rows are the scaled first equation, the scaled second equation, the operator, the
        ' combined row and the y answer.
        stkota0 = A1 & A2 & "=" & A7 & "\" & A3 & A4 & "=" & A5 & "\" & A6 & "\" & AA & "=" & AB & "\" & A9


        ' This second worked solution mirrors the first with the roles swapped. j and l scale by
        ' the y coefficients b and c, the combined row carries only an x term, and the rows end
        ' with the x answer.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                A1 = (a * j).ToString & C1
            Case Is = -1
                A1 = "-" & C1
            Case 1
                A1 = C1
            Case Is > 1
                A1 = (a * j).ToString & C1
        End Select

        Select Case b * j
            Case Is < -1
                A2 = (b * j).ToString & C2
            Case Is = -1
                A2 = "-" & C2
            Case Is = 1
                A2 = "+" & C2
            Case Is > 1
                A2 = "+" & (b * j).ToString & C2
        End Select

        A7 = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                A3 = (d * l).ToString & C1
            Case Is = -1
                A3 = "-" & C1
            Case 1
                A3 = C1
            Case Is > 1
                A3 = (d * l).ToString & C1
        End Select

        Select Case c * l
            Case Is < -1
                A4 = (c * l).ToString & C2
            Case Is = -1
                A4 = "-" & C2
            Case Is = 1
                A4 = "+" & C2
            Case Is > 1
                A4 = "+" & (c * l).ToString & C2
        End Select

        A5 = (f * l).ToString


        If b * c > 0 Then
            A6 = "-)"

            Select Case j * a - l * d
                Case Is < -1
                    AA = (j * a - l * d).ToString & C1
                Case Is = -1
                    AA = "-" & C1
                Case 1
                    AA = C1
                Case Is > 1
                    AA = (j * a - l * d).ToString & C1
            End Select

            AB = (e * j - f * l).ToString

        Else
            A6 = "+)"

            Select Case j * a + l * d
                Case Is < -1
                    AA = (j * a + l * d).ToString & C1
                Case Is = -1
                    AA = "-" & C1
                Case 1
                    AA = C1
                Case Is > 1
                    AA = (j * a + l * d).ToString & C1
            End Select

            AB = (e * j + f * l).ToString
        End If

        A1 = A1.PadLeft(5)
        A2 = A2.PadLeft(5)
        A3 = A3.PadLeft(5)
        A4 = A4.PadLeft(5)
        ' Trailing spaces keep the lone x term in the x column.
        AA = AA.PadLeft(5) & "     "
        stkota1 = A1 & A2 & "=" & A7 & "\" & A3 & A4 & "=" & A5 & "\" & A6 & "\" & AA & "=" & AB & "\" & A8

        ' stkota2 restates the reduced first equation beside the expanded second. It reuses A8 and
        ' A9 as term strings after the answers have already been copied into mkota0 and stkota1.
        Select Case a
            Case Is < -1
                A0 = a.ToString & C1
            Case Is = -1
                A0 = "-" & C1
            Case 1
                A0 = C1
            Case Is > 1
                A0 = a.ToString & C1
        End Select

        Select Case b
            Case Is < -1
                B0 = b.ToString & C2
            Case Is = -1
                B0 = "-" & C2
            Case Is = 1
                B0 = "+" & C2
            Case Is > 1
                B0 = "+" & b.ToString & C2
        End Select

        C0 = e.ToString

        Select Case d
            Case Is < -1
                A8 = d.ToString & C1
            Case Is = -1
                A8 = "-" & C1
            Case 1
                A8 = C1
            Case Is > 1
                A8 = d.ToString & C1
        End Select

        Select Case c
            Case Is < -1
                A9 = c.ToString & C2
            Case Is = -1
                A9 = "-" & C2
            Case Is = 1
                A9 = "+" & C2
            Case Is > 1
                A9 = "+" & c.ToString & C2
        End Select

        D0 = f.ToString

        stkota2 = A0 & B0 & "=" & C0 & "\" & A8 & A9 & "=" & D0
    End Sub
End Class
