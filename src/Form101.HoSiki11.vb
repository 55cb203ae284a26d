' Builds one random simultaneous-equations exercise and stores its text in form fields: the
' problem (monst0), the answer (mkota0), and three worked-step blocks (stkota0, stkota1, stkota2).
' HoSiki11 first draws integer coefficients for a·x + b·y = e and d·x + c·y = f. It retries until
' the system has a unique solution with small reduced fractions. It then writes the first equation
' with decimal coefficients (everything over 10) and the second with fraction coefficients over a
' random denominator t. The step blocks show both equations cleared to integers, x eliminated to
' reach y, and y eliminated to reach x. Lines inside each string are separated by "\", and
' fractions are written as "#num/den#".
Option Strict Off
Option Explicit On

Imports System.Math 'Mathクラスのメソッドを直接呼び出せるようにする

Partial Public Class Form101
	Inherits System.Windows.Forms.Form
	
	

    Public Sub HoSiki11()
        Call syoki()

        miti(1) = 7 '難易度設定

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c As Integer '乱数
        Dim d, e, f As Integer '乱数
        Dim i, j, k, l, m, p, s, t, u, v, x, db, nb As Integer
        Dim w As Integer
        Dim q As Integer
        Dim kx, ky, ka, kb, kd, ke, kf, ki, kj, kk, kl, km, kp, ks As String '途中式計算途中
        Dim ks1, ks2, ks3, s1, s2, s3, s4, s5 As String

        kx = ""
        ky = ""
        ka = ""
        kb = ""
        kd = ""
        ke = ""
        kf = ""
        ki = ""
        kj = ""
        kk = ""
        kl = ""
        km = ""
        kp = ""
        ks = ""
        ks1 = ""
        ks2 = ""
        ks3 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""

        kx = "x"
        ky = "y"
        ' Each pass draws a, b, c, d as nonzero values in ±1..9 and e, f as nonzero values in
        ' ±1..29, with every sign decided by rnd.Next(0, 2). The pass is repeated if the
        ' determinant a·c − b·d is zero. It is also repeated if either reduced answer has a
        ' denominator of 11 or more, or a numerator of magnitude 20 or more.
        Do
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

            '計算
            db = e * c - b * f
            ' db/nb is x by Cramer's rule: x = (e·c − b·f)/(a·c − b·d). A negative denominator is
            ' negated together with the numerator, so any minus sign ends up in the numerator.
            nb = a * c - b * d
            If nb < 0 Then
                nb = -1 * nb
                db = -1 * db
            End If

            m = 1
            ' |db| is at most 522 and |nb| at most 162 for the drawn ranges, so whenever nb is
            ' nonzero, m ends as their greatest common divisor. When db = 0, m becomes nb, giving
            ' x = 0/1.
            For x = 1 To 2000
                If db Mod x = 0 And nb Mod x = 0 Then
                    m = x
                End If
            Next x

            ' With Option Strict Off, "/" yields a Double that is converted back to Integer; the
            ' result is exact because m divides both values.
            db = db / m
            nb = nb / m
            If nb = 1 Then
                ' Example: a=2, b=3, e=7, d=3, c=−1, f=5 gives db=−22, nb=−11. After the sign flip
                ' these are 22 and 11, m=11, so ka is "x=2".
                ka = "x=" & db.ToString
            Else
                If db < 0 Then
                    ka = "x=-#" & Math.Abs(db).ToString & "/" & nb.ToString & "#"
                Else
                    ka = "x=#" & Math.Abs(db).ToString & "/" & nb.ToString & "#"
                End If
            End If

            ' y = (e·d − a·f)/(b·d − a·c), normalised and reduced the same way; the example above
            ' gives 11/11, so kb is "y=1".
            s = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                s = -1 * s
            End If

            m = 1
            For x = 1 To 2000
                If s Mod x = 0 And p Mod x = 0 Then
                    m = x
                End If
            Next x

            s = s / m
            p = p / m
            If p = 1 Then
                kb = "y=" & s.ToString
            Else
                If s < 0 Then
                    kb = "y=-#" & Math.Abs(s).ToString & "/" & p.ToString & "#"
                Else
                    kb = "y=#" & Math.Abs(s).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop While a * c = b * d Or nb >= 11 Or p >= 11 Or Math.Abs(db) >= 20 Or Math.Abs(s) >= 20

        '約分
        db = a
        ' Divides a, b and e by their largest common divisor up to 10. Scaling a whole equation
        ' keeps the answers ka and kb valid.
        q = b
        s = e
        m = 1
        For x = 1 To 10
            If db Mod x = 0 And q Mod x = 0 And s Mod x = 0 Then
                m = x
            End If
        Next x
        a = db / m
        b = q / m
        e = s / m

        ' The first equation is shown with every term divided by t = 10, i.e. as decimals. Each
        ' coefficient is reduced against 10 before printing.
        t = 10
        db = a
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        ' nb = 1 only when the value is a multiple of 10, so it prints as a whole number.
        If nb = 1 Then
            Select Case db
                Case Is < -1
                    ks1 = db.ToString & kx
                Case -1
                    ks1 = "-" & kx
                Case 1
                    ks1 = kx
                Case Is > 1
                    ks1 = db.ToString & kx
            End Select
        Else
            ' Double division prints the decimal, e.g. a=2 gives 1/5 and "0.2x". The full example
            ' equation becomes "0.2x+0.3y=0.7".
            ks1 = (db / nb).ToString & kx
        End If

        db = b
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        If nb = 1 Then
            Select Case db
                Case Is < -1
                    ks2 = db.ToString & ky
                Case -1
                    ks2 = "-" & ky
                Case 1
                    ' Non-leading terms carry an explicit "+" when positive; a bare coefficient of
                    ' ±1 is dropped.
                    ks2 = "+" & ky
                Case Is > 1
                    ks2 = "+" & db.ToString & ky
            End Select
        Else
            If db < 0 Then
                ks2 = (db / nb).ToString & ky
            Else
                ks2 = "+" & (db / nb).ToString & ky
            End If
        End If

        db = e
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        If nb = 1 Then
            Select Case db
                Case Is < 0
                    ks3 = db.ToString
                Case 0
                    ks3 = "0"
                Case Is > 0
                    ks3 = db.ToString
            End Select
        Else
            If db = 0 Then
                ks3 = "0"
            Else
                ks3 = (db / nb).ToString
            End If
        End If

        ' Works on copies db, q, s of d, c, f; the originals stay unchanged until the reduction
        ' further down.
        db = d
        q = c
        s = f
        m = 1
        For x = 1 To 10
            If db Mod x = 0 And q Mod x = 0 And s Mod x = 0 Then
                m = x
            End If
        Next x
        db = db / m
        q = q / m
        s = s / m

        ' u, v and w strip the common factors of each pair (d,c), (c,f) and (d,f). Together with
        ' m, these are the pieces used to build the denominator t.
        u = 1
        For x = 1 To 10
            If db Mod x = 0 And q Mod x = 0 Then
                u = x
            End If
        Next x
        db = db / u
        q = q / u

        v = 1
        For x = 1 To 10
            If q Mod x = 0 And s Mod x = 0 Then
                v = x
            End If
        Next x
        q = q / v
        s = s / v

        w = 1
        For x = 1 To 10
            If db Mod x = 0 And s Mod x = 0 Then
                w = x
            End If
        Next x
        db = db / w
        s = s / w

        ' t is one of seven random products of the reduced values and the stripped factors, and it
        ' may be negative. Example d=3, c=−1, f=5: all factors are 1, and case 1 gives t = 3. The
        ' equation then reads "x-#1/3#y=#5/3#".
        x = rnd.Next(0, 7)
        Select Case x

            Case 0
                t = db * q * s * m * u * v * w
            Case 1
                t = db * m * u * v * w
            Case 2
                t = q * m * u * v * w
            Case 3
                t = s * m * u * v * w
            Case 4
                t = db * q * m * u * v * w
            Case 5
                t = db * s * m * u * v * w
            Case 6
                t = q * s * m * u * v * w
        End Select

        ' Each coefficient of the second equation is written as the reduced fraction value/t, with
        ' the sign moved in front of the "#num/den#" form.
        db = d
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        If nb = 1 Then
            Select Case db
                Case Is < -1
                    s1 = db.ToString & kx
                Case -1
                    s1 = "-" & kx
                Case 1
                    s1 = kx
                Case Is > 1
                    s1 = db.ToString & kx
            End Select
        Else
            If db < 0 Then
                s1 = "-#" & Math.Abs(db).ToString & "/" & nb.ToString & "#" & kx
            Else
                s1 = "#" & Math.Abs(db).ToString & "/" & nb.ToString & "#" & kx
            End If
        End If

        db = c
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        If nb = 1 Then
            Select Case db
                Case Is < -1
                    s2 = db.ToString & ky
                Case -1
                    s2 = "-" & ky
                Case 1
                    s2 = "+" & ky
                Case Is > 1
                    s2 = "+" & db.ToString & ky
            End Select
        Else
            If db < 0 Then
                s2 = "-#" & Math.Abs(db).ToString & "/" & nb.ToString & "#" & ky
            Else
                s2 = "+#" & Math.Abs(db).ToString & "/" & nb.ToString & "#" & ky
            End If
        End If

        db = f
        nb = t
        If nb < 0 Then
            db = -1 * db
            nb = -1 * nb
        End If

        m = 1
        For x = 1 To 1000
            If db Mod x = 0 And nb Mod x = 0 Then
                m = x
            End If
        Next x

        db = db / m
        nb = nb / m
        If nb = 1 Then
            Select Case db
                Case Is < 0
                    s3 = db.ToString
                Case 0
                    s3 = "0"
                Case Is > 0
                    s3 = db.ToString
            End Select
        Else
            If db = 0 Then
                s3 = "0"
            Else
                If db < 0 Then
                    s3 = "-#" & Math.Abs(db).ToString & "/" & nb.ToString & "#"
                Else
                    s3 = "#" & Math.Abs(db).ToString & "/" & nb.ToString & "#"
                End If
            End If
        End If

        ' s4 is the decimal equation and s5 the fraction equation.
        s4 = ks1 & ks2 & "=" & ks3
        s5 = s1 & s2 & "=" & s3

        ' "\" separates the lines: monst0 holds the two equations, and mkota0 holds the x answer
        ' followed by the y answer.
        monst0 = s4 & "\" & s5
        mkota0 = ka & "\" & kb

        '約分
        m = 1
        For x = 1 To 20
            If a Mod x = 0 And b Mod x = 0 And e Mod x = 0 Then
                m = x
            End If
        Next x
        ' These in-place reductions give the integer forms of both equations used by the step
        ' blocks. This is the first point at which d, c and f themselves are divided.
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For x = 1 To 20
            If a Mod x = 0 And b Mod x = 0 And e Mod x = 0 Then
                m = x
            End If
        Next x
        a = a / m
        b = b / m
        e = e / m

        m = 1
        For x = 1 To 20
            If d Mod x = 0 And c Mod x = 0 And f Mod x = 0 Then
                m = x
            End If
        Next x
        d = d / m
        c = c / m
        f = f / m
        m = 1
        For x = 1 To 20
            If d Mod x = 0 And c Mod x = 0 And f Mod x = 0 Then
                m = x
            End If
        Next x
        d = d / m
        c = c / m
        f = f / m

        ' i and k are Smallbai(|a|, |d|) divided by |a| and by |d|. When Smallbai returns a common
        ' multiple of its arguments, a·i and d·k have equal magnitude, so the x terms can cancel.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)


        Select Case a * i
            Case Is < -1
                ki = (a * i).ToString & kx
            Case -1
                ki = "-" & kx
            Case 1
                ki = kx
            Case Is > 1
                ki = (a * i).ToString & kx
        End Select

        Select Case b * i
            Case Is < -1
                kj = (b * i).ToString & ky
            Case -1
                kj = "-" & ky
            Case 1
                kj = "+" & ky
            Case Is > 1
                kj = "+" & (b * i).ToString & ky
        End Select


        ks = (e * i).ToString


        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                kk = (d * k).ToString & kx
            Case -1
                kk = "-" & kx
            Case 1
                kk = kx
            Case Is > 1
                kk = (d * k).ToString & kx
        End Select

        Select Case c * k
            Case Is < -1
                kl = (c * k).ToString & ky
            Case -1
                kl = "-" & ky
            Case 1
                kl = "+" & ky
            Case Is > 1
                kl = "+" & (c * k).ToString & ky
        End Select



        km = (f * k).ToString


        ' If a and d have the same sign, the x terms are equal and the equations are subtracted
        ' ("-)"); otherwise they are added ("+)"). Example: i=3, k=2 gives 6x+9y=21 and 6x−2y=10,
        ' then "11y=11".
        x = a * d
        If x > 0 Then
            ke = "-)"
            db = i * b - k * c
            Select Case db
                Case Is < -1
                    kp = (i * b - k * c).ToString & ky
                Case -1
                    kp = "-" & ky
                Case 1
                    kp = ky
                Case Is > 1
                    kp = (i * b - k * c).ToString & ky
            End Select

            ks3 = (e * i - f * k).ToString

        Else
            ke = "+)"
            nb = i * b + k * c
            Select Case nb
                Case Is < -1
                    kp = (i * b + k * c).ToString & ky
                Case -1
                    kp = "-" & ky
                Case 1
                    kp = ky
                Case Is > 1
                    kp = (i * b + k * c).ToString & ky
            End Select

            ks3 = (e * i + f * k).ToString
        End If
        ki = ki.PadLeft(5)
        kj = kj.PadLeft(5)
        kk = kk.PadLeft(5)
        kl = kl.PadLeft(5)
        ' The five leading spaces push the single y term under the y column of the two lines
        ' above.
        kp = "     " & kp.PadLeft(5)
        ' Layout: scaled first equation, scaled second equation, operator, resulting y equation,
        ' then the y answer.
        stkota0 = ki & kj & "=" & ks & "\" & kk & kl & "=" & km & "\" & ke & "\" & kp & "=" & ks3 & "\" & kb


        ' Same elimination applied to y: j and l scale the equations so the y terms share
        ' magnitude.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

        Select Case a * j
            Case Is < -1
                ki = (a * j).ToString & kx
            Case -1
                ki = "-" & kx
            Case 1
                ki = kx
            Case Is > 1
                ki = (a * j).ToString & kx
        End Select

        Select Case b * j
            Case Is < -1
                kj = (b * j).ToString & ky
            Case -1
                kj = "-" & ky
            Case 1
                kj = "+" & ky
            Case Is > 1
                kj = "+" & (b * j).ToString & ky
        End Select

        ks = (e * j).ToString


        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

        Select Case d * l
            Case Is < -1
                kk = (d * l).ToString & kx
            Case -1
                kk = "-" & kx
            Case 1
                kk = kx
            Case Is > 1
                kk = (d * l).ToString & kx
        End Select

        Select Case c * l
            Case Is < -1
                kl = (c * l).ToString & ky
            Case -1
                kl = "-" & ky
            Case 1
                kl = "+" & ky
            Case Is > 1
                kl = "+" & (c * l).ToString & ky
        End Select

        km = (f * l).ToString


        ' Same-sign b and c mean subtraction, otherwise addition. The remaining x coefficient and
        ' right-hand side are printed together with ka.
        x = b * c
        If x > 0 Then
            ke = "-)"
            db = j * a - l * d
            Select Case db
                Case Is < -1
                    kp = (j * a - l * d).ToString & kx
                Case -1
                    kp = "-" & kx
                Case 1
                    kp = kx
                Case Is > 1
                    kp = (j * a - l * d).ToString & kx
            End Select

            ks3 = (e * j - f * l).ToString

        Else
            ke = "+)"
            nb = j * a + l * d
            Select Case nb
                Case Is < -1
                    kp = (j * a + l * d).ToString & kx
                Case -1
                    kp = "-" & kx
                Case 1
                    kp = kx
                Case Is > 1
                    kp = (j * a + l * d).ToString & kx
            End Select

            ks3 = (e * j + f * l).ToString
        End If

        ki = ki.PadLeft(5)
        kj = kj.PadLeft(5)
        kk = kk.PadLeft(5)
        kl = kl.PadLeft(5)
        ' Right padding keeps the single x term in the x column, to the left of where the y terms
        ' were.
        kp = kp.PadLeft(5) & "     "

        stkota1 = ki & kj & "=" & ks & "\" & kk & kl & "=" & km & "\" & ke & "\" & kp & "=" & ks3 & "\" & ka

        ' stkota2 shows both equations in their reduced integer form, one per "\"-separated line.
        p = a
        Select Case p
            Case Is < -1
                kd = a.ToString & kx
            Case -1
                kd = "-" & kx
            Case 1
                kd = kx
            Case Is > 1
                kd = a.ToString & kx
        End Select

        p = b
        Select Case p
            Case Is < -1
                ke = b.ToString & ky
            Case -1
                ke = "-" & ky
            Case 1
                ke = "+" & ky
            Case Is > 1
                ke = "+" & b.ToString & ky
        End Select

        kf = e.ToString

        p = d
        Select Case p
            Case Is < -1
                kk = d.ToString & kx
            Case -1
                kk = "-" & kx
            Case 1
                kk = kx
            Case Is > 1
                kk = d.ToString & kx
        End Select

        p = c
        Select Case p
            Case Is < -1
                kl = c.ToString & ky
            Case -1
                kl = "-" & ky
            Case 1
                kl = "+" & ky
            Case Is > 1
                kl = "+" & c.ToString & ky
        End Select

        km = f.ToString

        stkota2 = kd & ke & "=" & kf & "\" & kk & kl & "=" & km
    End Sub
End Class
