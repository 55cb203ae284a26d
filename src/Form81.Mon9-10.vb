' Builds two kinds of worksheet, each with ten random pairs of linear equations in x and y that
' have integer solutions, and draws the first six on the picture. Mon9 builds pairs ax+by=e,
' dx+cy=f and records elimination steps. Mon10 fixes the first equation's y coefficient at 1 and
' records substitution steps. Both methods call syoki, set miti(1), blank the drawing area and
' fill monst, mkota and stkota, where a backslash separates display lines. stkota uses slot id for
' the main working and id+10 and id+20 for later steps. Each problem is then drawn with Gyou2 and
' Gkakko, answers only when RadioButton5 is checked, and img is given to PictureBox1.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    Sub Mon9() '連立方程式1
        syoki()
        miti(1) = 5
        Dim id As Integer
        ' Paints a white 600 by 610 rectangle at the origin of g so text from an earlier run does
        ' not show under the new problems.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        ' Generates ten problems; monst, mkota and stkota(1..10) hold their main text, and
        ' stkota(11..30) hold later steps, so stkota needs at least 31 slots.
        For id = 1 To 10
            Dim a, b, c, d, e, f, i, j, k, l, m, sw As Integer
            Dim x, y, z1, z2, x1, a1 As String
            Dim idx As Integer
            Dim h, aa, bb, cc, cd, ce, cf, dd, ee, ff, gg, gk, kk, op, sx, sy As String
            ' A Dim inside a loop body without an initializer keeps its value from the previous
            ' pass in VB, so sw and every string are cleared here for each problem.
            sw = 0
            x = "" : y = ""
            z1 = "" : x1 = ""
            aa = "" : a1 = "" : z2 = "" : bb = ""
            op = "" : cc = "" : cd = "" : ce = "" : cf = "" : gk = "" : h = "" : sx = "" : sy = "" : kk = ""
            ff = "" : dd = "" : gg = "" : ee = ""
            x1 = "x" : a1 = "y"
            ' Redraws until the pair has one solution and small constants. a, b, c and d are 1..9
            ' with a random sign and are never 0, because rnd.Next(1, 10) excludes 10.
            Do
                '①x,yの値
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d

                '②連立方程式の定数項
                i = rnd.Next(1, 20) - 10
                ' The solution i and j come from rnd.Next(1, 20) - 10, so each lies in -9..9 and
                ' may be 0.
                j = rnd.Next(1, 20) - 10
                ' sx and sy show the solution as it appears after a × sign, so a negative value is
                ' bracketed: -3 becomes (-3).
                Select Case i
                    Case Is < 0
                        sx = "(" & i.ToString & ")"
                    Case 0
                        sx = "0"
                    Case Is > 0
                        sx = i.ToString
                End Select
                Select Case j
                    Case Is < 0
                        sy = "(" & j.ToString & ")"
                    Case 0
                        sy = "0"
                    Case Is > 0
                        sy = j.ToString
                End Select
                ' The constants come from the chosen solution, so x=i, y=j solves both equations
                ' exactly, e.g. a=2, b=-3, i=4, j=1 gives e=5.
                e = a * i + b * j
                f = d * i + c * j

                'Step1:そのまま連立できるかの確認
                m = 1
                ' m ends as the largest idx up to 10 that divides a, b and e, because later
                ' matches overwrite earlier ones and idx=1 always matches. Example: 4x-6y=10 gives
                ' m=2 (4 does not divide -6), so the row becomes 2x-3y=5. If e is 0 it divides by
                ' anything, so only a and b limit m.
                For idx = 1 To 10
                    If a Mod idx = 0 And b Mod idx = 0 And e Mod idx = 0 Then
                        m = idx
                    End If
                Next
                ' m divides each value exactly, so assigning the quotient to an Integer loses
                ' nothing and x=i, y=j still solves the reduced equation.
                a = a / m
                b = b / m
                e = e / m

                m = 1
                For idx = 1 To 10
                    If d Mod idx = 0 And c Mod idx = 0 And f Mod idx = 0 Then
                        m = idx
                    End If
                Next
                d = d / m
                c = c / m
                f = f / m

            Loop Until a * c - b * d <> 0 And Math.Abs(e) < 30 And Math.Abs(f) < 30
            k = Smallbai(Math.Abs(a), Math.Abs(d))
            l = Smallbai(Math.Abs(b), Math.Abs(c))

            '問題
            Select Case a
                Case Is < -1
                    x = a.ToString & x1
                Case -1
                    x = "-" & x1
                Case 1
                    x = x1
                Case Is > 1
                    x = a.ToString & x1
            End Select
            ' The y term follows the x term, so it always carries a sign: b=1 gives +y, b=-1 gives
            ' -y, b=4 gives +4y. The leading x term drops + and a coefficient of 1.
            Select Case b
                Case Is < -1
                    y = b.ToString & a1
                Case -1
                    y = "-" & a1
                Case 1
                    y = "+" & a1
                Case Is > 1
                    y = "+" & b.ToString & a1
            End Select
            Select Case d
                Case Is < -1
                    z1 = d.ToString & x1
                Case -1
                    z1 = "-" & x1
                Case 1
                    z1 = x1
                Case Is > 1
                    z1 = d.ToString & x1
            End Select
            Select Case c
                Case Is < -1
                    z2 = c.ToString & a1
                Case -1
                    z2 = "-" & a1
                Case 1
                    z2 = "+" & a1
                Case Is > 1
                    z2 = "+" & c.ToString & a1
            End Select
            aa = e.ToString
            bb = f.ToString
            dd = x & y & "=" & aa
            ee = z1 & z2 & "=" & bb
            ' Joins the two equations with a backslash; the drawing loop splits at it, e.g.
            ' 2x-3y=5\x+y=5 for d=1, c=1.
            monst(id) = dd & "\" & ee
            '答え
            ff = "x=" & i.ToString
            gg = "y=" & j.ToString
            mkota(id) = ff & "\" & gg

            ' Smallbai is applied to the magnitudes of the x coefficients (k) and the y
            ' coefficients (l), and the variable with the smaller result is the one eliminated.
            k = Smallbai(Math.Abs(a), Math.Abs(d))
            l = Smallbai(Math.Abs(b), Math.Abs(c))
            If k < l Then sw = 1 Else sw = 2
            ' Equal magnitudes force the choice, and equal y magnitudes win over equal x
            ' magnitudes because that test runs last.
            If Math.Abs(a) = Math.Abs(d) Then sw = 1
            If Math.Abs(b) = Math.Abs(c) Then sw = 2

            ' sw=1 eliminates x. If a and d have the same sign, the scaled equations are
            ' subtracted ("-)"); otherwise they are added ("+)").
            If sw = 1 Then
                If a * d > 0 Then
                    op = "-)"
                    ' k and l are Smallbai(|a|,|d|) divided by |a| and by |d|. They scale the
                    ' first and second equations so that, when Smallbai returns a common multiple,
                    ' a*k and d*l have equal size and the x terms cancel.
                    k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
                    Select Case a * k
                        Case Is < -1
                            x = (a * k).ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = (a * k).ToString & x1
                    End Select
                    Select Case b * k
                        Case Is < -1
                            y = (b * k).ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & (b * k).ToString & a1
                    End Select
                    aa = (e * k).ToString

                    l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                    Select Case d * l
                        Case Is < -1
                            z1 = (d * l).ToString & x1
                        Case -1
                            z1 = "-" & x1
                        Case 1
                            z1 = x1
                        Case Is > 1
                            z1 = (d * l).ToString & x1
                    End Select
                    Select Case c * l
                        Case Is < -1
                            z2 = (c * l).ToString & a1
                        Case -1
                            z2 = "-" & a1
                        Case 1
                            z2 = "+" & a1
                        Case Is > 1
                            z2 = "+" & (c * l).ToString & a1
                    End Select
                    bb = (f * l).ToString
                    ' PadLeft(4) right-aligns each term in a four-character column so the stacked
                    ' equations line up, e.g. +3y becomes " +3y".
                    cc = x.PadLeft(4)
                    cd = y.PadLeft(4)
                    ce = z1.PadLeft(4)
                    cf = z2.PadLeft(4)
                    ' The y coefficient left after subtracting. gk has no leading + because it
                    ' starts the result line.
                    Select Case b * k - c * l
                        Case Is < -1
                            gk = (b * k - c * l).ToString & a1
                        Case -1
                            gk = "-" & a1
                        Case 1
                            gk = a1
                        Case Is > 1
                            gk = (b * k - c * l).ToString & a1
                    End Select
                    ' PadLeft(8) leaves the x column blank so the remaining y term sits under the
                    ' y terms above it.
                    kk = gk.PadLeft(8)
                    ' The working lines in order: scaled first equation, operator, scaled second
                    ' equation, the one-variable result, then y=j.
                    stkota(id) = cc & cd & "=" & aa & "\" & op & "\" & ce & cf & "=" & bb & "\" & kk & "=" & (e * k - f * l).ToString & "\" & gg
                    ' Back-substitution puts y's value into the first reduced equation, e.g. b=-3,
                    ' j=1 gives -3×1; b=1 gives +1×1; a negative j appears bracketed through sy.
                    Select Case b
                        Case Is < -1
                            cd = b.ToString & "×" & sy
                        Case -1
                            cd = "-1×" & sy
                        Case 1
                            cd = "+1×" & sy
                        Case Is > 1
                            cd = "+" & b.ToString & "×" & sy
                    End Select
                    Select Case a
                        Case Is < -1
                            x = a.ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = a.ToString & x1
                    End Select
                    aa = e.ToString
                    ' stkota(id+10) is the substituted equation and stkota(id+20) the x term equal
                    ' to a*i, e.g. 2x-3×1=5 then 2x=8.
                    stkota(id + 10) = x & cd & "=" & aa
                    stkota(id + 20) = x & "=" & (a * i).ToString
                Else
                    ' Opposite signs: scaling is the same as above, but the equations are added,
                    ' so the y coefficient and the constant are sums.
                    op = "+)"
                    k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
                    Select Case a * k
                        Case Is < -1
                            x = (a * k).ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = (a * k).ToString & x1
                    End Select
                    Select Case b * k
                        Case Is < -1
                            y = (b * k).ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & (b * k).ToString & a1
                    End Select
                    aa = (e * k).ToString

                    l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                    Select Case d * l
                        Case Is < -1
                            z1 = (d * l).ToString & x1
                        Case -1
                            z1 = "-" & x1
                        Case 1
                            z1 = x1
                        Case Is > 1
                            z1 = (d * l).ToString & x1
                    End Select
                    Select Case c * l
                        Case Is < -1
                            z2 = (c * l).ToString & a1
                        Case -1
                            z2 = "-" & a1
                        Case 1
                            z2 = "+" & a1
                        Case Is > 1
                            z2 = "+" & (c * l).ToString & a1
                    End Select
                    bb = (f * l).ToString
                    cc = x.PadLeft(4)
                    cd = y.PadLeft(4)
                    ce = z1.PadLeft(4)
                    cf = z2.PadLeft(4)
                    Select Case b * k + c * l
                        Case Is < -1
                            gk = (b * k + c * l).ToString & a1
                        Case -1
                            gk = "-" & a1
                        Case 1
                            gk = a1
                        Case Is > 1
                            gk = (b * k + c * l).ToString & a1
                    End Select
                    kk = gk.PadLeft(8)
                    stkota(id) = cc & cd & "=" & aa & "\" & op & "\" & ce & cf & "=" & bb & "\" & kk & "=" & (e * k + f * l).ToString & "\" & gg
                    Select Case b
                        Case Is < -1
                            cd = b.ToString & "×" & sy
                        Case -1
                            cd = "-1×" & sy
                        Case 1
                            cd = "+1×" & sy
                        Case Is > 1
                            cd = "+" & b.ToString & "×" & sy
                    End Select
                    Select Case a
                        Case Is < -1
                            x = a.ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = a.ToString & x1
                    End Select
                    aa = e.ToString
                    stkota(id + 10) = x & cd & "=" & aa
                    stkota(id + 20) = x & "=" & (a * i).ToString
                End If
            Else
                ' sw=2 eliminates y. l scales the first equation and k the second, both from
                ' Smallbai(|b|,|c|). If b and c have the same sign, the equations are subtracted.
                If c * b > 0 Then
                    op = "-)"
                    l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
                    Select Case a * l
                        Case Is < -1
                            x = (a * l).ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = (a * l).ToString & x1
                    End Select
                    Select Case b * l
                        Case Is < -1
                            y = (b * l).ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & (b * l).ToString & a1
                    End Select
                    aa = (e * l).ToString
                    k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                    Select Case d * k
                        Case Is < -1
                            z1 = (d * k).ToString & x1
                        Case -1
                            z1 = "-" & x1
                        Case 1
                            z1 = x1
                        Case Is > 1
                            z1 = (d * k).ToString & x1
                    End Select
                    Select Case c * k
                        Case Is < -1
                            z2 = (c * k).ToString & a1
                        Case -1
                            z2 = "-" & a1
                        Case 1
                            z2 = "+" & a1
                        Case Is > 1
                            z2 = "+" & (c * k).ToString & a1
                    End Select
                    bb = (f * k).ToString
                    cc = x.PadLeft(4)
                    cd = y.PadLeft(4)
                    ce = z1.PadLeft(4)
                    cf = z2.PadLeft(4)
                    ' Here the x coefficient remains, so kk pads it to four characters and adds
                    ' four spaces for the empty y column. The working ends with x=i (ff).
                    Select Case a * l - d * k
                        Case Is < -1
                            gk = (a * l - d * k).ToString & x1
                        Case -1
                            gk = "-" & x1
                        Case 1
                            gk = x1
                        Case Is > 1
                            gk = (a * l - d * k).ToString & x1
                    End Select
                    kk = gk.PadLeft(4) & "    "
                    stkota(id) = cc & cd & "=" & aa & "\" & op & "\" & ce & cf & "=" & bb & "\" & kk & "=" & (e * l - f * k).ToString & "\" & ff
                    ' Substitutes x's value into the first equation. a=1 gives 1× with no sign,
                    ' because this term starts the line.
                    Select Case a
                        Case Is < -1
                            cc = a.ToString & "×" & sx
                        Case -1
                            cc = "-1×" & sx
                        Case 1
                            cc = "1×" & sx
                        Case Is > 1
                            cc = a.ToString & "×" & sx
                    End Select
                    Select Case b
                        Case Is < -1
                            y = b.ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & b.ToString & a1
                    End Select
                    aa = e.ToString
                    stkota(id + 10) = cc & y & "=" & aa
                    ' Removing + makes the y term lead its line, e.g. +3y becomes 3y, so
                    ' stkota(id+20) reads 3y=b*j.
                    y = y.Replace("+", "") : stkota(id + 20) = y & "=" & (b * j).ToString
                Else
                    op = "+)"
                    ' b and c have opposite signs, so the scaled equations are added and the x
                    ' coefficient and constant are sums.
                    l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
                    Select Case a * l
                        Case Is < -1
                            x = (a * l).ToString & x1
                        Case -1
                            x = "-" & x1
                        Case 1
                            x = x1
                        Case Is > 1
                            x = (a * l).ToString & x1
                    End Select
                    Select Case b * l
                        Case Is < -1
                            y = (b * l).ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & (b * l).ToString & a1
                    End Select
                    aa = (e * l).ToString
                    k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                    Select Case d * k
                        Case Is < -1
                            z1 = (d * k).ToString & x1
                        Case -1
                            z1 = "-" & x1
                        Case 1
                            z1 = x1
                        Case Is > 1
                            z1 = (d * k).ToString & x1
                    End Select
                    Select Case c * k
                        Case Is < -1
                            z2 = (c * k).ToString & a1
                        Case -1
                            z2 = "-" & a1
                        Case 1
                            z2 = "+" & a1
                        Case Is > 1
                            z2 = "+" & (c * k).ToString & a1
                    End Select
                    bb = (f * k).ToString
                    cc = x.PadLeft(4)
                    cd = y.PadLeft(4)
                    ce = z1.PadLeft(4)
                    cf = z2.PadLeft(4)
                    Select Case a * l + d * k
                        Case Is < -1
                            gk = (a * l + d * k).ToString & x1
                        Case -1
                            gk = "-" & x1
                        Case 1
                            gk = x1
                        Case Is > 1
                            gk = (a * l + d * k).ToString & x1
                    End Select
                    kk = gk.PadLeft(4) & "    "
                    stkota(id) = cc & cd & "=" & aa & "\" & op & "\" & ce & cf & "=" & bb & "\" & kk & "=" & (e * l + f * k).ToString & "\" & ff
                    Select Case a
                        Case Is < -1
                            cc = a.ToString & "×" & sx
                        Case -1
                            cc = "-1×" & sx
                        Case 1
                            cc = "1×" & sx
                        Case Is > 1
                            cc = a.ToString & "×" & sx
                    End Select
                    Select Case b
                        Case Is < -1
                            y = b.ToString & a1
                        Case -1
                            y = "-" & a1
                        Case 1
                            y = "+" & a1
                        Case Is > 1
                            y = "+" & b.ToString & a1
                    End Select
                    aa = e.ToString
                    stkota(id + 10) = cc & y & "=" & aa
                    y = y.Replace("+", "") : stkota(id + 20) = y & "=" & (b * j).ToString
                End If
            End If

        Next

        '問題文
        Gyou2(0, 0, monst(0), 25)
        Dim k1, s_a, s_b As Integer
        Dim s_c, sta1, sta2, stk1, stk2 As String
        Dim n As Integer

        ' Only problems 1 to 6 are drawn, although ten are made. Problems 1-3 form the left
        ' column. Problems 4-6 move right by 300 and up by 510, so problem 4 starts level with
        ' problem 1: 170*4-100-510 = 70 = 170*1-100.
        For k1 = 1 To 6
            If k1 < 4 Then
                s_a = 0 : s_b = 0
            Else
                s_a = 300 : s_b = -510
            End If

            s_c = monst(k1)
            ' Every monst and mkota entry from 1 to 10 contains a backslash. Without one, n would
            ' be -1 and Substring would throw.
            n = s_c.IndexOf("\")
            sta1 = s_c.Substring(0, n)
            sta2 = s_c.Substring(n + 1)

            s_c = mkota(k1)
            n = s_c.IndexOf("\")
            stk1 = s_c.Substring(0, n)
            stk2 = s_c.Substring(n + 1)
            Gyou2(0 + s_a, 170 * k1 - 100 + s_b, "(" & k1.ToString & ")", 20)
            Gkakko(70 + s_a, 170 * k1 - 90 + s_b, 150)
            Gyou2(100 + s_a - 14, 170 * k1 - 100 + s_b, sta1, 20)
            Gyou2(100 + s_a - 14, 170 * k1 - 100 + 55 + s_b, sta2, 20)
            ' The answer x=i,y=j is drawn below each problem only when RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(100 + s_a, 170 * k1 - 100 + 110 + s_b, stk1 & "," & stk2, 30)
            End If
        Next
        ' Gives img to PictureBox1 once all six problems are drawn.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten substitution problems. The first equation has y coefficient 1, so it is shown
    ''' solved for y, y = -ax + e, and that expression replaces y in dx + cy = f.
    ''' </summary>
    Sub Mon10() '連立方程式1
        syoki()
        miti(1) = 6
        Dim id As Integer
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        For id = 1 To 10
            Dim a, b, c, d, e, f, i, j As Integer
            Dim x, y, z1, z2, x1, a1 As String
            Dim h, aa, bb, cc, dd, ee, ff, gg, hh, kk, sx, sy, yc, zc, za, dc As String
            ' j and the strings are cleared on each pass for the same reason as in Mon9.
            j = 0
            x = "" : y = ""
            z1 = "" : x1 = ""
            aa = "" : a1 = "" : z2 = "" : cc = ""
            h = "" : yc = "" : zc = "" : za = "" : bb = "" : hh = "" : dc = "" : sx = "" : sy = "" : kk = ""
            ff = "" : dd = "" : gg = "" : ee = ""
            x1 = "x" : a1 = "y"
            ' With b fixed at 1 the determinant test becomes a*c - d ≠ 0. This also keeps d - a*c,
            ' the x coefficient after substitution, from being 0. No divisor reduction is done, so
            ' b stays 1.
            Do
                '①x,yの値
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = 1
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d

                '②連立方程式の定数項
                i = rnd.Next(1, 20) - 10
                j = rnd.Next(1, 20) - 10
                Select Case i
                    Case Is < 0
                        sx = "(" & i.ToString & ")"
                    Case 0
                        sx = "0"
                    Case Is > 0
                        sx = i.ToString
                End Select
                Select Case j
                    Case Is < 0
                        sy = "(" & j.ToString & ")"
                    Case 0
                        sy = "0"
                    Case Is > 0
                        sy = j.ToString
                End Select
                e = a * i + b * j
                f = d * i + c * j

                'Step1:そのまま連立できるかの確認
            Loop Until a * c - b * d <> 0 And Math.Abs(e) < 30 And Math.Abs(f) < 30

            '問題
            Select Case a
                ' x holds -a as the x term of y = -ax + e: a=-3 gives 3x, a=1 gives -x. No + is
                ' added because the term follows =.
                Case Is < -1
                    x = (-1 * a).ToString & x1
                Case -1
                    x = x1
                Case 1
                    x = "-" & x1
                Case Is > 1
                    x = (-1 * a).ToString & x1
            End Select
            Select Case b
                Case Is < -1
                    y = b.ToString & a1
                Case -1
                    y = "-" & a1
                Case 1
                    y = a1
                Case Is > 1
                    y = "+" & b.ToString & a1
            End Select
            Select Case d
                Case Is < -1
                    z1 = d.ToString & x1
                Case -1
                    z1 = "-" & x1
                Case 1
                    z1 = x1
                Case Is > 1
                    z1 = d.ToString & x1
            End Select
            Select Case c
                Case Is < -1
                    z2 = c.ToString & a1
                    ' bb opens the bracket for the substituted expression and carries c's sign:
                    ' c=3 gives +3(, c=-1 gives -(.
                    bb = c.ToString & "("
                Case -1
                    z2 = "-" & a1
                    bb = "-("
                Case 1
                    z2 = "+" & a1
                    bb = "+("
                Case Is > 1
                    z2 = "+" & c.ToString & a1
                    bb = "+" & c.ToString & "("
            End Select
            ' aa is e as a trailing constant: empty when 0 and prefixed with + when positive, so
            ' the first equation reads y=3x-5 or y=3x.
            Select Case e
                Case Is < 0
                    aa = e.ToString
                Case 0
                    aa = ""
                Case Is > 0
                    aa = "+" & e.ToString
            End Select
            cc = f.ToString
            ' Example a=-3, i=2, j=1, d=2, c=3: e=-5 and f=7, so monst holds y=3x-5\2x+3y=7.
            dd = y & "=" & x & aa
            ee = z1 & z2 & "=" & cc
            monst(id) = dd & "\" & ee
            '答え
            ff = "x=" & i.ToString
            gg = "y=" & j.ToString
            mkota(id) = ff & "\" & gg

            ' Expanding c(-ax+e) gives -a*c x + c*e. yc is the signed x part, e.g. a=-3, c=3 gives
            ' +9x.
            Select Case -1 * a * c
                Case Is < -1
                    yc = (-1 * a * c).ToString & x1
                Case -1
                    yc = "-" & x1
                Case 1
                    yc = "+" & x1
                Case Is > 1
                    yc = "+" & (-1 * a * c).ToString & x1
            End Select
            ' c*e is 0 only when e is 0, since c is never 0; stkota(id) is replaced for that case
            ' below, so a +0 constant is never shown.
            If c * e < 0 Then
                dc = (c * e).ToString
            Else
                dc = "+" & (c * e).ToString
            End If
            ' zc is the combined x coefficient d - a*c, e.g. 2-(-3)(3) = 11, giving 11x. The
            ' loop's determinant test keeps it from being 0.
            Select Case d - 1 * a * c
                Case Is < -1
                    zc = CStr(d - 1 * a * c) & x1
                Case -1
                    zc = "-" & x1
                Case 1
                    zc = x1
                Case Is > 1
                    zc = (d - a * c).ToString & x1
            End Select
            ' Three lines: the substituted equation, the expanded form and the combined form equal
            ' to f - e*c, e.g. 2x+3(3x-5)=7, 2x+9x-15=7, 11x=22.
            stkota(id) = z1 & bb & x & aa & ")=" & cc & "\" & z1 & yc & dc & "=" & cc & "\" & zc & "=" & (f - e * c).ToString

            ' With e=0 there is no constant, so the working shortens to dx - acx = f, then (d-ac)x
            ' = (d-ac)*i, which equals f because j = -a*i, and then x=i.
            If e = 0 Then
                Select Case -1 * a * c
                    Case Is < -1
                        bb = (-1 * a * c).ToString & x1
                    Case -1
                        bb = "-" & x1
                    Case 1
                        bb = "+" & x1
                    Case Is > 1
                        bb = "+" & (-1 * a * c).ToString & x1
                End Select
                Select Case d - 1 * a * c
                    Case Is < -1
                        za = (d - 1 * a * c).ToString & x1
                    Case -1
                        za = "-" & x1
                    Case 1
                        za = x1
                    Case Is > 1
                        za = (d - 1 * a * c).ToString & x1
                End Select
                stkota(id) = z1 & bb & "=" & cc & "\" & za & "=" & ((d - 1 * a * c) * i).ToString & "\" & ff
            End If
            ' stkota(id+10) puts x into y = -ax + e, e.g. y=3×2-5, with a negative i bracketed by
            ' sx. stkota(id+20) is the final y=j.
            stkota(id + 10) = a1 & "=" & (-1 * a).ToString & "×" & sx & aa
            stkota(id + 20) = gg
        Next

        '問題文
        Gyou2(0, 0, monst(0), 25)
        Dim k1, s_a, s_b As Integer
        Dim s_c, sta1, sta2, stk1, stk2 As String
        Dim n As Integer

        ' Uses the same two-column layout and the same answer toggle as Mon9.
        For k1 = 1 To 6
            If k1 < 4 Then
                s_a = 0 : s_b = 0
            Else
                s_a = 300 : s_b = -510
            End If

            s_c = monst(k1)
            n = s_c.IndexOf("\")
            sta1 = s_c.Substring(0, n)
            sta2 = s_c.Substring(n + 1)

            s_c = mkota(k1)
            n = s_c.IndexOf("\")
            stk1 = s_c.Substring(0, n)
            stk2 = s_c.Substring(n + 1)
            Gyou2(0 + s_a, 170 * k1 - 100 + s_b, "(" & k1.ToString & ")", 20)
            Gkakko(70 + s_a, 170 * k1 - 90 + s_b, 150)
            Gyou2(100 + s_a - 14, 170 * k1 - 100 + s_b, sta1, 20)
            Gyou2(100 + s_a - 14, 170 * k1 - 100 + 55 + s_b, sta2, 20)
            If RadioButton5.Checked = True Then
                Gyou2(100 + s_a, 170 * k1 - 100 + 110 + s_b, stk1 & "," & stk2, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
