' Builds random practice problems for a pair of linear equations in x and y that have a chosen
' integer solution, and formats the problem, the answer and the worked steps into shared strings.
' Each routine calls syoki, sets miti(1) and a prompt, then draws nonzero coefficients and a
' solution (h, i) in -9..9, and derives the right-hand sides from them. It redraws until the
' system has exactly one solution and both right-hand sides are under 30 in magnitude. HoSiki4
' walks through elimination and HoSiki5 through substitution. Both write the problem to monst0,
' the answer to mkota0 and the steps to stkota0, stkota1 and stkota2, with a backslash between
' displayed lines.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates an elimination problem with four branches: x or y is cancelled, by subtracting or
    ''' by adding. All branches share the same term formatting: a coefficient of 1 is dropped, -1
    ''' becomes a bare minus, and a positive term that follows another term gets an explicit plus.
    ''' </summary>
    Public Sub HoSiki4()
        Call syoki()
        miti(1) = 5

        ' Prompt text, meaning "Solve the following simultaneous equations."
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f, h, i, j As Integer
        j = 0

        Dim nx As String = ""
        Dim ny As String = ""
        Dim ox As String = ""
        Dim oy As String = ""
        ' ox and oy hold the variable letters, and xy is later reused to hold i as text for the
        ' substitution step.
        Dim un, vn, x, y, wx, wy, xy As String
        Dim pn As String = ""
        Dim qn As String = ""
        Dim rn As String = ""
        Dim sn As String = ""
        Dim tn As String = ""
        Dim zn As String = ""
        Dim op As String = ""

        Dim k, l, m, kx As Integer

        un = ""
        vn = ""
        wx = ""
        wy = ""
        ox = "x" : oy = "y" : xy = ""

        ' Retries until a*c<>b*d, which means the determinant a*c-b*d is nonzero so the system has
        ' exactly one solution, and until both reduced right-hand sides are under 30 in magnitude.
        Do
            ' rnd.Next excludes its upper bound, so Next(1,10) gives 1..9 and Next(0,2) gives an
            ' even chance of flipping the sign; no coefficient is ever zero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' h and i become the solution; Next(1,20)-10 gives -9..9, zero included.
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10
            ' tn and xy wrap a negative value in parentheses so it can follow a × sign later, e.g.
            ' i=-2 becomes (-2).
            Select Case h
                Case Is < 0
                    tn = "(" & h.ToString & ")"
                Case 0
                    tn = "0"
                Case Is > 0
                    tn = h.ToString
            End Select
            Select Case i
                Case Is < 0
                    xy = "(" & i.ToString & ")"
                Case 0
                    xy = "0"
                Case Is > 0
                    xy = i.ToString
            End Select
            ' The right-hand sides are computed from the chosen solution, so (h, i) satisfies both
            ' equations before and after the reductions below.
            e = a * h + b * i
            f = d * h + c * i
            'ここまでの計算は同じです
            m = 1
            ' Keeps the largest kx up to 10 that divides a, b and e; since |a| and |b| are at most
            ' 9, 10 never matches. A zero e passes every test, so then only a and b limit m.
            ' Example: 4x-6y=10 ends with m=2 and becomes 2x-3y=5.
            For kx = 1 To 10
                If (a Mod kx = 0) And (b Mod kx = 0) And (e Mod kx = 0) Then
                    m = kx      '最も大きい公約数をキープする
                End If
            Next

            ' The / operator yields a Double that is converted back to Integer; the result is
            ' exact because m divides each value, and dividing a whole equation leaves its
            ' solution unchanged.
            a = a / m
            b = b / m
            e = e / m

            m = 1

            For kx = 1 To 10
                If (d Mod kx = 0) And (c Mod kx = 0) And (f Mod kx = 0) Then
                    m = kx 'mの値に最も大きい約数が
                    '入っています。
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30

        k = Smallbai((Math.Abs(a)), Math.Abs(d))    'aとdの共通の最小公倍数
        l = Smallbai((Math.Abs(b)), Math.Abs(c))    'bとcの共通の最小公倍数
        'ここまでは連立方程式の左側の整理は完成です。

        'ここから数式をコンピュータに入力させる作業です。
        Select Case a
            ' The x term opens the equation, so no plus is added; e.g. a=-1 gives -x and a=1 gives
            ' x.
            Case Is < -1
                un = a.ToString & ox
            Case -1
                un = "-" & ox
            Case 1
                un = ox
            Case Is > 1
                un = a.ToString & ox
        End Select

        ' The y term follows the x term, so a positive coefficient gets a leading plus, e.g. b=3
        ' gives +3y.
        Select Case b
            Case Is < -1
                vn = b.ToString & oy
            Case -1
                vn = "-" & oy
            Case 1
                vn = "+" & oy
            Case Is > 1
                vn = "+" & b.ToString & oy
        End Select

        Select Case d
            Case Is < -1
                pn = d.ToString & ox
            Case -1
                pn = "-" & ox
            Case 1
                pn = ox
            Case Is > 1
                pn = d.ToString & ox
        End Select

        Select Case c
            Case Is < -1
                qn = c.ToString & oy
            Case -1
                qn = "-" & oy
            Case 1
                qn = "+" & oy
            Case Is > 1
                qn = "+" & c.ToString & oy
        End Select

        rn = e.ToString
        sn = f.ToString

        ' Example: a=2, b=-3, d=1, c=4 with h=1, i=-1 gives e=5 and f=-3, so monst0 becomes
        ' 2x-3y=5\x+4y=-3.
        wx = un & vn & "=" & rn
        wy = pn & qn & "=" & sn
        monst0 = wx & "\" & wy

        ' The answer uses the raw h and i, without parentheses; in the example mkota0 is x=1\y=-1.
        x = ox & "=" & h.ToString
        y = oy & "=" & i.ToString

        mkota0 = x & "\" & y

        '消去の時の式　連立方程式ｖｘのｙのつくりはじめ．

        '一行目二行目の並びを判断するプログラム。
        '最初の関数にもっていく。
        k = Smallbai(Math.Abs(a), Math.Abs(d))
        l = Smallbai(Math.Abs(b), Math.Abs(c))

        ' Cancels the variable whose Smallbai result is smaller (j=1 for x, j=2 for y), and a tie
        ' goes to y. Matching magnitudes then override: equal |a| and |d| select x, and equal |b|
        ' and |c| select y even if the x coefficients matched too. Example: a=2, d=-2, b=3, c=5
        ' gives j=1.
        If k < l Then j = 1 Else j = 2

        If Math.Abs(a) = Math.Abs(d) Then j = 1
        '↑　xの係数が等しければ
        If Math.Abs(b) = Math.Abs(c) Then j = 2
        '↑　ｙの場合。

        If j = 1 Then
            ' Same-sign x coefficients cancel by subtraction and opposite signs cancel by
            ' addition; a*d is never zero because no coefficient is zero.
            If (a * d) > 0 Then
                op = "-)"
                ' k scales the first equation and l the second. a*k and d*l both have magnitude
                ' Smallbai(|a|,|d|) and keep the signs of a and d, so in this branch they are
                ' equal and subtraction removes x.
                k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
                Select Case a * k
                    Case Is < -1
                        nx = (a * k).ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = (a * k).ToString & ox
                End Select

                Select Case b * k
                    Case Is < -1
                        ny = (b * k).ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & (b * k).ToString & oy
                End Select

                rn = (e * k).ToString
                l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                Select Case d * l
                    Case Is < -1
                        pn = (d * l).ToString & ox
                    Case -1
                        pn = "-" & ox
                    Case 1
                        pn = ox
                    Case Is > 1
                        pn = (d * l).ToString & ox
                End Select

                Select Case c * l
                    Case Is < -1
                        qn = (c * l).ToString & oy
                    Case -1
                        qn = "-" & oy
                    Case 1
                        qn = "+" & oy
                    Case Is > 1
                        qn = "+" & (c * l).ToString & oy
                End Select

                sn = (f * l).ToString

                ' Each term is right-aligned to four characters so the two scaled equations line
                ' up column by column.
                nx = nx.PadLeft(4)
                ny = ny.PadLeft(4)
                pn = pn.PadLeft(4)
                qn = qn.PadLeft(4)


                ' The remaining y coefficient b*k-c*l cannot be zero: with a*k=d*l=M it equals
                ' M*(b*d-a*c)/(a*d), and the retry loop rules out b*d=a*c, so no zero case is
                ' needed.
                Select Case b * k - c * l
                    Case Is < -1
                        zn = (b * k - c * l).ToString & oy
                    Case -1
                        zn = "-" & oy
                    Case 1
                        zn = oy '--１年生の式を見てみるとxyの係数が
                        '１ときには１を書かない。
                        'ほんとうに１を消している。
                    Case Is > 1
                        zn = (b * k - c * l).ToString & oy
                End Select
                ' Padded to eight characters so the lone y term sits under the y column, past the
                ' emptied x column.
                zn = zn.PadLeft(8)

                ' Five display lines: the scaled first equation, the operator, the scaled second
                ' equation, the equation in y alone, and the answer for y.
                stkota0 = nx & ny & "=" & rn & "\" & op & "\" & pn & qn & "=" & sn & "\" & zn & "=" & (e * k - f * l).ToString & "\" & y

                ' Back-substitution puts i into the first equation with its coefficient written
                ' out. Example: 2x-3y=5 with i=-1 gives stkota1 2x-3×(-1)=5 and stkota2 2x=2.
                Select Case b
                    Case Is < -1
                        ny = b.ToString & "×" & xy
                    Case -1
                        ny = "-1×" & xy
                    Case 1
                        ny = "+1×" & xy
                    Case Is > 1
                        ny = "+" & b.ToString & "×" & xy
                End Select

                Select Case a
                    Case Is < -1
                        nx = a.ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = a.ToString & ox
                End Select
                rn = e.ToString
                stkota1 = nx & ny & "=" & rn
                stkota2 = nx & "=" & (a * h).ToString
            Else 'xの消去が足し算の時。
                ' Opposite signs make a*k equal to -d*l, so adding the scaled equations cancels x;
                ' the steps otherwise mirror the subtraction branch with + in place of -.
                op = "+)"
                '次のところが２つ目の式に合わせるのを導くところです。
                k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
                Select Case a * k
                    Case Is < -1
                        nx = (a * k).ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = (a * k).ToString & ox
                End Select

                Select Case b * k
                    Case Is < -1
                        ny = (b * k).ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & (b * k).ToString & oy
                End Select

                rn = (e * k).ToString
                l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                Select Case d * l
                    Case Is < -1
                        pn = (d * l).ToString & ox
                    Case -1
                        pn = "-" & ox
                    Case 1
                        pn = ox
                    Case Is > 1
                        pn = (d * l).ToString & ox
                End Select

                Select Case c * l
                    Case Is < -1
                        qn = (c * l).ToString & oy
                    Case -1
                        qn = "-" & oy
                    Case 1
                        qn = "+" & oy
                    Case Is > 1
                        qn = "+" & (c * l).ToString & oy
                End Select

                sn = (f * l).ToString

                nx = nx.PadLeft(4)
                ny = ny.PadLeft(4)
                pn = pn.PadLeft(4)
                qn = qn.PadLeft(4)


                ' This sum is nonzero by the same determinant argument as in the subtraction
                ' branch.
                Select Case b * k + c * l
                    Case Is < -1
                        zn = (b * k + c * l).ToString & oy
                    Case -1
                        zn = "-" & oy
                    Case 1
                        zn = oy
                    Case Is > 1
                        zn = (b * k + c * l).ToString & oy
                End Select
                zn = zn.PadLeft(8)

                ' Same five-line layout, with the added constants e*k+f*l on the y line.
                stkota0 = nx & ny & "=" & rn & "\" & op & "\" & pn & qn & "=" & sn & "\" & zn & "=" & (e * k + f * l).ToString & "\" & y

                Select Case b
                    Case Is < -1
                        ny = b.ToString & "×" & xy
                    Case -1
                        ny = "-1×" & xy
                    Case 1
                        ny = "+1×" & xy
                    Case Is > 1
                        ny = "+" & b.ToString & "×" & xy
                End Select

                Select Case a
                    Case Is < -1
                        nx = a.ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = a.ToString & ox
                End Select
                rn = e.ToString
                stkota1 = nx & ny & "=" & rn
                stkota2 = nx & "=" & (a * h).ToString
            End If
        Else
            'yの消去の時。
            If (c * b) > 0 Then
                op = "-)"
                '次のところが２つ目の式に合わせるのを導くところです。
                l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
                Select Case a * l
                    Case Is < -1
                        nx = (a * l).ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = (a * l).ToString & ox
                End Select

                Select Case b * l
                    Case Is < -1
                        ny = (b * l).ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & (b * l).ToString & oy
                End Select

                rn = (e * l).ToString
                k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                Select Case d * k
                    Case Is < -1
                        pn = (d * k).ToString & ox
                    Case -1
                        pn = "-" & ox
                    Case 1
                        pn = ox
                    Case Is > 1
                        pn = (d * k).ToString & ox
                End Select

                Select Case c * k
                    Case Is < -1
                        qn = (c * k).ToString & oy
                    Case -1
                        qn = "-" & oy
                    Case 1
                        qn = "+" & oy
                    Case Is > 1
                        qn = "+" & (c * k).ToString & oy
                End Select

                sn = (f * k).ToString

                nx = nx.PadLeft(4)
                ny = ny.PadLeft(4)
                pn = pn.PadLeft(4)
                qn = qn.PadLeft(4)


                ' The x coefficient left after subtraction is nonzero by the same determinant
                ' argument.
                Select Case a * l - d * k
                    Case Is < -1
                        zn = (a * l - d * k).ToString & ox
                    Case -1
                        zn = "-" & ox
                    Case 1
                        zn = ox
                    Case Is > 1
                        zn = (a * l - d * k).ToString & ox
                End Select
                ' Padded to four characters and followed by four spaces, so the x term stays under
                ' the x column and the y column is left blank.
                zn = zn.PadLeft(4) & "    "

                ' The final line here is the answer for x, since y was cancelled.
                stkota0 = nx & ny & "=" & rn & "\" & op & "\" & pn & qn & "=" & sn & "\" & zn & "=" & (e * l - f * k).ToString & "\" & x

                ' Back-substitution puts h into the x term, so a keeps an explicit coefficient
                ' even when it is 1 or -1, e.g. a=2, h=-3 gives 2×(-3).
                Select Case a
                    Case Is < -1
                        nx = a.ToString & "×" & tn
                    Case -1
                        nx = "-1×" & tn
                    Case 1
                        nx = "1×" & tn   'ここだけ違う
                    Case Is > 1
                        nx = a.ToString & "×" & tn
                End Select

                Select Case b
                    Case Is < -1
                        ny = b.ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & b.ToString & oy
                End Select
                rn = e.ToString
                stkota1 = nx & ny & "=" & rn
                ' Removing the plus lets the isolated y term open the line, e.g. +3y becomes 3y,
                ' so stkota2 reads 3y= followed by b*i.
                ny = ny.Replace("+", "")
                stkota2 = ny & "=" & (b * i).ToString
            Else 'ｙの消去が足し算の時。
                ' Opposite signs make b*l equal to -c*k, so adding the scaled equations cancels y.
                op = "+)"
                '次のところが２つ目の式に合わせるのを導くところです。
                l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
                Select Case a * l
                    Case Is < -1
                        nx = (a * l).ToString & ox
                    Case -1
                        nx = "-" & ox
                    Case 1
                        nx = ox
                    Case Is > 1
                        nx = (a * l).ToString & ox
                End Select

                Select Case b * l
                    Case Is < -1
                        ny = (b * l).ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & (b * l).ToString & oy
                End Select

                rn = (e * l).ToString
                k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                Select Case d * k
                    Case Is < -1
                        pn = (d * k).ToString & ox
                    Case -1
                        pn = "-" & ox
                    Case 1
                        pn = ox
                    Case Is > 1
                        pn = (d * k).ToString & ox
                End Select

                Select Case c * k
                    Case Is < -1
                        qn = (c * k).ToString & oy
                    Case -1
                        qn = "-" & oy
                    Case 1
                        qn = "+" & oy
                    Case Is > 1
                        qn = "+" & (c * k).ToString & oy
                End Select

                sn = (f * k).ToString

                nx = nx.PadLeft(4)
                ny = ny.PadLeft(4)
                pn = pn.PadLeft(4)
                qn = qn.PadLeft(4)


                Select Case a * l + d * k
                    Case Is < -1
                        zn = (a * l + d * k).ToString & ox
                    Case -1
                        zn = "-" & ox
                    Case 1
                        zn = ox
                    Case Is > 1
                        zn = (a * l + d * k).ToString & ox
                End Select
                zn = zn.PadLeft(4) & "    "

                ' Same layout as the subtraction branch, with the sum a*l+d*k and the constants
                ' e*l+f*k.
                stkota0 = nx & ny & "=" & rn & "\" & op & "\" & pn & qn & "=" & sn & "\" & zn & "=" & (e * l + f * k).ToString & "\" & x

                Select Case a
                    Case Is < -1
                        nx = a.ToString & "×" & tn
                    Case -1
                        nx = "-1×" & tn
                    Case 1
                        nx = "1×" & tn   'ここだけ違う
                    Case Is > 1
                        nx = a.ToString & "×" & tn
                End Select

                Select Case b
                    Case Is < -1
                        ny = b.ToString & oy
                    Case -1
                        ny = "-" & oy
                    Case 1
                        ny = "+" & oy
                    Case Is > 1
                        ny = "+" & b.ToString & oy
                End Select
                rn = e.ToString
                stkota1 = nx & ny & "=" & rn
                ny = ny.Replace("+", "")
                stkota2 = ny & "=" & (b * i).ToString
            End If
        End If

    End Sub

    ''' <summary>
    ''' Generates a substitution problem. The first equation ax+y=e is shown solved for y as
    ''' y=-ax+e, which is why b stays 1. The steps substitute that expression into dx+cy=f.
    ''' </summary>
    Public Sub HoSiki5()

        Call syoki()
        miti(1) = 6

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f, h, i, j As Integer
        j = 0

        Dim nx As String = ""
        Dim ny As String = ""
        Dim ox As String = ""
        Dim oy As String = ""
        Dim un, vn, x, y, wx, wy As String
        Dim pn As String = ""
        Dim qn As String = ""
        Dim rn As String = ""
        Dim sn As String = ""
        Dim tn As String = ""
        Dim xn As String = ""
        Dim yn As String = ""
        Dim zn As String = ""
        Dim un1 As String = ""
        Dim un2 As String = ""
        Dim xy As String = ""
        Dim yx As String = ""


        un = ""
        vn = ""
        wx = ""
        wy = ""
        nx = "x" : ny = "y" : ox = ""

        ' Same retry rule as HoSiki4; with b=1 it demands a*c<>d. No common-divisor reduction runs
        ' here, so e and f stay as generated.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = 1
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10
            Select Case h
                Case Is < 0
                    un1 = "(" & h.ToString & ")"
                Case 0
                    un1 = "0"
                Case Is > 0
                    un1 = h.ToString
            End Select
            Select Case i
                Case Is < 0
                    un2 = "(" & i.ToString & ")"
                Case 0
                    un2 = "0"
                Case Is > 0
                    un2 = i.ToString
            End Select
            e = a * h + b * i
            f = d * h + c * i
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30

        ' Moving ax to the right side flips its sign, so the x term uses -a: a=2 gives -2x, a=-1
        ' gives x and a=1 gives -x.
        Select Case a
            Case Is < -1
                un = (-1 * a).ToString & nx
            Case -1
                un = nx
            Case 1
                un = "-" & nx
            Case Is > 1
                un = (-1 * a).ToString & nx
        End Select

        Select Case b
            Case Is < -1
                vn = b.ToString & ny
            Case -1
                vn = "-" & ny
            Case 1
                vn = ny
            Case Is > 1
                vn = "+" & b.ToString & ny
        End Select

        Select Case d
            Case Is < -1
                pn = d.ToString & nx
            Case -1
                pn = "-" & nx
            Case 1
                pn = nx
            Case Is > 1
                pn = d.ToString & nx
        End Select

        ' xn prefixes c to an opening parenthesis for the substitution line, e.g. c=4 gives +4(.
        Select Case c
            Case Is < -1
                qn = c.ToString & ny
                xn = c.ToString & "("
            Case -1
                qn = "-" & ny
                xn = "-("
            Case 1
                qn = "+" & ny
                xn = "+("
            Case Is > 1
                qn = "+" & c.ToString & ny
                xn = "+" & c.ToString & "("
        End Select

        ' The constant follows the x term, so it is signed with an explicit plus, or left out when
        ' e is 0. Example: a=2, h=3, i=-1 gives e=5, so wx is y=-2x+5.
        Select Case e
            Case Is < 0
                rn = e.ToString
            Case 0
                rn = ""
            Case Is > 0
                rn = "+" & e.ToString
        End Select

        sn = f.ToString
        wx = vn & "=" & un & rn
        wy = pn & qn & "=" & sn

        monst0 = wx & "\" & wy

        x = "x=" & h.ToString
        y = "y=" & i.ToString

        mkota0 = x & "\" & y

        ' The expanded x term is c times -a; it follows dx, so a positive value gets a plus, and
        ' it is never zero because a and c are nonzero. With c=4 and a=2 this is -8x.
        Select Case (-1 * a * c)
            Case Is < -1
                'ここだけ違う
                xy = (-1 * a * c).ToString & nx
            Case -1
                xy = "-" & nx
            Case 1
                xy = "+" & nx 'ここだけ違う
            Case Is > 1
                xy = "+" & (-1 * a * c).ToString & nx
        End Select

        ' The expanded constant c*e is always signed. With e=0 it would read +0, but the e=0
        ' branch below replaces those lines.
        If (c * e) < 0 Then
            yn = (c * e).ToString
        Else
            yn = "+" & (c * e).ToString
        End If


        ' The collected x coefficient d-a*c cannot be 0 because the retry loop requires a*c<>d. It
        ' opens its line, so no plus is added. With d=1 this is 1-8=-7, giving -7x.
        Select Case (d - 1 * a * c)
            Case Is < -1
                yx = (d - 1 * a * c) & nx    'ここだけ１年生と
        ' 違うところ。文字式の時は＋が表示されない。
            Case -1
                yx = "-" & nx
            Case 1
                yx = nx
            Case Is > 1
                yx = (d - a * c).ToString & nx
        End Select

        ' Three lines: dx+c(-ax+e)=f, the expanded form, and (d-ac)x=f-ce. Example with d=1, c=4,
        ' f=-1: x+4(-2x+5)=-1\x-8x+20=-1\-7x=-21.
        stkota0 = pn & xn & un & rn & ")=" & sn & "\" & pn & xy & yn & "=" & sn & "\" & yx & "=" & (f - e * c).ToString

        ' With e=0 the constant disappears and f equals (d-a*c)*h. The steps are rebuilt from the
        ' expanded line onward, with that product as the right side and the answer x=h added at
        ' the end.
        If e = 0 Then
            Select Case (-1 * a * c)
                Case Is < -1
                    xn = (-1 * a * c).ToString & nx
                Case -1
                    xn = "-" & nx
                Case 1
                    xn = "+" & nx
                Case Is > 1
                    xn = "+" & (-1 * a * c).ToString & nx
            End Select
            Select Case (d - 1 * a * c)
                Case Is < -1
                    zn = (d - 1 * a * c).ToString & nx
                Case -1
                    zn = "-" & nx
                Case 1
                    zn = nx
                Case Is > 1
                    zn = (d - 1 * a * c).ToString & nx
            End Select
            stkota0 = pn & xn & "=" & sn & "\" & zn & "=" & ((d - 1 * a * c) * h).ToString & "\" & x
            '１年生の問題と全く同じである。
        End If

        ' Back-substitution shows y=-a×h+e, with h in parentheses when negative; the example gives
        ' y=-2×3+5, and stkota2 repeats the answer for y.
        stkota1 = ny & "=" & (-1 * a).ToString & "×" & un1 & rn
        stkota2 = y

    End Sub
End Class
