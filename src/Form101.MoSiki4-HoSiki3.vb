' Generates randomized algebra exercises as text. MoSiki4 through MoSiki8 build literal equations
' to be solved for the letter in brackets, and HoSiki1 through HoSiki3 build two-variable linear
' systems whose integer solution is drawn first. Each method calls syoki, sets miti entries and
' the instruction in monst(0), then draws letters and coefficients from rnd. It writes the problem
' to monst0, the final answer to mkota0, and the intermediate step strings to stkota0, stkota1 and
' stkota2. In these strings "#num/den#" marks a fraction and a backslash separates lines, and
' every call overwrites the fields left by the previous exercise.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds a one-step problem s1 = (coefficient)(s2)(s3), solved for s3 by dividing both sides;
    ''' with letters V, a, S and coefficient 3 it gives monst0 "V=3aS    [S]", answer "S=#V/3a#" and
    ''' step "3aS=V".
    ''' </summary>
    Public Sub MoSiki4() '等式の変形
        syoki()
        miti(1) = 3    '正答得点
        miti(2) = 3    '誤答の減点

        'モンスト(原文)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        '変数定義
        Dim jx As Integer
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""

        '乱数
        jx = rnd.Next(0, 16)
        ' The four Case ranges split the draw 0 to 15 into equal quarters, so each letter set is
        ' equally likely; the three letters act as the left side, the factor and the unknown.
        Select Case jx
            Case 0 To 3
                s1 = "ℓ" : s3 = "r" : s2 = "π"
            Case 4 To 7
                s1 = "S" : s2 = "a" : s3 = "b"
            Case 8 To 11
                s1 = "V" : s2 = "a" : s3 = "S"
            Case 12 To 15
                s1 = "V" : s2 = "r^" : s3 = "x"
            Case Else
        End Select

        ' The coefficient is drawn from 1 to 9, and 1 is dropped from the text, so the problem
        ' reads "V=aS" and the answer "S=#V/a#" rather than showing "1a".
        jx = rnd.Next(1, 10)
        sx1 = jx.ToString
        If jx = 1 Then sx1 = ""


        'モンスト(問題)
        monst0 = s1 & "=" & sx1 & s2 & s3 & "    [" & s3 & "]"

        'モンストの答え
        mkota0 = s3 & "=#" & s1 & "/" & sx1 & s2 & "#"


        '採点
        stkota0 = sx1 & s2 & s3 & "=" & s1
        ' stkota0 turns the equation around with the unknown's side on the left, stkota1 repeats
        ' the final answer, and stkota2 stays empty, so this exercise has two steps.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds s1 = s2(constant + coefficient·s3), solved for s3 in three moves: divide by s2, move
    ''' the constant across, then divide by the coefficient and reduce the constant part.
    ''' </summary>
    Public Sub MoSiki5() '等式の変形
        syoki()
        miti(1) = 3    '正答得点
        miti(2) = 3    '誤答の減点

        'モンスト(原文)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer
        Dim i As Integer, j As Integer, k As Integer
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String = ""

        '乱数
        kx = rnd.Next(0, 12)
        Select Case kx
            Case 0 To 3
                s1 = "a" : s2 = "b" : s3 = "x"
            Case 4 To 7
                s1 = "S" : s2 = "a" : s3 = "r"
            Case 8 To 11
                s1 = "a" : s2 = "b" : s3 = "c"
            Case Else
        End Select

        ' ix is the coefficient of the unknown and jx the constant inside the parentheses, both
        ' from 1 to 9.
        ix = rnd.Next(1, 10)
        jx = rnd.Next(1, 10)

        ' sx1 is the term as it follows the constant inside the parentheses ("+x" or "+3x"), while
        ' s5 is the same term without the plus, for when it starts the left side of a step; ix is
        ' 1 to 9 here, so the term is positive.
        Select Case ix
            Case Is < -1
                sx1 = ix.ToString & s3
                s5 = sx1
            Case -1
                sx1 = "-" & s3
                s5 = sx1
            Case 1
                sx1 = "+" & s3
                s5 = s3
            Case Is > 1
                sx1 = "+" & ix.ToString & s3
                s5 = ix.ToString & s3
            Case Else
        End Select
        ' s6 keeps the constant's text for the step strings because sx2 is reused below for the
        ' answer's constant part.
        sx2 = jx.ToString
        s6 = sx2

        'モンスト(問題)
        monst0 = s1 & "=" & s2 & "(" & sx2 & sx1 & ")    [" & s3 & "]"
        ' With coefficient 1 the answer is s1/s2 minus the plain constant; otherwise both parts
        ' are divided by ix and the fraction jx/ix is reduced.
        If ix = 1 Then
            sx1 = "#" & s1 & "/" & s2 & "#"
            sx2 = (-1 * jx).ToString
        Else
            sx1 = "#" & s1 & "/" & ix.ToString & s2 & "#"
            'jx / ix の約分
            i = jx : j = ix
            ' k ends as the largest n from 1 to 10 dividing both numbers; since jx and ix are at
            ' most 9 this is their greatest common divisor, e.g. jx=6, ix=4 gives k=2.
            k = 1
            For n As Integer = 1 To 10
                If i Mod n = 0 And j Mod n = 0 Then
                    k = n
                End If
            Next
            ' k divides both exactly, so converting the "/" result back to Integer loses nothing;
            ' the example above becomes i=3, j=2.
            i = i / k : j = j / k
            ' A reduced denominator of 1 prints as a plain integer (jx=6, ix=3 gives "-2");
            ' otherwise it prints as a fraction, e.g. "-#3/2#".
            If j = 1 Then
                sx2 = "-" & i.ToString
            Else
                sx2 = "-#" & i.ToString & "/" & j.ToString & "#"
            End If
        End If

        'モンストの答え
        mkota0 = s3 & "=" & sx1 & sx2

        '採点
        stkota0 = s5 & "+" & s6 & "=#" & s1 & "/" & s2 & "#"
        ' Worked through with ix=3, jx=6 and letters a, b, x: monst0 "a=b(6+3x)    [x]", stkota0
        ' "3x+6=#a/b#", stkota1 "3x=#a/b#-6", and stkota2 and mkota0 "x=#a/3b#-2".
        stkota1 = s5 & "=#" & s1 & "/" & s2 & "#-" & s6
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Builds #c(s2+s3)/d·s4# = k, solved for s2 by clearing the denominator, dividing by c and
    ''' moving s3 across; c/d is a reduced fraction whose denominator is never 1.
    ''' </summary>
    Public Sub MoSiki6() '等式の変形
        syoki()
        miti(1) = 3    '正答得点
        miti(2) = 3    '誤答の減点

        'モンスト(原文)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer
        Dim i As Integer, j As Integer, k As Integer
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""

        '1. 分数式(異なる項の場合)の計算X///////////////////////////
        'モンスト(問題)
        Dim n1 As Integer
        Dim n2 As Integer
        Dim n3 As Integer

        '乱数
        kx = rnd.Next(0, 12)
        ' Each quarter of the draw 0 to 11 picks the unknown s2, the other summand s3 and the
        ' letter s4 beside the denominator.
        Select Case kx
            Case 0 To 3
                s2 = "x" : s3 = "y" : s4 = "a"
            Case 4 To 7
                s2 = "a" : s3 = "b" : s4 = "c"
            Case 8 To 11
                s2 = "x" : s3 = "y" : s4 = "r"
            Case Else
        End Select

        '乱数
        Do
            ' Numerator and denominator are each drawn from 1 to 9 and then reduced by their
            ' greatest common divisor; the loop up to 10 finds it because both are at most 9.
            ix = rnd.Next(1, 10) '分子
            jx = rnd.Next(1, 10) '分母
            '約分
            n1 = ix : n2 = jx
            '最大公約数
            n3 = 1
            For n As Integer = 1 To 10
                If (n1 Mod n = 0) And (n2 Mod n = 0) Then
                    n3 = n
                End If
            Next
            ' The draw repeats while the reduced denominator is 1, so 4/4 or 6/3 are rejected
            ' while 6/4 becomes 3/2.
            ix = n1 / n3 : jx = n2 / n3
        Loop Until jx <> 1
        ' The right side k is drawn from 1 to 9 after the fraction and takes no part in its
        ' reduction.
        kx = rnd.Next(1, 10)
        ' A reduced numerator of 1 drops both the coefficient and the parentheses: "x+y" instead
        ' of "3(x+y)".
        If ix = 1 Then
            sx1 = s2 & "+" & s3
        Else
            sx1 = ix.ToString & "(" & s2 & "+" & s3 & ")"
        End If

        ' Example with ix=3, jx=2, kx=4 and letters x, y, a: "#3(x+y)/2a#=4    [x]".
        monst0 = "#" & sx1 & "/" & jx.ToString & s4 & "#" & "=" & kx.ToString & "    [" & s2 & "]"

        '2. 採点
        '分子
        If kx * jx = 1 Then
            ' stkota0 is the equation after multiplying by the denominator, e.g. "3(x+y)=8a"; a
            ' product of 1 would print as the bare letter.
            stkota0 = sx1 & "=" & s4
        Else
            stkota0 = sx1 & "=" & (kx * jx).ToString & s4
        End If

        'モンストの答え
        '分母分子
        n1 = kx * jx : n2 = ix
        '最大公約数
        n3 = 1
        ' kx·jx can reach 81 but ix is at most 9, so any common divisor is at most 9 and this loop
        ' still yields the greatest one: 8 over 3 stays, 12 over 2 becomes 6 over 1.
        For n As Integer = 1 To 10
            If (n1 Mod n = 0) And (n2 Mod n = 0) Then
                n3 = n
            End If
        Next
        n1 = n1 / n3 : n2 = n2 / n3
        ' A reduced denominator of 1 gives an integer coefficient before s4, with 1 shown as the
        ' bare letter; otherwise the coefficient is written as a fraction, e.g. "#8/3#a".
        If n2 = 1 Then
            Select Case n1
                Case 1
                    s1 = s4
                Case Is > 1
                    s1 = n1.ToString & s4
                Case Else
            End Select
        Else
            s1 = "#" & n1.ToString & "/" & n2.ToString & "#" & s4
        End If
        '結果
        mkota0 = s2 & "=" & s1 & "-" & s3

        '採点
        stkota1 = s2 & "+" & s3 & "=" & s1
        ' stkota1 is the equation after dividing by ix, e.g. "x+y=#8/3#a", and the answer is
        ' "x=#8/3#a-y". When ix=1, stkota0 and stkota1 come out identical ("x+y=8a" for jx=2,
        ' kx=4), so the repeat is replaced by the answer and stkota2 is emptied; otherwise the
        ' answer goes to stkota2.
        If stkota0 = stkota1 Then : stkota1 = mkota0 : stkota2 = ""
        Else : stkota2 = mkota0 : End If
    End Sub

    ''' <summary>
    ''' Builds s2 = (1/jx)·h·(s3 + coefficient·s4), solved for h by multiplying both sides by jx and
    ''' dividing by the parenthesised sum.
    ''' </summary>
    Public Sub MoSiki7() '等式の変形
        syoki()
        miti(1) = 3    '正答得点
        miti(2) = 3    '誤答の減点

        'モンスト(原文)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""

        '(1)式の計算X///////////////////////////
        'モンスト(問題)
        '乱数
        kx = rnd.Next(0, 12)
        Select Case kx
            Case 0 To 3
                s2 = "S" : s3 = "x" : s4 = "y"
            Case 4 To 7
                s2 = "a" : s3 = "b" : s4 = "c"
            Case 8 To 11
                s2 = "S" : s3 = "a" : s4 = "b"
            Case Else
        End Select

        ' jx runs from 2 to 9, so 1/jx is always a proper fraction and sx2 never prints as 1.
        jx = rnd.Next(2, 10)
        sx2 = jx.ToString

        'xの係数=ix
        ix = rnd.Next(1, 10)
        ' The sign flips with even chance, so ix ranges over ±1 to ±9 and is never 0.
        If rnd.Next(0, 2) < 1 Then ix = -1 * ix

        ' sx1 always carries its own sign and drops a digit of 1: ix=-3 gives "-3y", ix=-1 gives
        ' "-y", and ix=1 gives "+y".
        Select Case ix
            Case Is < -1
                sx1 = ix.ToString & s4
            Case -1
                sx1 = "-" & s4
            Case 1
                sx1 = "+" & s4
            Case Is > 1
                sx1 = "+" & ix.ToString & s4
            Case Else
        End Select

        ' Example with jx=4, ix=-3 and letters S, x, y: monst0 "S=#1/4#h(x-3y)    [h]", mkota0
        ' "h=#4S/x-3y#", stkota0 "h(x-3y)=4S".
        monst0 = s2 & "=#1/" & sx2 & "#h(" & s3 & sx1 & ")" & "    [h]"

        '(1)式の計算解答X//////////////////////////////////////////
        mkota0 = "h=#" & sx2 & s2 & "/" & s3 & sx1 & "#"

        '採点
        stkota0 = "h(" & s3 & sx1 & ")=" & sx2 & s2

        ' stkota1 is concatenated from the same parts as mkota0, so the two always match, and
        ' stkota2 stays empty.
        stkota1 = "h=#" & sx2 & s2 & "/" & s3 & sx1 & "#"
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Uses the same draws as MoSiki7, with π added to the denominator of the fraction and "^"
    ''' after the parenthesis; the answer multiplies the left side by jx and π.
    ''' </summary>
    Public Sub MoSiki8() '等式の変形
        syoki()
        miti(1) = 3    '正答得点
        miti(2) = 3    '誤答の減点

        'モンスト(原文)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer
        Dim sx1 As String = ""
        Dim sx2 As String = ""
        Dim sx3 As String = ""
        Dim s2 As String = ""
        Dim s3 As String = ""
        Dim s4 As String = ""

        '(1)式の計算X///////////////////////////
        'モンスト(問題)
        '乱数
        kx = rnd.Next(0, 12)
        Select Case kx
            Case 0 To 3
                s2 = "S" : s3 = "x" : s4 = "y"
            Case 4 To 7
                s2 = "a" : s3 = "b" : s4 = "c"
            Case 8 To 11
                s2 = "S" : s3 = "a" : s4 = "b"
            Case Else
        End Select

        jx = rnd.Next(2, 10)
        sx2 = jx.ToString

        'xの係数=ix
        ix = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ix = -1 * ix

        Select Case ix
            Case Is < -1
                sx1 = ix.ToString & s4
            Case -1
                sx1 = "-" & s4
            Case 1
                sx1 = "+" & s4
            Case Is > 1
                sx1 = "+" & ix.ToString & s4
            Case Else
        End Select

        ' Example with jx=3, ix=2 and letters a, b, c: monst0 "a=#1/3π#h(b+2c)^    [h]", mkota0
        ' "h=#3π a/(b+2c)^#", stkota0 "h(b+2c)^=3πa".
        monst0 = s2 & "=#1/" & sx2 & "π#h(" & s3 & sx1 & ")^" & "    [h]"

        '(1)式の計算解答X//////////////////////////////////////////
        mkota0 = "h=#" & sx2 & "π " & s2 & "/(" & s3 & sx1 & ")^#"

        '採点
        stkota0 = "h(" & s3 & sx1 & ")^=" & sx2 & "π" & s2
        ' stkota1 repeats the final answer and stkota2 stays empty, as in MoSiki7.
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Builds a 2×2 system x + jx·y = ss3 and lx·x + kx·y = ss4 from a chosen integer solution (ax,
    ''' bx); with lx = ±1, x cancels by subtracting or adding the equations, and y is found first.
    ''' </summary>
    Public Sub HoSiki1() '連立方程式
        syoki()
        miti(1) = 5

        'モンスト(原文)
        monst(0) = "次の連立方程式を解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer, lx As Integer
        Dim ax As Integer, bx As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String
        Dim s7 As String = ""
        Dim s8 As String
        Dim s9 As String = ""
        Dim s10 As String

        Dim ss1, ss2 As String
        Dim ss3, ss4 As Integer
        Dim sst3 As String = ""
        Dim ss5 As String = ""
        Dim ss6 As String = ""
        Dim ss7 As String = ""
        Dim ss8 As String = ""
        Dim ss9 As String = ""
        Dim ss10 As String = ""
        Dim s20, s21 As String

        s4 = "x" : s6 = "y"

        ' jx and kx are ±1 to ±9 and lx is ±1; ax and bx come from Next(1, 20) - 10, giving -9 to
        ' 9.
        Do
            ix = 1
            jx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then jx = -1 * jx
            kx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kx = -1 * kx
            If rnd.Next(0, 2) < 1 Then
                lx = 1
            Else
                lx = -1
            End If
            ax = rnd.Next(1, 20) - 10
            bx = rnd.Next(1, 20) - 10

            ' s20 and s21 are the solution values as written inside a product, with negatives in
            ' parentheses, e.g. "(-4)".
            Select Case ax
                Case Is < 0
                    s20 = "(" & ax.ToString & ")"
                Case 0
                    s20 = "0"
                Case Is > 0
                    s20 = ax.ToString
            End Select
            Select Case bx
                Case Is < 0
                    s21 = "(" & bx.ToString & ")"
                Case 0
                    s21 = "0"
                Case Is > 0
                    s21 = bx.ToString
            End Select

            ' The right sides are computed from the chosen solution, so the system has integer
            ' solution ax, bx by construction; the loop repeats until the determinant ix·kx −
            ' jx·lx is nonzero, so the solution is unique, and both right sides lie between -29
            ' and 29.
            ss3 = ix * ax + jx * bx
            ss4 = lx * ax + kx * bx
        Loop Until (ix * kx <> jx * lx) And System.Math.Abs(ss3) < 30 And System.Math.Abs(ss4) < 30

        ' The leading term of each equation carries no plus while y-terms always carry a sign; ss5
        ' to ss8 pad each term to four characters so the stacked equations line up.
        Select Case ix
            Case Is < -1
                s1 = ix.ToString & s4
            Case -1
                s1 = "-" & s4
            Case 1
                s1 = s4
            Case Is > 1
                s1 = ix.ToString & s4
            Case Else
        End Select
        ss5 = s1.PadLeft(4)
        '---
        Select Case jx
            Case Is < -1
                s2 = jx.ToString & s6
            Case -1
                s2 = "-" & s6
            Case 1
                s2 = "+" & s6
            Case Is > 1
                s2 = "+" & jx.ToString & s6
            Case Else
        End Select
        ss6 = s2.PadLeft(4)
        '---
        Select Case lx
            Case Is < -1
                s5 = lx.ToString & s4
            Case -1
                s5 = "-" & s4
            Case 1
                s5 = s4
            Case Is > 1
                s5 = lx.ToString & s4
            Case Else
        End Select
        ss7 = s5.PadLeft(4)
        '---
        Select Case kx
            Case Is < -1
                s7 = kx.ToString & s6
            Case -1
                s7 = "-" & s6
            Case 1
                s7 = "+" & s6
            Case Is > 1
                s7 = "+" & kx.ToString & s6
            Case Else
        End Select
        ss8 = s7.PadLeft(4)
        'モンスト(問題)
        s3 = ss3.ToString : s10 = ss4.ToString
        ' Example with jx=2, kx=-3, lx=1, ax=4, bx=-1: ss3=2, ss4=7, monst0 "x+2y=2\x-3y=7" and
        ' mkota0 "x=4\y=-1".
        ss9 = s1 & s2 & "=" & s3 : ss10 = s5 & s7 & "=" & s10
        monst0 = ss9 & "\" & ss10

        'モンスト(問題)の答え
        s8 = "x=" & ax.ToString : s9 = "y=" & bx.ToString
        mkota0 = s8 & "\" & s9

        '採点
        If lx > 0 Then
            ' lx=1 matches the x coefficients, so the equations are subtracted and (jx−kx)·y =
            ' ss3−ss4 remains; with lx=1 the determinant is kx−jx, so this y coefficient is never
            ' 0.
            ss1 = "-)"
            '---
            Select Case jx - kx
                Case Is < -1
                    sst3 = (jx - kx).ToString & s6
                Case -1
                    sst3 = "-" & s6
                Case 1
                    sst3 = s6
                Case Is > 1
                    sst3 = (jx - kx).ToString & s6
                Case Else
            End Select
            ' Padding to eight characters puts the y-term under the y column of the stacked
            ' equations.
            ss10 = sst3.PadLeft(8)
            '----

            ss2 = (ss3 - ss4).ToString
            ' In the example stkota0 reads "   x  +2y=2\-)\   x  -3y=7\      5y=-5\y=-1", ending
            ' with the value of y.
            stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s9

            ' stkota1 substitutes bx into the first equation, e.g. "x+2×(-1)=2", and stkota2 gives
            ' "x=4".
            Select Case jx
                Case Is < -1
                    ss6 = jx.ToString & "×" & s21
                Case -1
                    ss6 = "-1×" & s21
                Case 1
                    ss6 = "+1×" & s21
                Case Is > 1
                    ss6 = "+" & jx.ToString & "×" & s21
                Case Else
            End Select
            stkota1 = s4 & ss6 & "=" & s3

            stkota2 = s8
        Else
            ' With lx=-1 the equations are added and the determinant is kx+jx, so jx+kx is
            ' nonzero; e.g. jx=2, kx=3, ax=1, bx=2 gives ss3=5, ss4=5 and "5y=10".
            ss1 = "+)"
            '---
            Select Case jx + kx
                Case Is < -1
                    sst3 = (jx + kx).ToString & s6
                Case -1
                    sst3 = "-" & s6
                Case 1
                    sst3 = s6
                Case Is > 1
                    sst3 = (jx + kx).ToString & s6
                Case Else
            End Select
            ss10 = sst3.PadLeft(8)
            '----

            ss2 = (ss3 + ss4).ToString
            stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s9
            Select Case jx
                Case Is < -1
                    ss6 = jx.ToString & "×" & s21
                Case -1
                    ss6 = "-1×" & s21
                Case 1
                    ss6 = "+1×" & s21
                Case Is > 1
                    ss6 = "+" & jx.ToString & "×" & s21
                Case Else
            End Select
            stkota1 = s4 & ss6 & "=" & s3
            stkota2 = s8
        End If
    End Sub
    ''' <summary>
    ''' Builds the same kind of system but with the y coefficients jx and kx each ±1 and the x
    ''' coefficients ix and lx from ±1 to ±9, so y is eliminated and x is found first.
    ''' </summary>
    Public Sub HoSiki2() '連立方程式
        syoki()
        miti(1) = 5

        'モンスト(原文)
        monst(0) = "次の連立方程式を解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer, lx As Integer
        Dim ax As Integer, bx As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String
        Dim s7 As String = ""
        Dim s8 As String
        Dim s9 As String = ""
        Dim s10 As String

        Dim ss1, ss2 As String
        Dim ss3, ss4 As Integer
        Dim sst3 As String = ""
        Dim ss5 As String = ""
        Dim ss6 As String = ""
        Dim ss7 As String = ""
        Dim ss8 As String = ""
        Dim ss9 As String = ""
        Dim ss10 As String = ""
        Dim s20, s21 As String

        s4 = "x" : s6 = "y"

        Do
            ix = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ix = -1 * ix
            If rnd.Next(0, 2) < 1 Then
                jx = 1
            Else
                jx = -1
            End If
            If rnd.Next(0, 2) < 1 Then
                kx = -1
            Else
                kx = 1
            End If
            lx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then lx = -1 * lx
            ax = rnd.Next(1, 20) - 10
            bx = rnd.Next(1, 20) - 10

            Select Case ax
                Case Is < 0
                    s20 = "(" & ax.ToString & ")"
                Case 0
                    s20 = "0"
                Case Is > 0
                    s20 = ax.ToString
            End Select
            Select Case bx
                Case Is < 0
                    s21 = "(" & bx.ToString & ")"
                Case 0
                    s21 = "0"
                Case Is > 0
                    s21 = bx.ToString
            End Select

            ' Since jx and kx are ±1, the determinant is kx(ix−lx) when they match and kx(ix+lx)
            ' when they differ, so the loop's nonzero test keeps the x coefficient left after
            ' elimination nonzero.
            ss3 = ix * ax + jx * bx
            ss4 = lx * ax + kx * bx
        Loop Until (ix * kx <> jx * lx) And System.Math.Abs(ss3) < 30 And System.Math.Abs(ss4) < 30

        Select Case ix
            Case Is < -1
                s1 = ix.ToString & s4
            Case -1
                s1 = "-" & s4
            Case 1
                s1 = s4
            Case Is > 1
                s1 = ix.ToString & s4
            Case Else
        End Select
        Select Case jx
            Case Is < -1
                s2 = jx.ToString & s6
            Case -1
                s2 = "-" & s6
            Case 1
                s2 = "+" & s6
            Case Is > 1
                s2 = "+" & jx.ToString & s6
            Case Else
        End Select
        Select Case lx
            Case Is < -1
                s5 = lx.ToString & s4
            Case -1
                s5 = "-" & s4
            Case 1
                s5 = s4
            Case Is > 1
                s5 = lx.ToString & s4
            Case Else
        End Select
        Select Case kx
            Case Is < -1
                s7 = kx.ToString & s6
            Case -1
                s7 = "-" & s6
            Case 1
                s7 = "+" & s6
            Case Is > 1
                s7 = "+" & kx.ToString & s6
            Case Else
        End Select
        'モンスト(問題)
        s3 = ss3.ToString : s10 = ss4.ToString
        ss9 = s1 & s2 & "=" & s3 : ss10 = s5 & s7 & "=" & s10
        monst0 = ss9 & "\" & ss10

        'モンスト(問題)の答え
        s8 = "x=" & ax.ToString : s9 = "y=" & bx.ToString
        mkota0 = s8 & "\" & s9

        ' The terms are padded only after monst0 is built, so the problem text stays unpadded.
        ss5 = s1.PadLeft(4)
        ss6 = s2.PadLeft(4)
        ss7 = s5.PadLeft(4)
        ss8 = s7.PadLeft(4)

        '採点
        If jx * kx > 0 Then
            ' Same-signed y coefficients of magnitude 1 are equal, so subtracting cancels y and
            ' (ix−lx)·x = ss3−ss4 remains.
            ss1 = "-)"
            '---
            Select Case ix - lx
                Case Is < -1
                    sst3 = (ix - lx).ToString & s4
                Case -1
                    sst3 = "-" & s4
                Case 1
                    sst3 = s4
                Case Is > 1
                    sst3 = (ix - lx).ToString & s4
                Case Else
            End Select
            ' The x-term is padded to four characters and followed by four spaces, which places it
            ' under the x column.
            ss10 = sst3.PadLeft(4) & "    "
            '----

            ss2 = (ss3 - ss4).ToString
            ' Example with ix=3, jx=kx=1, lx=-2, ax=2, bx=5: monst0 "3x+y=11\-2x+y=1", and stkota0
            ' ends "5x=10\x=2".
            stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s8
            ' stkota1 substitutes ax into the first equation, keeping the sign of the y-term, e.g.
            ' "3×2+y=11", and stkota2 gives "y=5".
            Select Case ix
                Case Is < -1
                    ss5 = ix.ToString & "×" & s20
                Case -1
                    ss5 = "-1×" & s20
                Case 1
                    ss5 = "1×" & s20
                Case Is > 1
                    ss5 = ix.ToString & "×" & s20
                Case Else
            End Select
            stkota1 = ss5 & s2 & "=" & ss3
            stkota2 = s9
        Else
            ' Opposite-signed y coefficients cancel on addition, leaving (ix+lx)·x = ss3+ss4.
            ss1 = "+)"
            '---
            Select Case ix + lx
                Case Is < -1
                    sst3 = (ix + lx).ToString & s4
                Case -1
                    sst3 = "-" & s4
                Case 1
                    sst3 = s4
                Case Is > 1
                    sst3 = (ix + lx).ToString & s4
                Case Else
            End Select
            ss10 = sst3.PadLeft(4) & "    "
            '----
            ss2 = (ss3 + ss4).ToString
            stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s8
            Select Case ix
                Case Is < -1
                    ss5 = ix.ToString & "×" & s20
                Case -1
                    ss5 = "-1×" & s20
                Case 1
                    ss5 = "1×" & s20
                Case Is > 1
                    ss5 = ix.ToString & "×" & s20
                Case Else
            End Select
            stkota1 = ss5 & s2 & "=" & ss3
            stkota2 = s9
        End If
    End Sub
    ''' <summary>
    ''' Builds a system in which one variable has coefficients of equal magnitude in both equations:
    ''' mx=1 makes lx = ±ix so x is eliminated, and mx=2 makes kx = ±jx so y is eliminated.
    ''' </summary>
    Public Sub HoSiki3() '連立方程式
        syoki()
        miti(1) = 5

        'モンスト(原文)
        monst(0) = "次の連立方程式を解きなさい。"

        '変数定義
        Dim ix As Integer, jx As Integer, kx As Integer, lx As Integer, mx As Integer
        Dim ax As Integer, bx As Integer
        Dim s1 As String = ""
        Dim s2 As String = ""
        Dim s3 As String
        Dim s4 As String = ""
        Dim s5 As String = ""
        Dim s6 As String
        Dim s7 As String = ""
        Dim s8 As String
        Dim s9 As String = ""
        Dim s10 As String

        Dim ss1, ss2 As String
        Dim ss3, ss4 As Integer
        Dim sst3 As String = ""
        Dim ss5 As String = ""
        Dim ss6 As String = ""
        Dim ss7 As String = ""
        Dim ss8 As String = ""
        Dim ss9 As String = ""
        Dim ss10 As String = ""
        Dim s20, s21 As String

        s4 = "x" : s6 = "y"

        Do
            ix = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ix = -1 * ix
            jx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then jx = -1 * jx
            ' The two branches are equally likely; the copied coefficient gets a random sign,
            ' which decides whether the equations are subtracted or added below.
            If rnd.Next(0, 2) < 1 Then
                kx = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kx = -1 * kx
                lx = ix
                If rnd.Next(0, 2) < 1 Then lx = -1 * lx
                mx = 1
            Else
                kx = jx
                If rnd.Next(0, 2) < 1 Then kx = -1 * kx
                lx = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then lx = -1 * lx
                mx = 2
            End If
            ax = rnd.Next(1, 20) - 10
            bx = rnd.Next(1, 20) - 10

            Select Case ax
                Case Is < 0
                    s20 = "(" & ax.ToString & ")"
                Case 0
                    s20 = "0"
                Case Is > 0
                    s20 = ax.ToString
            End Select
            Select Case bx
                Case Is < 0
                    s21 = "(" & bx.ToString & ")"
                Case 0
                    s21 = "0"
                Case Is > 0
                    s21 = bx.ToString
            End Select

            ' In case 1 the determinant is ix(kx−jx) or ix(kx+jx), and in case 2 it is a multiple
            ' of ix−lx or ix+lx, so the loop's nonzero test keeps the combined coefficient
            ' nonzero.
            ss3 = ix * ax + jx * bx
            ss4 = lx * ax + kx * bx
        Loop Until (ix * kx <> jx * lx) And System.Math.Abs(ss3) < 30 And System.Math.Abs(ss4) < 30

        Select Case ix
            Case Is < -1
                s1 = ix.ToString & s4
            Case -1
                s1 = "-" & s4
            Case 1
                s1 = s4
            Case Is > 1
                s1 = ix.ToString & s4
            Case Else
        End Select
        Select Case jx
            Case Is < -1
                s2 = jx.ToString & s6
            Case -1
                s2 = "-" & s6
            Case 1
                s2 = "+" & s6
            Case Is > 1
                s2 = "+" & jx.ToString & s6
            Case Else
        End Select
        Select Case lx
            Case Is < -1
                s5 = lx.ToString & s4
            Case -1
                s5 = "-" & s4
            Case 1
                s5 = s4
            Case Is > 1
                s5 = lx.ToString & s4
            Case Else
        End Select
        Select Case kx
            Case Is < -1
                s7 = kx.ToString & s6
            Case -1
                s7 = "-" & s6
            Case 1
                s7 = "+" & s6
            Case Is > 1
                s7 = "+" & kx.ToString & s6
            Case Else
        End Select
        s3 = ss3.ToString : s10 = ss4.ToString
        ss9 = s1 & s2 & "=" & s3 : ss10 = s5 & s7 & "=" & s10
        monst0 = ss9 & "\" & ss10

        'モンスト(問題)の答え
        s8 = "x=" & ax.ToString : s9 = "y=" & bx.ToString
        mkota0 = s8 & "\" & s9
        ss5 = s1.PadLeft(4)
        ss6 = s2.PadLeft(4)
        ss7 = s5.PadLeft(4)
        ss8 = s7.PadLeft(4)

        'x
        If mx = 1 Then
            ' ix·lx > 0 means lx = ix. Example: ix=2, jx=3, lx=2, kx=-1, ax=1, bx=2 gives ss3=8,
            ' ss4=0, and after subtraction "4y=8" then "y=2".
            If ix * lx > 0 Then
                ss1 = "-)"
                '---
                Select Case jx - kx
                    Case Is < -1
                        sst3 = (jx - kx).ToString & s6
                    Case -1
                        sst3 = "-" & s6
                    Case 1
                        sst3 = s6
                    Case Is > 1
                        sst3 = (jx - kx).ToString & s6
                    Case Else
                End Select
                ss10 = sst3.PadLeft(8)
                '----

                ss2 = (ss3 - ss4).ToString
                stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s9
                Select Case jx
                    Case Is < -1
                        ss6 = jx.ToString & "×" & s21
                    Case -1
                        ss6 = "-1×" & s21
                    Case 1
                        ss6 = "+1×" & s21
                    Case Is > 1
                        ss6 = "+" & jx.ToString & "×" & s21
                    Case Else
                End Select
                stkota1 = s1 & ss6 & "=" & s3
                ' stkota1 substitutes bx, e.g. "2x+3×2=8"; stkota2 stops at the x-term equal to
                ' ix·ax, e.g. "2x=2", without dividing by ix.
                stkota2 = s1 & "=" & (ix * ax).ToString
            Else
                ss1 = "+)"
                '---
                Select Case jx + kx
                    Case Is < -1
                        sst3 = (jx + kx).ToString & s6
                    Case -1
                        sst3 = "-" & s6
                    Case 1
                        sst3 = s6
                    Case Is > 1
                        sst3 = (jx + kx).ToString & s6
                    Case Else
                End Select
                ss10 = sst3.PadLeft(8)
                '----

                ss2 = (ss3 + ss4).ToString
                stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s9
                Select Case jx
                    Case Is < -1
                        ss6 = jx.ToString & "×" & s21
                    Case -1
                        ss6 = "-1×" & s21
                    Case 1
                        ss6 = "+1×" & s21
                    Case Is > 1
                        ss6 = "+" & jx.ToString & "×" & s21
                    Case Else
                End Select
                stkota1 = s1 & ss6 & "=" & s3
                ' The addition branch gives the same substitution steps; the combined y
                ' coefficient is jx+kx, from ss3+ss4.
                stkota2 = s1 & "=" & (ix * ax).ToString
            End If
        End If
        'y
        If mx = 2 Then
            ' jx·kx > 0 means kx = jx. Example: ix=4, jx=kx=3, lx=1, ax=2, bx=-2 gives ss3=2,
            ' ss4=-4, and after subtraction "3x=6" then "x=2".
            If jx * kx > 0 Then
                ss1 = "-)"
                '---
                Select Case ix - lx
                    Case Is < -1
                        sst3 = (ix - lx).ToString & s4
                    Case -1
                        sst3 = "-" & s4
                    Case 1
                        sst3 = s4
                    Case Is > 1
                        sst3 = (ix - lx).ToString & s4
                    Case Else
                End Select
                ss10 = sst3.PadLeft(4) & "    "
                '----

                ss2 = (ss3 - ss4).ToString
                stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s8
                Select Case ix
                    Case Is < -1
                        ss5 = ix.ToString & "×" & s20
                    Case -1
                        ss5 = "-1×" & s20
                    Case 1
                        ss5 = "1×" & s20
                    Case Is > 1
                        ss5 = ix.ToString & "×" & s20
                    Case Else
                End Select
                stkota1 = ss5 & s2 & "=" & s3
                ' stkota1 substitutes ax, e.g. "4×2+3y=2"; stkota2 strips the plus from the y-term
                ' and sets it equal to jx·bx, e.g. "3y=-6".
                stkota2 = s2.Replace("+", "") & "=" & (jx * bx).ToString
            Else
                ss1 = "+)"
                '---
                Select Case ix + lx
                    Case Is < -1
                        sst3 = (ix + lx).ToString & s4
                    Case -1
                        sst3 = "-" & s4
                    Case 1
                        sst3 = s4
                    Case Is > 1
                        sst3 = (ix + lx).ToString & s4
                    Case Else
                End Select
                ss10 = sst3.PadLeft(4) & "    "
                '----
                ss2 = (ss3 + ss4).ToString
                stkota0 = ss5 & ss6 & "=" & ss3 & "\" & ss1 & "\" & ss7 & ss8 & "=" & ss4 & "\" & ss10 & "=" & ss2.ToString & "\" & s8
                Select Case ix
                    Case Is < -1
                        ss5 = ix.ToString & "×" & s20
                    Case -1
                        ss5 = "-1×" & s20
                    Case 1
                        ss5 = "1×" & s20
                    Case Is > 1
                        ss5 = ix.ToString & "×" & s20
                    Case Else
                End Select
                stkota1 = ss5 & s2 & "=" & s3
                ' In the addition branch the y-term keeps its minus sign when jx is negative, e.g.
                ' jx=-2, bx=4 gives "-2y=-8".
                stkota2 = s2.Replace("+", "") & "=" & (jx * bx).ToString
            End If
        End If
    End Sub
End Class
