' Each of the two methods builds a random pair of two-variable linear equations with one small
' answer, then writes it into form-level strings: the problem in monst0, the answer in mkota0, and
' the x-elimination, y-elimination and rearranged-equation working in stkota0, stkota1 and
' stkota2. Both call syoki first and set miti(1) and monst(0). They then draw integers from the
' shared rnd, solve by Cramer's rule, and redraw until the determinant is nonzero and the reduced
' answers are small. Only after dividing out common factors do they format text, joining the lines
' of each string with a backslash and writing a non-integer answer as numerator/denominator
' between two '#' characters.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Equation one has the shape v(yX+xY)+wY=e and equation two sX+r(uX+tY)=f, where the Integers
    ''' x and y are coefficients and the strings xfuin and yfuin hold the variable letters;
    ''' expanded, they are aX+bY=e and dX+cY=f.
    ''' </summary>
    Sub HoSiki13()
        syoki()
        miti(1) = 7 '配点
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, g, h As Integer
        h = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u As Integer
        Dim v, w, x, y As Integer
        Dim AA1, BB1, CC1, AB1, AB2, CC2 As String
        Dim xfuin, yfuin, FUIN, FUIN1, FUIN2, AEfuin, BEfuin, CEfuin As String
        AEfuin = ""
        BEfuin = ""
        CEfuin = ""
        Dim xfuin1, yfuin1, FUINa, FUIN1a, FUIN2a, AEfuin1, BEfuin1, CEfuin1 As String
        Dim AE, BE, CE, DE, FE As String
        Dim AE1, AE2, AE3, BE1, BE2, BE3 As String
        Dim isiki0, isiki1, isiki2 As String
        isiki0 = ""
        isiki1 = ""
        isiki2 = ""
        AE1 = ""
        AE2 = ""
        AE3 = ""
        BE1 = ""
        AE = ""
        BE = ""
        CE = ""
        DE = ""
        FE = ""
        AE2 = ""
        AE3 = ""
        xfuin = "x"
        yfuin = "y"
        ' Redraws everything until the determinant a*c-b*d is nonzero, both reduced denominators
        ' are below 11 and both reduced numerators are below 10 in magnitude; AA1 and CC1 keep the
        ' formatted answers of the accepted draw.
        Do
            Do
                ' Every coefficient drawn here is a nonzero integer from -9 to 9 with a random
                ' sign, so v, x, y, w, s, r, u and t are never zero.
                v = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then v = -1 * v
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then y = -1 * y
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then x = -1 * x
                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then w = -1 * w
                'v*x+w
                a = v * y
                b = v * x + w
            Loop While Not (a <> 0 And b <> 0)
            Do
                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then s = -1 * s
                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then r = -1 * r
                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then u = -1 * u
                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then t = -1 * t
                's+r*u
                d = s + r * u
                c = r * t
            Loop While Not (d <> 0 And c <> 0)
            ' Random.Next excludes its upper bound, so both constants fall in -29..29 and may be
            ' zero.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            'ここまで初期値を決定
            'ここから答えを決定
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = (-1) * n
                o = (-1) * o
            End If
            m = 1
            'ここから約数処理
            For hh As Integer = 1 To n
                If o Mod hh = 0 And n Mod hh = 0 Then
                    m = hh
                End If
            Next hh
            ' The divisions are exact because m divides both values, so assigning the quotient
            ' back to an Integer loses nothing.
            o = o / m
            n = n / m
            '約数処理終わり
            If n = 1 Then
                AA1 = "x=" + o.ToString
            Else
                If o < 0 Then
                    AA1 = "x=-#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                Else
                    AA1 = "x=#" + Math.Abs(o).ToString + "/" + n.ToString + "#"
                End If
            End If
            'ここからy求める
            q = (e * d - a * f)
            p = (b * d - a * c)
            If p < 0 Then
                p = (-1) * p
                q = (-1) * q
            End If
            m = 1
            'ここから約数処理
            For hh As Integer = 1 To p
                If q Mod hh = 0 And p Mod hh = 0 Then
                    m = hh
                End If
            Next hh
            q = q / m
            p = p / m
            '約数処理終わり
            If p = 1 Then
                CC1 = "y=" + q.ToString
            Else
                If q < 0 Then
                    CC1 = "y=-#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                Else
                    CC1 = "y=#" + Math.Abs(q).ToString + "/" + p.ToString + "#"
                End If
            End If
        Loop While Not (a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10)
        'ここから約分
        m = 1
        ' Divides v, w and e by their largest common factor up to 10, which divides the whole
        ' first equation and leaves its solution unchanged; an e of 0 never blocks a factor
        ' because 0 Mod hh is 0.
        For hh As Integer = 1 To 10
            If v Mod hh = 0 And w Mod hh = 0 And e Mod hh = 0 Then
                m = hh
            End If
        Next hh
        v = v / m
        w = w / m
        e = e / m
        m = 1
        ' A second pass inside the bracket: a factor shared by y, x, w and e divides the whole
        ' equation again, so 3(4X+6Y)+2Y=8 becomes 3(2X+3Y)+Y=4.
        For hh As Integer = 1 To 10
            If y Mod hh = 0 And x Mod hh = 0 And w Mod hh = 0 And e Mod hh = 0 Then
                m = hh
            End If
        Next hh
        y = y / m
        x = x / m
        w = w / m
        e = e / m
        m = 1
        ' The same two passes run for the second equation: first s, r and f, then s, u, t and f,
        ' because r multiplies only the bracket.
        For hh As Integer = 1 To 10
            If s Mod hh = 0 And r Mod hh = 0 And f Mod hh = 0 Then
                m = hh
            End If
        Next hh
        s = s / m
        r = r / m
        f = f / m
        m = 1
        For hh As Integer = 1 To 10
            If s Mod hh = 0 And u Mod hh = 0 And t Mod hh = 0 And f Mod hh = 0 Then
                m = hh
            End If
        Next hh
        s = s / m
        u = u / m
        t = t / m
        f = f / m
        '約分おわり
        '１．
        Select Case v
            Case Is < -1
                AEfuin = v.ToString
            Case -1
                AEfuin = "-"
            Case 1
                AEfuin = ""
            Case Is > 1
                AEfuin = v.ToString
        End Select
        Select Case y
            Case Is < -1
                BEfuin = y.ToString + xfuin
            Case -1
                BEfuin = "-" + xfuin
            Case 1
                BEfuin = xfuin
            Case Is > 1
                BEfuin = y.ToString + xfuin
        End Select
        Select Case x
            Case Is < -1
                CEfuin = x.ToString + yfuin
            Case -1
                CEfuin = "-" + yfuin
            Case 1
                CEfuin = "+" + yfuin
            Case Is > 1
                CEfuin = "+" + x.ToString + yfuin
        End Select
        ' w follows the bracket, so it carries its sign: w=-1 gives "-y" and w=4 gives "+4y".
        Select Case w
            Case Is < -1
                yfuin1 = w.ToString + yfuin
            Case -1
                yfuin1 = "-" + yfuin
            Case 1
                yfuin1 = "+" + yfuin
            Case Is > 1
                yfuin1 = "+" + w.ToString + yfuin
        End Select
        Select Case s
            Case Is < -1
                FUIN = s.ToString + xfuin
            Case -1
                FUIN = "-" + xfuin
            Case 1
                FUIN = "" + xfuin
            Case Is > 1
                FUIN = s.ToString + xfuin
        End Select
        Select Case r
            Case Is < -1
                FUIN1 = r.ToString
            Case -1
                FUIN1 = "-"
            Case 1
                FUIN1 = "+"
            Case Is > 1
                FUIN1 = "+" + r.ToString
        End Select
        Select Case u
            Case Is < -1
                FUIN2 = u.ToString + xfuin
            Case -1
                FUIN2 = "-" + xfuin
            Case 1
                FUIN2 = "" + xfuin
            Case Is > 1
                FUIN2 = u.ToString + xfuin
        End Select
        Select Case t
            Case Is < -1
                FUINa = t.ToString + yfuin
            Case -1
                FUINa = "-" + yfuin
            Case 1
                FUINa = "+" + yfuin
            Case Is > 1
                FUINa = "+" + t.ToString + yfuin
        End Select
        ' e and f are printed as they are after "=", including zero and negatives; isiki1 is
        ' reused below for a different value.
        isiki1 = e.ToString
        BE1 = f.ToString
        ' A coin flip decides which equation the problem prints first; the answers and the worked
        ' steps do not depend on it. Example: v=2, y=3, x=-1, w=4, e=5 prints "2(3x-y)+4y=5".
        If rnd.Next(0, 2) < 1 Then
            BE3 = AEfuin + "(" + BEfuin + CEfuin + ")" + yfuin1 + "=" + isiki1
            BE2 = FUIN + FUIN1 + "(" + FUIN2 + FUINa + ")=" + BE1
        Else
            BE2 = AEfuin + "(" + BEfuin + CEfuin + ")" + yfuin1 + "=" + isiki1
            BE3 = FUIN + FUIN1 + "(" + FUIN2 + FUINa + ")=" + BE1
        End If
        monst0 = BE3 + "\" + BE2
        mkota0 = AA1 + "\" + CC1
        '連立
        a = v * y
        b = v * x + w
        d = s + r * u
        c = r * t
        ' i and k are the Smallbai value for |a| and |d| divided by each. When that value is a
        ' multiple of both, a*i and d*k have equal magnitude and the x terms cancel, leaving a
        ' line in y only.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case Is < -1
                AE = (a * i).ToString + xfuin
            Case -1
                AE = "-" + xfuin
            Case 1
                AE = "" + xfuin
            Case Is > 1
                AE = (a * i).ToString + xfuin
        End Select
        Select Case b * i
            Case Is < -1
                BE = (b * i).ToString + yfuin
            Case -1
                BE = "-" + yfuin
            Case 1
                BE = "+" + yfuin
            Case Is > 1
                BE = "+" + (b * i).ToString + yfuin
        End Select
        FE = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                CE = (d * k).ToString + xfuin
            Case -1
                CE = "-" + xfuin
            Case 1
                CE = "" + xfuin
            Case Is > 1
                CE = (d * k).ToString + xfuin
        End Select
        Select Case c * k
            Case Is < -1
                DE = (c * k).ToString + yfuin
            Case -1
                DE = "-" + yfuin
            Case 1
                DE = "+" + yfuin
            Case Is > 1
                DE = "+" + (c * k).ToString + yfuin
        End Select
        AE1 = (f * k).ToString
        ' Same-sign x coefficients cancel by subtraction and opposite signs by addition, marked
        ' "-)" or "+)". With equal magnitudes, a leftover y coefficient of zero would force
        ' a*c=b*d, which the loop rejects. Example: a=2, b=3, e=5, d=3, c=1, f=4 with Smallbai
        ' giving 6 yields i=3, k=2 and "7y=7".
        If a * d > 0 Then
            AE2 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    AE3 = (i * b - k * c).ToString + yfuin
                Case -1
                    AE3 = "-" + yfuin
                Case 1
                    AE3 = "" + yfuin
                Case Is > 1
                    AE3 = (i * b - k * c).ToString + yfuin
            End Select
            isiki1 = (e * i - f * k).ToString
        Else
            AE2 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    AE3 = (i * b + k * c).ToString + yfuin
                Case -1
                    AE3 = "-" + yfuin
                Case 1
                    AE3 = "" + yfuin
                Case Is > 1
                    AE3 = (i * b + k * c).ToString + yfuin
            End Select
            isiki1 = (e * i + f * k).ToString
        End If
        ' Each term is padded to five characters so the two scaled equations line up in columns;
        ' the result line gets five leading spaces so it sits under the y column once its x term
        ' is gone.
        AE = AE.PadLeft(5)
        BE = BE.PadLeft(5)
        CE = CE.PadLeft(5)
        DE = DE.PadLeft(5)
        AE3 = "     " + AE3.PadLeft(5)
        ' stkota0 holds, in order, scaled equation one, scaled equation two, the operation marker,
        ' the y-only result and then the y answer CC1.
        stkota0 = AE + BE + "=" + FE + "\" + CE + DE + "=" + AE1 + "\" + AE2 + "\" + AE3 + "=" + isiki1 + "\" + CC1
        ' The same steps run with j and l scaling the y coefficients so the y terms cancel,
        ' leaving an x-only line that ends with the x answer AA1; its trailing five spaces keep it
        ' in the x column.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                AE = (a * j).ToString + xfuin
            Case -1
                AE = "-" + xfuin
            Case 1
                AE = "" + xfuin
            Case Is > 1
                AE = (a * j).ToString + xfuin
        End Select
        Select Case b * j
            Case Is < -1
                BE = (b * j).ToString + yfuin
            Case -1
                BE = "-" + yfuin
            Case 1
                BE = "+" + yfuin
            Case Is > 1
                BE = "+" + (b * j).ToString + yfuin
        End Select
        FE = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                CE = (d * l).ToString + xfuin
            Case -1
                CE = "-" + xfuin
            Case 1
                CE = "" + xfuin
            Case Is > 1
                CE = (d * l).ToString + xfuin
        End Select
        Select Case c * l
            Case Is < -1
                DE = (c * l).ToString + yfuin
            Case -1
                DE = "-" + yfuin
            Case 1
                DE = "+" + yfuin
            Case Is > 1
                DE = "+" + (c * l).ToString + yfuin
        End Select
        AE1 = (f * l).ToString
        If b * c > 0 Then
            AE2 = "-)"
            Select Case j * a - l * d
                Case Is < -1
                    AE3 = (j * a - l * d).ToString + xfuin
                Case -1
                    AE3 = "-" + xfuin
                Case 1
                    AE3 = "" + xfuin
                Case Is > 1
                    AE3 = (j * a - l * d).ToString + xfuin
            End Select
            isiki1 = (e * j - f * l).ToString
        Else
            AE2 = "+)"
            Select Case j * a + l * d
                Case Is < -1
                    AE3 = (j * a + l * d).ToString + xfuin
                Case -1
                    AE3 = "-" + xfuin
                Case 1
                    AE3 = "" + xfuin
                Case Is > 1
                    AE3 = (j * a + l * d).ToString + xfuin
            End Select
            isiki1 = (e * j + f * l).ToString
        End If
        AE = AE.PadLeft(5)
        BE = BE.PadLeft(5)
        CE = CE.PadLeft(5)
        DE = DE.PadLeft(5)
        AE3 = AE3.PadLeft(5) + "     "
        stkota1 = AE + BE + "=" + FE + "\" + CE + DE + "=" + AE1 + "\" + AE2 + "\" + AE3 + "=" + isiki1 + "\" + AA1
        ' CC1 is overwritten here with the expanded y term, so this block must stay after stkota0
        ' and stkota1 have used CC1 as the y answer.
        Select Case a
            Case Is < -1
                AB1 = a.ToString + xfuin
            Case -1
                AB1 = "-" + xfuin
            Case 1
                AB1 = "" + xfuin
            Case Is > 1
                AB1 = a.ToString + xfuin
        End Select
        Select Case b
            Case Is < -1
                CC1 = b.ToString + yfuin
            Case -1
                CC1 = "-" + yfuin
            Case 1
                CC1 = "+" + yfuin
            Case Is > 1
                CC1 = "+" + b.ToString + yfuin
        End Select
        FE = e.ToString
        Select Case d
            Case Is < -1
                AB2 = d.ToString + xfuin
            Case -1
                AB2 = "-" + xfuin
            Case 1
                AB2 = "" + xfuin
            Case Is > 1
                AB2 = d.ToString + xfuin
        End Select
        Select Case c
            Case Is < -1
                CC2 = c.ToString + yfuin
            Case -1
                CC2 = "-" + yfuin
            Case 1
                CC2 = "+" + yfuin
            Case Is > 1
                CC2 = "+" + c.ToString + yfuin
        End Select
        AE = f.ToString
        ' stkota2 shows both equations expanded to aX+bY=e and dX+cY=f, always in generation
        ' order, whatever order the problem printed them in.
        stkota2 = AB1 + CC1 + "=" + FE + "\" + AB2 + CC2 + "=" + AE
    End Sub

#Region "方程式"
#Region "連立方程式（加減法）"
    ''' <summary>
    ''' Equation one has the shape kx1 X + kx11 Y = ky1 X + ky11 Y + x, with unknowns on both sides
    ''' and the Integer x as its constant; moving terms gives kx3 X + ky3 Y = x. Equation two is kx2
    ''' X + ky2 Y = ke2.
    ''' </summary>
    Sub HoSiki14()
        '連立方程式（加減法）

        Call syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"

        Dim kz, ke, kj, x, i, kx, ky, kzz, kee As Integer
        Dim kzki, kj2, kzki2 As Integer
        Dim kx1, kx11, ky1, ky11, kx2, ky2, ke2, kx3, ky3 As Integer
        Dim kzz0, kee0, kzz1, kee1, kzz2, kee3 As String
        Dim zz1 As String
        Dim su1, su11, su12, su13, su2, su4, su3, su5, su21, su31 As String
        Dim zz2, zz21, zz22, ee2, ee3, kotae1, kotae2 As String
        Dim zzz1, zzz11, eee2, x0, y0 As String
        kzz0 = ""
        kee0 = "" : kzz1 = "" : kee1 = "" : kzz2 = "" : kee3 = ""
        zz1 = ""
        su1 = "" : su11 = "" : su12 = "" : su13 = "" : su2 = "" : su4 = "" : su3 = "" : su5 = "" : su21 = "" : su31 = ""
        zz2 = "" : zz21 = "" : zz22 = "" : ee2 = ""
        zzz1 = "" : zzz11 = ""
        ee3 = "" : kotae1 = "" : kotae2 = "" : eee2 = "" : x0 = "" : y0 = ""

        '文字を用意
        x0 = "x" : y0 = "y"

