' Builds randomly generated practice problems on multiplying and dividing monomials. Each SikiNN
' method first calls syoki(), sets miti(1) and the instruction text in monst(0), and then fills
' the shared fields monst0 (the problem), mkota0 (the answer) and stkota0–stkota2 (the working
' shown step by step). Coefficients come from the shared rnd generator. Answers are built so that
' they always come out exact. The expressions use a small markup: "#a/b#" encloses a fraction, "^"
' follows a letter or bracket that is squared, "~" follows one that is cubed, and "Í…Ì" wraps a
' negative fraction term the way "(…)" wraps a negative integer term.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    '方程式
    Public Sub Siki45()
        ' Builds a division problem dividend ÷ divisor. The dividend is made as divisor × answer,
        ' so the quotient always reduces to a single term in the second letter. The divisor is
        ' (bb/dd)·xy, the answer is (ee/ff)·y, and the dividend is (cc/gg)·xy².
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim bb As Integer
        Dim cc As Integer
        Dim dd As Integer
        Dim ee As Integer
        Dim ff As Integer
        Dim gg As Integer
        Dim hh As Integer
        Dim ii As Integer
        Dim jj As Integer

        Dim HENSUU As String
        Dim HENSUU2 As String
        Dim n As String
        Dim l As String
        Dim o As String
        Dim o2 As String
        Dim o3 As String
        Dim p As String
        Dim t As String
        '変数
        Dim u As Integer

        HENSUU = ""
        HENSUU2 = ""
        n = ""
        l = ""
        o = ""
        o2 = ""
        o3 = ""
        p = ""
        t = ""

        ' u runs from 0 to 8. Values 0–7 pick x and y, and only 8 picks a and b, so the letters a,
        ' b appear in about one problem in nine.
        u = rnd.Next(0, 9)
        '0から8までの乱数発生
        Select Case u
            Case 0 To 7
                HENSUU = "x"
                HENSUU2 = "y"
            Case 8
                HENSUU = "a"
                HENSUU2 = "b"
        End Select


        ' bb is 1–9 and is negated on a coin flip, so it is never zero. The four-way Select Case
        ' blocks on coefficients below rely on that, because Is < -1, -1, 1 and Is > 1 cover every
        ' nonzero value.
        bb = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If

        dd = rnd.Next(1, 10)
        '1-9の乱数を取得

        '約分比較値を乱数通常値を代入
        hh = bb
        ii = dd
        jj = 1
        Dim i1 As Integer
        i1 = 1
        ' Keeps the largest i from 1 to 10 that divides both hh and ii. Since both are at most 9
        ' in size, that is their gcd. VB Mod keeps the dividend's sign, so -6 Mod 3 = 0 still
        ' counts. Example: bb=-6, dd=4 gives jj=2, which reduces the fraction to -3/2.
        Do While i1 <= 10
            If hh Mod i1 = 0 And ii Mod i1 = 0 Then
                jj = i1
            End If
            i1 = i1 + 1
        Loop
        ' "/" gives a Double that converts back to Integer on assignment. The result is exact
        ' because jj divides both values.
        hh = hh / jj
        ii = ii / jj
        bb = hh
        dd = ii


        ee = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            ee = -1 * ee
        End If

        ff = rnd.Next(1, 10)
        '1-9の乱数を取得

        '約分比較値を乱数通常値を代入
        hh = ee
        ii = ff
        jj = 1
        Dim i2 As Integer
        i2 = 1
        ' Same reduction for the answer coefficient ee/ff, so both input fractions are in lowest
        ' terms before they are multiplied.
        Do While i2 <= 10
            If hh Mod i2 = 0 And ii Mod i2 = 0 Then
                jj = i2
            End If
            i2 = i2 + 1
        Loop
        hh = hh / jj
        ii = ii / jj
        ee = hh
        ff = ii

        ' The dividend coefficient is the divisor coefficient times the answer coefficient.
        ' Example: (-3/2)·(4/9) gives hh=-12, ii=18.
        hh = bb * ee
        ii = dd * ff

        jj = 1
        Dim i3 As Integer
        i3 = 1
        ' The limit is 100 because each product is at most 81. Continuing the example, the gcd of
        ' -12 and 18 is 6, which gives cc=-2, gg=3.
        Do While i3 <= 100
            If hh Mod i3 = 0 And ii Mod i3 = 0 Then
                jj = i3
            End If
            i3 = i3 + 1
        Loop

        hh = hh / jj
        ii = ii / jj


        cc = hh
        gg = ii

        ' For gg=1 the coefficient is an integer, and ±1 collapses to its sign. t lists the
        ' unsigned numerator as factors, with the second letter written twice to match the "^" on
        ' it. An empty p means there is no denominator factor.
        Select Case gg
            Case 1
                Select Case cc
                    Case Is < -1
                        n = cc.ToString + HENSUU + HENSUU2 + "^"
                        t = (-1 * cc).ToString + "× " + HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    Case -1
                        n = "-" + HENSUU + HENSUU2 + "^"
                        t = HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    Case 1
                        n = HENSUU + HENSUU2 + "^"
                        t = HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    Case Is > 1
                        n = cc.ToString + HENSUU + HENSUU2 + "^"
                        t = cc.ToString + "× " + HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                End Select
                p = ""
            Case Else

                ' ii still equals gg here. The sign stays outside the fraction markup, and t uses
                ' the absolute value because stkota1 adds the overall sign separately.
                If cc < 0 Then
                    n = "-#" + Math.Abs(cc).ToString + "/" + ii.ToString + "#" + HENSUU + HENSUU2 + "^"
                    t = Math.Abs(cc).ToString + "× " + HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    p = ii.ToString
                    If Math.Abs(cc) = 1 Then
                        t = HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    End If
                Else
                    n = "#" + Math.Abs(cc).ToString + "/" + ii.ToString + "#" + HENSUU + HENSUU2 + "^"
                    t = Math.Abs(cc).ToString + "× " + HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    p = ii.ToString
                    If Math.Abs(cc) = 1 Then
                        t = HENSUU + "× " + HENSUU2 + "× " + HENSUU2
                    End If

                End If

        End Select

        '分数表現
        Select Case dd
            Case 1

                ' Integer divisor: a negative term is bracketed in l. o is its reciprocal
                ' 1/(|bb|xy), used to rewrite the division as a multiplication. o2 stays empty
                ' because the reciprocal's numerator is 1, and o3 lists the factors of its
                ' denominator.
                Select Case bb
                    Case Is < -1
                        l = "(" + bb.ToString + HENSUU + HENSUU2 + ")"

                        o = "Í-#1/" + Math.Abs(bb).ToString + HENSUU + HENSUU2 + "#Ì"
                        o2 = ""
                        o3 = Math.Abs(bb).ToString + "× " + HENSUU + "× " + HENSUU2
                    Case -1
                        l = "(-" + HENSUU + HENSUU2 + ")"

                        o = "Í-#1/" + HENSUU + HENSUU2 + "#Ì"
                        o2 = ""
                        o3 = HENSUU + "× " + HENSUU2
                    Case 1
                        l = HENSUU + HENSUU2

                        o = "#1/" + HENSUU + HENSUU2 + "#"
                        o2 = ""
                        o3 = HENSUU + "× " + HENSUU2
                    Case Is > 1
                        l = bb.ToString + HENSUU + HENSUU2

                        o = "#1/" + Math.Abs(bb).ToString + HENSUU + HENSUU2 + "#"
                        o2 = ""
                        o3 = Math.Abs(bb).ToString + "× " + HENSUU + "× " + HENSUU2
                End Select

            Case Else

                ' Fraction divisor: the reciprocal o swaps dd and |bb|. o2 = dd then becomes an
                ' extra numerator factor in the combined fraction.
                If bb < 0 Then
                    l = "Í-#" + Math.Abs(bb).ToString + "/" + dd.ToString + "#" + HENSUU + HENSUU2 + "Ì"

                    o = "Í-#" + dd.ToString + "/" + Math.Abs(bb).ToString + HENSUU + HENSUU2 + "#Ì"
                    o2 = dd.ToString

                    o3 = Math.Abs(bb).ToString + "× " + HENSUU + "× " + HENSUU2
                    ' A coefficient of 1 is dropped from both the reciprocal and the factor list,
                    ' so "1× x× y" never appears.
                    If Math.Abs(bb) = 1 Then
                        o3 = HENSUU + "× " + HENSUU2
                        o = "Í-#" + dd.ToString + "/" + HENSUU + HENSUU2 + "#Ì"
                    End If
                Else
                    l = "#" + Math.Abs(bb).ToString + "/" + dd.ToString + "#" + HENSUU + HENSUU2

                    o = "#" + dd.ToString + "/" + Math.Abs(bb).ToString + HENSUU + HENSUU2 + "#"
                    o2 = dd.ToString
                    o3 = Math.Abs(bb).ToString + "× " + HENSUU + "× " + HENSUU2
                    If Math.Abs(bb) = 1 Then
                        o3 = HENSUU + "× " + HENSUU2
                        o = "#" + dd.ToString + "/" + HENSUU + HENSUU2 + "#"
                    End If
                End If
        End Select


        '打ち出し値
        monst0 = n + "÷" + l

        ' The answer is formatted from ee/ff with the second letter only, since the dividend's x
        ' and one of its y's cancel against the divisor.
        Select Case ff
            Case 1
                Select Case ee
                    Case Is < -1
                        mkota0 = ee.ToString + HENSUU2
                    Case -1
                        mkota0 = "-" + HENSUU2
                    Case 1
                        mkota0 = HENSUU2
                    Case Is > 1
                        mkota0 = ee.ToString + HENSUU2
                End Select
            Case Else
                If ee < 0 Then
                    mkota0 = "-#" + Math.Abs(ee).ToString + "/" + ff.ToString + "#" + HENSUU2
                Else
                    mkota0 = "#" + Math.Abs(ee).ToString + "/" + ff.ToString + "#" + HENSUU2
                End If
        End Select

        ' The first working step restates the problem as the dividend times the reciprocal of the
        ' divisor.
        stkota0 = n + "×" + o

        '正 負の場合分け
        Select Case cc * bb
            Case Is < 0
                If o2 = "" Then
                    If (p = "") Then
                        stkota1 = "-#" + t + "/" + o3 + "#"
                    Else
                        stkota1 = "-#" + t + "/" + p + "× " + o3 + "#"
                    End If
                Else
                    If (p = "") Then
                        stkota1 = "-#" + t + "× " + o2 + "/" + o3 + "#"
                    Else
                        stkota1 = "-#" + t + "× " + o2 + "/" + p + "× " + o3 + "#"
                    End If
                End If
            Case Else
                If o2 = "" Then
                    If (p = "") Then
                        stkota1 = "#" + t + "/" + o3 + "#"
                    Else
                        stkota1 = "#" + t + "/" + p + "× " + o3 + "#"
                    End If
                Else
                    If (p = "") Then
                        stkota1 = "#" + t + "× " + o2 + "/" + o3 + "#"
                    Else
                        stkota1 = "#" + t + "× " + o2 + "/" + p + "× " + o3 + "#"
                    End If
                End If
        End Select

        ' The last step is the answer itself.
        stkota2 = mkota0

    End Sub
    '方程式
    Public Sub Siki46()
        ' Builds a product of three single-letter monomials g1·x, g2·y and g3·z, and gives their
        ' product with the coefficient multiplied out.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        ' Label 1 is the retry point. Jumping back redraws g1, g2 and g3 together.
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' Rejects draws whose product is 100 or more in size, so the answer coefficient has at
        ' most two digits. Example: -3, 4, -2 gives 24 and is kept, while 9, 9, 2 gives 162 and is
        ' redrawn.
        If Math.Abs(g1 * g2 * g3) >= 100 Then GoTo 1

        ' Display form of each factor: a negative coefficient is bracketed with its letter, and ±1
        ' collapses to the letter or "-letter".
        Select Case g1
            Case Is < -1
                chg = "(" + g1.ToString + kaa + ")"
            Case -1
                chg = "(-" + kaa + ")"
            Case 1
                chg = kaa
            Case Is > 1
                chg = g1.ToString + kaa

        End Select

        Select Case g2
            Case Is < -1
                uchg = "(" + g2.ToString + kak + ")"
            Case -1
                uchg = "(-" + kak + ")"
            Case 1
                uchg = kak
            Case Is > 1
                uchg = g2.ToString + kak

        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kab + ")"
            Case -1
                wchg = "(-" + kab + ")"
            Case 1
                wchg = kab
            Case Is > 1
                wchg = g3.ToString + kab

        End Select

        ' The six cases are the six orderings of the three factors, so the factor order in the
        ' problem is random.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g2 * g3
        ' kaf is never zero because each factor is nonzero. -1 and 1 are shown only as a sign
        ' before the letters.
        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select
        mkota0 = fg + kaa + kak + kab

        '計算過程
        If g1 < 0 Then
            chg = "(" + g1.ToString + ")" + "×"
        Else
            chg = g1.ToString + "×"
        End If
        If g1 = 1 Then chg = ""

        If g2 < 0 Then
            uchg = "(" + g2.ToString + ")" + "×"
        Else
            uchg = g2.ToString + "×"
        End If

        If g2 = 1 Then uchg = ""

        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"
        End If
        If g3 = 1 Then wchg = ""

        stkota0 = chg + uchg + wchg + kaa + "×" + kak + "×" + kab
        ' stkota1 repeats the answer as the final step, and stkota2 is cleared so no further step
        ' is shown.
        stkota1 = mkota0
        stkota2 = ""


    End Sub
    '方程式
    Public Sub Siki47()
        ' Factors are g1·xy, g2·y and g3·xz. x and y each occur twice in the product, and z once.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' Same cap of 100 on the product of the three coefficients, with the same full redraw on
        ' failure.
        If Math.Abs(g1 * g2 * g3) >= 100 Then GoTo 1

        Select Case g1
            Case Is < -1
                chg = "(" + g1.ToString + kaa + kak + ")"
            Case -1
                chg = "(-" + kaa + kak + ")"
            Case 1
                chg = kaa + kak
            Case Is > 1
                chg = g1.ToString + kaa + kak
        End Select

        Select Case g2
            Case Is < -1
                uchg = "(" + g2.ToString + kak + ")"
            Case -1
                uchg = "(-" + kak + ")"
            Case 1
                uchg = kak
            Case Is > 1
                uchg = g2.ToString + kak
        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kaa + kab + ")"
            Case -1
                wchg = "(-" + kaa + kab + ")"
            Case 1
                wchg = kaa + kab
            Case Is > 1
                wchg = g3.ToString + kaa + kab
        End Select


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g2 * g3

        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select

        ' "^" after x and after y marks their second power, matching the x×x and y×y written out
        ' in stkota0.
        mkota0 = fg + kaa + "^" + kak + "^" + kab

        '計算過程

        If g1 < 0 Then
            chg = "(" + g1.ToString + ")" + "×"
        Else
            chg = g1.ToString + "×"
        End If
        If g1 = 1 Then chg = ""

        If g2 < 0 Then
            uchg = "(" + g2.ToString + ")" + "×"
        Else
            uchg = g2.ToString + "×"
        End If
        If g2 = 1 Then uchg = ""

        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"
        End If
        If g3 = 1 Then wchg = ""

        ' Example: g1=2, g2=-3, g3=1 gives "2×(-3)×x×x×y×y×z" and the answer -6x^y^z.
        stkota0 = chg + uchg + wchg + kaa + "×" + kaa + "×" + kak + "×" + kak + "×" + kab

        stkota1 = mkota0
        stkota2 = ""


    End Sub
    '方程式
    Public Sub Siki48()
        ' The first factor is the square (g1·x)^, the others are g2·yz and g3·z. The answer is x²,
        ' y, z².
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' g1 enters twice because the squared factor contributes g1² to the coefficient.
        If Math.Abs(g1 * g1 * g2 * g3) >= 100 Then GoTo 1

        Select Case g1
            Case Is < -1
                ' Positive coefficients are also bracketed here, because the square applies to
                ' both the number and the letter.
                chg = "(" + g1.ToString + kaa + ")" + "^"
            Case -1
                chg = "(-" + kaa + ")" + "^"
            Case 1
                chg = kaa + "^"
            Case Is > 1
                chg = "(" + g1.ToString + kaa + ")" + "^"
        End Select

        Select Case g2
            Case Is < -1
                uchg = "(" + g2.ToString + kak + kab + ")"
            Case -1
                uchg = "(-" + kak + kab + ")"
            Case 1
                uchg = kak + kab
            Case Is > 1
                uchg = g2.ToString + kak + kab
        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kab + ")"
            Case -1
                wchg = "(-" + kab + ")"
            Case 1
                wchg = kab
            Case Is > 1
                wchg = g3.ToString + kab
        End Select


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g1 * g2 * g3

        ' Example: g1=-3, g2=2, g3=-1 gives 9·2·(-1) = -18, shown as -18x^yz^.
        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select

        mkota0 = fg + kaa + "^" + kak + kab + "^"

        '計算過程

        chg = (g1 * g1).ToString + "×"
        ' chg shows g1² as a number, which is always positive and so never bracketed. It is
        ' dropped only for g1=1, and g1=-1 still shows "1×".
        If g1 = 1 Then chg = ""

        If g2 < 0 Then
            uchg = "(" + g2.ToString + ")" + "×"
        Else
            uchg = g2.ToString + "×"

        End If
        If g2 = 1 Then uchg = ""

        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"

        End If
        If g3 = 1 Then wchg = ""

        ' The letters are written out as x twice, y once and z twice, matching the exponents in
        ' mkota0.
        stkota0 = chg + uchg + wchg + kaa + "×" + kaa + "×" + kak + "×" + kab + "×" + kab

        stkota1 = mkota0
        stkota2 = ""



    End Sub
    '方程式
    Public Sub Siki49()
        ' Factors are (g1·x)^, g2·yz and g3·xz. x occurs three times in total, so the answer
        ' carries x cubed.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' Same cap as in Siki48, with g1 counted twice for the squared factor.
        If Math.Abs(g1 * g1 * g2 * g3) >= 100 Then GoTo 1

        Select Case g1
            Case Is < -1
                chg = "(" + g1.ToString + kaa + ")" + "^"
            Case -1
                chg = "(-" + kaa + ")" + "^"
            Case 1
                chg = kaa + "^"
            Case Is > 1
                chg = "(" + g1.ToString + kaa + ")" + "^"
        End Select

        Select Case g2
            Case Is < -1
                uchg = "(" + g2.ToString + kak + kab + ")"
            Case -1
                uchg = "(-" + kak + kab + ")"
            Case 1
                uchg = kak + kab
            Case Is > 1
                uchg = g2.ToString + kak + kab
        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kaa + kab + ")"
            Case -1
                wchg = "(-" + kaa + kab + ")"
            Case 1
                wchg = kaa + kab
            Case Is > 1
                wchg = g3.ToString + kaa + kab
        End Select


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g1 * g2 * g3

        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select
        ' "~" after x marks its third power, matching the three x factors written in stkota0. z is
        ' squared and y is single.
        mkota0 = fg + kaa + "~" + kak + kab + "^"

        '計算過程

        chg = (g1 * g1).ToString + "×"
        ' For g1=-1 the square is shown unevaluated as "(-1)^×" instead of "1×". For g1=1 the
        ' factor is dropped.
        If g1 = -1 Then
            chg = "(-1)" + "^" + "×"
        End If
        If g1 = 1 Then chg = ""

        If g2 < 0 Then
            uchg = "(" + g2.ToString + ")" + "×"
        Else
            uchg = g2.ToString + "×"

        End If
        If g2 = 1 Then uchg = ""

        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"

        End If
        If g3 = 1 Then wchg = ""

        ' Written-out letters are x three times, y once and z twice.
        stkota0 = chg + uchg + wchg + kaa + "×" + kaa + "×" + kaa + "×" + kak + "×" + kab + "×" + kab

        stkota1 = mkota0
        stkota2 = ""


    End Sub
    '方程式
    Public Sub Siki50()
        ' Factors are g1·x, (g2·yz)^ and g3·z. y ends up squared, and z cubed because the squared
        ' bracket contributes two z's and g3·z one more.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' g2 enters twice because the squared bracket contributes g2² to the coefficient.
        If Math.Abs(g1 * g2 * g2 * g3) >= 100 Then GoTo 1

        Select Case g1
            Case Is < -1
                chg = "(" + g1.ToString + kaa + ")"
            Case -1
                chg = "(-" + kaa + ")"
            Case 1
                chg = kaa
            Case Is > 1
                chg = g1.ToString + kaa
        End Select

        Select Case g2
            Case Is < -1
                uchg = "(" + g2.ToString + kak + kab + ")" + "^"
            Case -1
                uchg = "(-" + kak + kab + ")" + "^"
            Case 1
                ' Even for g2=1 the bracket is kept, because the square still applies to yz.
                uchg = "(" + kak + kab + ")" + "^"
            Case Is > 1
                uchg = "(" + g2.ToString + kak + kab + ")" + "^"
        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kab + ")"
            Case -1
                wchg = "(-" + kab + ")"
            Case 1
                wchg = kab
            Case Is > 1
                wchg = g3.ToString + kab
        End Select


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g2 * g2 * g3

        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select
        ' Answer form: x, y squared, z cubed.
        mkota0 = fg + kaa + kak + "^" + kab + "~"

        '計算過程

        If g1 < 0 Then
            chg = "(" + g1.ToString + ")" + "×"
        Else
            chg = g1.ToString + "×"
        End If
        If g1 = 1 Then chg = ""

        ' g2² is shown as a computed number. The g2=-1 check runs after the g2=1 check and
        ' overrides it, so -1 appears as "(-1)^×" while 1 is dropped.
        uchg = (g2 * g2).ToString + "×"
        If g2 = 1 Then uchg = ""
        If g2 = -1 Then
            uchg = "(-1)" + "^" + "×"
        End If


        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"

        End If
        If g3 = 1 Then wchg = ""

        ' Written-out letters are x once, y twice and z three times.
        stkota0 = chg + uchg + wchg + kaa + "×" + kak + "×" + kak + "×" + kab + "×" + kab + "×" + kab

        stkota1 = mkota0
        stkota2 = ""


    End Sub
    '方程式
    Public Sub Siki51()
        ' Factors are g1·x, the cube (g2·y)~ and g3·z. The answer coefficient includes g2³, so its
        ' sign follows g2.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '係数Ｇ
        Dim g1 As Integer, g2 As Integer, g3 As Integer
        Dim kaa As String, kak As String
        '符号
        Dim fg As String
        Dim kaf As Integer
        '因数分解の式
        Dim chg As String
        Dim uchg As String
        Dim wchg As String
        Dim kab As String
        Dim ktemp As Integer

        fg = ""
        kaa = ""
        kak = ""
        chg = ""
        uchg = ""
        wchg = ""
        kab = ""
        ktemp = rnd.Next(0, 9)

        Select Case ktemp
            Case 0 To 7
                kaa = "x"
                kak = "y"
                kab = "z"
            Case 8
                kaa = "a"
                kak = "b"
                kab = "c"
        End Select

