' Generates a random system of two linear equations in two unknowns and fills form fields with the
' problem, the answer and worked elimination steps. HoSiki15 draws coefficients until the system
' has one solution whose reduced fractions stay small. It then divides each equation by common
' factors of its shown coefficients. The equations go in expanded bracket form into monst0, the
' answer into mkota0, and three step listings into stkota0, stkota1 and stkota2, with "\" between
' lines and "#num/den#" around fractions.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The first equation is shown as s·x + r·y = u(x + t·y) + e, which simplifies to a·x + b·y = e
    ''' with a = s − u and b = r − t·u. The second is v(y·x + x·y) = w(z·x + zz·y) + f, which
    ''' simplifies to d·x + c·y = f with d = v·y − w·z and c = v·x − w·zz. The locals x, y, z and zz
    ''' are coefficients, not the unknowns; the unknowns' letters come from mokuhyou1 and mokuhyou2.
    ''' </summary>
    Public Sub HoSiki15()

        syoki()
        miti(1) = 8

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim i, j, k, l As Integer
        Dim m, n, o, p, q As Integer
        Dim r, s, t, u, v, w, x, y, z, zz As Integer
        Dim yy, xx As Integer
        Dim mA, mB As String
        Dim mokuhyou1, mokuhyou2 As String
        mokuhyou1 = ""
        mokuhyou2 = ""
        Dim kasokuhyou1, kasokuhyou2, kasokuhyou3, kasokuhyou4, kasokuhyou5 As String
        Dim kasokuhyou6, kasokuhyou7, kasokuhyou8, kasokuhyou9, kasokuhyou10 As String
        kasokuhyou1 = ""
        kasokuhyou2 = ""
        kasokuhyou3 = ""
        kasokuhyou4 = ""
        kasokuhyou5 = ""
        kasokuhyou6 = ""
        kasokuhyou7 = ""
        kasokuhyou8 = ""
        kasokuhyou9 = ""
        kasokuhyou10 = ""
        Dim jyouken1, jyouken2, jyouken3, jyouken4, jyouken As String
        Dim jyouken6 As String
        Dim jyouken7 As String
        jyouken1 = ""
        jyouken2 = ""
        jyouken3 = ""
        jyouken4 = ""
        jyouken = ""
        Dim mokuhyou3, mokuhyou4, mokuhyou5, mokuhyou6, mokuhyou7, mokuhyou8, mokuhyou9, mokuhyou10 As String
        mokuhyou3 = ""
        mokuhyou4 = ""
        mokuhyou5 = ""
        mokuhyou6 = ""
        mokuhyou7 = ""
        mokuhyou8 = ""
        mokuhyou9 = ""
        mokuhyou10 = ""
        Dim jisyu8 As String
        jisyu8 = ""
        mA = ""
        mB = ""
        jyouken6 = ""
        jyouken7 = ""

        mokuhyou1 = "x"
        mokuhyou2 = "y"

        ' Retries until the determinant a·c − b·d is nonzero, both reduced denominators are at
        ' most 10 and both reduced numerators have absolute value at most 9.
        Do
            Do
                ' Each coefficient is a nonzero integer from −9 to 9, since Next(1, 10) excludes
                ' 10 and the sign is flipped half the time. Draws with a or b equal to zero are
                ' rejected, so both unknowns stay in the first equation.
                Do
                    s = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then s = -1 * s
                    r = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then r = -1 * r
                    u = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then u = -1 * u
                    t = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then t = -1 * t
                    a = s - u
                    b = r - t * u
                Loop Until a <> 0 And b <> 0
                ' The same rejection for the second equation: d and c must both be nonzero.
                Do
                    v = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then v = -1 * v
                    y = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then y = -1 * y
                    x = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then x = -1 * x
                    w = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then w = -1 * w
                    z = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then z = -1 * z
                    zz = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then zz = -1 * zz
                    d = v * y - w * z
                    c = v * x - w * zz
                Loop Until d <> 0 And c <> 0
            Loop While a * c = d * b
            ' e and f are the right-hand constants, drawn from −30 to 29 and required nonzero.
            Do
                e = rnd.Next(0, 60) - 30
                f = rnd.Next(0, 60) - 30
            Loop Until e <> 0 And f <> 0
            ' Cramer's rule gives x = (e·c − b·f)/(a·c − b·d). Flipping both signs keeps the
            ' denominator positive, so any minus sign sits on the numerator. Example: a=1, b=2,
            ' d=3, c=−1, e=4, f=5 gives o=−14 and n=−7, which flip to 14 and 7.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            ' m ends as the largest common divisor of o and n, trying divisors up to n itself.
            m = 1
            ' n is never zero here, because the inner loop rejects a·c = d·b, so this loop runs at
            ' least once. If o is 0, every ii divides it, m becomes n and the answer reduces to
            ' x=0.
            For ii As Integer = 1 To n
                If o Mod ii = 0 And n Mod ii = 0 Then m = ii
            Next
            ' "/" yields a Double that is converted back to Integer. The result is exact because m
            ' divides both values; with 14 and 7, m is 7, giving x=2.
            o = o / m
            n = n / m
            ' A denominator of 1 prints a plain integer. Otherwise the fraction is wrapped in #
            ' markers with the sign placed before the first #, so o=−1, n=2 gives "x=-#1/2#".
            If n = 1 Then
                mA = "x=" & o.ToString
            Else
                If o < 0 Then
                    mA = "x=-#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    mA = "x=#" & System.Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If
            ' y = (e·d − a·f)/(b·d − a·c), which uses the same determinant with its sign reversed.
            ' With the example values, q=7 and p=7, so y=1. The pair x=2, y=1 satisfies 1·2+2·1=4
            ' and 3·2−1·1=5.
            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            m = 1
            For ii As Integer = 1 To p
                If q Mod ii = 0 And p Mod ii = 0 Then m = ii
            Next
            q = q / m
            p = p / m
            If p = 1 Then
                mB = "y=" & q.ToString
            Else
                If q < 0 Then
                    mB = "y=-#" & System.Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    mB = "y=#" & System.Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10
        ' Divides v, w and f by their largest common divisor up to 20. This divides d, c and f
        ' alike, so the second equation shrinks without changing its solution, and mA and mB stay
        ' valid. o, yy and n serve as scratch variables.
        o = v
        yy = w
        n = f
        m = 1
        For ii As Integer = 1 To 20
            If o Mod ii = 0 And yy Mod ii = 0 And n Mod ii = 0 Then m = ii
        Next
        v = o / m
        w = yy / m
        f = n / m
        ' Applies the same reduction over y, x, z, zz and f. Each product inside d and c has one
        ' of these as a factor, so dividing them all keeps the equation equivalent.
        o = y
        q = x
        yy = z
        n = zz
        p = f
        m = 1
        For ii As Integer = 1 To 20
            If o Mod ii = 0 And o Mod ii = 0 And q Mod ii = 0 And yy Mod ii = 0 And n Mod ii = 0 And p Mod ii = 0 Then m = ii
        Next
        y = o / m
        x = q / m
        z = yy / m
        zz = n / m
        f = p / m
        ' Reduces s, r, u and e together. t is left alone because b = r − t·u already scales with
        ' u, so a, b and e all divide by the same m.
        o = s
        xx = r
        q = u
        p = e
        m = 1
        For ii As Integer = 1 To 20
            If o Mod ii = 0 And q Mod ii = 0 And xx Mod ii = 0 And p Mod ii = 0 Then m = ii
        Next
        s = o / m
        r = xx / m
        u = q / m
        e = p / m
        ' Each Select builds one displayed term. A coefficient of 1 shows only the letter, −1
        ' shows just a minus, and terms after the first get an explicit "+" when positive. No case
        ' covers 0, which cannot occur because every coefficient was drawn nonzero and divided
        ' exactly.
        Select Case s
            Case Is < -1
                kasokuhyou1 = s.ToString & mokuhyou1
            Case -1
                kasokuhyou1 = "-" & mokuhyou1
            Case 1
                kasokuhyou1 = mokuhyou1
            Case Is > 1
                kasokuhyou1 = s.ToString & mokuhyou1
        End Select
        Select Case r
            Case Is < -1
                kasokuhyou2 = r.ToString & mokuhyou2
            Case -1
                kasokuhyou2 = "-" & mokuhyou2
            Case 1
                kasokuhyou2 = "+" & mokuhyou2
            Case Is > 1
                kasokuhyou2 = "+" & r.ToString & mokuhyou2
        End Select
        ' u, v and w multiply a bracket, so they carry no letter; u=1 prints nothing before "(x".
        Select Case u
            Case Is < -1
                kasokuhyou4 = u.ToString
            Case -1
                kasokuhyou4 = "-"
            Case 1
                kasokuhyou4 = ""
            Case Is > 1
                kasokuhyou4 = u.ToString
        End Select
        Select Case t
            Case Is < -1
                kasokuhyou3 = t.ToString & mokuhyou2
            Case -1
                kasokuhyou3 = "-" & mokuhyou2
            Case 1
                kasokuhyou3 = "+" & mokuhyou2
            Case Is > 1
                kasokuhyou3 = "+" & t.ToString & mokuhyou2
        End Select
        Select Case v
            Case Is < -1
                kasokuhyou5 = v.ToString
            Case -1
                kasokuhyou5 = "-"
            Case 1
                kasokuhyou5 = ""
            Case Is > 1
                kasokuhyou5 = v.ToString
        End Select
        Select Case y
            Case Is < -1
                kasokuhyou6 = y.ToString & mokuhyou1
            Case -1
                kasokuhyou6 = "-" & mokuhyou1
            Case 1
                kasokuhyou6 = mokuhyou1
            Case Is > 1
                kasokuhyou6 = y.ToString & mokuhyou1
        End Select
        Select Case x
            Case Is < -1
                kasokuhyou7 = x.ToString & mokuhyou2
            Case -1
                kasokuhyou7 = "-" & mokuhyou2
            Case 1
                kasokuhyou7 = "+" & mokuhyou2
            Case Is > 1
                kasokuhyou7 = "+" & x.ToString & mokuhyou2
        End Select
        Select Case w
            Case Is < -1
                kasokuhyou8 = w.ToString
            Case -1
                kasokuhyou8 = "-"
            Case 1
                kasokuhyou8 = ""
            Case Is > 1
                kasokuhyou8 = w.ToString
        End Select
        Select Case z
            Case Is < -1
                kasokuhyou9 = z.ToString & mokuhyou1
            Case -1
                kasokuhyou9 = "-" & mokuhyou1
            Case 1
                kasokuhyou9 = mokuhyou1
            Case Is > 1
                kasokuhyou9 = z.ToString & mokuhyou1
        End Select
        Select Case zz
            Case Is < -1
                kasokuhyou10 = zz.ToString & mokuhyou2
            Case -1
                kasokuhyou10 = "-" & mokuhyou2
            Case 1
                kasokuhyou10 = "+" & mokuhyou2
            Case Is > 1
                kasokuhyou10 = "+" & zz.ToString & mokuhyou2
        End Select
        '定数
        Select Case e
            ' A constant gets a leading "+" when positive. The zero branch would drop the
            ' constant, but e and f are nonzero here.
            Case Is < 0
                jyouken1 = e.ToString
            Case 0
                jyouken1 = ""
            Case Is > 0
                jyouken1 = "+" & e.ToString
        End Select

        Select Case f
            Case Is < 0
                jyouken2 = f.ToString
            Case 0
                jyouken2 = ""
            Case Is > 0
                jyouken2 = "+" & f.ToString
        End Select
        ' For example, s=3, r=−2, u=2, t=4, e=5 yields "3x-2y=2(x+4y)+5".
        jyouken6 = kasokuhyou1 & kasokuhyou2 & "=" & kasokuhyou4 & "(x" & kasokuhyou3 & ")" & jyouken1
        jyouken7 = kasokuhyou5 & "(" & kasokuhyou6 & kasokuhyou7 & ")=" & kasokuhyou8 & "(" & kasokuhyou9 & kasokuhyou10 & ")" & jyouken2
        monst0 = jyouken6 & "\" & jyouken7
        mkota0 = mA & "\" & mB

        ' Recomputes the simplified coefficients from the reduced values, so the steps start from
        ' the smallest form of each equation.
        a = s - u
        b = r - t * u
        d = v * y - w * z
        c = v * x - w * zz
        ' i and k scale the first and second equations so that |a·i| and |d·k| both equal
        ' Smallbai(|a|, |d|), which lets the x terms cancel. Same signs (a·d > 0) call for
        ' subtraction, shown as "-)"; opposite signs call for addition, shown as "+)".
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                mokuhyou3 = (a * i).ToString & mokuhyou1
            Case -1
                mokuhyou3 = "-" & mokuhyou1
            Case 1
                mokuhyou3 = mokuhyou1
            Case Is > 1
                mokuhyou3 = (a * i).ToString & mokuhyou1
        End Select
        Select Case b * i
            Case Is < -1
                mokuhyou4 = (b * i).ToString & mokuhyou2
            Case -1
                mokuhyou4 = "-" & mokuhyou2
            Case 1
                mokuhyou4 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou4 = "+" & (b * i).ToString & mokuhyou2
        End Select
        jyouken3 = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                mokuhyou5 = (d * k).ToString & mokuhyou1
            Case -1
                mokuhyou5 = "-" & mokuhyou1
            Case 1
                mokuhyou5 = mokuhyou1
            Case Is > 1
                mokuhyou5 = (d * k).ToString & mokuhyou1
        End Select
        Select Case c * k
            Case Is < -1
                mokuhyou6 = (c * k).ToString & mokuhyou2
            Case -1
                mokuhyou6 = "-" & mokuhyou2
            Case 1
                mokuhyou6 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou6 = "+" & (c * k).ToString & mokuhyou2
        End Select
        jyouken4 = (f * k).ToString

        ' The remaining y coefficient cannot be zero. Multiplying i·b − k·c by a and using a·i =
        ' d·k gives −k(a·c − b·d), which the determinant check keeps nonzero; the addition branch
        ' reduces the same way.
        If a * d > 0 Then
            jyouken = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    jisyu8 = (i * b - k * c).ToString & mokuhyou2
                Case -1
                    jisyu8 = "-" & mokuhyou2
                Case 1
                    jisyu8 = mokuhyou2
                Case Is > 1
                    jisyu8 = (i * b - k * c).ToString & mokuhyou2
            End Select
            jyouken1 = (e * i - f * k).ToString
        Else
            jyouken = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    jisyu8 = (i * b + k * c).ToString & mokuhyou2
                Case -1
                    jisyu8 = "-" & mokuhyou2
                Case 1
                    jisyu8 = mokuhyou2
                Case Is > 1
                    jisyu8 = (i * b + k * c).ToString & mokuhyou2
            End Select
            jyouken1 = (e * i + f * k).ToString
        End If
        ' Padding each term to five characters lines up the columns in a fixed-width display.
        ' jisyu8 gets five leading spaces so the lone y term sits under the y column. Longer terms
        ' are not cut, so the alignment holds only up to five characters.
        mokuhyou3 = mokuhyou3.PadLeft(5)
        mokuhyou4 = mokuhyou4.PadLeft(5)
        mokuhyou5 = mokuhyou5.PadLeft(5)
        mokuhyou6 = mokuhyou6.PadLeft(5)
        jisyu8 = "     " & jisyu8.PadLeft(5)

        ' The listing runs: scaled first equation, scaled second equation, the operator, the
        ' one-unknown result, then the y answer mB.
        stkota0 = mokuhyou3 & mokuhyou4 & "=" & jyouken3 & "\" & mokuhyou5 & mokuhyou6 & "=" & jyouken4 & "\" & jyouken & "\" & jisyu8 & "=" & jyouken1 & "\" & mB

        ' Repeats the elimination for y: j and l make |b·j| equal |c·l|, and the sign of b·c picks
        ' subtraction or addition. Here the lone x term is padded on the right to keep it in the x
        ' column, and the listing ends with mA.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                mokuhyou3 = (a * j).ToString & mokuhyou1
            Case -1
                mokuhyou3 = "-" & mokuhyou1
            Case 1
                mokuhyou3 = mokuhyou1
            Case Is > 1
                mokuhyou3 = (a * j).ToString & mokuhyou1
        End Select
        Select Case b * j
            Case Is < -1
                mokuhyou4 = (b * j).ToString & mokuhyou2
            Case -1
                mokuhyou4 = "-" & mokuhyou2
            Case 1
                mokuhyou4 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou4 = "+" & (b * j).ToString & mokuhyou2
        End Select
        jyouken3 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                mokuhyou5 = (d * l).ToString & mokuhyou1
            Case -1
                mokuhyou5 = "-" & mokuhyou1
            Case 1
                mokuhyou5 = mokuhyou1
            Case Is > 1
                mokuhyou5 = (d * l).ToString & mokuhyou1
        End Select
        Select Case c * l
            Case Is < -1
                mokuhyou6 = (c * l).ToString & mokuhyou2
            Case -1
                mokuhyou6 = "-" & mokuhyou2
            Case 1
                mokuhyou6 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou6 = "+" & (c * l).ToString & mokuhyou2
        End Select
        jyouken4 = (f * l).ToString

        If b * c > 0 Then
            jyouken = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    jisyu8 = (j * a - l * d).ToString & mokuhyou1
                Case -1
                    jisyu8 = "-" & mokuhyou1
                Case 1
                    jisyu8 = mokuhyou1
                Case Is > 1
                    jisyu8 = (j * a - l * d).ToString & mokuhyou1
            End Select
            jyouken1 = (e * j - f * l).ToString
        Else
            jyouken = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    jisyu8 = (j * a + l * d).ToString & mokuhyou1
                Case -1
                    jisyu8 = "-" & mokuhyou1
                Case 1
                    jisyu8 = mokuhyou1
                Case Is > 1
                    jisyu8 = (j * a + l * d).ToString & mokuhyou1
            End Select
            jyouken1 = (e * j + f * l).ToString
        End If
        mokuhyou3 = mokuhyou3.PadLeft(5)
        mokuhyou4 = mokuhyou4.PadLeft(5)
        mokuhyou5 = mokuhyou5.PadLeft(5)
        mokuhyou6 = mokuhyou6.PadLeft(5)
        jisyu8 = jisyu8.PadLeft(5) & "     "
        stkota1 = mokuhyou3 & mokuhyou4 & "=" & jyouken3 & "\" & mokuhyou5 & mokuhyou6 & "=" & jyouken4 & "\" & jyouken & "\" & jisyu8 & "=" & jyouken1 & "\" & mA
        ' stkota2 lists the simplified system a·x + b·y = e and d·x + c·y = f, the form both
        ' elimination listings start from. Its constants are printed without a leading "+".
        Select Case a
            Case Is < -1
                mokuhyou7 = a.ToString & mokuhyou1
            Case -1
                mokuhyou7 = "-" & mokuhyou1
            Case 1
                mokuhyou7 = mokuhyou1
            Case Is > 1
                mokuhyou7 = a.ToString & mokuhyou1
        End Select
        Select Case b
            Case Is < -1
                mokuhyou8 = b.ToString & mokuhyou2
            Case -1
                mokuhyou8 = "-" & mokuhyou2
            Case 1
                mokuhyou8 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou8 = "+" & b.ToString & mokuhyou2
        End Select
        jyouken1 = e.ToString
        Select Case d
            Case Is < -1
                mokuhyou9 = d.ToString & mokuhyou1
            Case -1
                mokuhyou9 = "-" & mokuhyou1
            Case 1
                mokuhyou9 = mokuhyou1
            Case Is > 1
                mokuhyou9 = d.ToString & mokuhyou1
        End Select
        Select Case c
            Case Is < -1
                mokuhyou10 = c.ToString & mokuhyou2
            Case -1
                mokuhyou10 = "-" & mokuhyou2
            Case 1
                mokuhyou10 = "+" & mokuhyou2
            Case Is > 1
                mokuhyou10 = "+" & c.ToString & mokuhyou2
        End Select
        jyouken2 = f.ToString
        stkota2 = mokuhyou7 & mokuhyou8 & "=" & jyouken1 & "\" & mokuhyou9 & mokuhyou10 & "=" & jyouken2

    End Sub

End Class