301:
        ' Each coefficient is a nonzero integer from -15 to 15 with a random sign; label 301 is
        ' the restart point for every rejected draw.
        kx1 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then kx1 = -1 * kx1
        kx11 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then kx11 = -1 * kx11
        ky1 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then ky1 = -1 * ky1
        ky11 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then ky11 = -1 * ky11
        ' Equal coefficients on the two sides would make kx3 or ky3 zero after moving terms, so
        ' such draws restart.
        If kx1 = ky1 Or kx11 = ky11 Then GoTo 301

        kx2 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then kx2 = -1 * kx2
        ky2 = rnd.Next(1, 15 + 1) : If rnd.Next(0, 1 + 1) < 1 Then ky2 = -1 * ky2
        kx3 = kx1 - ky1
        ky3 = kx11 - ky11
        ' Both constants lie in -29..29 and can be zero.
        x = rnd.Next(1, 60 + 1 - 1) - 30
        ke2 = rnd.Next(1, 60 + 1 - 1) - 30

        ' By Cramer's rule X=(x*ky2-ky3*ke2)/(kx3*ky2-ky3*kx2). The single-line If then flips both
        ' numerator and denominator so the denominator is positive.
        kx = x * ky2 - ky3 * ke2
        kz = kx3 * ky2 - ky3 * kx2
        If kz < 0 Then kz = -1 * kz : kx = -1 * kx
        i = 1
        ' i ends as the largest value up to 2000 that divides both. A zero numerator lets every kj
        ' divide it, so i becomes the denominator itself when that is at most 2000, and the answer
        ' prints as "x=0".
        For kj = 1 To 2000
            If kx Mod kj <> 0 Then GoTo 249
            If kz Mod kj <> 0 Then GoTo 249
            i = kj
