' Three exercise generators each build a random product of three terms and its answer, and store
' them in form-level fields. Each one calls syoki(), sets miti(1) and the prompt monst(0), and
' picks the letters x, y, z (for 8 of 9 draws) or a, b, c. It then draws signed numerator and
' positive denominator pairs, and draws again until the fully reduced product has a numerator
' below 100 in magnitude and a denominator below 100. Each pair is reduced and written as a term,
' and the three terms are joined by "×" in one of six random orders into monst0. The reduced
' product becomes mkota0, copied to stkota1; stkota0 gets an unreduced step form, and stkota2 is
' cleared.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' The three terms carry t0, str1 and str2 once each, so the answer holds each letter once.
    ''' kyuu, kyuu1 and kyuu2 are scratch values for reducing fractions, and yousuu serves both as
    ''' the letter draw and as the loop counter.
    ''' </summary>
    Public Sub Siki52()
        Dim yousuu, mona, monb, monc, mond, sina, sinb, sinc, sine, kyuu, kyuu1, kyuu2 As Integer 'kyuuは約分に使用
        Dim t0 As String = ""
        Dim t1 As String = ""
        Dim t2 As String = ""
        Dim str1, str2 As String
        Dim mkota As String = ""
        str1 = ""
        str2 = ""
        Dim stsuu As String = ""
        Dim tex1 As String = ""
        Dim tex2 As String = ""
        Dim stsuu1 As String = ""
        Dim stsuu2 As String = ""
        Dim stsuu3 As String = ""
        Dim stsuu4 As String = ""

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '変数：乱数t0
        '変数の種類を設定

        yousuu = rnd.Next(0, 9)

        ' rnd.Next(0, 9) gives 0 to 8, so 0–7 pick x, y, z and 8 picks a, b, c; the two branches
        ' cover every possible value, so the letters are never left empty.
        If 0 <= yousuu And yousuu <= 7 Then
            t0 = "x"
            str1 = "y"
            str2 = "z"
        ElseIf yousuu = 8 Then
            t0 = "a"
            str1 = "b"
            str2 = "c"
        End If

        '各変数に乱数を発生
        Do
            ' Numerators are 1 to 9 with a coin-flip sign (rnd.Next(0, 2) is 0 or 1), and
            ' denominators are 1 to 9 and never negative. So zero never appears, which the Mod
            ' tests and the sign cases below rely on.
            mona = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                mona = -1 * mona
            End If
            sina = rnd.Next(1, 10)
            monb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monb = -1 * monb
            End If
            sinb = rnd.Next(1, 10)
            monc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monc = -1 * monc
            End If
            sinc = rnd.Next(1, 10)


            '一問目の答えを求め簡単な形にする
            kyuu = mona * monb * monc
            ' Example: -6/4, 3/2 and 5/9 multiply to -90/72, whose largest common divisor 18 gives
            ' -5/4.
            kyuu1 = sina * sinb * sinc
            kyuu2 = 1
            ' The loop keeps the largest divisor up to 1000 that divides both parts; the product
            ' here is at most 9·9·9 = 729 in size, so that is the true greatest common divisor.
            ' VB's Mod keeps the dividend's sign, so a negative numerator still gives 0 when it
            ' divides evenly.
            For yousuu = 1 To CInt(1000)
                If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                    kyuu2 = yousuu
                End If
            Next
            ' "/" yields a Double that is converted back to Integer; kyuu2 divides both parts, so
            ' the quotient is exact and no rounding takes place.
            kyuu = kyuu / kyuu2
            kyuu1 = kyuu1 / kyuu2
        Loop While Math.Abs(kyuu) >= 100 Or kyuu1 >= 100

        ' Each factor is reduced on its own; both parts are at most 9, so divisors up to 10 are
        ' enough. Example: -6/4 keeps divisor 2 and becomes -3/2.
        kyuu = mona
        kyuu1 = sina
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mona = kyuu / kyuu2
        sina = kyuu1 / kyuu2

        ' With denominator 1 the coefficient is an integer: -1 and 1 leave only the sign or the
        ' bare letter, and other negatives are bracketed so they can follow "×". Otherwise the
        ' magnitude goes in "#num/den#" before the letter, and a negative fraction gets "-" and is
        ' wrapped in the Í…Ì pair.
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    mkota = "(" + mona.ToString + t0 + ")"
                Case -1
                    mkota = "(-" + t0 + ")"
                Case 1
                    mkota = t0
                Case Is > 1
                    mkota = mona.ToString + t0
            End Select
        Else
            If mona < 0 Then
                mkota = "Í-" + "#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0 + "Ì"
            Else
                mkota = "#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0
            End If
        End If

        ' The second factor is reduced and written the same way, with letter str1, into t2.
        kyuu = monb
        kyuu1 = sinb
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monb = kyuu / kyuu2
        sinb = kyuu1 / kyuu2

        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    t2 = "(" + monb.ToString + str1 + ")"
                Case -1
                    t2 = "(-" + str1 + ")"
                Case 1
                    t2 = str1
                Case Is > 1
                    t2 = monb.ToString + str1
            End Select
        Else
            If monb < 0 Then
                t2 = "Í-" + "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1 + "Ì"
            Else
                t2 = "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1
            End If
        End If


        ' The third factor follows the same steps, with letter str2, into stsuu.
        kyuu = monc
        kyuu1 = sinc
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monc = kyuu / kyuu2
        sinc = kyuu1 / kyuu2


        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu = "(" + monc.ToString + str2 + ")"
                Case -1
                    stsuu = "(-" + str2 + ")"
                Case 1
                    stsuu = str2
                Case Is > 1
                    stsuu = monc.ToString + str2
            End Select
        Else
            If monc < 0 Then
                stsuu = "Í-" + "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + str2 + "Ì"
            Else
                stsuu = "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + str2
            End If
        End If


        '選択肢作成（一問目）

        Select Case rnd.Next(0, 6)
            ' rnd.Next(0, 6) yields 0 to 5, and each Case is one of the six orders of the three
            ' terms, so monst0 is always assigned.
            Case 0
                monst0 = mkota + "×" + t2 + "×" + stsuu
            Case 1
                monst0 = mkota + "×" + stsuu + "×" + t2
            Case 2
                monst0 = t2 + "×" + mkota + "×" + stsuu
            Case 3
                monst0 = t2 + "×" + stsuu + "×" + mkota
            Case 4
                monst0 = stsuu + "×" + t2 + "×" + mkota
            Case 5
                monst0 = stsuu + "×" + mkota + "×" + t2
        End Select

        '各要素を約分した状態で分子をまとめる＝一問目の答え
        kyuu = mona * monb * monc
        ' The product of the reduced factors has the same value as the product checked in the draw
        ' loop, so it reduces to the same fraction under 100. Example: -3/2 × 3/2 × 5/9 = -45/36,
        ' divisor 9, giving -5/4.
        kyuu1 = sina * sinb * sinc
        kyuu2 = 1
        For yousuu = 1 To CInt(1000)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mond = kyuu / kyuu2
        sine = kyuu1 / kyuu2
        'ここまで

        If sine = 1 Then
            ' For a whole-number answer, -1 becomes "-" and 1 becomes empty so that the letters
            ' stand alone. A fraction such as -5/4 becomes "-#5/4#".
            Select Case mond
                Case Is < -1
                    t1 = mond.ToString
                Case -1
                    t1 = "-"
                Case 1
                    t1 = ""
                Case Is > 1
                    t1 = mond.ToString
            End Select
        Else
            If mond < 0 Then
                t1 = "-" + "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            Else
                t1 = "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            End If
        End If


        ' The answer is the coefficient followed by the three letters, e.g. "-#5/4#xyz".
        mkota0 = t1 + t0 + str1 + str2

        ' The step form writes the unreduced product as one fraction. stsuu1–stsuu3 hold the
        ' numerators, each followed by "× ", and tex1, tex2 and stsuu4 hold the denominators. A
        ' numerator of 1 and a denominator of 1 are left out.
        tex1 = ""
        tex2 = ""
        stsuu1 = ""
        stsuu2 = ""
        stsuu3 = ""
        stsuu4 = ""

        ' Example: mona -3 over sina 2 gives stsuu1 "(-3)× " and tex1 "2× ".
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    stsuu1 = "(" + mona.ToString + ")" + "× "
                Case -1
                    stsuu1 = "(-1)" + "× "
                Case 1
                    stsuu1 = ""
                Case Is > 1
                    stsuu1 = mona.ToString + "× "
            End Select
            tex1 = ""
        Else
            If mona < 0 Then
                stsuu1 = "(" + mona.ToString + ")" + "× "
            Else
                stsuu1 = mona.ToString + "× "
                If mona = 1 Then
                    stsuu1 = ""
                End If
            End If
            tex1 = sina.ToString + "× "
        End If

        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    stsuu2 = "(" + monb.ToString + ")" + "× "
                Case -1
                    stsuu2 = "(-1)" + "× "
                Case 1
                    stsuu2 = ""
                Case Is > 1
                    stsuu2 = monb.ToString + "× "
            End Select
            tex2 = ""
        Else
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")" + "× "
            Else
                stsuu2 = monb.ToString + "× "
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
            tex2 = sinb.ToString + "× "
        End If


        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu3 = "(" + monc.ToString + ")" + "× "
                Case -1
                    stsuu3 = "(-1)" + "× "
                Case 1
                    stsuu3 = ""
                Case Is > 1
                    stsuu3 = monc.ToString + "× "
            End Select
            stsuu4 = ""
        Else
            If monc < 0 Then
                stsuu3 = "(" + monc.ToString + ")" + "× "
            Else
                stsuu3 = monc.ToString + "× "
                If monc = 1 Then
                    stsuu3 = ""
                End If
            End If
            stsuu4 = sinc.ToString
        End If


        ' When the third denominator is left out, tex2 becomes the last denominator part, so it is
        ' rewritten as the bare sinb without "× ".
        If stsuu4 = "" Then
            tex2 = sinb.ToString
        End If

        ' When the third numerator is empty, stsuu2 is rewritten without its "× " so that it
        ' stands directly before the letters.
        If stsuu3 = "" Then
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")"
            Else
                stsuu2 = monb.ToString
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
        End If


        ' When both later denominators are empty, tex1 drops its "× " and becomes the bare sina.
        If stsuu4 = "" And tex2 = "" Then
            tex1 = sina.ToString
        End If

        ' Example: -3/2, 1/1 and 5/3 give "(-3)× ", "", "5× " over "2× ", "", "3", so the result
        ' is "#(-3)× 5× xyz/2× 3#".
        stkota0 = "#" + stsuu1 + stsuu2 + stsuu3 + t0 + str1 + str2 + "/" + tex1 + tex2 + stsuu4 + "#"


        ' When every denominator is 1 there is no fraction. stsuu3 loses its "× " so that the
        ' numbers end before "×" and the letters. If monc is 1 that role passes to stsuu2, and if
        ' monb is also 1, to stsuu1 as the bare mona. Example: -2, 3, -1 gives "(-2)× 3×
        ' (-1)×xyz".
        If sina = 1 And sinb = 1 And sinc = 1 Then
            If monc < 0 Then
                stsuu3 = "(" + monc.ToString + ")"
            Else
                stsuu3 = monc.ToString
            End If
            If monc = 1 Then
                stsuu3 = ""
                If monb < 0 Then
                    stsuu2 = "(" + monb.ToString + ")"
                Else
                    stsuu2 = monb.ToString
                End If
                If monb = 1 Then
                    stsuu2 = ""
                    stsuu1 = mona.ToString
                End If
            End If
            stkota0 = stsuu1 + stsuu2 + stsuu3 + "×" + t0 + str1 + str2
        End If

        ' stkota2 is cleared so that no value from an earlier call remains.
        stkota1 = mkota0
        stkota2 = ""


    End Sub


    ''' <summary>
    ''' Follows the same steps as Siki52, but the terms carry letter pairs: t0 with str1, str1
    ''' alone, and t0 with str2, so t0 and str1 each appear twice in the product. The answer and the
    ''' step form join the letters with "^" between them.
    ''' </summary>
    Public Sub Siki53()


        Dim yousuu, mona, monb, monc, mond, sina, sinb, sinc, sine, kyuu, kyuu1, kyuu2 As Integer 'kyuuは約分に使用
        Dim t0 As String = ""
        Dim t1 As String = ""
        Dim t2 As String = ""
        Dim str1, str2 As String
        Dim mkota As String = ""
        str1 = ""
        str2 = ""
        Dim stsuu As String = ""
        Dim tex1 As String = ""
        Dim tex2 As String = ""
        Dim stsuu1 As String = ""
        Dim stsuu2 As String = ""
        Dim stsuu3 As String = ""
        Dim stsuu4 As String = ""

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '変数：乱数t0
        '変数の種類を設定

        yousuu = rnd.Next(0, 9)

        ' The draw covers 0 to 8 as in Siki52, so one of the two letter sets is always chosen.
        If 0 <= yousuu And yousuu <= 7 Then
            t0 = "x"
            str1 = "y"
            str2 = "z"
        ElseIf yousuu = 8 Then
            t0 = "a"
            str1 = "b"
            str2 = "c"
        End If

        '各変数に乱数を発生
        Do
            mona = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                mona = -1 * mona
            End If
            sina = rnd.Next(1, 10)
            monb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monb = -1 * monb
            End If
            sinb = rnd.Next(1, 10)
            monc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monc = -1 * monc
            End If
            sinc = rnd.Next(1, 10)


            '一問目の答えを求め簡単な形にする

            kyuu = mona * monb * monc
            ' The product is again at most 729 in size, so divisors up to 1000 find its greatest
            ' common divisor; the draw repeats until both reduced parts are below 100.
            kyuu1 = sina * sinb * sinc
            kyuu2 = 1
            For yousuu = 1 To CInt(1000)
                If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                    kyuu2 = yousuu
                End If
            Next
            kyuu = kyuu / kyuu2
            kyuu1 = kyuu1 / kyuu2
        Loop While Math.Abs(kyuu) >= 100 Or kyuu1 >= 100

        kyuu = mona
        kyuu1 = sina
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mona = kyuu / kyuu2
        sina = kyuu1 / kyuu2

        ' The first term carries both t0 and str1 after its coefficient.
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    mkota = "(" + mona.ToString + t0 + str1 + ")"
                Case -1
                    mkota = "(-" + t0 + str1 + ")"
                Case 1
                    mkota = t0 + str1
                Case Is > 1
                    mkota = mona.ToString + t0 + str1
            End Select
        Else
            If mona < 0 Then
                mkota = "Í-" + "#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0 + str1 + "Ì"
            Else
                mkota = "#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0 + str1
            End If
        End If

        kyuu = monb
        kyuu1 = sinb
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monb = kyuu / kyuu2
        sinb = kyuu1 / kyuu2

        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    t2 = "(" + monb.ToString + str1 + ")"
                Case -1
                    t2 = "(-" + str1 + ")"
                Case 1
                    t2 = str1
                Case Is > 1
                    t2 = monb.ToString + str1
            End Select
        Else
            If monb < 0 Then
                t2 = "Í-" + "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1 + "Ì"
            Else
                t2 = "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1
            End If
        End If

        kyuu = monc
        kyuu1 = sinc
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monc = kyuu / kyuu2
        sinc = kyuu1 / kyuu2

        ' The third term carries t0 and str2, so each letter set appears in two of the three
        ' terms.
        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu = "(" + monc.ToString + t0 + str2 + ")"
                Case -1
                    stsuu = "(-" + t0 + str2 + ")"
                Case 1
                    stsuu = t0 + str2
                Case Is > 1
                    stsuu = monc.ToString + t0 + str2
            End Select
        Else
            If monc < 0 Then
                stsuu = "Í-" + "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + t0 + str2 + "Ì"
            Else
                stsuu = "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + t0 + str2
            End If
        End If


        '選択肢作成（一問目）

        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = mkota + "×" + t2 + "×" + stsuu
            Case 1
                monst0 = mkota + "×" + stsuu + "×" + t2
            Case 2
                monst0 = t2 + "×" + mkota + "×" + stsuu
            Case 3
                monst0 = t2 + "×" + stsuu + "×" + mkota
            Case 4
                monst0 = stsuu + "×" + t2 + "×" + mkota
            Case 5
                monst0 = stsuu + "×" + mkota + "×" + t2
        End Select

        '各要素を約分した状態で分子をまとめる＝一問目の答え
        kyuu = mona * monb * monc
        kyuu1 = sina * sinb * sinc
        kyuu2 = 1
        For yousuu = 1 To CInt(1000)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mond = kyuu / kyuu2
        sine = kyuu1 / kyuu2
        'ここまで

        If sine = 1 Then
            Select Case mond
                Case Is < -1
                    t1 = mond.ToString
                Case -1
                    t1 = "-"
                Case 1
                    t1 = ""
                Case Is > 1
                    t1 = mond.ToString
            End Select
        Else
            If mond < 0 Then
                t1 = "-" + "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            Else
                t1 = "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            End If
        End If

        '解答作成

        mkota0 = t1 + t0 + "^" + str1 + "^" + str2


        ' mkota0 was set just above as the reduced coefficient followed by the letters joined by
        ' "^", e.g. "-#5/4#x^y^z".
        tex1 = ""
        tex2 = ""
        stsuu1 = ""
        stsuu2 = ""
        stsuu3 = ""
        stsuu4 = ""

        ' The numerator and denominator pieces are built exactly as in Siki52, including the fixes
        ' that drop the last "× ".
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    stsuu1 = "(" + mona.ToString + ")" + "× "
                Case -1
                    stsuu1 = "(-1)" + "× "
                Case 1
                    stsuu1 = ""
                Case Is > 1
                    stsuu1 = mona.ToString + "× "
            End Select
            tex1 = ""
        Else
            If mona < 0 Then
                stsuu1 = "(" + mona.ToString + ")" + "× "
            Else
                stsuu1 = mona.ToString + "× "
                If mona = 1 Then
                    stsuu1 = ""
                End If
            End If
            tex1 = sina.ToString + "× "
        End If

        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    stsuu2 = "(" + monb.ToString + ")" + "× "
                Case -1
                    stsuu2 = "(-1)" + "× "
                Case 1
                    stsuu2 = ""
                Case Is > 1
                    stsuu2 = monb.ToString + "× "
            End Select
            tex2 = ""
        Else
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")" + "× "
            Else
                stsuu2 = monb.ToString + "× "
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
            tex2 = sinb.ToString + "× "
        End If


        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu3 = "(" + monc.ToString + ")" + "× "
                Case -1
                    stsuu3 = "(-1)" + "× "
                Case 1
                    stsuu3 = ""
                Case Is > 1
                    stsuu3 = monc.ToString + "× "
            End Select
            stsuu4 = ""
        Else
            If monc < 0 Then
                stsuu3 = "(" + monc.ToString + ")" + "× "
            Else
                stsuu3 = monc.ToString + "× "
                If monc = 1 Then
                    stsuu3 = ""
                End If
            End If
            stsuu4 = sinc.ToString
        End If


        If stsuu4 = "" Then
            tex2 = sinb.ToString
        End If

        If stsuu3 = "" Then
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")"
            Else
                stsuu2 = monb.ToString
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
        End If

        If stsuu4 = "" And tex2 = "" Then
            tex1 = sina.ToString
        End If

        ' Only the letter part differs from Siki52: the letters follow the numerators, joined by
        ' "^".
        stkota0 = "#" + stsuu1 + stsuu2 + stsuu3 + t0 + "^" + str1 + "^" + str2 + "/" + tex1 + tex2 + stsuu4 + "#"

        ' The inner If repeats the outer test, so the outer check alone decides. With every
        ' denominator 1, the product form without a fraction replaces stkota0.
        If sina = 1 And sinb = 1 And sinc = 1 Then
            If sina = 1 And sinb = 1 And sinc = 1 Then
                If monc < 0 Then
                    stsuu3 = "(" + monc.ToString + ")"
                Else
                    stsuu3 = monc.ToString
                End If
                If monc = 1 Then
                    stsuu3 = ""
                    If monb < 0 Then
                        stsuu2 = "(" + monb.ToString + ")"
                    Else
                        stsuu2 = monb.ToString
                    End If

                    If monb = 1 Then
                        stsuu2 = ""
                        stsuu1 = mona.ToString
                    End If
                End If

                stkota0 = stsuu1 + stsuu2 + stsuu3 + "×" + t0 + "^" + str1 + "^" + str2
            End If
        End If


        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The first coefficient is counted twice in the product (mona·mona over sina·sina), and the
    ''' first term is written with a trailing "^" or "ÌÒ". The second term carries str1 and str2,
    ''' and the third carries t0 and str2. The step form here is a fraction of numbers only,
    ''' followed by "×" and the letters.
    ''' </summary>
    Public Sub Siki54()
        Dim yousuu, mona, monb, monc, mond, sina, sinb, sinc, sine, kyuu, kyuu1, kyuu2 As Integer 'kyuuは約分に使用
        Dim t0 As String = ""
        Dim t1 As String = ""
        Dim t2 As String = ""
        Dim str1, str2 As String
        Dim mkota As String = ""
        str1 = ""
        str2 = ""
        Dim stsuu As String = ""
        Dim tex1 As String = ""
        Dim tex2 As String = ""
        Dim stsuu1 As String = ""
        Dim stsuu2 As String = ""
        Dim stsuu3 As String = ""
        Dim stsuu4 As String = ""

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '変数：乱数t0
        '変数の種類を設定

        yousuu = rnd.Next(0, 9)

        If 0 <= yousuu And yousuu <= 7 Then
            t0 = "x"
            str1 = "y"
            str2 = "z"
        ElseIf yousuu = 8 Then
            t0 = "a"
            str1 = "b"
            str2 = "c"
        End If

        '各変数に乱数を発生
        Do
            mona = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                mona = -1 * mona
            End If
            sina = rnd.Next(1, 10)
            monb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monb = -1 * monb
            End If
            sinb = rnd.Next(1, 10)
            monc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                monc = -1 * monc
            End If
            sinc = rnd.Next(1, 10)


            '一問目の答えを求め簡単な形にする
            kyuu = mona * mona * monb * monc
            ' Example: a first factor of -2/3 contributes 4/9, because both of its parts enter the
            ' product twice.
            kyuu1 = sina * sina * sinb * sinc
            kyuu2 = 1
            For yousuu = 1 To CInt(1000)
                If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                    kyuu2 = yousuu
                End If
            Next
            kyuu = kyuu / kyuu2
            kyuu1 = kyuu1 / kyuu2
        Loop While Math.Abs(kyuu) >= 100 Or kyuu1 >= 100

        kyuu = mona
        kyuu1 = sina
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mona = kyuu / kyuu2
        sina = kyuu1 / kyuu2

        ' Unlike the other factors, every first-term case ends in "^", and a positive coefficient
        ' above 1 is bracketed too. Fractions are opened with Í and closed with "ÌÒ".
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    mkota = "(" + mona.ToString + t0 + ")^"
                Case -1
                    mkota = "(-" + t0 + ")^"
                Case 1
                    mkota = t0 + "^"
                Case Is > 1
                    mkota = "(" + mona.ToString + t0 + ")^"
            End Select
        Else
            If mona < 0 Then
                mkota = "Í-" + "#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0 + "ÌÒ"
            Else
                mkota = "Í#" + Math.Abs(mona).ToString + "/" + sina.ToString + "#" + t0 + "ÌÒ"
            End If
        End If


        kyuu = monb
        kyuu1 = sinb
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monb = kyuu / kyuu2
        sinb = kyuu1 / kyuu2

        ' The second term carries str1 and str2 after its coefficient.
        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    t2 = "(" + monb.ToString + str1 + str2 + ")"
                Case -1
                    t2 = "(-" + str1 + str2 + ")"
                Case 1
                    t2 = str1 + str2
                Case Is > 1
                    t2 = monb.ToString + str1 + str2
            End Select
        Else
            If monb < 0 Then
                t2 = "Í-" + "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1 + str2 + "Ì"
            Else
                t2 = "#" + Math.Abs(monb).ToString + "/" + sinb.ToString + "#" + str1 + str2
            End If
        End If

        kyuu = monc
        kyuu1 = sinc
        kyuu2 = 1
        For yousuu = 1 To CInt(10)
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        monc = kyuu / kyuu2
        sinc = kyuu1 / kyuu2

        ' The third term carries t0 and str2, so t0 and str2 each appear in two terms.
        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu = "(" + monc.ToString + t0 + str2 + ")"
                Case -1
                    stsuu = "(-" + t0 + str2 + ")"
                Case 1
                    stsuu = t0 + str2
                Case Is > 1
                    stsuu = monc.ToString + t0 + str2
            End Select
        Else
            If monc < 0 Then
                stsuu = "Í-" + "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + t0 + str2 + "Ì"
            Else
                stsuu = "#" + Math.Abs(monc).ToString + "/" + sinc.ToString + "#" + t0 + str2
            End If
        End If

        '選択肢作成（一問目）
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = mkota + "×" + t2 + "×" + stsuu
            Case 1
                monst0 = mkota + "×" + stsuu + "×" + t2
            Case 2
                monst0 = t2 + "×" + mkota + "×" + stsuu
            Case 3
                monst0 = t2 + "×" + stsuu + "×" + mkota
            Case 4
                monst0 = stsuu + "×" + t2 + "×" + mkota
            Case 5
                monst0 = stsuu + "×" + mkota + "×" + t2
        End Select


        '各要素を約分した状態で分子をまとめる＝一問目の答え
        kyuu = mona * mona * monb * monc
        kyuu1 = sina * sina * sinb * sinc
        kyuu2 = 1
        ' The loop runs up to the denominator itself, which is at least 1, so every common divisor
        ' is checked. Example: -2/3, 1/2 and 3/1 give 12/18, divisor 6, so 2/3.
        For yousuu = 1 To kyuu1
            If kyuu Mod yousuu = 0 And kyuu1 Mod yousuu = 0 Then
                kyuu2 = yousuu
            End If
        Next
        mond = kyuu / kyuu2
        sine = kyuu1 / kyuu2
        'ここまで

        If sine = 1 Then
            Select Case mond
                Case Is < -1
                    t1 = mond.ToString
                Case -1
                    t1 = "-"
                Case 1
                    t1 = ""
                Case Is > 1
                    t1 = mond.ToString
            End Select
        Else
            If mond < 0 Then
                t1 = "-" + "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            Else
                t1 = "#" + Math.Abs(mond).ToString + "/" + sine.ToString + "#"
            End If
        End If


        ' Example answer for 2/3: "#2/3#x~yz^".
        mkota0 = t1 + t0 + "~" + str1 + str2 + "^"


        tex1 = ""
        tex2 = ""
        stsuu1 = ""
        stsuu2 = ""
        stsuu3 = ""
        stsuu4 = ""

        ' mona and sina get "^" in the step form because they are counted twice in the product.
        If sina = 1 Then
            Select Case mona
                Case Is < -1
                    stsuu1 = "(" + mona.ToString + ")^" + "× "
                Case -1
                    stsuu1 = "(-1)^" + "× "
                Case 1
                    stsuu1 = ""
                Case Is > 1
                    stsuu1 = mona.ToString + "^× "
            End Select
            tex1 = ""
        Else
            If mona < 0 Then
                stsuu1 = "(" + mona.ToString + ")^" + "× "
            Else
                stsuu1 = mona.ToString + "^× "
                If mona = 1 Then
                    stsuu1 = ""
                End If
            End If
            tex1 = sina.ToString + "^× "
        End If

        If sinb = 1 Then
            Select Case monb
                Case Is < -1
                    stsuu2 = "(" + monb.ToString + ")" + "× "
                Case -1
                    stsuu2 = "(-1)" + "× "
                Case 1
                    stsuu2 = ""
                Case Is > 1
                    stsuu2 = monb.ToString + "× "
            End Select
            tex2 = ""
        Else
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")" + "× "
            Else
                stsuu2 = monb.ToString + "× "
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
            tex2 = sinb.ToString + "× "
        End If


        ' The third numerator has no "× ", because it ends the number-only numerator; the letters
        ' come after the closing "#".
        If sinc = 1 Then
            Select Case monc
                Case Is < -1
                    stsuu3 = "(" + monc.ToString + ")"
                Case -1
                    stsuu3 = "(-1)"
                Case 1
                    stsuu3 = ""
                Case Is > 1
                    stsuu3 = monc.ToString
            End Select
            stsuu4 = ""
        Else
            If monc < 0 Then
                stsuu3 = "(" + monc.ToString + ")"
            Else
                stsuu3 = monc.ToString
                If monc = 1 Then
                    stsuu3 = ""
                End If
            End If
            stsuu4 = sinc.ToString
        End If


        ' When the third denominator is left out, tex2 ends the denominator as the bare sinb, or
        ' is empty when sinb is 1.
        If stsuu4 = "" Then
            tex2 = sinb.ToString
            If sinb = 1 Then
                tex2 = ""
            End If
        End If

        ' When the third numerator is empty, stsuu2 ends the numerator and loses its "× ".
        If stsuu3 = "" Then
            If monb < 0 Then
                stsuu2 = "(" + monb.ToString + ")"
            Else
                stsuu2 = monb.ToString
            End If
            If monb = 1 Then
                stsuu2 = ""
            End If
        End If
        ' When monb and monc are both 1, stsuu1 ends the numerator, so it loses its "× "; a mona
        ' of 1 is written as "1" so that the numerator is never empty.
        If stsuu3 = "" And stsuu2 = "" Then
            stsuu1 = stsuu1.Replace("× ", "")
            If mona = 1 Then
                stsuu1 = "1"
            End If
        End If


        ' When both later denominators are empty, tex1 ends the denominator as sina with "^", or
        ' as "1" when sina is 1, so the denominator is never empty.
        If stsuu4 = "" And tex2 = "" Then
            tex1 = sina.ToString + "^"
            If sina = 1 Then
                tex1 = "1"
            End If
        End If

        ' Example: -2/3, 1/2 and 3/1 give "(-2)^× " and "3" over "3^× " and "2", so the result is
        ' "#(-2)^× 3/3^× 2#×x~yz^".
        stkota0 = "#" + stsuu1 + stsuu2 + stsuu3 + "/" + tex1 + tex2 + stsuu4 + "#×" + t0 + "~" + str1 + str2 + "^"

        ' When every denominator is 1, the numbers are joined to the letters by "×" without a
        ' fraction; the missing "× " was already handled above.
        If sina = 1 And sinb = 1 And sinc = 1 Then
            stkota0 = stsuu1 + stsuu2 + stsuu3 + "×" + t0 + "~" + str1 + str2 + "^"
        End If

        ' stkota1 repeats the answer and stkota2 is cleared, as in the other two methods.
        stkota1 = mkota0
        stkota2 = ""


    End Sub

End Class
