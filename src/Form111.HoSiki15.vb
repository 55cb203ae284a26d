' Generates one random pair of linear equations in x and y, written with brackets on both sides,
' along with their reduced answers and text for elimination working, and stores all of it as
' backslash-separated strings in form-level fields. HoSiki15 first calls syoki, then draws
' coefficients from the shared rnd until the system has a unique solution with small fractions,
' and solves it by Cramer's rule. It then divides each equation by shared factors of its
' coefficients and renders the equations into monst0 and the answers into mkota0. Finally it
' builds two elimination layouts in stkota0 and stkota1 and the expanded standard form in stkota2.
' The layouts reuse kotae1 and kotae2, so the answers must be formatted before them.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    'パブリック変数

    Sub HoSiki15()


        Call syoki()
        miti(1) = 8
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f As Integer
        Dim i, j, k, l, kk, xbunsi, xbunbo, ybunsi, ybunbo, qq, pp2, ss, rr, tt, uu, vv, ww, xx, yy, zz, zz2 As Integer
        Dim g1, g2, kouho1, kouho2, kouho3, kouho4, kouho5, kouho6, pp0, hissan1, hissan2, hissan3, hissan4, hissan5, hissan6, hissan7 As String
        g1 = ""
        g2 = ""
        kouho1 = ""
        kouho2 = ""
        kouho3 = ""
        kouho4 = ""
        kouho5 = ""
        kouho6 = ""
        pp0 = ""
        hissan1 = ""
        hissan2 = ""
        hissan3 = ""
        hissan4 = ""
        hissan5 = ""
        hissan6 = ""
        hissan7 = ""
        Dim kotae1, kotae2, siki1, siki2, gttaisyou等号, gtkouho_項4, gtkotae1, gtkotae2, gtkouho1, gtkouho2, gtkouho3, gtkouho4, gtkouho5, gtkouho6 As String
        kotae1 = ""
        kotae2 = ""
        siki1 = ""
        siki2 = ""
        gttaisyou等号 = ""
        gtkouho_項4 = ""
        gtkotae1 = ""
        gtkotae2 = ""
        gtkouho1 = ""
        gtkouho2 = ""
        gtkouho3 = ""
        gtkouho4 = ""
        gtkouho5 = ""
        gtkouho6 = ""
        ' g1 and g2 supply the variable letters for every rendered term, but the "(x" inside siki1
        ' and the "x=" and "y=" answer prefixes are written literally.
        g1 = "x"
        g2 = "y"
        'ここから連立方程式
        Do
            ' The outer loop throws away a whole draw unless the reduced answers have denominators
            ' under 11 and numerators between -9 and 9. The middle loop redraws until a*c differs
            ' from d*b, so the determinant is nonzero and there is exactly one solution.
            Do
                Do
                    ' Each coefficient is 1 to 9 in size with a random sign. The first equation
                    ' has the shape qq x + pp2 y = ss(x + rr y) + e, so moving everything left
                    ' gives a = qq - ss for x and b = pp2 - rr*ss for y. Example: qq=2, pp2=-3,
                    ' ss=-1, rr=4 gives a=3, b=1. Both must be nonzero because a and b later
                    ' become divisors when scaling for elimination.
                    qq = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then qq = -1 * qq
                    pp2 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then pp2 = -1 * pp2
                    ss = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then ss = -1 * ss
                    rr = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then rr = -1 * rr
                    a = qq - ss
                    b = pp2 - rr * ss
                Loop Until ((a <> 0) And (b <> 0))
                Do
                    ' The second equation has the shape tt(ww x + vv y) = uu(xx x + yy y) + f,
                    ' which expands to d = tt*ww - uu*xx for x and c = tt*vv - uu*yy for y. Note
                    ' that c, not d, is the y coefficient. Both are kept nonzero for the same
                    ' reason as a and b.
                    tt = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then tt = -1 * tt
                    ww = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then ww = -1 * ww
                    vv = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then vv = -1 * vv
                    uu = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then uu = -1 * uu
                    xx = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then xx = -1 * xx
                    yy = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then yy = -1 * yy
                    d = tt * ww - uu * xx
                    c = tt * vv - uu * yy
                Loop Until ((d <> 0) And (c <> 0))
            Loop Until (a * c <> d * b)
            Do
                ' The right-hand constants e and f are drawn from -30 to 29 and kept nonzero.
                e = rnd.Next(0, 60) - 30
                f = rnd.Next(0, 60) - 30
            Loop Until ((e <> 0) And (f <> 0))
            ' Cramer's rule for a x + b y = e, d x + c y = f gives x = (e c - b f)/(a c - b d).
            ' The sign is moved into the numerator so the denominator is positive, which also
            ' gives the divisor loop an upper bound of at least 1.
            xbunsi = e * c - b * f
            xbunbo = a * c - b * d
            If xbunbo < 0 Then
                xbunbo = -1 * xbunbo
                xbunsi = -1 * xbunsi
            End If
            ' kk ends as the largest common divisor, trying divisors up to the denominator. A zero
            ' numerator is divisible by every cnt, so the answer reduces to 0/1 and prints as a
            ' plain 0.
            kk = 1
            For cnt As Integer = 1 To xbunbo
                If xbunsi Mod cnt = 0 And xbunbo Mod cnt = 0 Then kk = cnt
            Next
            ' kk divides both values exactly, so turning the quotient back into an Integer loses
            ' nothing.
            xbunsi = xbunsi / kk
            xbunbo = xbunbo / kk
            If xbunbo = 1 Then
                kotae1 = "x=" & xbunsi.ToString
            Else
                ' A fraction is written between # marks, with any minus sign outside them. For
                ' example, -6/4 reduces by kk=2 and becomes "x=-#3/2#".
                If xbunsi < 0 Then
                    kotae1 = "x=-#" & Math.Abs(xbunsi).ToString & "/" & xbunbo.ToString & "#"
                Else
                    kotae1 = "x=#" & Math.Abs(xbunsi).ToString & "/" & xbunbo.ToString & "#"
                End If
            End If
            ' y uses the same rule with numerator and denominator both negated: e d - a f over b d
            ' - a c. Example: a=2, b=1, d=1, c=3, e=4, f=7 gives x = 5/5 = 1, and y = -10/-5,
            ' which is flipped to 10/5 and reduced to y=2. Check: 2+2=4 and 1+6=7.
            ybunsi = e * d - a * f
            ybunbo = b * d - a * c
            If ybunbo < 0 Then
                ybunbo = -1 * ybunbo
                ybunsi = -1 * ybunsi
            End If
            kk = 1
            For cnt As Integer = 1 To ybunbo
                If ybunsi Mod cnt = 0 And ybunbo Mod cnt = 0 Then kk = cnt
            Next
            ybunsi = ybunsi / kk
            ybunbo = ybunbo / kk
            If ybunbo = 1 Then
                kotae2 = "y=" & ybunsi.ToString
            Else
                If ybunsi < 0 Then
                    kotae2 = "y=-#" & Math.Abs(ybunsi).ToString & "/" & ybunbo.ToString & "#"
                Else
                    kotae2 = "y=#" & Math.Abs(ybunsi).ToString & "/" & ybunbo.ToString & "#"
                End If
            End If
        Loop Until (a * c <> b * d And xbunbo < 11 And ybunbo < 11 And Math.Abs(xbunsi) < 10 And Math.Abs(ybunsi) < 10)

        ' The answers are already in kotae1 and kotae2, so xbunsi, xbunbo, ybunsi, ybunbo and zz
        ' are free for scratch use. Dividing tt, uu and f by their largest shared divisor divides
        ' the whole second equation without changing its solution. A limit of 20 is enough because
        ' tt and uu are at most 9 in size.
        xbunsi = tt : zz = uu : xbunbo = f
        kk = 1
        For cnt As Integer = 1 To 20
            If xbunsi Mod cnt = 0 And zz Mod cnt = 0 And xbunbo Mod cnt = 0 Then kk = cnt
        Next
        tt = xbunsi / kk : uu = zz / kk : f = xbunbo / kk
        ' A shared divisor of the bracket contents ww, vv, xx, yy and the constant f likewise
        ' divides the whole second equation, since tt and uu stay outside the brackets.
        xbunsi = ww : ybunsi = vv : zz = xx : xbunbo = yy : ybunbo = f
        kk = 1
        For cnt As Integer = 1 To 20
            If xbunsi Mod cnt = 0 And xbunsi Mod cnt = 0 And ybunsi Mod cnt = 0 And zz Mod cnt = 0 And xbunbo Mod cnt = 0 And ybunbo Mod cnt = 0 Then kk = cnt
        Next
        ww = xbunsi / kk : vv = ybunsi / kk : xx = zz / kk : yy = xbunbo / kk : f = ybunbo / kk
        ' In the first equation the factor comes only from qq, pp2, ss and e. rr sits inside ss's
        ' bracket and is scaled through ss, so it is left alone.
        xbunsi = qq : zz2 = pp2 : ybunsi = ss : ybunbo = e
        kk = 1
        For cnt As Integer = 1 To 20
            If xbunsi Mod cnt = 0 And ybunsi Mod cnt = 0 And zz2 Mod cnt = 0 And ybunbo Mod cnt = 0 Then kk = cnt
        Next
        qq = xbunsi / kk : pp2 = zz2 / kk : ss = ybunsi / kk : e = ybunbo / kk

        ' Each Select turns a coefficient into display text. A leading term shows 1 as just the
        ' letter and -1 as "-", while later terms get an explicit "+" when positive.
        Select Case qq
            Case Is < -1
                gttaisyou等号 = qq.ToString & g1
            Case -1
                gttaisyou等号 = "-" & g1
            Case 1
                gttaisyou等号 = g1
            Case Is > 1
                gttaisyou等号 = qq.ToString & g1
        End Select

        Select Case pp2
            Case Is < -1
                gtkouho_項4 = pp2.ToString & g2
            Case -1
                gtkouho_項4 = "-" & g2
            Case 1
                gtkouho_項4 = "+" & g2
            Case Is > 1
                gtkouho_項4 = "+" & pp2.ToString & g2
        End Select

        ' ss, tt and uu sit in front of an opening bracket, so 1 becomes empty and -1 becomes a
        ' bare minus, giving "-(x+4y)" rather than "-1(x+4y)".
        Select Case ss
            Case Is < -1
                gtkotae1 = ss.ToString
            Case -1
                gtkotae1 = "-"
            Case 1
                gtkotae1 = ""
            Case Is > 1
                gtkotae1 = ss.ToString
        End Select

        Select Case rr
            Case Is < -1
                gtkotae2 = rr.ToString & g2
            Case -1
                gtkotae2 = "-" & g2
            Case 1
                gtkotae2 = "+" & g2
            Case Is > 1
                gtkotae2 = "+" & rr.ToString & g2
        End Select

        Select Case tt
            Case Is < -1
                gtkouho1 = tt.ToString
            Case -1
                gtkouho1 = "-"
            Case 1
                gtkouho1 = ""
            Case Is > 1
                gtkouho1 = tt.ToString
        End Select

        Select Case ww
            Case Is < -1
                gtkouho2 = ww.ToString & g1
            Case -1
                gtkouho2 = "-" & g1
            Case 1
                gtkouho2 = g1
            Case Is > 1
                gtkouho2 = ww.ToString & g1
        End Select

        Select Case vv
            Case Is < -1
                gtkouho3 = vv.ToString & g2
            Case -1
                gtkouho3 = "-" & g2
            Case 1
                gtkouho3 = "+" & g2
            Case Is > 1
                gtkouho3 = "+" & vv.ToString & g2
        End Select

        Select Case uu
            Case Is < -1
                gtkouho4 = uu.ToString
            Case -1
                gtkouho4 = "-"
            Case 1
                gtkouho4 = ""
            Case Is > 1
                gtkouho4 = uu.ToString
        End Select

        Select Case xx
            Case Is < -1
                gtkouho5 = xx.ToString & g1
            Case -1
                gtkouho5 = "-" & g1
            Case 1
                gtkouho5 = g1
            Case Is > 1
                gtkouho5 = xx.ToString & g1
        End Select

        Select Case yy
            Case Is < -1
                gtkouho6 = yy.ToString & g2
            Case -1
                gtkouho6 = "-" & g2
            Case 1
                gtkouho6 = "+" & g2
            Case Is > 1
                gtkouho6 = "+" & yy.ToString & g2
        End Select

        ' kouho3 and kouho4 hold the signed constants. kouho3 is overwritten later as scratch for
        ' the elimination results.
        Select Case e
            Case Is < 0
                kouho3 = e.ToString
            Case 0
                kouho3 = ""
            Case Is > 0
                kouho3 = "+" & e.ToString
        End Select
        Select Case f
            Case Is < 0
                kouho4 = f.ToString
            Case 0
                kouho4 = ""
            Case Is > 0
                kouho4 = "+" & f.ToString
        End Select

        ' With the example draw qq=2, pp2=-3, ss=-1, rr=4, e=5, the first equation reads
        ' "2x-3y=-(x+4y)+5".
        siki1 = gttaisyou等号 & gtkouho_項4 & "=" & gtkotae1 & "(x" & gtkotae2 & ")" & kouho3
        siki2 = gtkouho1 & "(" & gtkouho2 & gtkouho3 & ")=" & gtkouho4 & "(" & gtkouho5 & gtkouho6 & ")" & kouho4
        ' The two equations, and then the two answers, are joined with a backslash as separator.
        monst0 = siki1 & "\" & siki2
        mkota0 = kotae1 & "\" & kotae2


        ' a, b, c and d are recomputed from the reduced coefficients so they match the reduced e
        ' and f. The values from the generator loop belong to the unscaled equations.
        a = qq - ss
        b = pp2 - rr * ss
        d = tt * ww - uu * xx
        c = tt * vv - uu * yy
        '筆算を作る
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        '消える部分を計算する
        Select Case (a * i)
            ' i and k are Smallbai(|a|,|d|) divided by |a| and by |d|. Equation one is multiplied
            ' by i and equation two by k, so a*i and d*k are equal in size whenever that value is
            ' a multiple of both. This list renders the scaled x term a*i.
            Case Is < -1
                hissan1 = (a * i).ToString & g1
            Case -1
                hissan1 = "-" & g1
            Case 1
                hissan1 = g1
            Case Is > 1
                hissan1 = (a * i).ToString & g1
        End Select
        Select Case b * i
            Case Is < -1
                hissan2 = (b * i).ToString & g2
            Case -1
                hissan2 = "-" & g2
            Case 1
                hissan2 = "+" & g2
            Case Is > 1
                hissan2 = "+" & (b * i).ToString & g2
        End Select
        ' hissan3 and hissan6 are the scaled constants e*i and f*k, written without a "+" prefix.
        hissan3 = (e * i).ToString
        '消される部分を計算する
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                hissan4 = (d * k).ToString & g1
            Case -1
                hissan4 = "-" & g1
            Case 1
                hissan4 = g1
            Case Is > 1
                hissan4 = (d * k).ToString & g1
        End Select
        Select Case c * k
            Case Is < -1
                hissan5 = (c * k).ToString & g2
            Case -1
                hissan5 = "-" & g2
            Case 1
                hissan5 = "+" & g2
            Case Is > 1
                hissan5 = "+" & (c * k).ToString & g2
        End Select
        hissan6 = (f * k).ToString

        ' When a and d share a sign, the scaled x terms are equal, so the second line is
        ' subtracted ("-)"). When the signs differ, the terms cancel by adding ("+)"). Either way
        ' only the y term i*b ∓ k*c and the constant remain, and that y coefficient cannot be
        ' zero, because a*i = ±d*k together with a*c ≠ b*d rules it out. Example: a=2, d=3 with
        ' i=3, k=2 leaves 3b - 2c.
        If a * d > 0 Then
            pp0 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    hissan7 = (i * b - k * c).ToString & g2
                Case -1
                    hissan7 = "-" & g2
                Case 1
                    hissan7 = g2
                Case Is > 1
                    hissan7 = (i * b - k * c).ToString & g2
            End Select
            kouho3 = (e * i - f * k).ToString
        Else
            pp0 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    hissan7 = (i * b + k * c).ToString & g2
                Case -1
                    hissan7 = "-" & g2
                Case 1
                    hissan7 = g2
                Case Is > 1
                    hissan7 = (i * b + k * c).ToString & g2
            End Select
            kouho3 = (e * i + f * k).ToString
        End If

        ' PadLeft(5) right-aligns each term in a five-character column so the x terms, y terms and
        ' equals signs of the two scaled lines line up. A wider term is not cut; it pushes its row
        ' out of line.
        hissan1 = hissan1.PadLeft(5)
        hissan2 = hissan2.PadLeft(5)
        hissan4 = hissan4.PadLeft(5)
        hissan5 = hissan5.PadLeft(5)
        ' Only y is left, so the result line starts with five spaces to skip the x column, and the
        ' layout ends with kotae2, the y answer.
        hissan7 = "     " & hissan7.PadLeft(5)
        stkota0 = hissan1 & hissan2 & "=" & hissan3 & "\" & hissan4 & hissan5 & "=" & hissan6 & "\" & pp0 & "\" & hissan7 & "=" & kouho3 & "\" & kotae2

        '2番目のパターン
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        ' This pattern eliminates y instead, using the factors j and l taken from
        ' Smallbai(|b|,|c|) divided by |b| and by |c|. This list renders a*j.
        Select Case (a * j)
            Case Is < -1
                hissan1 = (a * j).ToString & g1
            Case -1
                hissan1 = "-" & g1
            Case 1
                hissan1 = g1
            Case Is > 1
                hissan1 = (a * j).ToString & g1
        End Select
        Select Case b * j
            Case Is < -1
                hissan2 = (b * j).ToString & g2
            Case -1
                hissan2 = "-" & g2
            Case 1
                hissan2 = "+" & g2
            Case Is > 1
                hissan2 = "+" & (b * j).ToString & g2
        End Select
        hissan3 = (e * j).ToString
        '消される部分を計算する
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                hissan4 = (d * l).ToString & g1
            Case -1
                hissan4 = "-" & g1
            Case 1
                hissan4 = g1
            Case Is > 1
                hissan4 = (d * l).ToString & g1
        End Select
        Select Case c * l
            Case Is < -1
                hissan5 = (c * l).ToString & g2
            Case -1
                hissan5 = "-" & g2
            Case 1
                hissan5 = "+" & g2
            Case Is > 1
                hissan5 = "+" & (c * l).ToString & g2
        End Select
        hissan6 = (f * l).ToString

        ' The same sign test is applied to the y coefficients b and c. By the same determinant
        ' argument, the remaining x coefficient j*a ∓ l*d is never zero.
        If b * c > 0 Then
            pp0 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    hissan7 = (j * a - l * d).ToString & g1
                Case -1
                    hissan7 = "-" & g1
                Case 1
                    hissan7 = g1
                Case Is > 1
                    hissan7 = (j * a - l * d).ToString & g1
            End Select
            kouho3 = (e * j - f * l).ToString
        Else
            pp0 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    hissan7 = (j * a + l * d).ToString & g1
                Case -1
                    hissan7 = "-" & g1
                Case 1
                    hissan7 = g1
                Case Is > 1
                    hissan7 = (j * a + l * d).ToString & g1
            End Select
            kouho3 = (e * j + f * l).ToString
        End If

        hissan1 = hissan1.PadLeft(5)
        hissan2 = hissan2.PadLeft(5)
        hissan4 = hissan4.PadLeft(5)
        hissan5 = hissan5.PadLeft(5)
        ' Here the result sits in the x column, so the padding goes after it, and the layout ends
        ' with kotae1, the x answer.
        hissan7 = hissan7.PadLeft(5) & "     "
        stkota1 = hissan1 & hissan2 & "=" & hissan3 & "\" & hissan4 & hissan5 & "=" & hissan6 & "\" & pp0 & "\" & hissan7 & "=" & kouho3 & "\" & kotae1

        '図の作成方法その１
        Select Case a
            Case Is < -1
                kouho1 = a.ToString & g1
            Case -1
                kouho1 = "-" & g1
            Case 1
                kouho1 = g1
            Case Is > 1
                kouho1 = a.ToString & g1
        End Select
        Select Case b
            Case Is < -1
                kouho2 = b.ToString & g2
            Case -1
                kouho2 = "-" & g2
            Case 1
                kouho2 = "+" & g2
            Case Is > 1
                kouho2 = "+" & b.ToString & g2
        End Select
        ' stkota2 shows the expanded system a x + b y = e, d x + c y = f on two lines, the form
        ' both elimination layouts start from.
        kouho3 = e.ToString
        Select Case d
            Case Is < -1
                kouho5 = d.ToString & g1
            Case -1
                kouho5 = "-" & g1
            Case 1
                kouho5 = g1
            Case Is > 1
                kouho5 = d.ToString & g1
        End Select
        Select Case c
            Case Is < -1
                kouho6 = c.ToString & g2
            Case -1
                kouho6 = "-" & g2
            Case 1
                kouho6 = "+" & g2
            Case Is > 1
                kouho6 = "+" & c.ToString & g2
        End Select
        kouho4 = f.ToString

        stkota2 = kouho1 & kouho2 & "=" & kouho3 & "\" & kouho5 & kouho6 & "=" & kouho4
    End Sub




End Class