249:    Next kj
        kx /= i : kz /= i
        If kz = 1 Then
            ee2 = "x=" + CStr(kx)
        Else
            If kx < 0 Then
                ee2 = "x=-#" + CStr(System.Math.Abs(kx)) + "/" + CStr(kz) + "#"
            Else
                ee2 = "x=#" + CStr(System.Math.Abs(kx)) + "/" + CStr(kz) + "#"
            End If
        End If


        ' Y=(x*kx2-kx3*ke2)/(ky3*kx2-kx3*ky2) uses the negated determinant, and is then reduced
        ' and formatted the same way.
        ky = x * kx2 - kx3 * ke2
        ke = ky3 * kx2 - kx3 * ky2
        If ke < 0 Then ke = -1 * ke : ky = -1 * ky
        i = 1
        For kj = 1 To 2000
            If ky Mod kj <> 0 Then GoTo 259
            If ke Mod kj <> 0 Then GoTo 259
            i = kj
259:    Next kj
        ky /= i : ke /= i
        If ke = 1 Then
            ee3 = "y=" + CStr(ky)
        Else
            If ky < 0 Then
                ee3 = "y=-#" + CStr(System.Math.Abs(ky)) + "/" + CStr(ke) + "#"
            Else
                ee3 = "y=#" + CStr(System.Math.Abs(ky)) + "/" + CStr(ke) + "#"
            End If
        End If
        ' The determinant and size checks come after formatting, so rejected draws are formatted
        ' and then discarded. With a zero determinant, i still starts at 1, so no division by zero
        ' happens before the restart.
        If kx3 * ky2 = ky3 * kx2 Then GoTo 301
        ' Accepted answers have denominators up to 10 and numerators below 10 in magnitude.
        If kz >= 11 Or ke >= 11 Or System.Math.Abs(kx) >= 10 Or System.Math.Abs(ky) >= 10 Then GoTo 301

        '見出し作成
        kx = kx2 : ky = ky2 : kz = ke2
        i = 1
        For kj = 1 To 20
            If kx Mod kj <> 0 Then GoTo 409
            If ky Mod kj <> 0 Then GoTo 409
            If kz Mod kj <> 0 Then GoTo 409
            i = kj
