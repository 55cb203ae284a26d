' Builds random problems for pairs of linear equations y = (slope)x + (constant) and fills the
' form's problem slots with them. HoSiki18 and HoSiki19 redraw coefficients until the crossing
' point has a small reduced solution. They then write the problem, the answer and three working
' lines into shared fields (monst0, mkota0, stkota0 to stkota2, miti(1)). SikiAtai maps a problem
' number to its generator, and each button handler copies those shared fields into the slot arrays
' right after each call, before the next call overwrites them. The other handlers save and load
' six list strings as a backslash-separated Shift_JIS file, draw one number from each list, and
' filter and move keyboard input among the text boxes.
Imports System.IO
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Labels 16 to 21 show the six numbers Button7 draws. TextBox1 to 6 take problem numbers for
    ''' Button2. TextBox9 to 14 take the lists Button7 draws from, and these are also the boxes that
    ''' are saved and loaded. ComboBox3 names the file to save and ComboBox4 the file to load.
    ''' </summary>
    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents TextBox14 As TextBox
    Friend WithEvents TextBox13 As TextBox
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox

    ''' <summary>
    ''' Per-problem slots, written at the same index after each generator call: moniti from miti(1),
    ''' monkotas from mkota0, mondai from monst0, and monstkota0 to 2 from stkota0 to 2. Indices run
    ''' 0 to 100. Button1 uses 1 to 19, and Button2 and Button7 use 1 to 6.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota0(100) As String
    Public monstkota1(100) As String
    Public monstkota2(100) As String
    ''' <summary>
    ''' Counts set by Button7 over its six problems. hireinum counts problems that left miti(10) at
    ''' 20, and Eqnum counts those that left miti(1) at 3. Both are reset to 0 at the start of each
    ''' Button7 run.
    ''' </summary>
    Public hireinum As Integer
    Public Eqnum As Integer

    ''' <summary>
    ''' Builds one problem from the lines y = nA·x + nC and y = nB·x + nD by setting the right sides
    ''' equal, so x = (nD − nC)/(nA − nB) and y = (nA·nD − nB·nC)/(nA − nB). It redraws until both
    ''' reduced denominators are below 11 and both numerators are below 20 in size. It then writes
    ''' the equations to monst0, the answers to mkota0 and the working to stkota0 to stkota2.
    ''' </summary>
    Public Sub HoSiki18()
        '手順１　数値の設定
        '手順２　計算結果の整理・仕分け
        '手順３　問題の組み立て
        syoki()
        ' The button handlers copy miti(1) into moniti for this problem. Button7 adds to Eqnum
        ' only when it is 3, so a problem from this generator is not counted there.
        miti(1) = 9
        monst(0) = "次の連立方程式を解きなさい。"
        'この問題で使う関数の宣言と設定
        Dim nA, nB, nC, nD, a, b, h, i, j As Integer
        ' [rem] is bracketed because Rem is a Visual Basic keyword. It holds the x value in the
        ' form that is substituted into stkota1.
        Dim moji, mojin, aste, astn, [rem] As String
        moji = "" : mojin = "" : aste = ""
        astn = "" : [rem] = ""
        Dim mojia, aa As String
        Dim ans As String
        Dim yj, yk, kx As String
        Dim ky1, ky2 As String
        ky1 = "" : ky2 = ""
        aste = "x" : astn = "y"
        ' The outer loop repeats the whole draw until the reduced x and y fit the size limit
        ' tested at Loop Until.
        Do
            '手順１　数値の設定
            '係数で設定
            Do
                ' nA and nB are each 1 to 9 with a random sign. They are redrawn while equal,
                ' because equal slopes make nA − nB zero and leave no single crossing point, which
                ' would give a zero denominator below.
                nA = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nA = -1 * nA
                End If
                nB = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nB = -1 * nB
                End If
            Loop Until nA <> nB
            ' nC is 1 to 29 with a random sign, so it is never 0. nD, drawn next, is −30 to 29 and
            ' can be 0, which the constant text below prints as nothing.
            nC = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                nC = -1 * nC
            End If
            nD = rnd.Next(0, 60) - 30
            ' x numerator and denominator. Example: nA = 2, nB = −1, nC = 3, nD = 9 gives a = 6, b
            ' = 3.
            a = nD - nC
            b = nA - nB
            '分数の表示調整（符号関係）
            If b < 0 Then
                ' Moving the sign onto the numerator keeps the denominator positive, so the text
                ' below needs to test only a for sign. For example a = 6, b = −3 becomes a = −6, b
                ' = 3.
                b = -1 * b
                a = -1 * a
            End If
            '通分
            '何で割るかの判定ルーチン
            i = 1
            ' i ends as the largest j up to 200 that divides both values. VB Mod keeps the sign of
            ' a, so a negative a still gives 0 when divisible. When a is 0 every j divides it, so
            ' i becomes b and the result is 0/1 (x = 0). Here |a| ≤ 58 and b ≤ 17, so the bound
            ' covers every common divisor.
            For j = 1 To 200
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            ' "/" is floating division, but i divides both values exactly, so CInt only converts
            ' back to Integer. In the example i = 3, giving a = 2, b = 1 and kx = "x=2".
            a = CInt(a / i)
            b = CInt(b / i)
            '出力ルーチン
            If b = 1 Then '分母が1の時
                '問題と解答の作成
                kx = "x=" & a.ToString
                '答えの作成
                [rem] = a.ToString
                ' [rem] goes after "×" in stkota1, so a negative whole value gets parentheses. For
                ' example x = −3 gives "2×(-3)" instead of "2×-3".
                If a < 0 Then
                    [rem] = "(" & [rem] & ")"
                End If
            Else
                ' A fraction is written as "#numerator/denominator#" with "-" in front when
                ' negative. In the negative case [rem] also carries extra characters at both ends
                ' that kx does not have.
                If a < 0 Then
                    kx = "x=" & "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    [rem] = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#Ì"
                Else : kx = "x=" & "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                    [rem] = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#"
                End If
            End If
            '手順２　計算結果の整理・仕分け(片方をx=,もう片方をy=の総和とする)
            '手順３　問題の組み立て
            i = nC * nB - nA * nD
            ' y is written with both signs flipped, as (nC·nB − nA·nD)/(nB − nA). In the example i
            ' = 3·(−1) − 2·9 = −21 and j = −3, which flip to 21/3 and reduce by 3 to 7/1. So ans =
            ' "y=7", which agrees with 2·2 + 3.
            j = nB - nA
            '分数の表示調整（符号関係）
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If
            '通分
            '何で割るかの判定ルーチン
            h = 1
            ' This is the same divisor scan with a bound of 2000. Here j ≤ 18, so no common
            ' divisor can exceed it.
            For k As Integer = 1 To 2000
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
            ' x coefficient text: −1 and 1 print as "-x" and "x", and any other value keeps its
            ' number, for example "2x". nA is never 0, so one of these cases always applies.
            Case Is < -1
                moji = nA.ToString + aste
            Case -1
                moji = "-" + aste
            Case 1
                moji = aste
            Case Is > 1
                moji = nA.ToString + aste
        End Select
        ' A positive constant gets a "+", a negative one keeps its own "-", and zero prints
        ' nothing, so "2x" followed by "+3" reads "2x+3".
        Select Case nC
            Case Is < 0
                mojia = nC.ToString
            Case 0
                mojia = ""
            Case Is > 0
                mojia = "+" + nC.ToString
        End Select
        ' This is the same coefficient text for nB. In the example nB = −1 gives "-x", and nD = 9
        ' gives "+9".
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
        Select Case nD
            Case Is < 0
                aa = nD.ToString
            Case 0
                aa = ""
            Case Is > 0
                aa = "+" + nD.ToString
        End Select
        ' In the example the equations are "y=2x+3" and "y=-x+9". In monst0, mkota0 and the
        ' working strings the "\" separates the parts.
        yj = "y=" & moji & mojia
        yk = "y=" & mojin & aa
        '問題文の作成
        monst0 = yj + "\" + yk
        mkota0 = kx + "\" + ans
        '(式を進めるとして問題と解答を先に組む)

        '計算過程の作成
        Select Case nA - nB
            ' nA − nB is the x coefficient after collecting terms. It is never 0 because of the
            ' inner draw loop. In the example 2 − (−1) = 3 gives "3x".
            Case Is < -1
                ky2 = (nA - nB).ToString + aste
            Case -1
                ky2 = "-" + aste
            Case 1
                ky2 = aste
            Case Is > 1
                ky2 = (nA - nB).ToString + aste
        End Select
        ' ky1 is nD − nC, left unreduced. In the example it is "6", so stkota0 reads
        ' "2x+3=-x+9\3x=6\x=2".
        ky1 = (nD - nC).ToString
        stkota0 = moji + mojia + "=" + mojin + aa + "\" + ky2 + "=" + ky1 + "\" + kx
        ' x is substituted into the first equation, giving "y=2×2+3" in the example. stkota2 then
        ' holds the y answer.
        stkota1 = "y=" + nA.ToString + "×" + [rem] + mojia
        stkota2 = ans
    End Sub

    ''' <summary>
    ''' Works like HoSiki18, but with fractional slopes and constants: y = (nA/nL)x + nC/nN and y =
    ''' (nB/nM)x + nD/nO. Each fraction is reduced when drawn. x and y come from cross-multiplied
    ''' numerators and denominators under the same size limit. The working multiplies both sides by
    ''' kC from Smallbai before collecting x.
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
            ' Draws the two slopes nA/nL and nB/nM and repeats while nA·nM = nB·nL, which is when
            ' the slopes are equal. Equal slopes would make the x denominator below zero.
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
                ' Reduces nA/nL. Since |nA| ≤ 9, a scan up to 10 finds the full common divisor.
                ' For example −4/6 becomes −2/3: −4 Mod 3 is −1, so 3 is skipped, and 2 divides
                ' both.
                b = nL
                i = 1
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
            ' nC is 1 to 9 with a random sign, so it is never 0. It is reduced against nN (1 to
            ' 10) the same way.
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
            ' nD is −10 to 10 and can be 0. Then every j divides it and the scan turns 0/nO into
            ' 0/1, for example 0/6 into 0/1, so later steps see nO = 1.
            b = nO
            i = 1
            For j = 1 To 10
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            nD = CInt(a / i)
            nO = CInt(b / i)
            '通分
            a = (nD * nN - nC * nO) * nM * nL
            b = (nA * nM - nB * nL) * nO * nN
            '分数の表示調整（符号関係)
            If b < 0 Then
                ' As in HoSiki18, the denominator is kept positive and the sign carried by the
                ' numerator.
                b = -1 * b
                a = -1 * a
            End If
            '通分
            '何で割るかの判定ルーチン
            i = 1
            ' The first scan removes only the largest common divisor up to 200, and the second
            ' scan up to 100 removes a factor that may be left. For example a = 0, b = 900: the
            ' first scan picks 180 and leaves 0/5, and the second picks 5 and leaves 0/1.
            For j = 1 To 200
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            a = CInt(a / i)
            b = CInt(b / i)
            i = 1
            For j = 1 To 100
                If a Mod j = 0 And b Mod j = 0 Then
                    i = j
                End If
            Next j
            a = CInt(a / i)
            b = CInt(b / i)
            ' Same formatting as HoSiki18. ab plays the part of [rem] and is substituted after "×"
            ' in stkota1.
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
                    ab = "Í-#" + Math.Abs(a).ToString + "/" + b.ToString + "#Ì"
                Else
                    kx = "x=" + "#" + Math.Abs(a).ToString + "/" + b.ToString + "#"
                    ab = "#" + Math.Abs(a).ToString + "/" + b.ToString + "#"
                End If
            End If
            '手順２　計算結果の整理・仕分け(片方をy=,もう片方をy=の総和とする)
            i = nC * nB * nL * nO - nA * nD * nM * nN
            j = (nB * nL - nA * nM) * nO * nN
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If
            h = 1
            ' Same two-pass reduction as for x, with bounds 200 and then 100.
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
            ' With denominator 1 the coefficient prints as an integer, with the ±1 shortcuts.
            ' Otherwise it prints as "#|nA|/nL#x" with "-" in front when negative, and the ±1
            ' shortcut does not apply. The example gives "#1/2#x", so yj = "y=#1/2#x+1".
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
                        moji = "-#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#" + aste
                    Case Else
                        moji = "#" & Math.Abs(nA).ToString & "/" & nL.ToString & "#" + aste
                End Select
        End Select
        ' Constants print as plain signed integers, or as "+#n/d#" and "-#n/d#", and 0 prints
        ' nothing. nC is never 0 here, but nD can be.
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
        ' "/" makes this a Double, so Select Case compares the floating quotient. The ±1 cases
        ' print "-x" and "x".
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
        ' The first side's constant nC·kC/nN is reduced by a scan up to 10, then printed as "+n",
        ' "-n", "+#n/d#" or "-#n/d#".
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
        ' When nD is 0, e is 0 and f is 1 because nO was reduced to 1 earlier. Neither branch of
        ' the f = 1 test then fires, so ky2 stays "" and the second side shows only its x term.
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
        ' The collected x coefficient is the first side's coefficient minus the second side's. The
        ' ±1 shortcuts apply as before.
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

        ' Builds the slope text followed by "×" for the substitution line. The example gives
        ' "#1/2#×", so stkota1 = "y=#1/2#×2+1".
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
    ''' Maps a problem number to its generator: 1 to 81 call Siki1 to Siki81, 201 to 208 call
    ''' MoSiki1 to 8, and 301 to 319 call HoSiki1 to 19.
    ''' </summary>
    Public Sub SikiAtai(ByVal num As Integer)

        ' Any other number, such as 0 from an empty Button7 list, calls nothing. monst0, the stk
        ' fields and miti keep whatever the previous call left.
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
    ''' Fills slots 1 to 19 with one problem of each simultaneous-equation type (SikiAtai 301 to
    ''' 319), then opens Form106, which lists them.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim i As Integer
        For i = 1 To 19
            ' Each SikiAtai call overwrites the shared fields, so they are copied into slot i
            ' before the next number runs.
            SikiAtai(300 + i)
            mondai(i) = monst0
            moniti(i) = miti(1)
            monstkota0(i) = stkota0
            monstkota1(i) = stkota1
            monstkota2(i) = stkota2
            monkotas(i) = mkota0
        Next
        ' Close comes before Show, so a Form106 that is already open is closed and opened again
        ' after the slots change.
        Form106.Close()
        Form106.Show()
    End Sub

    ''' <summary>
    ''' Saves the six list boxes to the file named in ComboBox3, as one string with the six fields
    ''' separated by "\".
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim fn1 As String = TextBox9.Text
        Dim fn2 As String = TextBox10.Text
        Dim fn3 As String = TextBox11.Text
        Dim fn4 As String = TextBox12.Text
        Dim fn5 As String = TextBox13.Text
        Dim fn6 As String = TextBox14.Text
        ' There are always five separators, even for empty boxes. For example "1,2", "3^5" and
        ' four empty boxes give "1,2\3^5\\\\". Button6 splits on the same character, so the fields
        ' load back correctly as long as none contains a backslash.
        Dim kako = fn1 & "\" & fn2 & "\" & fn3 & "\" & fn4 & "\" & fn5 & "\" & fn6

        Dim stWr As StreamWriter = Nothing

        ' GetFullPath resolves the relative folder against the current working directory. The
        ' folder is created before the file name is checked, so it may be created even when
        ' nothing is saved.
        Dim sDFiles As String = System.IO.Path.GetFullPath(".\data\2RRmon\")
        Dim sDName As String = sDFiles

        If Not System.IO.Directory.Exists(sDName) Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" &
                sDName & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(sDFiles)
        End If

        ' With no file name the handler stops after the message and writes nothing.
        If ComboBox3.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If

        Try
            ' False overwrites any existing file. Shift_JIS matches the encoding Button6 reads
            ' with.
            stWr = New StreamWriter(
                sDFiles & ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

            stWr.Write(kako)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            ' The Finally block closes the writer whether or not Write succeeded. stWr stays
            ' Nothing when the constructor itself failed.
            If Not stWr Is Nothing Then
                stWr.Close()
                stWr.Dispose()
            End If
        End Try
    End Sub


    ''' <summary>
    ''' Loads a file written by Button5 from the same folder and puts its six fields back into
    ''' TextBox9 to 14.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim stRd As StreamReader = Nothing

        Dim sDFiles As String = System.IO.Path.GetFullPath(".\data\2RRmon\")

        Dim kako As String

        If ComboBox4.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        End If
        kako = ""

        ' The name in ComboBox4 is appended directly to the folder path.
        sDFiles = sDFiles & ComboBox4.Text
        Try
            stRd = New StreamReader(sDFiles, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim str As String
            str = stRd.ReadToEnd()
            kako = str
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally
            If Not (stRd Is Nothing) Then
                stRd.Close()
                stRd.Dispose()
            End If
        End Try

        Dim core2 As Integer
        Dim coma0 As String
        Dim fn1, fn2, fn3, fn4, fn5, fn6 As String

        fn1 = ""
        fn2 = ""
        fn3 = ""
        fn4 = ""
        fn5 = ""
        fn6 = ""

        coma0 = kako
        coma0 = coma0.Replace("\", "")
        ' Counts separators by removing them and comparing lengths. Only exactly five splits into
        ' six fields: "1,2\3^5\\\\" gives fn1 = "1,2", fn2 = "3^5" and empty strings for the rest.
        ' Any other count leaves all six fields "" and clears the boxes.
        If kako.Length - coma0.Length = 5 Then

            core2 = kako.IndexOf("\")
            fn1 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn2 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn3 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn4 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn5 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            fn6 = kako

        End If

        TextBox9.Text = fn1
        TextBox10.Text = fn2
        TextBox11.Text = fn3
        TextBox12.Text = fn4
        TextBox13.Text = fn5
        TextBox14.Text = fn6
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '直接入力ボタン

        Dim modty(6) As Integer


        ' An empty or non-numeric box gets the message, and no problems are built. The KeyPress
        ' filter limits typed input to digits.
        If Not Integer.TryParse(TextBox1.Text, modty(1)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox2.Text, modty(2)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox3.Text, modty(3)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox4.Text, modty(4)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox5.Text, modty(5)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox6.Text, modty(6)) Then System.Windows.Forms.MessageBox.Show("301～319の数字を入力して下さい。") : Exit Sub

        ' ik walks slots 1 to 6 through the GoTo loop. Each box's number goes through SikiAtai and
        ' its result is stored in slot ik.
        Dim ik As Integer

        ik = 1
Retry1:

        SikiAtai(modty(ik))

        mondai(ik) = monst0
        moniti(ik) = miti(1)
        monstkota0(ik) = stkota0
        monstkota1(ik) = stkota1
        monstkota2(ik) = stkota2
        monkotas(ik) = mkota0
        ' Resetting miti(1) means that a number SikiAtai does not map stores 0 in moniti instead
        ' of the previous problem's value. The other slot fields still hold the earlier strings.
        miti(1) = 0

        ik = ik + 1
        If ik < 7 Then GoTo Retry1

        ' As in Button1, closing first makes Form107 open again for the new slots.
        Form107.Close()
        Form107.Show()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        'ランダム方式で入力

        Dim rkar As String

        Dim core2 As Integer  'カンマ検索用（カウント）
        Dim coma0, coma1 As String
        Dim coma2, coma3, coma4 As Integer
        Dim hpos As Integer
        Dim hajime, owari As String '指定範囲の開始文字列・終了文字列
        Dim sente1(300) As Integer: Dim ksen As Integer = 0 '指定範囲のランダム用数値
        Dim sente2 As Integer: Dim hval, kval, lval As Double : Dim simo As Integer
        Dim ksente(6) As Integer
        Dim ik As Integer

        rkar = ""
        ' An empty box leaves core2 at 0. Random.Next(1, 2) returns 1 and sente1(1) is zero, so
        ' that problem number becomes 0.
        coma0 = TextBox9.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        ' core2 starts as the comma count, and each range adds its end minus its start, so it ends
        ' one below the number of values listed. For 3,5,8^12 the two commas plus 12 - 8 give
        ' core2 = 6, while seven values (3,5,8,9,10,11,12) are stored. The draw therefore runs
        ' from 1 to core2 + 1, so the last value listed can come too.
        core2 = coma0.Length - coma1.Length
        ksen = 0
        ' Each pass takes the text before the first comma as one item and cuts it off. When no
        ' comma is left (coma4 < 0), the remaining text is the last item. An item is either one
        ' number or a range "a^b". A comma at position 0 also ends the loop.
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    ' hajime and owari are strings. CInt compares them as numbers and swaps them
                    ' when reversed, so "12^8" is treated as 8 to 12. Each integer in the range
                    ' then goes into the next slot, so 8^12 stores 8, 9, 10, 11, 12.
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    ' A single number goes into the next free slot.
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            ' The last item is handled the same way, but its range bounds are parsed with
            ' Integer.Parse before being stored as strings.
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        ' The last single number goes into slot core2 + 1, which for a list of
                        ' plain numbers and ranges is the next free slot. For "3,5,7", core2 is 2,
                        ' so 7 lands in slot 3 after 3 and 5.
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        ' Random.Next excludes its upper bound, so the slot is 1 to core2 + 1. "3,5,7" gives slots
        ' 1 to 3, each equally likely.
        sente2 = rnd.Next(1, core2 + 2)
        ksente(1) = sente1(sente2)
        rkar = ""

        ' Clearing makes slot 1 zero before the next box is parsed. An empty box therefore draws
        ' 0, as it does for the first box, instead of a value left by the previous list.
        For ik = 0 To 100
            sente1(ik) = 0
        Next

        ' The next five blocks repeat the same parse and draw for TextBox10 to TextBox14, storing
        ' the picks in ksente(2) to ksente(6).
        coma0 = TextBox10.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 2)
        ksente(2) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox11.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 2)
        ksente(3) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox12.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 2)
        ksente(4) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox13.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 2)
        ksente(5) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox14.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    If CInt(hajime) > CInt(owari) Then owari = hajime : hajime = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 2)
        ksente(6) = sente1(sente2)

        ' The picks stay visible until a key is pressed in any list box, which clears them.
        Label16.Text = ksente(1)
        Label17.Text = ksente(2)
        Label18.Text = ksente(3)
        Label19.Text = ksente(4)
        Label20.Text = ksente(5)
        Label21.Text = ksente(6)

        ' Both counters start at 0 for this batch of six problems.
        hireinum = 0
        Eqnum = 0
        ik = 1
