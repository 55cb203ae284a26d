' Builds linear simultaneous-equation questions, dispatches question numbers to their generators,
' and saves or loads six text fields through small files. HoSiki18 and HoSiki19 pick random
' coefficients for two equations of the form y = px + q. They solve the pair exactly in reduced
' fractions and retry until the answer is small. They then write the question, the answer and
' three working lines into shared fields: monst0, mkota0, stkota0, stkota1 and stkota2.
' Button1_Click calls SikiAtai for numbers 1 to 81 and copies those shared fields into the
' per-question arrays after each call, so one generator must finish before its results are read.
' The save, load and list handlers share the .\data\2Kmon\ folder, and the file format puts a
' backslash between the fields.
Imports System.IO

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Per-question arrays indexed by the number passed to SikiAtai. Button1_Click writes indexes 1
    ''' to 81; they hold 0 to 120 because Form103 copies that many. Index 0 is never written there.
    ''' </summary>
    Public moniti(120) As Integer
    ''' <summary>
    ''' Button1_Click fills these from the shared fields: mondai from monst0, monkotas from mkota0,
    ''' monstkota0 to monstkota2 from stkota0 to stkota2, and moniti from miti(1).
    ''' </summary>
    Public monkotas(120) As String
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    ''' <summary>
    ''' Makes y = nA·x + nC and y = nB·x + nD with whole-number coefficients and solves the pair by
    ''' setting the right-hand sides equal. Every fraction is reduced and shown as
    ''' "#numerator/denominator#", with any minus sign written before the first #. Example: nA=2,
    ''' nB=-1, nC=3, nD=9 gives 3x = 6, so x=2 and y=7, and both equations agree at that point.
    ''' </summary>
    Public Sub HoSiki18()
        '手順１　数値の設定
        '手順２　計算結果の整理・仕分け
        '手順３　問題の組み立て
        syoki()
        ' Button1_Click copies miti(1) into moniti after each call, so this value is stored with
        ' the question.
        miti(1) = 9
        monst(0) = "次の連立方程式を解きなさい。"
        'この問題で使う関数の宣言と設定
        Dim nA, nB, nC, nD, a, b, h, i, j As Integer
        Dim moji, mojin, aste, astn, [rem] As String
        moji = "" : mojin = "" : aste = ""
        astn = "" : [rem] = ""
        Dim mojia, aa As String
        Dim ans As String
        Dim yj, yk, kx As String
        Dim ky1, ky2 As String
        ky1 = "" : ky2 = ""
        aste = "x" : astn = "y"
        ' Draws a new set of coefficients until the reduced answer has denominators under 11 and
        ' numerators under 20 in absolute value.
        Do
            '手順１　数値の設定
            '係数で設定
            Do
                ' rnd.Next's upper bound is exclusive, so nA and nB have a magnitude from 1 to 9
                ' and a random sign, and are never zero.
                nA = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nA = -1 * nA
                End If
                nB = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nB = -1 * nB
                End If
            Loop Until nA <> nB
            ' nC is never 0 (magnitude 1 to 29), but nD on the next line ranges from -30 to 29 and
            ' can be 0. The Select on nD handles that case with an empty string.
            nC = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                nC = -1 * nC
            End If
            nD = rnd.Next(0, 60) - 30
            ' x = (nD - nC) / (nA - nB), from nA·x + nC = nB·x + nD. a holds the numerator and b
            ' the denominator.
            a = nD - nC
            b = nA - nB
            '分数の表示調整（符号関係）
            If b < 0 Then
                ' Keeps the denominator positive so that any minus sign is carried by the
                ' numerator. The display code depends on this.
                b = -1 * b
                a = -1 * a
            End If
            '通分
            '何で割るかの判定ルーチン
            i = 1
            ' Keeps the largest j up to 200 that divides both values, which is their greatest
            ' common divisor here because |b| is at most 18. If a is 0, every j divides it, so i
            ' becomes b and the fraction reduces to 0/1.
            For j = 1 To 200
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            ' i divides both values exactly, so the division by / and CInt gives back whole
            ' numbers without rounding.
            a = CInt(a / i)
            b = CInt(b / i)
            '出力ルーチン
            If b = 1 Then '分母が1の時
                '問題と解答の作成
                kx = "x=" & a.ToString
                '答えの作成
                [rem] = a.ToString
                ' rem is the x value as it is placed after "×" in stkota1, so a negative whole
                ' number is put in parentheses.
                If a < 0 Then
                    [rem] = "(" & [rem] & ")"
                End If
            Else
                If a < 0 Then
                    kx = "x=" & "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    ' A negative fraction in rem is wrapped in two marker characters, which the kx
                    ' form does not use.
                    [rem] = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#Ì"
                Else : kx = "x=" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    [rem] = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                End If
            End If
            '手順２　計算結果の整理・仕分け(片方をx=,もう片方をy=の総和とする)
            '手順３　問題の組み立て
            i = nC * nB - nA * nD
            ' y = (nA·nD - nB·nC) / (nA - nB), found by putting x back into the first equation.
            ' Here it is written as (nC·nB - nA·nD) / (nB - nA), which has the same value. In the
            ' example, i = -21 and j = -3 become 21/3 after the sign fix and 7 after reduction.
            j = nB - nA
            '分数の表示調整（符号関係）
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If
            '通分
            '何で割るかの判定ルーチン
            h = 1
            For k As Integer = 1 To 2000
                ' Same divisor scan as for x. The wider limit of 2000 covers the larger products
                ' this numerator can reach before the retry check.
                If i Mod k = 0 And j Mod k = 0 Then
                    h = k
                End If
            Next k
            i = CInt(i / h)
            j = CInt(j / h)
            '加工表示ルーチン
            If j = 1 Then
                '分母が1の時
                '問題と解答の作成
                ans = ("y=" & i.ToString)
            Else
                If i < 0 Then
                    ans = "y=" + "-#" + Math.Abs(i).ToString + "/" + j.ToString + "#"
                Else
                    ans = "y=" + "#" + Math.Abs(i).ToString + "/" + j.ToString + "#"
                End If
            End If
        Loop Until b < 11 And j < 11 And Math.Abs(a) < 20 And Math.Abs(i) < 20
        'x*y,x,*,y,=はユーザー登録不要
        '問題の組み立て
        Select Case nA
            ' nA is never 0, so exactly one branch applies. A coefficient of ±1 is written as "x"
            ' or "-x" without the digit.
            Case Is < -1
                moji = nA.ToString + aste
            Case -1
                moji = "-" + aste
            Case 1
                moji = aste
            Case Is > 1
                moji = nA.ToString + aste
        End Select
        Select Case nC
            Case Is < 0
                mojia = nC.ToString
            Case 0
                mojia = ""
            Case Is > 0
                mojia = "+" + nC.ToString
        End Select
        Select Case nB
            Case Is < -1
                mojin = nB.ToString + aste
            Case -1
                mojin = "-" + aste
            Case 1
                mojin = aste
            Case Is > 1
                mojin = nB.ToString + aste
        End Select
        ' The constant term is left out when nD is 0 and given an explicit "+" when positive, so
        ' it can be added directly after the x term.
        Select Case nD
            Case Is < 0
                aa = nD.ToString
            Case 0
                aa = ""
            Case Is > 0
                aa = "+" + nD.ToString
        End Select
        yj = "y=" & moji & mojia
        yk = "y=" & mojin & aa
        '問題文の作成
        monst0 = yj + "\" + yk
        ' A backslash separates the two equations in the question and the two values in the
        ' answer.
        mkota0 = kx + "\" + ans
        '(式を進めるとして問題と解答を先に組む)

        '計算過程の作成
        Select Case nA - nB
            ' nA - nB is never 0 because of the inner loop, so ky2 always gets one of these four
            ' forms.
            Case Is < -1
                ky2 = (nA - nB).ToString + aste
            Case -1
                ky2 = "-" + aste
            Case 1
                ky2 = aste
            Case Is > 1
                ky2 = (nA - nB).ToString + aste
        End Select
        ' The right-hand side here is left unreduced, while kx in the last working line is the
        ' reduced result.
        ky1 = (nD - nC).ToString
        ' Working line one joins the equal right-hand sides. Line two collects the x terms on the
        ' left and the constants on the right. Line three gives x.
        stkota0 = moji + mojia + "=" + mojin + aa + "\" + ky2 + "=" + ky1 + "\" + kx
        ' Substitutes x into the first equation with an explicit "×" between nA and the x value.
        stkota1 = "y=" + nA.ToString + "×" + [rem] + mojia
        stkota2 = ans
    End Sub

    ''' <summary>
    ''' Like HoSiki18, but each coefficient is a reduced fraction: the slopes are nA/nL and nB/nM
    ''' and the intercepts are nC/nN and nD/nO. The working multiplies both equations by kC to clear
    ''' the slope denominators before it solves for x. Example: nA/nL = 1/2, nC/nN = 1, nB/nM =
    ''' -1/2, nD/nO = 3 gives x = 2 and y = 2.
    ''' </summary>
    Public Sub HoSiki19()
        '手順１　数値の設定
        '手順２　計算結果の整理・仕分け
        '手順３　問題の組み立て
        syoki()
        '必須項目
        miti(1) = 9
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        'この問題で使う関数の宣言と設定
        Dim nA, nB, nC, nD, a, b, h, i, j, kC, nL, nM, nN, nO, e, f As Integer
        Dim moji, mojin, aste, astn As String
        moji = "" : mojin = "" : aste = ""
        astn = ""
        Dim mojia, aa, ab As String
        Dim yj, yk As String
        Dim kx, ky, kx2, ky2, kx3 As String
        kx = "" : ky = "" : kx2 = "" : ky2 = "" : kx3 = ""
        aste = "x" : astn = "y"
        Dim kx1, ky1 As String
        kx1 = ""
        Dim ky3 As String
        ky3 = ""
        '解の計算による問題の設定（単純代入法）
        Do
            ' The inner loop repeats until nA·nM differs from nB·nL, which means the two
            ' fractional slopes differ and the system has exactly one solution.
            Do
                '問題の組み込み
                '第１の方程式の設定
                '数値の設定
                nA = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nA = -1 * nA
                End If
                nL = rnd.Next(1, 11)
                '通分
                '何で割るかの判定ルーチン
                a = nA
                b = nL
                i = 1
                ' Reduces nA/nL by its greatest common divisor. The denominator is at most 10, so
                ' checking up to 10 is enough. The same scan is used for each coefficient below.
                For j = 1 To 10
                    If a Mod j = 0 And b Mod j = 0 Then
                        i = j
                    End If
                Next j
                nA = CInt(a / i)
                nL = CInt(b / i)
                nB = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nB = -1 * nB
                End If
                nM = rnd.Next(1, 11)
                '何で割るかの判定ルーチン
                a = nB
                b = nM
                i = 1
                For j = 1 To 10
                    If a Mod j = 0 And b Mod j = 0 Then
                        i = j
                    End If
                Next j
                nB = CInt(a / i)
                nM = CInt(b / i)
            Loop Until nA * nM <> nB * nL
            nC = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                nC = -1 * nC
            End If
            nN = rnd.Next(1, 11)
            '何で割るかの判定ルーチン
            a = nC
            b = nN
            i = 1
            For j = 1 To 10
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            nC = CInt(a / i)
            nN = CInt(b / i)
            '第2の方程式の設定
            nD = rnd.Next(0, 21) - 10
            nO = rnd.Next(1, 11)
            '何で割るかの判定ルーチン
            a = nD
            b = nO
            i = 1
            For j = 1 To 10
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            ' When nD is 0, every j divides it, so i becomes nO and the intercept reduces to 0
            ' over 1.
            nD = CInt(a / i)
            nO = CInt(b / i)
            '通分
            a = (nD * nN - nC * nO) * nM * nL
            ' x = (nD/nO - nC/nN) / (nA/nL - nB/nM), put over a common denominator: the numerator
            ' is (nD·nN - nC·nO)·nM·nL and the denominator is (nA·nM - nB·nL)·nO·nN. In the
            ' example, 8/4 reduces to 2.
            b = (nA * nM - nB * nL) * nO * nN
            '分数の表示調整（符号関係)
            If b < 0 Then
                b = -1 * b
                a = -1 * a
            End If
            '通分
            '何で割るかの判定ルーチン
            i = 1
            For j = 1 To 200
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            a = CInt(a / i)
            b = CInt(b / i)
            ' A second scan up to 100 removes any common factor left after the first pass, for
            ' numerators that can exceed 200.
            i = 1
            For j = 1 To 100
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            a = CInt(a / i)
            b = CInt(b / i)
            If b = 1 Then
                '分母が１の時
                '問題と解答の作成
                kx = "x=" + a.ToString
                '答えの作成
                ab = (a.ToString)
                If a < 0 Then
                    ab = "(" + ab + ")"
                End If
                '作成ここまで
            Else '分母が2以上の時
                If a < 0 Then
                    kx = "x=" + "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    ' ab plays the same part as rem in HoSiki18: it is the x value inserted after
                    ' "×", so it gets parentheses or markers when negative.
                    ab = "Í-#" + Math.Abs(a).ToString + "/" + b.ToString + "#Ì"
                Else
                    kx = "x=" + "#" + Math.Abs(a).ToString + "/" + b.ToString + "#"
                    ab = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#"
                End If
            End If
            '手順２　計算結果の整理・仕分け(片方をy=,もう片方をy=の総和とする)
            i = nC * nB * nL * nO - nA * nD * nM * nN
            ' y from the first equation over the common denominator (nB·nL - nA·nM)·nO·nN. In the
            ' example, i = -8 and j = -4 become 8/4 and then 2.
            j = (nB * nL - nA * nM) * nO * nN
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If
            h = 1
            For k As Integer = 1 To 200
                If i Mod k = 0 And j Mod k = 0 Then
                    h = k
                End If
            Next k
            i = CInt(i / h)
            j = CInt(j / h)
            h = 1
            For k As Integer = 1 To 100
                If i Mod k = 0 And j Mod k = 0 Then
                    h = k
                End If
            Next k
            i = CInt(i / h)
            j = CInt(j / h)
            '加工表示ルーチン
            If j = 1 Then
                '分母が1の時
                '問題と解答の作成
                ky = ("y=" + i.ToString)
            Else
                If i < 0 Then
                    ky = "y=" + "-#" + Math.Abs(i).ToString + "/" + j.ToString + "#"
                Else
                    ky = "y=" + "#" + Math.Abs(i).ToString + "/" + j.ToString + "#"
                End If
            End If
            '作成ここまで
            '手順３　問題の組み立て
        Loop Until (b < 11 And j < 11 And Math.Abs(a) < 20 And Math.Abs(i) < 20)
        'x*y,x,*,y,=はユーザー登録不要
        Select Case nL
            Case 1
                Select Case nA
                    Case Is < -1
                        moji = nA.ToString + aste
                    Case -1
                        moji = "-" + aste
                    Case 1
                        moji = aste
                    Case Is > 1
                        moji = nA.ToString + aste
                End Select
            Case Else
                Select Case nA
                    Case Is < 0
                        ' A fractional slope is always written as a full fraction before "x", even
                        ' when its numerator is ±1.
                        moji = "-#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#" + aste
                    Case Else
                        moji = "#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#" + aste
                End Select
        End Select
        Select Case nN
            Case 1
                Select Case nC
                    Case Is < 0
                        mojia = nC.ToString
                    Case 0
                        mojia = ""
                    Case Is > 0
                        mojia = "+" + nC.ToString
                End Select
            Case Else
                Select Case nC
                    Case 0
                        mojia = ""
                    Case Is < 0
                        ' A fractional intercept carries its own "+" or "-" before the #, so it
                        ' can follow the x term directly.
                        mojia = "-#" & Math.Abs(nC).ToString & "/" & nN.ToString & "#"
                    Case Else
                        mojia = "+#" & Math.Abs(nC).ToString & "/" & nN.ToString & "#"
                End Select
        End Select
        Select Case nM
            Case 1
                Select Case nB
                    Case Is < -1
                        mojin = nB.ToString + aste
                    Case -1
                        mojin = "-" + aste
                    Case 1
                        mojin = aste
                    Case Is > 1
                        mojin = nB.ToString + aste
                End Select
            Case Else
                Select Case nB
                    Case Is < 0
                        mojin = "-#" & Math.Abs(nB).ToString & "/" & nM.ToString & "#" + aste
                    Case Else
                        mojin = "#" & Math.Abs(nB).ToString & "/" & nM.ToString & "#" + aste
                End Select
        End Select
        Select Case nO
            Case 1
                Select Case nD
                    Case Is < 0
                        aa = nD.ToString
                    Case 0
                        aa = ""
                    Case Is > 0
                        aa = "+" + nD.ToString
                End Select
            Case Else
                Select Case nD
                    Case 0
                        aa = ""
                    Case Is < 0
                        aa = "-#" & Math.Abs(nD).ToString & "/" & nO.ToString & "#"
                    Case Else
                        aa = "+#" & Math.Abs(nD).ToString & "/" & nO.ToString & "#"
                End Select
        End Select
        yj = "y=" & moji & mojia
        yk = "y=" & mojin & aa
        '問題文の作成
        monst0 = yj + "\" + yk
        mkota0 = kx + "\" + ky
        '(式を進めるとして問題と解答を先に組む)
        '計算過程の作成
        kC = Smallbai(Math.Abs(nL), Math.Abs(nM))
        ' The / operator gives a Double here, so the value is matched against -1 and 1 as a number
        ' and then printed with ToString.
        Select Case (nA * kC) / nL
            Case Is < -1
                kx1 = ((nA * kC) / nL).ToString + aste
            Case -1
                kx1 = "-" + aste
            Case 1
                kx1 = aste
            Case Is > 1
                kx1 = ((nA * kC) / nL).ToString + aste
        End Select
        ' The first equation's scaled constant, nC·kC/nN, is reduced by the same scan. nC is never
        ' 0, so the Else branch always has a negative e.
        e = nC * kC
        f = nN
        '通分
        '何で割るかの判定ルーチン
        i = 1
        For j = 1 To 10
            If e Mod j = 0 And f Mod j = 0 Then
                i = j
            End If
        Next j
        e = CInt(e / i)
        f = CInt(f / i)
        If f = 1 Then
            '分母が1の時
            If e > 0 Then
                ky1 = "+" + e.ToString
            Else
                ky1 = (e).ToString
            End If
        Else
            If e > 0 Then
                ky1 = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
            Else
                ky1 = "-#" & Math.Abs(e).ToString + "/" & f.ToString & "#"
            End If
        End If
        Select Case (nB * kC) / nM
            Case Is < -1
                kx2 = ((nB * kC) / nM).ToString + aste
            Case -1
                kx2 = "-" + aste
            Case 1
                kx2 = aste
            Case Is > 1
                kx2 = ((nB * kC) / nM).ToString + aste
        End Select
        e = nD * kC
        f = nO
        '通分
        '何で割るかの判定ルーチン
        i = 1
        For j = 1 To 10
            If e Mod j = 0 And f Mod j = 0 Then
                i = j
            End If
        Next j
        e = CInt(e / i)
        f = CInt(f / i)
        ' If nD is 0, e reduces to 0 over 1 and neither branch runs, so ky2 stays empty and the
        ' second scaled equation has no constant term.
        If f = 1 Then
            '分母が1の時
            If e > 0 Then
                ky2 = "+" + e.ToString
            ElseIf e < 0 Then
                ky2 = (e).ToString
            End If
        Else
            If e > 0 Then
                ky2 = "+#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
            Else
                ky2 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
            End If
        End If
        ' The x coefficient after the scaled second equation is subtracted from the first. The
        ' inner loop keeps it from being 0.
        Select Case (((nA * kC) / nL) - ((nB * kC) / nM))
            Case Is < -1
                kx3 = (((nA * kC) / nL) - ((nB * kC) / nM)).ToString + aste
            Case -1
                kx3 = "-" + aste
            Case 1
                kx3 = aste
            Case Is > 1
                kx3 = (((nA * kC) / nL) - ((nB * kC) / nM)).ToString + aste
        End Select
        '計算
        e = kC * (nD * nN - nC * nO)
        f = nO * nN
        '通分
        '何で割るかの判定ルーチン
        i = 1
        For j = 1 To 100
            If e Mod j = 0 And f Mod j = 0 Then
                i = j
            End If
        Next j
        e = CInt(e / i)
        f = CInt(f / i)
        If f = 1 Then
            ky3 = e.ToString
        Else
            If e < 0 Then
                ky3 = "-#" & Math.Abs(e).ToString & "/" & f.ToString & "#"
            Else
                ky3 = "#" + Math.Abs(e).ToString + "/" + f.ToString & "#"
            End If
        End If
        '計算過程の作成
        stkota0 = moji + mojia + "=" + mojin + aa + "\" + kx1 + ky1 + "=" + kx2 + ky2 + "\" + kx3 + "=" + ky3

        ' moji is reused as the slope followed by "×", so stkota1 reads as y = slope × x +
        ' intercept with the solved x put in.
        If nL = 1 Then
            'モジ代入
            moji = nA.ToString + "×"
        Else
            Select Case nA
                Case Is < 0
                    moji = "-#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#×"
                Case Else
                    moji = "#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#×"
            End Select
        End If
        stkota1 = "y=" + moji + ab + mojia
        stkota2 = ky
    End Sub
    ''' <summary>
    ''' Maps a question number to its generator: 1 to 81 go to Siki1 to Siki81, 201 to 208 go to
    ''' MoSiki1 to MoSiki8, and 301 to 319 go to HoSiki1 to HoSiki19. Any other number calls nothing
    ''' and leaves the shared result fields as they were. Callers read those fields right after this
    ''' returns.
    ''' </summary>
    Public Sub SikiAtai(ByVal num As Integer)

        Select Case num
            Case 1
                Siki1()
            Case 2
                Siki2()
            Case 3
                Siki3()
            Case 4
                Siki4()
            Case 5
                Siki5()
            Case 6
                Siki6()
            Case 7
                Siki7()
            Case 8
                Siki8()
            Case 9
                Siki9()
            Case 10
                Siki10()
            Case 11
                Siki11()
            Case 12
                Siki12()
            Case 13
                Siki13()
            Case 14
                Siki14()
            Case 15
                Siki15()
            Case 16
                Siki16()
            Case 17
                Siki17()
            Case 18
                Siki18()
            Case 19
                Siki19()
            Case 20
                Siki20()
            Case 21
                Siki21()
            Case 22
                Siki22()
            Case 23
                Siki23()
            Case 24
                Siki24()
            Case 25
                Siki25()
            Case 26
                Siki26()
            Case 27
                Siki27()
            Case 28
                Siki28()
            Case 29
                Siki29()
            Case 30
                Siki30()
            Case 31
                Siki31()
            Case 32
                Siki32()
            Case 33
                Siki33()
            Case 34
                Siki34()
            Case 35
                Siki35()
            Case 36
                Siki36()
            Case 37
                Siki37()
            Case 38
                Siki38()
            Case 39
                Siki39()
            Case 40
                Siki40()
            Case 41
                Siki41()
            Case 42
                Siki42()
            Case 43
                Siki43()
            Case 44
                Siki44()
            Case 45
                Siki45()
            Case 46
                Siki46()
            Case 47
                Siki47()
            Case 48
                Siki48()
            Case 49
                Siki49()
            Case 50
                Siki50()
            Case 51
                Siki51()
            Case 52
                Siki52()
            Case 53
                Siki53()
            Case 54
                Siki54()
            Case 55
                Siki55()
            Case 56
                Siki56()
            Case 57
                Siki57()
            Case 58
                Siki58()
            Case 59
                Siki59()
            Case 60
                Siki60()
            Case 61
                Siki61()
            Case 62
                Siki62()
            Case 63
                Siki63()
            Case 64
                Siki64()
            Case 65
                Siki65()
            Case 66
                Siki66()
            Case 67
                Siki67()
            Case 68
                Siki68()
            Case 69
                Siki69()
            Case 70
                Siki70()
            Case 71
                Siki71()
            Case 72
                Siki72()
            Case 73
                Siki73()
            Case 74
                Siki74()
            Case 75
                Siki75()
            Case 76
                Siki76()
            Case 77
                Siki77()
            Case 78
                Siki78()
            Case 79
                Siki79()
            Case 80
                Siki80()
            Case 81
                Siki81()
            Case 201
                MoSiki1()
            Case 202
                MoSiki2()
            Case 203
                MoSiki3()
            Case 204
                MoSiki4()
            Case 205
                MoSiki5()
            Case 206
                MoSiki6()
            Case 207
                MoSiki7()
            Case 208
                MoSiki8()
            Case 301
                HoSiki1()
            Case 302
                HoSiki2()
            Case 303
                HoSiki3()
            Case 304
                HoSiki4()
            Case 305
                HoSiki5()
            Case 306
                HoSiki6()
            Case 307
                HoSiki7()
            Case 308
                HoSiki8()
            Case 309
                HoSiki9()
            Case 310
                HoSiki10()
            Case 311
                HoSiki11()
            Case 312
                HoSiki12()
            Case 313
                HoSiki13()
            Case 314
                HoSiki14()
            Case 315
                HoSiki15()
            Case 316
                HoSiki16()
            Case 317
                HoSiki17()
            Case 318
                HoSiki18()
            Case 319
                HoSiki19()
        End Select
    End Sub
    ''' <summary>
    ''' Saves TextBox1 to TextBox6 as one Shift_JIS file named by ComboBox1 in .\data\2Kmon\,
    ''' replacing any file with that name.
    ''' </summary>
    Private Sub Button3_Click(sender As System.Object, e As System.EventArgs) Handles Button3.Click
        Dim kv0, kv1, kv2, kv3, kv4, kv5, moji As String
        kv0 = TextBox1.Text
        kv1 = TextBox2.Text
        kv2 = TextBox3.Text
        kv3 = TextBox4.Text
        kv4 = TextBox5.Text
        kv5 = TextBox6.Text
        ' Joins the six fields with backslashes, which gives exactly five separators when no field
        ' contains one. Button4_Click splits the file only in that case.
        moji = kv0 + "\" + kv1 + "\" + kv2 + "\" + kv3 + "\" + kv4 + "\" + kv5
        Dim sw As StreamWriter = Nothing
        ' Path.GetFullPath resolves the relative folder against the process's current directory,
        ' so the folder moves if that directory changes.
        Dim dtdir As String = Path.GetFullPath(".\data\2Kmon\")
        Dim thedir As String = dtdir
        If Not Directory.Exists(thedir) Then
            MessageBox.Show("フォルダー[" & thedir & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(dtdir)
        End If
        ' The folder is created before the name is checked, so clicking with no file name still
        ' creates the folder but writes nothing.
        If ComboBox1.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            Try
                ' The False argument turns off appending, so an existing file is overwritten. Any
                ' failure is shown in a message and the Finally block closes the writer if one was
                ' opened.
                sw = New StreamWriter(dtdir & ComboBox1.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
                sw.Write(moji)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                If sw IsNot Nothing Then
                    sw.Close()
                    sw.Dispose()
                End If
            End Try
        End If
    End Sub
    ''' <summary>
    ''' Loads a file chosen in ComboBox2 from .\data\2Kmon\ and splits it back into TextBox1 to
    ''' TextBox6.
    ''' </summary>
    Private Sub Button4_Click(sender As System.Object, e As System.EventArgs) Handles Button4.Click
        Dim stbf As String
        Dim sr As StreamReader = Nothing
        Dim dtdir As String = Path.GetFullPath(".\data\2Kmon\")
        If ComboBox2.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            stbf = ""
            dtdir = dtdir + ComboBox2.Text
            Try
                ' If opening or reading fails, the error is shown and stbf stays empty. The
                ' separator check below then finds zero separators and all six boxes are cleared.
                sr = New StreamReader(dtdir, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim kv0 As String = sr.ReadToEnd
                stbf = kv0
            Catch ex As Exception
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                If sr IsNot Nothing Then
                    sr.Close()
                    sr.Dispose()
                End If
            End Try
            Dim kv1, kv2, kv3, kv4, kv5, kv6, ltc As String
            Dim i As Integer
            kv1 = "" : kv2 = "" : kv3 = "" : kv4 = "" : kv5 = "" : kv6 = ""
            ltc = stbf
            ltc = ltc.Replace("\", "")
            ' Counts backslashes from the drop in length after removing them. For "a\b\c\d\e\f"
            ' that is 11 - 6 = 5. Any other count leaves all six values empty.
            If stbf.Length - ltc.Length = 5 Then
                ' Each step takes the text before the next backslash and drops it along with the
                ' separator. After five steps the remainder is the sixth field.
                i = stbf.IndexOf("\")
                kv1 = stbf.Substring(0, i)
                stbf = stbf.Substring(i + 1)
                i = stbf.IndexOf("\")
                kv2 = stbf.Substring(0, i)
                stbf = stbf.Substring(i + 1)
                i = stbf.IndexOf("\")
                kv3 = stbf.Substring(0, i)
                stbf = stbf.Substring(i + 1)
                i = stbf.IndexOf("\")
                kv4 = stbf.Substring(0, i)
                stbf = stbf.Substring(i + 1)
                i = stbf.IndexOf("\")
                kv5 = stbf.Substring(0, i)
                stbf = stbf.Substring(i + 1)
                kv6 = stbf
            End If
            TextBox1.Text = kv1
            TextBox2.Text = kv2
            TextBox3.Text = kv3
            TextBox4.Text = kv4
            TextBox5.Text = kv5
            TextBox6.Text = kv6
        End If
    End Sub

    ''' <summary>
    ''' Each mouse move over ComboBox1 rebuilds the file lists of both ComboBox1 and ComboBox2 from
    ''' .\data\2Kmon\, creating the folder first with a message if it is missing.
    ''' </summary>
    Private Sub ComboBox1_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ComboBox1.MouseMove
        Dim sr As StreamReader = Nothing
        Dim dtdir As String = Path.GetFullPath(".\data\2Kmon\")
        Dim thedir As String = dtdir
        If Not Directory.Exists(thedir) Then
            MessageBox.Show("フォルダー[" & thedir & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(dtdir)
        End If
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        ' Directory.GetFiles returns full paths, so only the file name is added. That name is
        ' later joined to the folder path for saving or loading.
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox1.Items.Add(Path.GetFileName(name))
        Next
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox2.Items.Add(Path.GetFileName(name))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox1_MouseMove, so hovering over either box keeps both lists the same.
    ''' </summary>
    Private Sub ComboBox2_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ComboBox2.MouseMove
        Dim sr As StreamReader = Nothing
        Dim dtdir As String = Path.GetFullPath(".\data\2Kmon\")
        Dim thedir As String = dtdir
        If Not Directory.Exists(thedir) Then
            MessageBox.Show("フォルダー[" & thedir & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(dtdir)
        End If
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox1.Items.Add(Path.GetFileName(name))
        Next
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox2.Items.Add(Path.GetFileName(name))
        Next
    End Sub

    ''' <summary>
    ''' Same pattern for ComboBox3 and ComboBox4, but using the .\data\2KRmon\ folder.
    ''' </summary>
    Private Sub ComboBox3_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ComboBox3.MouseMove
        Dim sr As StreamReader = Nothing
        Dim dtdir As String = Path.GetFullPath(".\data\2KRmon\")
        Dim thedir As String = dtdir
        If Not Directory.Exists(thedir) Then
            MessageBox.Show("フォルダー[" & thedir & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(dtdir)
        End If
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox3.Items.Add(Path.GetFileName(name))
        Next
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox4.Items.Add(Path.GetFileName(name))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox3_MouseMove for the 2KRmon list pair.
    ''' </summary>
    Private Sub ComboBox4_MouseMove(sender As Object, e As System.Windows.Forms.MouseEventArgs) Handles ComboBox4.MouseMove
        Dim sr As StreamReader = Nothing
        Dim dtdir As String = Path.GetFullPath(".\data\2KRmon\")
        Dim thedir As String = dtdir
        If Not Directory.Exists(thedir) Then
            MessageBox.Show("フォルダー[" & thedir & "]は存在しませんので，作成します。")
            Directory.CreateDirectory(dtdir)
        End If
        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox3.Items.Add(Path.GetFileName(name))
        Next
        For Each name As String In Directory.GetFiles(dtdir)
            ComboBox4.Items.Add(Path.GetFileName(name))
        Next
    End Sub

    ''' <summary>
    ''' Generates questions 1 to 81 in order and stores each one's shared results at the matching
    ''' array index before the next call overwrites them.
    ''' </summary>
    Private Sub Button1_Click(sender As System.Object, e As System.EventArgs) Handles Button1.Click
        Dim siki As Integer
        siki = 1
        Do
            SikiAtai(siki)
            mondai(siki) = monst0
            moniti(siki) = miti(1)
            monstkota0(siki) = stkota0
            monstkota1(siki) = stkota1
            monstkota2(siki) = stkota2
            monkotas(siki) = mkota0
            siki = siki + 1
        Loop Until siki > 81
        ' Form102 is used through its default instance. Close disposes an open one, and Show then
        ' opens a new instance.
        Form102.Close()
        Form102.Show()
    End Sub

    ''' <summary>
    ''' Clears the six boxes that Button3_Click saves and Button4_Click loads.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As System.EventArgs) Handles Button8.Click
        TextBox1.Clear()
        TextBox2.Clear()
        TextBox3.Clear()
        TextBox4.Clear()
        TextBox5.Clear()
        TextBox6.Clear()
    End Sub

    ''' <summary>
    ''' Clears the second group of six boxes, TextBox9 to TextBox14.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As System.EventArgs) Handles Button9.Click
        TextBox9.Clear()
        TextBox10.Clear()
        TextBox11.Clear()
        TextBox12.Clear()
        TextBox13.Clear()
        TextBox14.Clear()
    End Sub
End Class
