' Builds one random simultaneous-equations exercise together with its worked solution.
' Coefficients are drawn until the two-equation system has nonzero integer solutions smaller than
' 10 in magnitude. The equations are then rescaled: the first gets fractional coefficients, and
' the second is written as z·X + y(w·X + x·Y) = f. The problem goes to monst(0) and monst0, the
' answers to mkota0, and three solution steps to stkota0, stkota1 and stkota2, with "\" between
' lines and "#n/d#" around fractions. It uses the form's rnd, syoki and Smallbai, and each call
' overwrites those fields.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' The single-letter integers change roles. During the draw, a, b, e and d, c, f are the two
    ''' rows of the system; q, r, s, t, u, v and m, n, o, p are reused throughout as scratch
    ''' numerators, denominators and common factors.
    ''' </summary>
    Public Sub HoSiki16()
        Call syoki()
        miti(1) = 8

        monst(0) = "次の連立方程式を解きなさい。"
        Dim moji As Integer = 0
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer
        Dim g As Integer, h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, o As Integer, p As Integer, q As Integer, r As Integer, s As Integer, t As Integer, u As Integer, v As Integer, w As Integer, x As Integer, y As Integer, z As Integer
        Dim za As String = ""
        Dim zb As String = ""
        Dim zc As String
        Dim zd As String = ""
        Dim ze As String = ""
        Dim zf As String
        Dim zg As String = ""
        zf = ""
        zc = ""
        Dim zh As String = ""
        Dim zi As String, zj As String, zk As String, zl As String
        Dim zm As String = ""
        Dim zn As String = ""
        Dim zo As String = ""
        Dim zp As String = ""
        Dim zq As String = ""
        Dim zr As String = ""
        Dim zs As String = ""
        Dim zt As String, zu As String, zv As String
        Dim zw As String = ""
        zt = ""
        zu = ""
        zv = ""
        Dim zx As String, zy As String, zz As String, zaa As String, zab As String, zac As String, zad As String, zae As String
        Dim zaf As String = ""
        Dim zag As String = ""

        zi = ""
        zk = ""
        zj = ""
        zl = ""
        zaa = ""
        zx = ""
        zz = ""
        zy = ""
        zab = ""
        zad = ""
        zac = ""
        zae = ""

        ' ze and zf are the printed names of the two unknowns. In this method the Integer x is a
        ' coefficient inside the parentheses, not the unknown.
        ze = "x"
        zf = "y"
        ' Everything is redrawn until the test at the bottom holds, for the system a·X + b·Y = e
        ' and d·X + c·Y = f.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' d and c are the expanded coefficients of z·X + y(w·X + x·Y). Both must be nonzero so
            ' that each equation keeps both unknowns.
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
            ' Cramer's rule gives X = (e·c − b·f)/(a·c − b·d). For example, a=2, b=3, e=7, d=1,
            ' c=−1, f=1 gives r=−10 and q=−5. After the sign flip and the gcd of 5 this becomes
            ' r=2, q=1, so zi is "x=2".
            r = e * c - b * f
            q = a * c - b * d
            ' The denominator is made positive so that any sign sits in the numerator. A zero
            ' determinant leaves q at 0, and the loop test rejects it.
            If q < 0 Then
                q = -1 * q
                r = -1 * r
            End If
            ' m ends as the largest i up to 2000 that divides both values. If r is 0, every i
            ' divides it, so q reduces to 1 and zi becomes "x=0", which the loop rejects. The "/"
            ' result converts back to Integer exactly, because m divides both values.
            m = 1
            For i = 1 To 2000
                If r Mod i = 0 And q Mod i = 0 Then
                    m = i
                End If
            Next
            r = r / m
            q = q / m
            If q = 1 Then
                zi = "x=" + r.ToString
            Else
                If r < 0 Then
                    zi = "x=-#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
                Else
                    zi = "x=#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
                End If
            End If
            ' Y = (e·d − a·f)/(b·d − a·c). Here s is the negated determinant, so the same nonzero
            ' requirement applies.
            t = e * d - a * f
            s = b * d - a * c
            If s < 0 Then
                s = -1 * s
                t = -1 * t
            End If
            m = 1
            For j = 1 To 2000
                If t Mod j = 0 And s Mod j = 0 Then
                    m = j
                End If
            Next
            t = t / m
            s = s / m
            If s = 1 Then
                zj = "y=" + t.ToString
            Else
                If t < 0 Then
                    zj = "y=-#" + Math.Abs(t).ToString + "/" + s.ToString + "#"
                Else
                    zj = "y=#" + Math.Abs(t).ToString + "/" + s.ToString + "#"
                End If
            End If
        Loop Until a * c <> b * d And Math.Abs(r) < 10 And Math.Abs(t) < 10 And q = 1 And s = 1 And Math.Abs(y) <> 1 And zi <> "x=0" And zj <> "y=0"
        ' An accepted system has integer solutions X=r and Y=t with 0 < |r|, |t| < 10, and |y| ≠
        ' 1. a, b and e all lie in ±1..9, so dividing them by their largest common factor up to 10
        ' fully reduces equation 1 without changing its solution.
        r = a
        t = b
        q = e
        m = 1
        For i = 1 To 10
            If r Mod i = 0 And t Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        a = r / m
        b = t / m
        e = q / m
        ' Divisors equal to |y| are skipped, so y never reduces to ±1 and the parenthesised form
        ' keeps a visible multiplier. For example, z=4, y=2, f=6 leaves m=1.
        r = z
        t = y
        q = f
        m = 1
        For i = 1 To 10
            If r Mod i = 0 And t Mod i = 0 And q Mod i = 0 And Math.Abs(t) <> i Then
                m = i
            End If
        Next
        z = r / m
        y = t / m
        f = q / m
        ' w and x sit inside the parentheses multiplied by y. Dividing z, w, x and f together
        ' therefore keeps the second equation equivalent.
        r = z
        t = w
        q = x
        s = f
        m = 1
        For i = 1 To 10
            If r Mod i = 0 And t Mod i = 0 And q Mod i = 0 And s Mod i = 0 Then
                m = i
            End If
        Next
        z = r / m
        w = t / m
        x = q / m
        f = s / m
        ' a, b and e are split into factors: m common to all three, n shared by a and b, o by b
        ' and e, p by a and e. The leftovers r, u, t satisfy a = m·n·p·r, b = m·n·o·u and e =
        ' m·o·p·t. Since a, b, e were already reduced, m is 1 here.
        r = a
        u = b
        t = e
        m = 1
        For i = 1 To 10
            If r Mod i = 0 And u Mod i = 0 And t Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        u = u / m
        t = t / m
        n = 1
        For i = 1 To 10
            If r Mod i = 0 And u Mod i = 0 Then
                n = i
            End If
        Next
        r = r / n
        u = u / n
        o = 1
        For i = 1 To 10
            If u Mod i = 0 And t Mod i = 0 Then
                o = i
            End If
        Next
        u = u / o
        t = t / o
        p = 1
        For i = 1 To 10
            If r Mod i = 0 And t Mod i = 0 Then
                p = i
            End If
        Next
        r = r / p
        t = t / p
        ' rnd.Next(0, 7) yields 0 to 6, so every case assigns v, a nonzero product of factors that
        ' divides the equation into fractions. For example, a=6, b=4, e=9 gives n=2, p=3, r=1,
        ' u=2, t=3. Case 4 then gives v=12, and the equation becomes "#1/2#x+#1/3#y=#3/4#".
        Select Case (rnd.Next(0, 7))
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
        ' Each coefficient over v is reduced by the same gcd scan, with the sign moved to the
        ' numerator. A whole result prints as an integer, a coefficient of 1 drops its digit, and
        ' anything else prints as "#num/den#".
        r = a
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    za = r.ToString + ze
                Case -1
                    za = "-" + ze
                Case 1
                    za = ze
                Case Is > 1
                    za = r.ToString + ze
            End Select
        Else
            If r < 0 Then
                za = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + ze
            Else
                za = "#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + ze
            End If
        End If
        ' The second term carries an explicit "+" when positive, because it follows the first
        ' term.
        r = b
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    zb = r.ToString + zf
                Case -1
                    zb = "-" + zf
                Case 1
                    zb = "+" + zf
                Case Is > 1
                    zb = "+" + r.ToString + zf
            End Select
        Else
            If r < 0 Then
                zb = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + zf
            Else
                zb = "+#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + zf
            End If
        End If
        ' The right-hand constant gets no variable letter; otherwise it follows the same
        ' reduce-and-format steps.
        r = e
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < 0
                    zg = r.ToString
                Case 0
                    zg = "0"
                Case Is > 0
                    zg = r.ToString
            End Select
        Else
            If r = 0 Then
                zg = "0"
            Else
                If r < 0 Then
                    zg = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
                Else
                    zg = "#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
                End If
            End If
        End If
        ' The same factor split and random v are applied to the outer numbers z, y and f of the
        ' second equation. w and x stay integers inside the parentheses.
        r = z
        u = y
        t = f
        m = 1
        For i = 1 To 10
            If r Mod i = 0 And u Mod i = 0 And t Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        u = u / m
        t = t / m
        n = 1
        For i = 1 To 10
            If r Mod i = 0 And u Mod i = 0 Then
                n = i
            End If
        Next
        r = r / n
        u = u / n
        o = 1
        For i = 1 To 10
            If u Mod i = 0 And t Mod i = 0 Then
                o = i
            End If
        Next
        u = u / o
        t = t / o
        p = 1
        For i = 1 To 10
            If r Mod i = 0 And t Mod i = 0 Then
                p = i
            End If
        Next
        r = r / p
        t = t / p
        Select Case (rnd.Next(0, 7))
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
        r = z
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    zaa = r.ToString + ze
                Case -1
                    zaa = "-" + ze
                Case 1
                    zaa = ze
                Case Is > 1
                    zaa = r.ToString + ze
            End Select
        Else
            If r < 0 Then
                zaa = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + ze
            Else
                zaa = "#" + Math.Abs(r).ToString + "/" + q.ToString + "#" + ze
            End If
        End If
        ' This is the multiplier before "(". A value of ±1 prints only its sign, producing "+(" or
        ' "-(".
        r = y
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < -1
                    zx = r.ToString
                Case -1
                    zx = "-"
                Case 1
                    zx = "+"
                Case Is > 1
                    zx = "+" + r.ToString
            End Select
        Else
            If r < 0 Then
                zx = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
            Else
                zx = "+#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
            End If
        End If
        ' zz and zy form the parenthesised part. zz leads, so a positive value gets no "+".
        Select Case w
            Case Is < -1
                zz = w.ToString + ze
            Case -1
                zz = "-" + ze
            Case 1
                zz = ze
            Case Is > 1
                zz = w.ToString + ze
        End Select
        Select Case x
            Case Is < -1
                zy = x.ToString + zf
            Case -1
                zy = "-" + zf
            Case 1
                zy = "+" + zf
            Case Is > 1
                zy = "+" + x.ToString + zf
        End Select
        r = f
        q = v
        If q < 0 Then
            r = -1 * r
            q = -1 * q
        End If
        m = 1
        For i = 1 To 1000
            If r Mod i = 0 And q Mod i = 0 Then
                m = i
            End If
        Next
        r = r / m
        q = q / m
        If q = 1 Then
            Select Case r
                Case Is < 0
                    zh = r.ToString
                Case Is > 0
                    zh = r.ToString
            End Select
        Else
            If r < 0 Then
                zh = "-#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
            Else
                zh = "#" + Math.Abs(r).ToString + "/" + q.ToString + "#"
            End If
        End If
        ' Problem lines and answer lines are each joined with "\".
        zk = za + zb + "=" + zg
        zl = zaa + zx + "(" + zz + zy + ")=" + zh
        monst0 = zk + "\" + zl
        mkota0 = zi + "\" + zj
        ' d and c are recomputed because z, y, w, x and f were divided above. The elimination
        ' steps below work on this expanded form.
        d = z + y * w
        c = y * x
        ' To eliminate X, equation 1 is scaled by i and equation 2 by k, both derived from
        ' Smallbai of |a| and |d|. zt and zs hold the scaled constants.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                zm = (a * i).ToString + ze
            Case -1
                zm = "-" + ze
            Case 1
                zm = ze
            Case Is > 1
                zm = (a * i).ToString + ze
        End Select
        Select Case b * i
            Case Is < -1
                zn = (b * i).ToString + zf
            Case -1
                zn = "-" + zf
            Case 1
                zn = "+" + zf
            Case Is > 1
                zn = "+" + (b * i).ToString + zf
        End Select
        zt = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                zo = (d * k).ToString + ze
            Case -1
                zo = "-" + ze
            Case 1
                zo = ze
            Case Is > 1
                zo = (d * k).ToString + ze
        End Select
        Select Case c * k
            Case Is < -1
                zp = (c * k).ToString + zf
            Case -1
                zp = "-" + zf
            Case 1
                zp = "+" + zf
            Case Is > 1
                zp = "+" + (c * k).ToString + zf
        End Select
        zs = (f * k).ToString
        ' When a and d share a sign, the scaled rows are subtracted (shown as "-)"); otherwise
        ' they are added ("+)"). zv and zg hold the Y coefficient and constant that remain, and zj
        ' closes the step with Y's value.
        If a * d > 0 Then
            zd = "-)"
            Select Case (i * b - k * c)
                Case Is < -1
                    zv = (i * b - k * c).ToString + zf
                Case -1
                    zv = "-" + zf
                Case 1
                    zv = zf
                Case Is > 1
                    zv = (i * b - k * c).ToString + zf
            End Select
            zg = (e * i - f * k).ToString
        Else
            zd = "+)"
            Select Case (i * b + k * c)
                Case Is < -1
                    zv = (i * b + k * c).ToString + zf
                Case -1
                    zv = "-" + zf
                Case 1
                    zv = zf
                Case Is > 1
                    zv = (i * b + k * c).ToString + zf
            End Select
            zg = (e * i + f * k).ToString
        End If
        ' PadLeft(5) lines up the term columns. The five leading spaces put the remaining Y term
        ' under the Y column.
        zm = zm.PadLeft(5)
        zn = zn.PadLeft(5)
        zo = zo.PadLeft(5)
        zp = zp.PadLeft(5)
        zv = "     " + zv.PadLeft(5)
        stkota0 = zm + zn + "=" + zt + "\" + zo + zp + "=" + zs + "\" + zd + "\" + zv + "=" + zg + "\" + zj


        ' This mirrors the X elimination to remove Y, using j and l from Smallbai of |b| and |c|,
        ' and closes with zi.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case (a * j)
            Case Is < -1
                zm = (a * j).ToString + ze
            Case -1
                zm = "-" + ze
            Case 1
                zm = ze
            Case Is > 1
                zm = (a * j).ToString + ze
        End Select
        Select Case (b * j)
            Case Is < -1
                zn = (b * j).ToString + zf
            Case -1
                zn = "-" + zf
            Case 1
                zn = "+" + zf
            Case Is > 1
                zn = "+" + (b * j).ToString + zf
        End Select
        zt = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case (d * l)
            Case Is < -1
                zo = (d * l).ToString + ze
            Case -1
                zo = "-" + ze
            Case 1
                zo = ze
            Case Is > 1
                zo = (d * l).ToString + ze
        End Select
        Select Case (c * l)
            Case Is < -1
                zp = (c * l).ToString + zf
            Case -1
                zp = "-" + zf
            Case 1
                zp = "+" + zf
            Case Is > 1
                zp = "+" + (c * l).ToString + zf
        End Select
        zs = (f * l).ToString
        If b * c > 0 Then
            zd = "-)"
            Select Case (j * a - l * d)
                Case Is < -1
                    zv = (j * a - l * d).ToString + ze
                Case -1
                    zv = "-" + ze
                Case 1
                    zv = ze
                Case Is > 1
                    zv = (j * a - l * d).ToString + ze
            End Select
            zg = (e * j - f * l).ToString
        Else
            zd = "+)"
            Select Case (j * a + l * d)
                Case Is < -1
                    zv = (j * a + l * d).ToString + ze
                Case -1
                    zv = "-" + ze
                Case 1
                    zv = ze
                Case Is > 1
                    zv = (j * a + l * d).ToString + ze
            End Select
            zg = (e * j + f * l).ToString
        End If
        zm = zm.PadLeft(5)
        zn = zn.PadLeft(5)
        zo = zo.PadLeft(5)
        zp = zp.PadLeft(5)
        ' Trailing spaces keep the remaining X term in the X column.
        zv = zv.PadLeft(5) + "     "
        stkota1 = zm + zn + "=" + zt + "\" + zo + zp + "=" + zs + "\" + zd + "\" + zv + "=" + zg + "\" + zi

        ' stkota2 shows the system in expanded integer form, a·X + b·Y = e and d·X + c·Y = f,
        ' which is where both elimination steps start. zd, zc, zg and zh are reused here as plain
        ' buffers.
        Select Case a
            Case Is < -1
                za = a.ToString + ze
            Case -1
                za = "-" + ze
            Case 1
                za = ze
            Case Is > 1
                za = a.ToString + ze
        End Select
        Select Case b
            Case Is < -1
                zb = b.ToString + zf
            Case -1
                zb = "-" + zf
            Case 1
                zb = "+" + zf
            Case Is > 1
                zb = "+" + b.ToString + zf
        End Select
        zg = e.ToString
        Select Case d
            Case Is < -1
                zd = d.ToString + ze
            Case -1
                zd = "-" + ze
            Case 1
                zd = ze
            Case Is > 1
                zd = d.ToString + ze
        End Select
        Select Case c
            Case Is < -1
                zc = c.ToString + zf
            Case -1
                zc = "-" + zf
            Case 1
                zc = "+" + zf
            Case Is > 1
                zc = "+" + c.ToString + zf
        End Select
        zh = f.ToString
        stkota2 = za + zb + "=" + zg + "\" + zd + zc + "=" + zh
    End Sub

End Class
