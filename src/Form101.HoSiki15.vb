' Builds one random problem of two linear equations in x and y, written with brackets, along with
' its answer and three worked-solution strings. HoSiki15 draws integer coefficients until the
' system has a single solution whose reduced fractions stay small. It writes the equations into
' monst0 and the answer into mkota0. It then recomputes the standard-form coefficients and fills
' stkota0 (combining the x terms), stkota1 (combining the y terms) and stkota2 (both equations as
' ax+by=c). Rows inside each string are joined by a backslash, and a fraction is written as #n/d#.
Partial Public Class Form101
    Inherits Form

    Public Sub HoSiki15() '15、連立方程式
        Call syoki()
        miti(1) = 8
        ' monst(0) receives the instruction line, which reads "Solve the following simultaneous
        ' equations."
        monst(0) = "次の連立方程式を解きなさい。"

        Dim j2, k2, x, y, p, c2, d2, e2, f2, g, a2, b2, i, j, k, h As Integer
        Dim sx, sy, tx, ty, u1x, u1y, u2x, u2y, u3x, u3y As Integer
        Dim a00, b00, c00, d00, x00, y00 As String
        Dim p1, p2, pp As String
        a00 = ""
        b00 = ""
        c00 = ""
        d00 = ""
        h = 0
        Dim t, u, rr As String
        t = "" : u = "" : rr = ""
        p1 = "" : p2 = "" : pp = ""
        Dim q9, r9, s9 As String
        q9 = "" : r9 = "" : s9 = ""
        Dim w1, w2, w3 As String
        w1 = "" : w2 = "" : w3 = ""
        Dim a1, a21, a22, a23, a24, a25, a26 As String : a1 = "" : a21 = "" : a22 = "" : a23 = "" : a24 = "" : a25 = "" : a26 = ""
        Dim a27, a28, a29, a210 As String : a27 = "" : a28 = "" : a29 = "" : a210 = ""
        x00 = "x" : y00 = "y"

        ' The outer loop draws again until the reduced x and y answers have denominators below 11
        ' and numerators below 10 in size, so a solution such as 7/3 is kept and 25/13 is not.
        Do
            ' The middle loop repeats both coefficient draws until the determinant a2·d2−b2·c2 is
            ' nonzero, which gives the system exactly one solution.
            Do
                Do
                    ' Each coefficient is 1 to 9 in size and is made negative on a coin flip, so
                    ' it is never zero.
                    sx = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then sx = -1 * sx
                    sy = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then sy = -1 * sy
                    tx = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then tx = -1 * tx
                    ty = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then ty = -1 * ty

                    ' The first equation, sx·x+sy·y = tx(x+ty·y)+e2, expands to a2·x+b2·y=e2. For
                    ' example, sx=5, tx=2, sy=3, ty=-1 gives 3x+5y=e2.
                    a2 = sx - tx
                    b2 = sy - ty * tx
                Loop Until a2 <> 0 And b2 <> 0

                Do
                    u1x = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u1x = -1 * u1x
                    u1y = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u1y = -1 * u1y
                    u2x = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u2x = -1 * u2x
                    u2y = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u2y = -1 * u2y
                    u3x = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u3x = -1 * u3x
                    u3y = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then u3y = -1 * u3y

                    ' The second equation, u1x(u1y·x+u2x·y) = u2y(u3x·x+u3y·y)+f2, expands to
                    ' c2·x+d2·y=f2.
                    c2 = u1x * u1y - u2y * u3x
                    d2 = u1x * u2x - u2y * u3y
                Loop Until c2 <> 0 And d2 <> 0
            Loop Until a2 * d2 <> c2 * b2

            Do
                ' The constants range from -30 to 29, and zero is excluded.
                e2 = rnd.Next(0, 60) - 30
                f2 = rnd.Next(0, 60) - 30
            Loop Until e2 <> 0 And f2 <> 0

            ' By Cramer's rule, x = (e2·d2−b2·f2)/(a2·d2−b2·c2).
            i = e2 * d2 - b2 * f2
            j2 = a2 * d2 - b2 * c2

            ' Both statements after Then run only when the condition holds, so the sign moves to
            ' the numerator. For example, i=6 and j2=-4 become i=-6 and j2=4.
            If j2 < 0 Then j2 = -1 * j2 : i = -1 * i

            ' p ends as the largest x up to j2 that divides both values. When i is 0 every x
            ' divides it, so j2 reduces to 1 and the answer prints as "x=0".
            p = 1
            For x = 1 To j2
                If i Mod x = 0 And j2 Mod x = 0 Then p = x
            Next
            ' p divides both values exactly, so the division loses nothing. For example, -6/4 with
            ' p=2 becomes -3/2 and prints as "x=-#3/2#".
            i = i / p
            j2 = j2 / p

            If j2 = 1 Then
                a1 = "x=" & i.ToString
            Else
                If i < 0 Then
                    a1 = "x=-#" & Math.Abs(i).ToString & "/" & j2.ToString & "#"
                Else
                    a1 = "x=#" & Math.Abs(i).ToString & "/" & j2.ToString & "#"
                End If
            End If


            ' y uses the same determinant with its sign flipped, g = b2·c2−a2·d2. The step below
            ' normalises the sign the same way it does for x.
            k2 = e2 * c2 - a2 * f2
            g = b2 * c2 - a2 * d2

            If g < 0 Then g = -1 * g : k2 = -1 * k2

            p = 1
            For x = 1 To g
                If k2 Mod x = 0 And g Mod x = 0 Then p = x
            Next
            k2 = k2 / p
            g = g / p

            If g = 1 Then
                rr = "y=" & k2.ToString
            Else
                If k2 < 0 Then
                    rr = "y=-#" & Math.Abs(k2).ToString & "/" & g.ToString & "#"
                Else
                    rr = "y=#" & Math.Abs(k2).ToString & "/" & g.ToString & "#"
                End If
            End If

        Loop Until a2 * d2 <> b2 * c2 And j2 < 11 And g < 11 And Math.Abs(i) < 10 And Math.Abs(k2) < 10

        ' Dividing u1x, u2y and f2 by a shared factor divides c2, d2 and f2 alike, because every
        ' term of c2 and d2 contains u1x or u2y. The second equation is therefore scaled and the
        ' answer already found still holds. The factor must divide u1x, which is at most 9, so
        ' checking up to 20 is enough.
        i = u1x
        k = u2y
        j2 = f2
        p = 1

        For x = 1 To 20
            If i Mod x = 0 And k Mod x = 0 And j2 Mod x = 0 Then p = x
        Next

        u1x = i / p
        u2y = k / p
        f2 = j2 / p


        i = u1y
        k2 = u2x
        k = u3x
        j = u3y
        g = f2
        p = 1

        For x = 1 To 20
            ' Every product in c2 and d2 also contains one of u1y, u2x, u3x or u3y, so a factor
            ' common to these four and f2 scales the whole second equation again.
            If i Mod x = 0 And i Mod x = 0 And k2 Mod x = 0 And
                k Mod x = 0 And j Mod x = 0 And g Mod x = 0 Then p = x
        Next

        u1y = i / p : u2x = k2 / p : u3x = k / p : u3y = j / p : f2 = g / p

        ' a2 = sx−tx and b2 = sy−ty·tx, so a factor shared by sx, sy, tx and e2 scales the first
        ' equation. ty stays as it is because it appears only multiplied by tx.
        i = sx
        y = sy
        k2 = tx
        g = e2
        p = 1

        For x = 1 To 20
            If i Mod x = 0 And k2 Mod x = 0 And y Mod x = 0 And g Mod x = 0 Then p = x
        Next

        sx = i / p : sy = y / p : tx = k2 / p : e2 = g / p

        ' Each term follows the same display rule: a coefficient of ±1 shows only its sign, and
        ' every term after the first gets an explicit "+". A multiplier in front of a bracket (w1,
        ' w2, w3) shows no variable.
        Select Case sx
            Case Is < -1
                q9 = sx.ToString & x00
            Case -1
                q9 = "-" & x00
            Case 1
                q9 = x00
            Case Is > 1
                q9 = sx.ToString & x00
        End Select


        Select Case sy
            Case Is < -1
                r9 = sy.ToString & y00
            Case -1
                r9 = "-" & y00
            Case 1
                r9 = "+" & y00
            Case Is > 1
                r9 = "+" & sy.ToString & y00
        End Select

        Select Case u1x
            Case Is < -1
                w1 = u1x.ToString
            Case -1
                w1 = "-"
            Case 1
                w1 = ""
            Case Is > 1
                w1 = u1x.ToString
        End Select

        Select Case u2x
            Case Is < -1
                s9 = u2x.ToString & y00
            Case -1
                s9 = "-" & y00
            Case 1
                s9 = "+" & y00
            Case Is > 1
                s9 = "+" & u2x.ToString & y00
        End Select

        Select Case tx
            Case Is < -1
                w2 = tx.ToString
            Case -1
                w2 = "-"
            Case 1
                w2 = ""
            Case Is > 1
                w2 = tx.ToString
        End Select

        Select Case ty
            Case Is < -1
                t = ty.ToString & y00
            Case -1
                t = "-" & y00
            Case 1
                t = "+" & y00
            Case Is > 1
                t = "+" & ty.ToString & y00
        End Select

        Select Case u2y
            Case Is < -1
                w3 = u2y.ToString
            Case -1
                w3 = "-"
            Case 1
                w3 = ""
            Case Is > 1
                w3 = u2y.ToString
        End Select

        Select Case u1y
            Case Is < -1
                u = u1y.ToString & x00
            Case -1
                u = "-" & x00
            Case 1
                u = x00
            Case Is > 1
                u = u1y.ToString & x00
        End Select

        Select Case u3x
            Case Is < -1
                p1 = u3x.ToString & x00
            Case -1
                p1 = "-" & x00
            Case 1
                p1 = x00
            Case Is > 1
                p1 = u3x.ToString & x00
        End Select

        Select Case u3y
            Case Is < -1
                p2 = u3y.ToString & y00
            Case -1
                p2 = "-" & y00
            Case 1
                p2 = "+" & y00
            Case Is > 1
                p2 = "+" & u3y.ToString & y00
        End Select

        ' After the reductions the constants are still nonzero, because each divisor was taken
        ' from their own values.
        Select Case e2
            Case Is < 0
                a21 = e2.ToString
            Case 0
                a21 = ""
            Case Is > 0
                a21 = "+" & e2.ToString
        End Select
        Select Case f2
            Case Is < 0
                a22 = f2.ToString
            Case 0
                a22 = ""
            Case Is > 0
                a22 = "+" & f2.ToString
        End Select
        ' The equations must be assembled before this point, because a26 and a21 are reused below
        ' for the solution steps.
        a26 = q9 & r9 & "=" & w2 & "(x" & t & ")" & a21
        a27 = w1 & "(" & u & s9 & ")" & "=" & w3 & "(" & p1 & p2 & ")" & a22
        monst0 = a26 & "\" & a27

        mkota0 = a1 & "\" & rr

        'stkota0
        a2 = sx - tx
        ' The standard-form coefficients are recomputed from the reduced values. They are smaller
        ' than before the reductions, but the system keeps the same solution.
        b2 = sy - ty * tx
        c2 = u1x * u1y - u2y * u3x
        d2 = u1x * u2x - u2y * u3y

        ' h and i are the multipliers applied to the first and second equations. Both come from
        ' the same Smallbai result, divided by |a2| and |c2| respectively.
        h = Smallbai(Math.Abs(a2), Math.Abs(c2)) / Math.Abs(a2)

        Select Case a2 * h
            Case Is < -1
                a23 = (a2 * h).ToString & x00
            Case -1
                a23 = "-" & x00
            Case 1
                a23 = x00
            Case Is > 1
                a23 = (a2 * h).ToString & x00
        End Select

        Select Case b2 * h
            Case Is < -1
                a24 = (b2 * h).ToString & y00
            Case -1
                a24 = "-" & y00
            Case 1
                a24 = "+" & y00
            Case Is > 1
                a24 = "+" & (b2 * h).ToString & y00
        End Select

        a29 = (e2 * h).ToString

        i = Smallbai(Math.Abs(a2), Math.Abs(c2)) / Math.Abs(c2)

        Select Case c2 * i
            Case Is < -1
                a25 = (c2 * i).ToString & x00
            Case -1
                a25 = "-" & x00
            Case 1
                a25 = x00
            Case Is > 1
                a25 = (c2 * i).ToString & x00
        End Select

        Select Case d2 * i
            Case Is < -1
                a26 = (d2 * i).ToString & y00
            Case -1
                a26 = "-" & y00
            Case 1
                a26 = "+" & y00
            Case Is > 1
                a26 = "+" & (d2 * i).ToString & y00
        End Select

        a210 = (f2 * i).ToString

        ' When a2 and c2 share a sign, the scaled rows are subtracted and labelled "-)". Otherwise
        ' they are added and labelled "+)". a28 holds the resulting y term and a21 the resulting
        ' constant.
        If a2 * c2 > 0 Then

            pp = "-)"

            Select Case h * b2 - i * d2
                Case Is < -1
                    a28 = (h * b2 - i * d2).ToString & y00
                Case -1
                    a28 = "-" & y00
                Case 1
                    a28 = y00
                Case Is > 1
                    a28 = (h * b2 - i * d2).ToString & y00
            End Select

            a21 = (e2 * h - f2 * i).ToString
        Else
            pp = "+)"

            Select Case h * b2 + i * d2
                Case Is < -1
                    a28 = (h * b2 + i * d2).ToString & y00
                Case -1
                    a28 = "-" & y00
                Case 1
                    a28 = y00
                Case Is > 1
                    a28 = (h * b2 + i * d2).ToString & y00
            End Select

            a21 = (e2 * h + f2 * i).ToString

        End If

        a23 = a23.PadLeft(5) : a24 = a24.PadLeft(5) : a25 = a25.PadLeft(5)
        ' Each term is padded to width 5 so the rows line up in columns. The combined row gets
        ' five extra leading spaces so its y term sits under the y column.
        a26 = a26.PadLeft(5) : a28 = "     " & a28.PadLeft(5)

        ' The rows are the scaled first equation, the scaled second equation, the operation label,
        ' the combined equation, and then the y answer.
        stkota0 = a23 & a24 & "=" & a29 & "\" & a25 & a26 & "=" & a210 & "\" & pp & "\" & a28 & "=" & a21 & "\" & rr

        'stkota1
        h = Smallbai(Math.Abs(b2), Math.Abs(d2)) / Math.Abs(b2)

        ' The same steps are repeated with multipliers built from b2 and d2, so the y terms are
        ' combined and the x term remains.
        Select Case a2 * h
            Case Is < -1
                a23 = (a2 * h).ToString & x00
            Case -1
                a23 = "-" & x00
            Case 1
                a23 = x00
            Case Is > 1
                a23 = (a2 * h).ToString & x00
        End Select

        Select Case b2 * h
            Case Is < -1
                a24 = (b2 * h).ToString & y00
            Case -1
                a24 = "-" & y00
            Case 1
                a24 = "+" & y00
            Case Is > 1
                a24 = "+" & (b2 * h).ToString & y00
        End Select

        a29 = (e2 * h).ToString

        i = Smallbai(Math.Abs(b2), Math.Abs(d2)) / Math.Abs(d2)

        Select Case c2 * i
            Case Is < -1
                a25 = (c2 * i).ToString & x00
            Case -1
                a25 = "-" & x00
            Case 1
                a25 = x00
            Case Is > 1
                a25 = (c2 * i).ToString & x00
        End Select

        Select Case d2 * i
            Case Is < -1
                a26 = (d2 * i).ToString & y00
            Case -1
                a26 = "-" & y00
            Case 1
                a26 = "+" & y00
            Case Is > 1
                a26 = "+" & (d2 * i).ToString & y00
        End Select

        a210 = (f2 * i).ToString

        ' The sign rule here uses b2 and d2: subtraction when they share a sign, addition
        ' otherwise.
        If b2 * d2 > 0 Then

            pp = "-)"

            Select Case h * a2 - i * c2
                Case Is < -1
                    a28 = (h * a2 - i * c2).ToString & x00
                Case -1
                    a28 = "-" & x00
                Case 1
                    a28 = x00
                Case Is > 1
                    a28 = (h * a2 - i * c2).ToString & x00
            End Select

            a21 = (e2 * h - f2 * i).ToString
        Else
            pp = "+)"

            Select Case h * a2 + i * c2
                Case Is < -1
                    a28 = (h * a2 + i * c2).ToString & x00
                Case -1
                    a28 = "-" & x00
                Case 1
                    a28 = x00
                Case Is > 1
                    a28 = (h * a2 + i * c2).ToString & x00
            End Select

            a21 = (e2 * h + f2 * i).ToString

        End If

        a23 = a23.PadLeft(5) : a24 = a24.PadLeft(5) : a25 = a25.PadLeft(5)
        ' The combined x row is padded on the right instead of the left, so it stays in the x
        ' column.
        a26 = a26.PadLeft(5) : a28 = a28.PadLeft(5) & "     "

        ' This string ends with the x answer a1, because the combined row solves for x.
        stkota1 = a23 & a24 & "=" & a29 & "\" & a25 & a26 & "=" & a210 & "\" & pp & "\" & a28 & "=" & a21 & "\" & a1

        ' stkota2 repeats both equations in plain a·x+b·y=c form, using the reduced coefficients.
        Select Case a2
            Case Is < -1
                a00 = a2.ToString & x00
            Case -1
                a00 = "-" & x00
            Case 1
                a00 = x00
            Case Is > 1
                a00 = a2.ToString & x00
        End Select

        Select Case b2
            Case Is < -1
                b00 = b2.ToString & y00
            Case -1
                b00 = "-" & y00
            Case 1
                b00 = "+" & y00
            Case Is > 1
                b00 = "+" & b2.ToString & y00
        End Select

        a23 = e2.ToString

        Select Case c2
            Case Is < -1
                c00 = c2.ToString & x00
            Case -1
                c00 = "-" & x00
            Case 1
                c00 = x00
            Case Is > 1
                c00 = c2.ToString & x00
        End Select

        Select Case d2
            Case Is < -1
                d00 = d2.ToString & y00
            Case -1
                d00 = "-" & y00
            Case 1
                d00 = "+" & y00
            Case Is > 1
                d00 = "+" & d2.ToString & y00
        End Select

        a24 = f2.ToString

        stkota2 = a00 & b00 & "=" & a23 & "\" & c00 & d00 & "=" & a24

    End Sub
End Class