409:    Next kj
        kx2 = kx / i : ky2 = ky / i : ke2 = kz / i

        ' All five numbers of equation one, both sides and the constant, share one divisor so the
        ' equation stays equivalent; for example 4X+6Y=2X+8Y+10 becomes 2X+3Y=X+4Y+5.
        kx = kx1 : kzz = kx11 : ky = ky1 : kee = ky11 : kz = x
        i = 1
        For kj = 1 To 20
            If kx Mod kj <> 0 Then GoTo 857
            If ky Mod kj <> 0 Then GoTo 857
            If kz Mod kj <> 0 Then GoTo 857
            If kzz Mod kj <> 0 Then GoTo 857
            If kee Mod kj <> 0 Then GoTo 857
            i = kj
857:    Next kj
        kx1 = kx / i : kx11 = kzz / i : ky1 = ky / i : ky11 = kee / i : x = kz / i


        '始まり
        Select Case kx1
            Case Is < -1
                su1 = kx1.ToString & x0
            Case -1
                su1 = "-" & x0
            Case 1
                su1 = x0
            Case Is > 1
                su1 = kx1.ToString & x0
        End Select
        Select Case kx11
            Case Is < -1
                su11 = kx11.ToString & y0
            Case -1
                su11 = "-" & y0
            Case 1
                su11 = "+" & y0
            Case Is > 1
                su11 = "+" & kx11.ToString & y0
        End Select
        Select Case ky1
            Case Is < -1
                su12 = ky1.ToString & x0
            Case -1
                su12 = "-" & x0
            Case 1
                su12 = x0
            Case Is > 1
                su12 = ky1.ToString & x0
        End Select
        Select Case ky11
            Case Is < -1
                su13 = ky11.ToString & y0
            Case -1
                su13 = "-" & y0
            Case 1
                su13 = "+" & y0
            Case Is > 1
                su13 = "+" & ky11.ToString & y0
        End Select
        Select Case kx2
            Case Is < -1
                zz1 = kx2.ToString & x0
            Case -1
                zz1 = "-" & x0
            Case 1
                zz1 = x0
            Case Is > 1
                zz1 = kx2.ToString & x0
        End Select
        Select Case ky2
            Case Is < -1
                zz2 = ky2.ToString & y0
            Case -1
                zz2 = "-" & y0
            Case 1
                zz2 = "+" & y0
            Case Is > 1
                zz2 = "+" & ky2.ToString & y0
        End Select
        ' The constant is the last term on the right, so it takes an explicit "+" when positive
        ' and is left out when zero, as in "2x+3y=x+4y".
        Select Case x
            Case Is < 0
                zzz1 = x.ToString
            Case 0
                zzz1 = ""
            Case Is > 0
                zzz1 = "+" & x.ToString
        End Select
        zz21 = ke2.ToString

        ' The problem always lists equation two, the plain form, first and equation one second.
        kotae2 = su1 + su11 + "=" + su12 + su13 + zzz1
        kotae1 = zz1 + zz2 + "=" + zz21
        monst0 = kotae1 + "\" + kotae2
        mkota0 = ee2 + "\" + ee3


        ' kx3 and ky3 are recomputed from the reduced coefficients so the working matches the
        ' printed problem.
        kx3 = kx1 - ky1
        ky3 = kx11 - ky11
        ' kj is reused here as a scale factor: the Smallbai value for |kx3| and |kx2|, divided by
        ' each coefficient, gives the multipliers that bring the x terms to one magnitude when
        ' that value is a multiple of both.
        kj = Smallbai(System.Math.Abs(kx3), System.Math.Abs(kx2)) / System.Math.Abs(kx3)
        Select Case kx3 * kj
            Case Is < -1
                su2 = (kx3 * kj).ToString & x0
            Case -1
                su2 = "-" & x0
            Case 1
                su2 = x0
            Case Is > 1
                su2 = (kx3 * kj).ToString & x0
        End Select
        Select Case ky3 * kj
            Case Is < -1
                su21 = (ky3 * kj).ToString & y0
            Case -1
                su21 = "-" & y0
            Case 1
                su21 = "+" & y0
            Case Is > 1
                su21 = "+" & (ky3 * kj).ToString & y0
        End Select
        su4 = (x * kj).ToString
        kzki = Smallbai(System.Math.Abs(kx3), System.Math.Abs(kx2)) / System.Math.Abs(kx2)
        Select Case kx2 * kzki
            Case Is < -1
                su3 = (kx2 * kzki).ToString & x0
            Case -1
                su3 = "-" & x0
            Case 1
                su3 = x0
            Case Is > 1
                su3 = (kx2 * kzki).ToString & x0
        End Select
        Select Case ky2 * kzki
            Case Is < -1
                su31 = (ky2 * kzki).ToString & y0
            Case -1
                su31 = "-" & y0
            Case 1
                su31 = "+" & y0
            Case Is > 1
                su31 = "+" & (ky2 * kzki).ToString & y0
        End Select
        su5 = (ke2 * kzki).ToString
        ' Same signs mean subtract and opposite signs mean add. With equal x magnitudes, the
        ' leftover y coefficient is nonzero because the accepted determinant is nonzero. The
        ' result gets five leading spaces to sit under the y column and is followed by the y
        ' answer ee3.
        If kx3 * kx2 > 0 Then
            zz22 = "-)"
            Select Case kj * ky3 - kzki * ky2
                Case Is < -1
                    zzz11 = (kj * ky3 - kzki * ky2).ToString & y0
                Case -1
                    zzz11 = "-" & y0
                Case 1
                    zzz11 = y0
                Case Is > 1
                    zzz11 = (kj * ky3 - kzki * ky2).ToString & y0
            End Select
            eee2 = (x * kj - ke2 * kzki).ToString
        Else
            zz22 = "+)"
            Select Case kj * ky3 + kzki * ky2
                Case Is < -1
                    zzz11 = (kj * ky3 + kzki * ky2).ToString & y0
                Case -1
                    zzz11 = "-" & y0
                Case 1
                    zzz11 = y0
                Case Is > 1
                    zzz11 = (kj * ky3 + kzki * ky2).ToString & y0
            End Select
            eee2 = (x * kj + ke2 * kzki).ToString
        End If
        su2 = su2.PadLeft(5) : su21 = su21.PadLeft(5) : su3 = su3.PadLeft(5) : su31 = su31.PadLeft(5)
        zzz11 = "     " + zzz11.PadLeft(5)
        stkota0 = su2 + su21 + "=" + su4 + "\" + su3 + su31 + "=" + su5 + "\" + zz22 + "\" + zzz11 + "=" + eee2 + "\" + ee3
        '始まり、ここまで

        kj2 = Smallbai(System.Math.Abs(ky3), System.Math.Abs(ky2)) / System.Math.Abs(ky3)
        Select Case kx3 * kj2
            Case Is < -1
                su2 = (kx3 * kj2).ToString & x0
            Case -1
                su2 = "-" & x0
            Case 1
                su2 = x0
            Case Is > 1
                su2 = (kx3 * kj2).ToString & x0
        End Select
        Select Case ky3 * kj2
            Case Is < -1
                su21 = (ky3 * kj2).ToString & y0
            Case -1
                su21 = "-" & y0
            Case 1
                su21 = "+" & y0
            Case Is > 1
                su21 = "+" & (ky3 * kj2).ToString & y0
        End Select
        su4 = (x * kj2).ToString
        kzki2 = Smallbai(System.Math.Abs(ky3), System.Math.Abs(ky2)) / System.Math.Abs(ky2)
        Select Case kx2 * kzki2
            Case Is < -1
                su3 = (kx2 * kzki2).ToString & x0
            Case -1
                su3 = "-" & x0
            Case 1
                su3 = x0
            Case Is > 1
                su3 = (kx2 * kzki2).ToString & x0
        End Select
        Select Case ky2 * kzki2
            Case Is < -1
                su31 = (ky2 * kzki2).ToString & y0
            Case -1
                su31 = "-" & y0
            Case 1
                su31 = "+" & y0
            Case Is > 1
                su31 = "+" & (ky2 * kzki2).ToString & y0
        End Select
        su5 = (ke2 * kzki2).ToString
        If ky3 * ky2 > 0 Then
            zz22 = "-)"
            Select Case kj2 * kx3 - kzki2 * kx2
                Case Is < -1
                    zzz11 = (kj2 * kx3 - kzki2 * kx2).ToString & x0
                Case -1
                    zzz11 = "-" & x0
                Case 1
                    zzz11 = x0
                Case Is > 1
                    zzz11 = (kj2 * kx3 - kzki2 * kx2).ToString & x0
            End Select
            eee2 = (x * kj2 - ke2 * kzki2).ToString
        Else
            zz22 = "+)"
            Select Case kj2 * kx3 + kzki2 * kx2
                Case Is < -1
                    zzz11 = (kj2 * kx3 + kzki2 * kx2).ToString & x0
                Case -1
                    zzz11 = "-" & x0
                Case 1
                    zzz11 = x0
                Case Is > 1
                    zzz11 = (kj2 * kx3 + kzki2 * kx2).ToString & x0
            End Select
            eee2 = (x * kj2 + ke2 * kzki2).ToString
        End If
        su2 = su2.PadLeft(5) : su21 = su21.PadLeft(5) : su3 = su3.PadLeft(5) : su31 = su31.PadLeft(5)
        zzz11 = zzz11.PadLeft(5) + "     "
        stkota1 = su2 + su21 + "=" + su4 + "\" + su3 + su31 + "=" + su5 + "\" + zz22 + "\" + zzz11 + "=" + eee2 + "\" + ee2
        '始まり、ここまで

        'もとの式１　始まり
        Select Case kx3
            Case Is < -1
                kzz0 = kx3.ToString & x0
            Case -1
                kzz0 = "-" & x0
            Case 1
                kzz0 = x0
            Case Is > 1
                kzz0 = kx3.ToString & x0
        End Select
        Select Case ky3
            Case Is < -1
                kee0 = ky3.ToString & y0
            Case -1
                kee0 = "-" & y0
            Case 1
                kee0 = "+" & y0
            Case Is > 1
                kee0 = "+" & ky3.ToString & y0
        End Select
        '２
        Select Case kx2
            Case Is < -1
                kzz1 = kx2.ToString & x0
            Case -1
                kzz1 = "-" & x0
            Case 1
                kzz1 = x0
            Case Is > 1
                kzz1 = kx2.ToString & x0
        End Select
        Select Case ky2
            Case Is < -1
                kee1 = ky2.ToString & y0
            Case -1
                kee1 = "-" & y0
            Case 1
                kee1 = "+" & y0
            Case Is > 1
                kee1 = "+" & ky2.ToString & y0
        End Select
        '定数項
        kzz2 = x.ToString
        '２
        kee3 = ke2.ToString

        'もとの式１　ここまで

        stkota2 = kzz0 + kee0 + "=" + kzz2 + "\" + kzz1 + kee1 + "=" + kee3
    End Sub
#End Region

#End Region
End Class