Retry3:
        SikiAtai(ksente(ik))

        ' miti(10) is reset after each problem, so a value left by one generator is not counted
        ' again for the next.
        If miti(10) = 20 Then hireinum = hireinum + 1
        miti(10) = 0
        If miti(1) = 3 Then Eqnum = Eqnum + 1

        mondai(ik) = monst0
        moniti(ik) = miti(1)
        monstkota0(ik) = stkota0
        monstkota1(ik) = stkota1
        monstkota2(ik) = stkota2
        monkotas(ik) = mkota0
        ' As in Button2, the reset makes an unmapped number such as 0 store 0 in moniti.
        miti(1) = 0

        ik = ik + 1
        If ik < 7 Then GoTo Retry3

        Form107.Close()
        Form107.Show()
    End Sub

    ''' <summary>
    ''' Only digits and Backspace get through. Handled = True drops any other typed character, so a
    ''' "-" cannot be typed.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox4.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Left and Right move focus around TextBox1 to 6 in a ring: Left from TextBox1 goes to
    ''' TextBox6, and Right from TextBox6 goes back to TextBox1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox6.Focus()
            Case Keys.Right
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox1.Focus()
            Case Keys.Right
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox2.Focus()
            Case Keys.Right
                TextBox4.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox3.Focus()
            Case Keys.Right
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox4.Focus()
            Case Keys.Right
                TextBox6.Focus()
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox5.Focus()
            Case Keys.Right
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' The list boxes accept digits, comma, "^" and Backspace, which are the characters Button7's
    ''' parser splits on.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress, TextBox10.KeyPress, TextBox9.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso
            e.KeyChar <> ","c AndAlso e.KeyChar <> "^"c Then

            e.Handled = True
        End If
        ' The labels are cleared on every key press, even a rejected one, so the old picks are not
        ' shown beside a list that is being edited.
        Label16.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label20.Text = ""
        Label21.Text = ""
    End Sub

    ''' <summary>
    ''' Up and Down move focus around TextBox9 to 14 in a ring: Down from TextBox14 goes to
    ''' TextBox9, and Up from TextBox9 goes to TextBox14.
    ''' </summary>
    Private Sub TextBox14_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub

    Private Sub TextBox13_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox13.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TextBox14.Focus()
        End Select
    End Sub

    Private Sub TextBox12_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TextBox13.Focus()
        End Select
    End Sub

    Private Sub TextBox11_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub
End Class
