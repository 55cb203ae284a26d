' Generates one random algebra exercise per routine. The five kinds are: a sum of two bracketed
' linear expressions each multiplied by an integer; a binomial divided by an integer, with the
' answer either exact or a fraction; a product of two monomials; the same product with fractional
' coefficients; and a repeated fractional monomial times another monomial. Each routine first
' calls syoki, sets miti(1) to 1 and monst(0) to the instruction text, then draws coefficients
' from rnd and picks letter strings. It writes the problem text into monst0, the final answer into
' mkota0 and working lines into stkota0 to stkota2. Some routines blank a working line when it
' would only repeat the answer. Strings are built by hand so that a coefficient of 1 or -1 shows
' only its sign, a leading positive term has no plus and negative factors sit in parentheses.
Partial Public Class Form111
    Inherits Form

    Sub Siki20() '文字の多項式　加法
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, i, j, k, l As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = ""

        Dim kaihu1, kaihu2, kaihu3, kaihu4, kaihu5, kaihu6 As String
        kaihu1 = "" : kaihu2 = "" : kaihu3 = "" : kaihu4 = "" : kaihu5 = "" : kaihu6 = ""

        ' s picks the letters: x and y for 0–7 (8 of the 10 draws), a and b for 8, x^ and x for 9.
        Dim s As Integer = rnd.Next(0, 10)

        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "b"
        ElseIf s = 9 Then
            huku1 = "x^" : huku2 = "x"
        End If

        ' Each coefficient is 1 to 9 with a random sign, so none is zero; the upper bound of
        ' rnd.Next is exclusive.
        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        ' c multiplies the first bracket, and forcing 1 to -1 keeps a visible multiplier in front
        ' of it, so c lies in -9..-1 or 2..9.
        If c = 1 Then c = -1

        ' Magnitude 1 shows only the sign; the first term of a bracket gets no leading plus, later
        ' terms do.
        Select Case a
            Case Is < -1
                moji1 = a.ToString & huku1
            Case Is = -1
                moji1 = "-" & huku1
            Case Is = 1
                moji1 = huku1
            Case Is > 1
                moji1 = a.ToString + huku1
        End Select

        Select Case b
            Case Is < -1
                moji2 = b.ToString & huku2
            Case Is = -1
                moji2 = "-" + huku2
            Case Is = 1
                moji2 = "+" + huku2
            Case Is > 1
                moji2 = "+" & b.ToString() & huku2
        End Select

        Select Case c
            Case Is < -1
                moji3 = c.ToString
            Case Is = -1
                moji3 = "-"
            Case Is = 1
                moji3 = ""
            Case Is > 1
                moji3 = c.ToString
        End Select

        d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d
        If d < 0 Then
            kaihu1 = d.ToString
        Else
            kaihu1 = "+" & d.ToString
        End If
        If d = 0 Then kaihu1 = ""
        e = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then e = -1 * e
        f = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then f = -1 * f
        g = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then g = -1 * g
        ' g multiplies the second bracket and its string kaihu6 also supplies the joining sign
        ' between the brackets, so it is never 1.
        If g = 1 Then g = -1

        ' Unlike moji2, kaihu4 has no plus for a positive e because it opens the second bracket.
        Select Case e
            Case Is < -1
                kaihu4 = e.ToString & huku1
            Case Is = -1
                kaihu4 = "-" + huku1
            Case Is = 1
                kaihu4 = huku1
            Case Is > 1
                kaihu4 = e.ToString & huku1
        End Select

        Select Case f
            Case Is < -1
                kaihu5 = f.ToString & huku2
            Case Is = -1
                kaihu5 = "-" + huku2
            Case Is = 1
                kaihu5 = "+" + huku2
            Case Is > 1
                kaihu5 = "+" & f.ToString() & huku2
        End Select

        Select Case g
            Case Is < -1
                kaihu6 = g.ToString
            Case Is = -1
                kaihu6 = "-"
            Case Is = 1
                kaihu6 = "+"
            Case Is > 1
                kaihu6 = "+" & g.ToString
        End Select

        ' h runs from -9 to 9 and can be 0, in which case the second bracket's constant is left
        ' out.
        h = rnd.Next(1, 20) - 10
        If h <= 0 Then
            kaihu2 = h.ToString
        Else
            kaihu2 = "+" & h.ToString
        End If
        If h = 0 Then kaihu2 = ""

        ' Problem text is c(aX+bY+d)+g(eX+fY+h); for example a=2, b=-3, d=4, c=-2, e=1, f=5, h=-6,
        ' g=3 gives -2(2x-3y+4)+3(x+5y-6).
        monst0 = moji3 & "(" & moji1 + moji2 + kaihu1 + ")" + kaihu6 & "(" + kaihu4 & kaihu5 & kaihu2 & ")"

        ' Collected first-letter coefficient; in the example i = 2·(-2)+3·1 = -1, shown as -x.
        i = a * c + g * e
        Select Case i  'x^
            Case Is < -1
                kaihu3 = i.ToString & huku1
            Case Is = -1
                kaihu3 = "-" & huku1
            Case Is = 0
                kaihu3 = ""
            Case Is = 1
                kaihu3 = huku1
            Case Is > 1
                kaihu3 = i.ToString & huku1
        End Select

        ' Second-letter coefficient; in the example j = (-3)(-2)+3·5 = 21, giving -x+21y. When i
        ' is 0 this term leads and gets no plus. Case Is > 0 only sees values above 1 because
        ' Select Case stops at the first match.
        j = c * b + g * f

        If i = 0 Then
            Select Case j   'xy
                Case Is < -1
                    mkota0 = j.ToString & huku2
                Case Is = -1
                    mkota0 = "-" + huku2
                Case Is = 0
                    mkota0 = ""
                Case Is = 1
                    mkota0 = huku2
                Case Is > 0
                    mkota0 = j.ToString + huku2
            End Select
        Else
            Select Case j   'xy
                Case Is < -1
                    mkota0 = kaihu3 & j.ToString & huku2
                Case Is = -1
                    mkota0 = kaihu3 & "-" + huku2
                Case Is = 0
                    mkota0 = kaihu3
                Case Is = 1
                    mkota0 = kaihu3 & "+" & huku2
                Case Is > 0
                    mkota0 = kaihu3 & "+" & j.ToString + huku2
            End Select
        End If
        '定数項
        k = c * d + g * h

        ' k is the constant term; in the example k = (-2)·4+3·(-6) = -26, so the answer is
        ' -x+21y-26. With no letter terms the constant stands alone without a plus.
        If mkota0 = "" Then
            Select Case k
                Case Is < 0
                    mkota0 = k.ToString
                Case Is = 0
                    If mkota0 = "" Then mkota0 = "0" Else mkota0 = mkota0
                Case Is > 0
                    mkota0 = k.ToString
            End Select
        Else
            Select Case k
                Case Is < 0
                    mkota0 = mkota0 & k.ToString
                Case Is = 0
                    If mkota0 = "" Then mkota0 = "0" Else mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & k.ToString
            End Select
        End If

        ' When every collected coefficient is zero the answer becomes 0.
        If i = 0 And j = 0 And k = 0 Then
            mkota0 = "0"
        End If

        ' Each distributed product is rebuilt separately for the working lines; the example yields
        ' -4x, +6y, -8, +3x, +15y and -18. kaihu4 now carries a plus because it no longer opens a
        ' bracket.
        Select Case c * a  'x^
            Case Is < -1
                moji1 = (c * a).ToString & huku1
            Case Is = -1
                moji1 = "-" & huku1
            Case Is = 1
                moji1 = huku1
            Case Is > 1
                moji1 = (c * a).ToString & huku1
        End Select

        Select Case c * b  'xy
            Case Is < -1
                moji2 = (c * b).ToString & huku2
            Case Is = -1
                moji2 = "-" & huku2
            Case Is = 1
                moji2 = "+" & huku2
            Case Is > 1
                moji2 = "+" & (c * b).ToString & huku2
        End Select

        Select Case g * e  'x^
            Case Is < -1
                kaihu4 = (g * e).ToString & huku1
            Case Is = -1
                kaihu4 = "-" & huku1
            Case Is = 1
                kaihu4 = "+" & huku1
            Case Is > 1
                kaihu4 = "+" & (g * e).ToString & huku1
        End Select

        Select Case g * f  'xy
            Case Is < -1
                kaihu5 = (g * f).ToString & huku2
            Case Is = -1
                kaihu5 = "-" & huku2
            Case Is = 1
                kaihu5 = "+" & huku2
            Case Is > 1
                kaihu5 = "+" & (g * f).ToString & huku2
        End Select

        Select Case c * d
            Case Is < 0
                kaihu1 = (c * d).ToString
            Case Is = 0
                kaihu1 = ""
            Case Is > 0
                kaihu1 = "+" & (c * d).ToString
        End Select

        ' g·h is zero exactly when h is 0, and that term is then dropped.
        Select Case g * h
            Case Is < 0
                kaihu2 = (g * h).ToString
            Case Is = 0
                kaihu2 = ""
            Case Is > 0
                kaihu2 = "+" & (g * h).ToString
        End Select

        ' stkota0 lists the products in bracket order, e.g. -4x+6y-8+3x+15y-18.
        stkota0 = moji1 & moji2 & kaihu1 & kaihu4 & kaihu5 & kaihu2

        ' stkota1 groups like terms, e.g. -4x+3x+6y+15y-8-18; stkota2 holds the collected answer.
        stkota1 = moji1 & kaihu4 & moji2 & kaihu5 & kaihu1 & kaihu2
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Builds (a·c X + b·c Y) ÷ c from random a, b and c, so the quotient always has the integer
    ''' coefficients a and b.
    ''' </summary>
    Sub Siki21() '文字の多項式　除法
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = ""

        Dim kaihu1, kaihu2, kaihu3, kaihu4, kaihu5, kaihu6 As String
        kaihu1 = "" : kaihu2 = "" : kaihu3 = "" : kaihu4 = "" : kaihu5 = "" : kaihu6 = ""

        Dim s As Integer = rnd.Next(0, 10)

        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "b"
        ElseIf s = 9 Then
            huku1 = "x^" : huku2 = "x"
        End If

        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        ' c is never 1; moji3 wraps a negative divisor in parentheses, e.g. (-4).
        If c = 1 Then c = -1

        Select Case a
            Case Is < -1
                moji1 = a.ToString & huku1
            Case Is = -1
                moji1 = "-" & huku1
            Case Is = 1
                moji1 = huku1
            Case Is > 1
                moji1 = a.ToString + huku1
        End Select

        Select Case b
            Case Is < -1
                moji2 = b.ToString & huku2
            Case Is = -1
                moji2 = "-" + huku2
            Case Is = 1
                moji2 = "+" + huku2
            Case Is > 1
                moji2 = "+" & b.ToString() & huku2
        End Select

        Select Case c
            Case Is < -1
                moji3 = "(" + c.ToString + ")"
            Case Is = -1
                moji3 = "(-1)"
            Case Is = 1
                moji3 = "1"
            Case Is > 1
                moji3 = c.ToString
        End Select

        ' The dividend's coefficients are the products a·c and b·c, and neither can be 0.
        d = a * c
        Select Case d
            Case Is < -1
                kaihu1 = d.ToString & huku1
            Case Is = -1
                kaihu1 = "-" & huku1
            Case Is = 0
                kaihu1 = ""
            Case Is = 1
                kaihu1 = huku1
            Case Is > 1
                kaihu1 = d.ToString & huku1
        End Select

        e = c * b
        Select Case e
            Case Is < -1
                kaihu2 = e.ToString & huku2
            Case Is = -1
                kaihu2 = "-" & huku2
            Case Is = 0
                kaihu2 = kaihu1
            Case Is = 1
                kaihu2 = "+" + huku2
            Case Is > 0
                kaihu2 = "+" & e.ToString & huku2
        End Select

        ' Example a=3, b=-2, c=-4: problem (-12x+8y)÷(-4), working -12x÷(-4)+8y÷(-4), answer 3x-2y
        ' built from the original a and b strings.
        monst0 = "(" & kaihu1 + kaihu2 & ")÷" & moji3

        mkota0 = moji1 + moji2
        stkota0 = kaihu1 & "÷" & moji3 & kaihu2 & "÷" & moji3
        stkota1 = mkota0
        stkota2 = ""


    End Sub

    ''' <summary>
    ''' Divides aX+bY by c and gives the result as a reduced fraction, or as a plain polynomial when
    ''' the denominator reduces to 1.
    ''' </summary>
    Sub Siki22() '文字の多項式　除法（分数）
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, j As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = ""

        Dim kaihu1, kaihu2, kaihu3, kaihu4, kaihu5, kaihu6, kaihu7 As String
        kaihu1 = "" : kaihu2 = "" : kaihu3 = "" : kaihu4 = "" : kaihu5 = "" : kaihu6 = "" : kaihu7 = ""

        Dim s As Integer = rnd.Next(0, 10)

        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "b"
        ElseIf s = 9 Then
            huku1 = "x^" : huku2 = "x"
        End If

        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' b is a times 1 to 5 with a random sign, so it is always a multiple of a and |b| can
        ' reach 45.
        b = a * rnd.Next(1, 6) : If rnd.Next(0, 2) < 1 Then b = -1 * b
        Select Case a
            Case Is < -1
                moji1 = a.ToString & huku1
            Case Is = -1
                moji1 = "-" & huku1
            Case Is = 1
                moji1 = huku1
            Case Is > 1
                moji1 = a.ToString + huku1
        End Select

        Select Case b
            Case Is < -1
                moji2 = b.ToString & huku2
            Case Is = -1
                moji2 = "-" + huku2
            Case Is = 1
                moji2 = "+" + huku2
            Case Is > 1
                moji2 = "+" & b.ToString() & huku2
        End Select

        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        If c = 1 Then c = -1

        d = 1

        ' kaihu7 is the bare number used as the denominator in the working line; moji3
        ' parenthesizes a negative divisor for the problem text.
        If c < 0 Then
            moji3 = "(" & c.ToString & ")"
            kaihu7 = c.ToString
        Else
            moji3 = c.ToString
            kaihu7 = moji3
        End If

        monst0 = "(" & moji1 & moji2 & ")÷" & moji3
        ' stkota0 writes the whole dividend over c in the #…/…# form, before any reduction.
        stkota0 = "#" & moji1 + moji2 & "/" & kaihu7 & "#"

        e = a * d
        f = b * d
        g = c
        ' A negative denominator is moved into the numerator by negating all three values, so g
        ' ends up between 2 and 9.
        If g < 0 Then
            e = -1 * e
            f = -1 * f
            g = -1 * g
        End If

        ' h becomes the largest i up to 10 that divides e, f and g. Because g is at most 9, this
        ' is their greatest common divisor. Mod returns 0 for exact division of negatives too. The
        ' divisions below are exact, so converting back to Integer loses nothing.
        h = 1
        For i As Integer = 1 To 10
            If e Mod i = 0 And g Mod i = 0 And f Mod i = 0 Then
                h = i
            End If
        Next
        e = e / h
        f = f / h
        g = g / h

        Select Case e
            Case Is < -1
                moji1 = e.ToString & huku1
            Case Is = -1
                moji1 = "-" & huku1
            Case Is = 1
                moji1 = huku1
            Case Is > 1
                moji1 = e.ToString + huku1
        End Select

        Select Case f
            Case Is < -1
                moji2 = f.ToString & huku2
            Case Is = -1
                moji2 = "-" + huku2
            Case Is = 1
                moji2 = "+" + huku2
            Case Is > 1
                moji2 = "+" & f.ToString() & huku2
        End Select

        mkota0 = moji1 + moji2

        ' Example a=2, b=-6, c=-4: e, f and g become -2, 6 and 4, h=2, and the answer is
        ' #-x+3y/2#. When g reduces to 1 the answer is just the polynomial.
        If g = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" & mkota0 & "/" & g.ToString & "#"
        End If

        If mkota0 = "" Then mkota0 = "0"
        ' If nothing reduced and c was positive, the working equals the answer (e.g. a=1, b=2, c=3
        ' gives #x+2y/3# both times), so the working lines are cleared.
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""
        Else
            stkota1 = mkota0
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Multiplies two integer-coefficient monomials aX and bY, shown in random order.
    ''' </summary>
    Sub Siki23() '単項式　乗法
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = ""

        Dim kaihu1, kaihu2, kaihu3, kaihu4, kaihu5, kaihu6, kaihu7 As String
        kaihu1 = "" : kaihu2 = "" : kaihu3 = "" : kaihu4 = "" : kaihu5 = "" : kaihu6 = "" : kaihu7 = ""

        ' Twelve letter choices here, with 0–7 giving x and y.
        Dim s As Integer = rnd.Next(0, 12)

        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "b"
        ElseIf s = 9 Then
            huku1 = "x^" : huku2 = "y"
        ElseIf s = 10 Then
            huku1 = "x" : huku2 = "y^"
        ElseIf s = 11 Then
            huku1 = "xy" : huku2 = "z"
        End If

        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a

        b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b

        ' moji1 is the monomial for the problem, parenthesized when negative. kaihu6 is the
        ' coefficient alone followed by ×, or empty for 1, and is used in the working line.
        Select Case a
            Case Is < -1
                moji1 = "(" & a.ToString & huku1 & ")"
                kaihu6 = "(" + a.ToString & ")×"
            Case Is = -1
                moji1 = "(-" & huku1 & ")"
                kaihu6 = "(-1)×"
            Case Is = 1
                moji1 = huku1
                kaihu6 = ""
            Case Is > 1
                moji1 = a.ToString + huku1
                kaihu6 = a.ToString & "×"
        End Select

        Select Case b
            Case Is < -1
                moji2 = "(" & b.ToString & huku2 & ")"
                kaihu7 = "(" + b.ToString & ")×"
            Case Is = -1
                moji2 = "(-" + huku2 & ")"
                kaihu7 = "(-1)×"
            Case Is = 1
                moji2 = huku2
                kaihu7 = ""
            Case Is > 1
                moji2 = b.ToString + huku2
                kaihu7 = b.ToString & "×"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = moji1 & "×" & moji2
        Else
            monst0 = moji2 & "×" & moji1
        End If

        ' Product coefficient; e.g. a=-3, b=4 gives problem (-3x)×4y or 4y×(-3x), working
        ' (-3)×4×x×y and answer -12xy.
        c = a * b
        Select Case c
            Case Is < -1
                kaihu1 = c.ToString
            Case Is = -1
                kaihu1 = "-"
            Case Is = 1
                kaihu1 = ""
            Case Is > 1
                kaihu1 = c.ToString
        End Select

        mkota0 = kaihu1 & huku1 & huku2

        stkota0 = kaihu6 & kaihu7 & huku1 & "×" & huku2
        stkota1 = mkota0

        stkota2 = ""

        ' With both coefficients 1 the working adds nothing, so only the answer is kept.
        If a = 1 And b = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Like Siki23, but each coefficient is a reduced fraction with a denominator from 1 to 9.
    ''' </summary>
    Sub Siki24() '文字の分数　乗法
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = ""

        Dim kaihu1, kaihu2, kaihu6, kaihu7 As String
        kaihu1 = "" : kaihu2 = "" : kaihu6 = "" : kaihu7 = ""

        Dim s As Integer = rnd.Next(0, 12)

        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "b"
        ElseIf s = 9 Then
            huku1 = "x^" : huku2 = "y"
        ElseIf s = 10 Then
            huku1 = "x" : huku2 = "y^"
        ElseIf s = 11 Then
            huku1 = "xy" : huku2 = "z"
        End If

        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        b = rnd.Next(1, 10)
        ' g becomes the largest i up to 10 dividing both values, which is their greatest common
        ' divisor since both are at most 9; a and b are replaced by the reduced values.
        e = a : f = b : g = 1 : For i As Integer = 1 To 10 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
        e = e / g : f = f / g : a = e : b = f
        ' A denominator of 1 reuses the integer formats. Otherwise the coefficient is written as
        ' #|a|/b#, with extra marker characters around it when it is negative.
        If b = 1 Then
            Select Case a
                Case Is < -1
                    moji1 = "(" & a.ToString & huku1 & ")"
                    kaihu6 = "(" + a.ToString & ")×"
                Case Is = -1
                    moji1 = "(-" & huku1 & ")"
                    kaihu6 = "(-1)×"
                Case Is = 1
                    moji1 = huku1
                    kaihu6 = ""
                Case Is > 1
                    moji1 = a.ToString + huku1
                    kaihu6 = a.ToString & "×"
            End Select
        Else
            If a < 0 Then
                moji1 = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & huku1 & "Ì"
                kaihu6 = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#Ì×"
            Else
                moji1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & huku1
                kaihu6 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#×"
            End If
        End If

        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        d = rnd.Next(1, 10)
        e = c : f = d : g = 1 : For i As Integer = 1 To 10 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
        e = e / g : f = f / g : c = e : d = f
        If d = 1 Then
            Select Case c
                Case Is < -1
                    moji2 = "(" & c.ToString & huku2 & ")"
                    kaihu7 = "(" + c.ToString & ")×"
                Case Is = -1
                    moji2 = "(-" + huku2 & ")"
                    kaihu7 = "(-1)×"
                Case Is = 1
                    moji2 = huku2
                    kaihu7 = ""
                Case Is > 1
                    moji2 = c.ToString + huku2
                    kaihu7 = c.ToString & "×"
            End Select
        Else
            If c < 0 Then
                moji2 = "Í-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & huku2 & "Ì"
                kaihu7 = "Í-#" & Math.Abs(c).ToString & "/" & d.ToString & "#Ì×"
            Else
                moji2 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & huku2
                kaihu7 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#×"
            End If
        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = moji1 & "×" & moji2
        Else
            monst0 = moji2 & "×" & moji1
        End If

        ' The product fraction is reduced by a divisor search up to 100, which covers the largest
        ' possible value of 81. Example -2/3 and 9/4: e=-18, f=12, g=6, and the answer is
        ' -#3/2#xy.
        e = a * c
        f = b * d
        g = 1 : For i As Integer = 1 To 100 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
        e = e / g : f = f / g
        If f = 1 Then
            Select Case e
                Case Is < -1
                    mkota0 = e.ToString & huku1 & huku2
                Case Is = -1
                    mkota0 = "-" & huku1 & huku2
                Case Is = 1
                    mkota0 = huku1 & huku2
                Case Is > 1
                    mkota0 = e.ToString & huku1 & huku2
            End Select
        Else
            If e < 0 Then
                mkota0 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & huku1 & huku2
            Else
                mkota0 = "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & huku1 & huku2
            End If
        End If

        stkota0 = kaihu6 & kaihu7 & huku1 & "×" & huku2
        stkota1 = mkota0

        stkota2 = ""

        ' The working is dropped only when both factors are exactly 1.
        If a = 1 And b = 1 And c = 1 And d = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Builds a monomial with a possibly fractional coefficient a/d, marked as a power, times
    ''' another monomial c/f. The working writes the base twice, and the answer squares a/d.
    ''' </summary>
    Sub Siki25() '文字の多項式　累乗
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, g, h, j As Integer
        Dim moji1, moji2, moji3, moji4 As String
        moji1 = "" : moji2 = "" : moji3 = "" : moji4 = ""
        Dim huku1, huku2, huku3 As String
        Dim monst1, monst2 As String
        monst1 = "" : monst2 = "" : huku1 = "" : huku2 = "" : huku3 = ""

        Dim kaihu1, kaihu2, kaihu3, kaihu4, kaihu5, kaihu6 As String
        kaihu1 = "" : kaihu2 = "" : kaihu3 = "" : kaihu4 = "" : kaihu5 = "" : kaihu6 = ""
        Dim stkaihu1, stkaihu11 As String
        stkaihu1 = "" : stkaihu11 = ""

        Dim s As Integer = rnd.Next(0, 10)

        ' huku1 is the base's letters in the problem; huku2 is the letter string used for the
        ' squared base in the answer.
        If 0 <= s And s <= 7 Then
            huku1 = "x" : huku2 = "x^" : huku3 = "y"
        ElseIf s = 8 Then
            huku1 = "a" : huku2 = "a^" : huku3 = "b"
        ElseIf s = 9 Then
            huku1 = "ab" : huku2 = "a^b^" : huku3 = "c"
        End If

        a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
        ' a=1 becomes -1 before a and d are reduced by their greatest common divisor, as in
        ' Siki24.
        If a = 1 Then a = -1
        d = rnd.Next(1, 10)
        e = a : f = d : g = 1 : For i As Integer = 1 To 10 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
        e = e / g : f = f / g : a = e : d = f
        Do
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
            e = b : f = rnd.Next(1, 10)
            g = 1 : For i As Integer = 1 To 10 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
            e = e / g : f = f / g
        Loop Until f <> 1
        b = e : e = f

        ' c over f is the second factor's coefficient, reduced with a divisor search up to 100.
        c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
        f = rnd.Next(1, 10)
        e = c : g = f : h = 1 : For i As Integer = 1 To 100 : If e Mod i = 0 And g Mod i = 0 Then : h = i : Else : End If : Next
        e = e / h : f = g / h : c = e
        If f = 1 Then
            Select Case c
                Case Is < -1
                    kaihu5 = "(" & c.ToString & huku3 & ")"
                Case Is = -1
                    kaihu5 = "(-" & huku3 & ")"
                Case Is = 1
                    kaihu5 = huku3
                Case Is > 1
                    kaihu5 = c.ToString & huku3
            End Select
        Else
            If c < 0 Then
                kaihu5 = "Í-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & huku3 & "Ì"
            Else
                kaihu5 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & huku3
            End If
        End If

        ' kaihu1 ends with a power marker. stkaihu11 is the same text with that marker removed, so
        ' the base can be written as a plain factor twice.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    kaihu1 = "(" & a.ToString & huku1 & ")^"
                Case Is = -1
                    kaihu1 = "(-" & huku1 & ")^"
                Case Is = 1
                    kaihu1 = huku1 & "^"
                Case Is > 1
                    kaihu1 = "(" & a.ToString & huku1 & ")^"
            End Select
            stkaihu11 = kaihu1
            stkaihu11 = kaihu1.Replace("^", "")
        Else
            If a < 0 Then
                kaihu1 = "Í-#" & Math.Abs(a).ToString & "/" & d.ToString & "#" & huku1 & "ÌÒ"
            Else
                kaihu1 = "Í#" & Math.Abs(a).ToString & "/" & d.ToString & "#" & huku1 & "ÌÒ"
            End If
            stkaihu11 = kaihu1
            stkaihu11 = kaihu1.Replace("Ò", "")
        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = kaihu1 & "×" & kaihu5
        Else
            monst0 = kaihu5 & "×" & kaihu1
        End If
        ' The numerator is a·a·c and the denominator d·d·f, at most 81·9 = 729, so the search up
        ' to 1000 finds their greatest common divisor. Example a/d = -2/3 and c/f = 5/2: e=20,
        ' f=18, g=2, and the answer is #10/9# followed by huku2 and huku3.
        e = a * a * c : f = d * d * f
        g = 1 : For i As Integer = 1 To 1000 : If e Mod i = 0 And f Mod i = 0 Then : g = i : Else : End If : Next
        e = e / g : f = f / g
        If f = 1 Then
            Select Case e
                Case Is < -1
                    mkota0 = e.ToString & huku2 & huku3
                Case Is = -1
                    mkota0 = "-" & huku2 & huku3
                Case Is = 1
                    mkota0 = huku2 & huku3
                Case Is > 1
                    mkota0 = e.ToString & huku2 & huku3
            End Select
        Else
            If e < 0 Then
                mkota0 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & huku2 & huku3
            Else
                mkota0 = "#" & Math.Abs(e).ToString & "/" & f.ToString & "#" & huku2 & huku3
            End If
        End If

        ' The working writes the unmarked base twice and then the second factor, all joined by ×.
        stkota0 = stkaihu11 & "×" & stkaihu11 & "×" & kaihu5
        stkota1 = mkota0
        stkota2 = ""

    End Sub

End Class