1:
        g1 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g1 = -1 * g1
        End If

2:
        g2 = rnd.Next(1, 10)
        '1-9の乱数を取得

        If rnd.Next(0, 2) < 1 Then
            g2 = -1 * g2
        End If
3:

        g3 = rnd.Next(1, 10)
        '1-9の乱数を取得
        If rnd.Next(0, 2) < 1 Then
            g3 = -1 * g3
        End If

        ' With g2³ in the product, |g2| of 5 or more (125 or more) is always rejected. |g2|=4 (64)
        ' survives only when |g1·g3|=1, and |g2|=3 only when |g1·g3| is 3 or less.
        If Math.Abs(g1 * g2 * g2 * g2 * g3) >= 100 Then GoTo 1

        Select Case g1
            Case Is < -1
                chg = "(" + g1.ToString + kaa + ")"
            Case -1
                chg = "(-" + kaa + ")"
            Case 1
                chg = kaa
            Case Is > 1
                chg = g1.ToString + kaa
        End Select

        Select Case g2
            Case Is < -1
                ' Positive coefficients are bracketed too, because the cube applies to both the
                ' number and the letter.
                uchg = "(" + g2.ToString + kak + ")" + "~"
            Case -1
                uchg = "(-" + kak + ")" + "~"
            Case 1
                uchg = kak + "~"
            Case Is > 1
                uchg = "(" + g2.ToString + kak + ")" + "~"
        End Select

        Select Case g3
            Case Is < -1
                wchg = "(" + g3.ToString + kab + ")"
            Case -1
                wchg = "(-" + kab + ")"
            Case 1
                wchg = kab
            Case Is > 1
                wchg = g3.ToString + kab
        End Select


        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = chg + "×" + uchg + "×" + wchg
            Case 1
                monst0 = chg + "×" + wchg + "×" + uchg
            Case 2
                monst0 = uchg + "×" + chg + "×" + wchg
            Case 3
                monst0 = uchg + "×" + wchg + "×" + chg
            Case 4
                monst0 = wchg + "×" + uchg + "×" + chg
            Case 5
                monst0 = wchg + "×" + chg + "×" + uchg
        End Select


        '計算答え
        kaf = g1 * g2 * g2 * g2 * g3

        Select Case kaf
            Case Is < -1
                fg = kaf.ToString
            Case -1
                fg = "-"
            Case 1
                fg = ""
            Case Is > 1
                fg = kaf.ToString
        End Select

        ' "~" after y marks its third power. x and z appear once each.
        mkota0 = fg + kaa + kak + "~" + kab

        '計算過程

        If g1 < 0 Then
            chg = "(" + g1.ToString + ")" + "×"
        Else
            chg = g1.ToString + "×"
        End If
        If g1 = 1 Then chg = ""

        ' Unlike the squares in Siki48–50, the cube of g2 is shown unevaluated as "g2~". Example:
        ' g2=-2 gives "(-2)~×", and g2=1 drops the factor.
        If g2 < 0 Then
            uchg = "(" + g2.ToString + ")" + "~×"
        Else
            uchg = g2.ToString + "~×"
        End If
        If g2 = 1 Then uchg = ""
        If g2 = -1 Then
            uchg = "(-1)" + "~×"
        End If
        If g3 < 0 Then
            wchg = "(" + g3.ToString + ")" + "×"
        Else
            wchg = g3.ToString + "×"
        End If
        If g3 = 1 Then wchg = ""

        ' Written-out letters are x once, y three times and z once.
        stkota0 = chg + uchg + wchg + kaa + "×" + kak + "×" + kak + "×" + kak + "×" + kab

        stkota1 = mkota0
        stkota2 = ""


    End Sub

End Class
