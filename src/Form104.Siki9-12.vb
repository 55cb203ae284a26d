' Builds four randomized drills that expand a constant times a two-term linear expression: an
' integer multiplier written before the bracket (Siki9) or after it (Siki10), and a reduced
' fraction before it (Siki11, Siki12). Each routine calls syoki, sets miti(1) and the prompt in
' monst(0), then writes the problem to monst0, the simplified answer to mkota0 and the working
' lines to stkota0, stkota1 and stkota2. These are form fields shared with the rest of Form104.
' Fractions are written as #numerator/denominator#, with a minus for a negative value placed
' before the first #.
Imports System.Math

Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    '式９　２つの式の展開
    Sub Siki9()
        ' After syoki, the routine overwrites monst(0), monst0, mkota0 and stkota0 to stkota2, so
        ' on return those fields hold only this problem.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ax, bx, cx, check, kotae As Integer
        Dim akotae, bkotae, ckotae As String
        Dim mkotae, nkotae As String
        akotae = ""
        bkotae = ""
        ckotae = ""
        mkotae = ""
        nkotae = ""
        Dim mmoji, nmoji As String
        mmoji = ""
        nmoji = ""
        Dim moji1, moji2 As String
        moji1 = ""
        moji2 = ""
        '文字設定
        check = rnd.Next(0, 10)
        ' rnd.Next(0, 10) gives 0 to 9, so x and y are chosen 8 times in 10, a and b once, and the
        ' x^ and x pair once; all four routines use the same split.
        If check >= 0 And check <= 7 Then
            mmoji = "x"
            nmoji = "y"
        ElseIf check = 8 Then
            mmoji = "a"
            nmoji = "b"
        ElseIf check = 9 Then
            mmoji = "x^"
            nmoji = "x"
        End If
        'ax,bx,cx設定
        ax = rnd.Next(1, 10)
        ' Each coefficient is 1 to 9 with a coin-flip sign, so zero never occurs. The first term
        ' carries no leading "+", and the second term always carries its sign, so the two strings
        ' join directly.
        If rnd.Next(0, 2) < 1 Then ax = -1 * ax
        bx = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then bx = -1 * bx
        cx = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then cx = -1 * cx
        ' Mapping +1 to -1 keeps cx from being the trivial multiplier. -1 is still possible and
        ' shows as a bare minus before the bracket.
        If cx = 1 Then cx = -1

        ' A coefficient of ±1 is written as only the sign and letter (for example, -1 gives "-x"),
        ' so the digit 1 never appears beside a letter.
        Select Case ax
            Case Is < -1
                akotae = ax.ToString + mmoji
            Case -1
                akotae = "-" + mmoji
            Case 1
                akotae = mmoji
            Case Is > 1
                akotae = ax.ToString + mmoji
        End Select
        Select Case bx
            Case Is < -1
                bkotae = bx.ToString + nmoji
            Case -1
                bkotae = "-" + nmoji
            Case 1
                bkotae = "+" + nmoji
            Case Is > 1
                bkotae = "+" + bx.ToString + nmoji
        End Select
        Select Case cx
            Case Is < -1
                ckotae = cx.ToString
            Case -1
                ckotae = "-"
            Case 1
                ckotae = ""
            Case Is > 1
                ckotae = cx.ToString
        End Select
        ' Example: ax=2, bx=-3, cx=-4 with letters x and y gives "-4(2x-3y)".
        monst0 = ckotae + "(" + akotae + bkotae + ")"
        '答え作成（１段目）
        '答え１
        kotae = ax * cx
        ' Both ax and cx are nonzero, so the product is never 0. In the example, ax·cx = -8 gives
        ' "-8x".
        Select Case kotae
            Case Is < -1
                mkotae = kotae.ToString + mmoji
            Case -1
                mkotae = "-" + mmoji
            Case 0
                mkotae = ""
            Case 1
                mkotae = mmoji
            Case Is > 1
                mkotae = kotae.ToString + mmoji
        End Select
        '答え２
        kotae = cx * bx
        ' In the example, cx·bx = 12, so mkota0 becomes "-8x+12y". The "Is > 0" arm only receives
        ' values above 1, because 1 is matched first.
        Select Case kotae
            Case Is < -1
                mkota0 = mkotae + kotae.ToString + nmoji
            Case -1
                mkota0 = mkotae + "-" + nmoji
            Case 0
                mkota0 = mkotae
            Case 1
                mkota0 = mkotae + "+" + nmoji
            Case Is > 0
                mkota0 = mkotae + "+" + kotae.ToString + nmoji
        End Select
        '答え作成（２段目）
        If ax < 0 Then
            nkotae = cx.ToString + "×" + "(" + akotae + ")"
        Else
            nkotae = cx.ToString + "×" + akotae
        End If

        ' A negative multiplier is bracketed. When bx=1 the coefficient is omitted, so the line
        ' shows "×y" rather than "×1y". The example gives "+(-4)×(-3y)", making stkota0
        ' "-4×2x+(-4)×(-3y)".
        If cx < 0 Then
            If bx < 0 Then
                moji2 = "+" + "(" + cx.ToString + ")" + "×" + "(" + bkotae + ")"
            Else
                moji2 = "+" + "(" + cx.ToString + ")" + "×" + bx.ToString + nmoji
                If bx = 1 Then
                    moji2 = "+" + "(" + cx.ToString + ")" + "×" + nmoji
                End If
            End If
        Else
            If bx < 0 Then
                moji2 = "+" + cx.ToString + "×" + "(" + bkotae + ")"
            Else
                moji2 = "+" + cx.ToString + "×" + bx.ToString + nmoji
                If bx = 1 Then
                    moji2 = "+" + cx.ToString + "×" + nmoji
                End If
            End If
        End If
        ' stkota2 stays empty because only one working line precedes the answer.
        stkota0 = nkotae + moji2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    '式１０　式の展開〜分数〜符号注意（符号が同じ）
    Sub Siki10()
        ' Generation and answer are the same as in Siki9; only the display puts the multiplier
        ' after the bracket.
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ax, bx, cx, check, kotae As Integer
        Dim akotae, bkotae, ckotae As String
        Dim mkotae As String
        akotae = ""
        bkotae = ""
        ckotae = ""
        mkotae = ""
        Dim mmoji, nmoji As String
        mmoji = ""
        nmoji = ""
        Dim moji1 As String
        moji1 = ""
        '文字設定
        check = rnd.Next(0, 10)
        If check >= 0 And check <= 7 Then
            mmoji = "x"
            nmoji = "y"
        ElseIf check = 8 Then
            mmoji = "a"
            nmoji = "b"
        ElseIf check = 9 Then
            mmoji = "x^"
            nmoji = "x"
        End If

        'ax,bx,cx設定
        ax = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ax = -1 * ax
        bx = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then bx = -1 * bx
        cx = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then cx = -1 * cx
        If cx = 1 Then cx = -1

        Select Case ax
            Case Is < -1
                akotae = ax.ToString + mmoji
            Case -1
                akotae = "-" + mmoji
            Case 1
                akotae = mmoji
            Case Is > 1
                akotae = ax.ToString + mmoji
        End Select
        Select Case bx
            Case Is < -1
                bkotae = bx.ToString + nmoji
            Case -1
                bkotae = "-" + nmoji
            Case 1
                bkotae = "+" + nmoji
            Case Is > 1
                bkotae = "+" + bx.ToString + nmoji
        End Select
        ' Because the multiplier follows "×", negative values are bracketed, for example "(-4)".
        ' The arm for 1 is never reached, because the line above maps 1 to -1.
        Select Case cx
            Case Is < -1
                ckotae = "(" + cx.ToString + ")"
            Case -1
                ckotae = "(-1)"
            Case 1
                ckotae = "0"
            Case Is > 1
                ckotae = cx.ToString
        End Select
        ' Example: ax=2, bx=-3, cx=-4 gives "(2x-3y)×(-4)".
        monst0 = "(" + akotae + bkotae + ")" + "×" + ckotae
        '答え作成（１段目）
        '答え１
        kotae = ax * cx
        Select Case kotae
            Case Is < -1
                mkotae = kotae.ToString + mmoji
            Case -1
                mkotae = "-" + mmoji
            Case 0
                mkotae = ""
            Case 1
                mkotae = mmoji
            Case Is > 1
                mkotae = kotae.ToString + mmoji
        End Select
        '答え２
        kotae = cx * bx
        Select Case kotae
            Case Is < -1
                mkota0 = mkotae + kotae.ToString + nmoji
            Case -1
                mkota0 = mkotae + "-" + nmoji
            Case 0
                mkota0 = mkotae
            Case 1
                mkota0 = mkotae + "+" + nmoji
            Case Is > 0
                mkota0 = mkotae + "+" + kotae.ToString + nmoji
        End Select
        '答え作成（２段目）
        stkota0 = akotae + "×" + ckotae + bkotae + "×" + ckotae
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    '式１１　式の展開〜分数〜符号注意（符号が異なる）
    Sub Siki11()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ax, bx, c1, d1, k As Integer
        Dim wrkc, wrkd, wrk As Integer
        Dim akotae1, akotae2, bkotae1 As String
        Dim nkotae As String
        akotae1 = ""
        akotae2 = ""
        bkotae1 = ""
        nkotae = ""
        Dim mmoji, nmoji As String
        mmoji = ""
        nmoji = ""
        Dim moji1, moji2 As String
        moji1 = ""
        moji2 = ""
        '文字設定
        Dim check As Integer = rnd.Next(0, 10)
        If check >= 0 And check <= 7 Then
            mmoji = "x"
            nmoji = "y"
        ElseIf check = 8 Then
            mmoji = "a"
            nmoji = "b"
        ElseIf check = 9 Then
            mmoji = "x^"
            nmoji = "x"
        End If
        '係数設定
        '文字
        ax = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then ax = -1 * ax
        bx = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then bx = -1 * bx
        '式
        Select Case ax
            Case Is < -1
                akotae1 = ax.ToString + mmoji
            Case -1
                akotae1 = "-" + mmoji
            Case 1
                akotae1 = mmoji
            Case Is > 1
                akotae1 = ax.ToString + mmoji
        End Select
        Select Case bx
            Case Is < -1
                bkotae1 = bx.ToString + nmoji
            Case -1
                bkotae1 = "-" + nmoji
            Case 1
                bkotae1 = "+" + nmoji
            Case Is > 1
                bkotae1 = "+" + bx.ToString + nmoji
        End Select
        '分数
        Do
            c1 = rnd.Next(1, 10)
            d1 = rnd.Next(1, 10)
            wrkc = c1
            wrkd = d1
            wrk = 1
            ' Finds the greatest common divisor by scanning k from 1 to 10 and keeping the last k
            ' that divides both values. The denominator is at most 9, so the scan covers every
            ' common divisor. Dividing with "/" yields a Double, but the result is exact because
            ' wrk divides both values.
            For k = 1 To 10
                If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                    wrk = k
                End If
            Next
            wrkc = wrkc / wrk
            wrkd = wrkd / wrk
        Loop Until wrkd <> 1

        ' The sign is applied after the loop, and the fraction is reduced again into c1 and d1. A
        ' negative value with zero remainder still passes the Mod test, so -4/8 is stored as -1/2.
        If rnd.Next(0, 2) < 1 Then c1 = -1 * c1
        wrkc = c1
        wrkd = d1
        wrk = 1
        For k = 1 To 10
            If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                wrk = k
            End If
        Next
        wrkc = wrkc / wrk
        wrkd = wrkd / wrk
        c1 = wrkc
        d1 = wrkd
        ' A negative fraction is written as "-#n/d#". moji2 is the copy used in the working line;
        ' a negative one is placed between the Í and Ì characters.
        If d1 = 1 Then
            akotae2 = c1.ToString
        Else
            If c1 < 0 Then
                akotae2 = "-#" + Abs(c1).ToString + "/" + d1.ToString + "#"
                moji2 = "Í" + akotae2 + "Ì"
            Else
                akotae2 = "#" + Abs(c1).ToString + "/" + d1.ToString + "#"
                moji2 = akotae2
            End If

        End If
        ' Example: c1=-2, d1=3, ax=3, bx=-1 gives "-#2/3#(3x-y)".
        monst0 = akotae2 + "(" + akotae1 + bkotae1 + ")"

        '答え作成（１段目）
        '文字
        wrkc = ax * c1
        wrkd = d1
        wrk = 1
        For k = 1 To 10
            If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                wrk = k
            End If
        Next
        wrkc = wrkc / wrk
        wrkd = wrkd / wrk

        ' A whole number uses the integer format. Otherwise the fraction is placed before the
        ' letter, with its sign outside the # marks.
        If wrkd = 1 Then
            Select Case wrkc
                Case Is < -1
                    mkota0 = wrkc.ToString + mmoji
                Case -1
                    mkota0 = "-" + mmoji
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = mmoji
                Case Is > 1
                    mkota0 = wrkc.ToString + mmoji
            End Select
        Else
            If wrkc < 0 Then
                mkota0 = "-#" + Abs(wrkc).ToString + "/" + wrkd.ToString + "#" + mmoji
            Else
                mkota0 = "#" + Abs(wrkc).ToString + "/" + wrkd.ToString + "#" + mmoji
            End If
            If wrkc = 0 Then
                mkota0 = ""
            End If
        End If

        '数式
        wrkc = bx * c1
        wrkd = d1
        wrk = 1
        For k = 1 To 10
            If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                wrk = k
            End If
        Next
        wrkc = wrkc / wrk
        wrkd = wrkd / wrk


        If wrkd = 1 Then
            Select Case wrkc
                Case Is < -1
                    mkota0 = mkota0 + wrkc.ToString + nmoji
                Case -1
                    mkota0 = mkota0 + "-" + nmoji
                Case 0
                    mkota0 = mkota0
                Case 1
                    mkota0 = mkota0 + "+" + nmoji
                Case Is > 1
                    mkota0 = mkota0 + "+" + wrkc.ToString + nmoji
            End Select
        Else
            If wrkc < 0 Then
                mkota0 = mkota0 + "-#" + Abs(wrkc).ToString + "/" + wrkd.ToString + "#" + nmoji
            Else
                mkota0 = mkota0 + "+#" + Abs(wrkc).ToString + "/" + wrkd.ToString + "#" + nmoji
            End If
            If wrkc = 0 Then
                mkota0 = mkota0
            End If
        End If
        ' Falls back to "0" if both terms came out empty.
        If mkota0 = "" Then
            mkota0 = "0"
        End If
        '答え作成（２段目）
        If ax < 0 Then
            akotae1 = "(" + akotae1 + ")"
        Else
            akotae1 = akotae1
        End If
        If bx < 0 Then
            bkotae1 = "(" + bkotae1 + ")"
        Else
            bkotae1 = bkotae1.Replace("+", "")
        End If

        stkota0 = akotae2 + "×" + akotae1 + "+" + moji2 + "×" + bkotae1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    '式１２　式の展開〜分数〜符号注意(符号が異なる）
    Sub Siki12()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim ax, c1, c2, c3, d1, bx, k As Integer
        Dim wrkc, wrkd, wrk As Integer
        Dim akotae1, akotae2, bkotae1, bkotae2 As String
        Dim nkotae, nmoji1 As String
        akotae1 = ""
        akotae2 = ""
        bkotae1 = ""
        bkotae2 = ""
        nkotae = ""
        nmoji1 = ""
        Dim mmoji, nmoji As String
        mmoji = ""
        nmoji = ""
        Dim moji1 As String
        moji1 = ""
        '文字設定
        Dim check As Integer = rnd.Next(0, 10)
        If check >= 0 And check <= 7 Then
            mmoji = "x"
            nmoji = "y"
        ElseIf check = 8 Then
            mmoji = "a"
            nmoji = "b"
        ElseIf check = 9 Then
            mmoji = "x^"
            nmoji = "x"
        End If
        '係数設定
        '文字
        Do
            ax = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            bx = ax * rnd.Next(2, 7)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            Select Case ax
                Case Is < -1
                    akotae1 = ax.ToString + mmoji
                Case -1
                    akotae1 = "-" + mmoji
                Case 1
                    akotae1 = mmoji
                Case Is > 1
                    akotae1 = ax.ToString + mmoji
            End Select
            ' bkotae1 and nmoji1 keep copies of the original two terms, because akotae1 and
            ' bkotae2 are reused later for the answer.
            bkotae1 = akotae1
            Select Case bx
                Case Is < -1
                    bkotae2 = bx.ToString + nmoji
                Case -1
                    bkotae2 = "-" + nmoji
                Case 1
                    bkotae2 = "+" + nmoji
                Case Is > 1
                    bkotae2 = "+" + bx.ToString + nmoji
            End Select
            nmoji1 = bkotae2
            '分数
            Do
                c1 = rnd.Next(1, 10)
                d1 = rnd.Next(1, 10)
                wrkc = c1
                wrkd = d1
                wrk = 1
                For k = 1 To 10
                    If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                        wrk = k
                    End If
                Next
                wrkc = wrkc / wrk
                wrkd = wrkd / wrk
            Loop Until wrkd <> 1

            If rnd.Next(0, 2) < 1 Then c1 = -1 * c1
            wrkc = c1
            wrkd = d1
            wrk = 1
            For k = 1 To 10
                If (wrkc Mod k = 0) And (wrkd Mod k = 0) Then
                    wrk = k
                End If
            Next
            wrkc = wrkc / wrk
            wrkd = wrkd / wrk
            c1 = wrkc
            d1 = wrkd
        Loop Until bx Mod d1 = 0

        If d1 = 1 Then
            akotae2 = c1.ToString
        Else
            If c1 < 0 Then
                akotae2 = "-#" + Abs(c1).ToString + "/" + d1.ToString + "#"
            Else
                akotae2 = "#" + Abs(c1).ToString + "/" + d1.ToString + "#"
            End If

        End If
        ' Example: ax=2, bx=-6, c1=-2, d1=3 gives "-#2/3#(2x-6y)".
        monst0 = akotae2 + "(" + akotae1 + nmoji1 + ")"
        '答え作成（１段目）
        c2 = ax * c1
        c3 = bx * c1
        wrkd = d1
        wrk = 1
        For k = 1 To 10
            If (c2 Mod k = 0) And (wrkd Mod k = 0) And (c3 Mod k = 0) Then
                wrk = k
            End If
        Next
        c2 = c2 / wrk
        c3 = c3 / wrk
        wrkd = wrkd / wrk

        '文字
        Select Case c2
            Case Is < -1
                akotae1 = c2.ToString + mmoji
            Case -1
                akotae1 = "-" + mmoji
            Case 1
                akotae1 = mmoji
            Case Is > 1
                akotae1 = c2.ToString + mmoji
        End Select
        '数式
        Select Case c3
            Case Is < -1
                bkotae2 = c3.ToString + nmoji
            Case -1
                bkotae2 = "-" + nmoji
            Case 1
                bkotae2 = "+" + nmoji
            Case Is > 1
                bkotae2 = "+" + c3.ToString + nmoji
        End Select
        mkota0 = akotae1 + bkotae2
        ' The example gives "#-4x+12y/3#". When the denominator reduces to 1 the answer is left
        ' bare: ax=3, bx=6, c1=2, d1=3 gives 6, 12 and 3, which divide by 3 to "2x+4y".
        If wrkd = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" + mkota0 + "/" + wrkd.ToString + "#"
        End If
        If mkota0 = "" Then
            mkota0 = "0"
        End If

        '答え作成（２段目）
        stkota0 = "#" + c1.ToString + "(" + bkotae1 + nmoji1 + ")/" + d1.ToString + "#"
        If c1 = -1 Then
            stkota0 = "#-(" + bkotae1 + nmoji1 + ")/" + d1.ToString + "#"
        End If
        If c1 = 1 Then
            stkota0 = "#" + bkotae1 + nmoji1 + "/" + d1.ToString + "#"
        End If

        '数式
        '文字
        If c1 * ax < -1 Then
            akotae1 = (c1 * ax).ToString + mmoji
        ElseIf c1 * ax = -1 Then
            akotae1 = "-" + mmoji
        ElseIf c1 * ax = 1 Then
            akotae1 = mmoji
        ElseIf c1 * ax > 1 Then
            akotae1 = (c1 * ax).ToString + mmoji
        End If
        If c1 * bx < -1 Then
            bkotae2 = (c1 * bx).ToString + nmoji
        ElseIf c1 * bx = -1 Then
            bkotae2 = "-" + nmoji
        ElseIf c1 * bx = 1 Then
            bkotae2 = "+" + nmoji
        ElseIf c1 * bx > 1 Then
            bkotae2 = "+" + (c1 * bx).ToString + nmoji
        End If

        '答え（最終）
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""
        Else
            stkota1 = "#" + akotae1 + bkotae2 + "/" + d1.ToString + "#"
            If stkota1 = mkota0 Then
                stkota2 = ""
            Else
                stkota2 = mkota0
            End If

        End If

        ' When c1=1 the unreduced numerator equals the original bracket. The middle line is
        ' therefore dropped, and the answer follows the first working line unless it equals it.
        If c1 = 1 Then
            stkota0 = "#" + bkotae1 + nmoji1 + "/" + d1.ToString + "#"
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        End If

    End Sub

End Class
