Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Fills monst, stkota and mkota for problems 1 to 10 and draws them onto img. The terms are a
    ''' coefficient with xy^, a coefficient with x that is always the divisor, and a coefficient
    ''' with y.
    ''' </summary>
    Sub Mon6()
        Dim kouho, tasikake As Integer
        Dim tasikakenn As Integer
        Dim ax, ay, az, akijun, bx, by, bz, bkijun As Integer
        Dim kx, ky, kz, zx, zy, zz, zou As Integer


        Dim num As Integer
        Dim anum, anum2 As Integer


        Dim kaz1, kaz2 As Integer
        Dim pl, pl2 As Integer
        Dim numer1, numer2, numer3, numer As Integer
        Dim deno1, deno2, deno3, deno As Integer
        Dim syoriti As Integer

        Dim ax2, ay2, az2, akijun2, bx2, by2, bz2, bkijun2 As Integer
        Dim kx2, ky2, kz2, zx2, zy2, zz2, zou2 As Integer

        Dim kaz3, pl3 As Integer

        Dim ax3, ay3, az3, akijun3 As Integer
        Dim bx3, by3, bz3, bkijun3 As Integer
        Dim cx3, cy3, cz3, ckijun3 As Integer
        Dim zx3, zy3, zz3, zou3 As Integer

        Dim spmonA, spmonB, spmonC, spmonA2, spmonB2, spmonC2 As String
        Dim koumonA, koumonC, koumonB As String
        Dim spmonA1, spmonB1, spmonC1 As String

        'クラス変数に情報を振り分ける


        syoki()
        miti(1) = 22

        '画像の初期化
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) holds the title, and the problems use indices 1 to 10.
        monst(0) = "次の計算をしなさい。"


        Dim kotae As String
        Dim ans2 As String

        Dim number As Integer
        number = 1

        Dim tex, tex2, tex3 As String
        Dim tex0, tex02, tex03 As String
        Dim ans, ans1, ans4, ans5, ans6 As String
        Dim ans0, ans01, ans02 As String
        Dim com, ans3, ans03 As String
        Dim com0 As String

        Dim ansk1, ansk2, ansk3 As String
        Do
            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            tex = ""
            tex2 = ""
            tex0 = ""
            kotae = ""
            tex02 = ""
            tex03 = ""
            tex3 = ""
            ans = ""
            ans0 = ""
            ans6 = ""
            ans1 = ""
            ans01 = ""
            ans02 = ""

            ' Values 0–4 pick x, y, z and values 5–9 pick a, b, c, an even split.
            kouho = rnd.Next(0, 10)


            If kouho >= 0 And kouho <= 4 Then
                tex0 = "x"
                tex02 = "y"
                tex03 = "z"
            ElseIf kouho >= 5 And kouho <= 9 Then
                tex0 = "a"
                tex02 = "b"
                tex03 = "c"
            End If


            ' This loop redraws all six coefficients until the reduced answer has a numerator and
            ' a denominator each below 100 in magnitude. For example, 9·9·8 over 1·1·1 = 648 is
            ' rejected. Every draw is 1 to 9, and only numerators get a random sign, so no
            ' coefficient or denominator is ever zero.
            Do

                kaz1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1

                deno1 = rnd.Next(1, 10)

                numer2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer2 = -1 * numer2
                deno2 = rnd.Next(1, 10)
                numer3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer3 = -1 * numer3
                deno3 = rnd.Next(1, 10)

                ' This bound is checked on the same product the answer uses at kotabunsi: first ×
                ' third ÷ second. If the divided term changes, this formula and the one at
                ' kotabunsi must change together. Otherwise the size check tests a different
                ' number from the printed answer.
                numer = kaz1 * numer3 * deno2
                deno = deno1 * deno3 * numer2

                syoriti = 1

                ' The search runs to 1000 because the product is at most 9·9·9 = 729 in magnitude.
                ' The last common divisor found is therefore the greatest one. Mod gives 0 on
                ' negative multiples too, so the sign need not be removed first.
                For ii As Integer = 1 To 1000
                    If numer Mod ii = 0 And deno Mod ii = 0 Then
                        syoriti = ii
                    End If
                Next
                ' syoriti divides both values exactly, so the floating division assigns back to
                ' Integer without rounding.
                numer = numer / syoriti
                deno = deno / syoriti
            Loop While Math.Abs(numer) >= 100 Or Math.Abs(deno) >= 100

            numer = kaz1
            deno = deno1
            syoriti = 1
            ' A single coefficient is at most 9 in magnitude, so divisors up to 10 are enough to
            ' reduce it fully. For example, -4/6 becomes -2/3. Reducing the terms after the bound
            ' check leaves the answer's value unchanged.
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            kaz1 = numer / syoriti
            deno1 = deno / syoriti

            If deno1 = 1 Then


                Select Case kaz1
                    Case Is < -1
                        ' Negative whole coefficients are parenthesized because the term can
                        ' follow × or ÷. A coefficient of 1 is dropped, and -1 keeps only the
                        ' sign.
                        tex = "(" & kaz1.ToString + tex0 + tex02 + "^)"
                    Case -1
                        tex = "(-" + tex0 + tex02 + "^)"
                    Case 1
                        tex = tex0 + tex02 + "^"
                    Case Is > 1
                        tex = kaz1.ToString + tex0 + tex02 + "^"
                End Select

            Else
                If kaz1 < 0 Then
                    ' A negative fraction keeps its sign inside the Í…Ì wrapper rather than
                    ' parentheses, and only the absolute value goes between the # marks.
                    tex = "Í-#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex0 + tex02 + "^" + "Ì"

                Else
                    tex = "#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex0 + tex02 + "^"

                End If

            End If
            '以上で２つ目
            numer = numer2
            deno = deno2
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer2 = numer / syoriti
            deno2 = deno / syoriti

            If deno2 = 1 Then


                Select Case numer2
                    Case Is < -1

                        tex2 = "(" & numer2.ToString + tex0 + ")"

                    Case -1

                        tex2 = "(-" & tex0 + ")"

                    Case 1
                        tex2 = tex0
                    Case Is > 1
                        tex2 = numer2.ToString + tex0
                End Select


            Else

                If numer2 < 0 Then
                    tex2 = "Í-#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex0 + "Ì"

                Else
                    tex2 = "#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex0

                End If
            End If
            '以上で二人目
            If deno2 = 1 Then
                ' ans6 is the reciprocal of tex2, used in the working. A whole divisor n becomes 1
                ' over n, so numer2 = -3 gives Í-#1/3x#Ì.
                Select Case numer2
                    Case Is < -1
                        ans6 = "Í-#1/" & (-1 * numer2).ToString + tex0 + "#Ì"
                    Case -1
                        ans6 = "Í-#1/" & tex0 + "#Ì"
                    Case 1
                        ans6 = "#1/" & tex0 + "#"
                    Case Is > 1
                        ans6 = "#1/" & numer2.ToString + tex0 + "#"
                End Select

            Else

                If numer2 < 0 Then

                    ans6 = "Í-#" & deno2.ToString + "/" & Math.Abs(numer2).ToString + tex0 + "#Ì"
                    ' When |numer2| is 1, the numerator 1 is left out. For example, numer2 = -1
                    ' with deno2 = 4 gives Í-#4/x#Ì.
                    If Math.Abs(numer2) = 1 Then
                        ans6 = "Í-#" & deno2.ToString + "/" & tex0 + "#Ì"
                    End If
                Else

                    ans6 = "#" & deno2.ToString + "/" & Math.Abs(numer2).ToString + tex0 + "#"

                    If Math.Abs(numer2) = 1 Then
                        ans6 = "#" & deno2.ToString + "/" & tex0 + "#"
                    End If
                End If
            End If

            '以上で二人目分数
            numer = numer3
            deno = deno3
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer3 = numer / syoriti
            deno3 = deno / syoriti

            If deno3 = 1 Then


                Select Case numer3
                    Case Is < -1

                        tex3 = "(" & numer3.ToString + tex02 + ")"

                    Case -1

                        tex3 = "(-" + tex02 + ")"

                    Case 1
                        tex3 = tex02
                    Case Is > 1
                        tex3 = numer3.ToString + tex02
                End Select


            Else

                If numer3 < 0 Then
                    tex3 = "Í-#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex02 + "Ì"

                Else
                    tex3 = "#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex02

                End If
            End If
            '上で３人目

            Select Case rnd.Next(0, 4)
                ' All four orders divide only by tex2 and multiply the rest, so they have the same
                ' value and one answer serves every case. stkota keeps the chosen order but puts
                ' ans6, the reciprocal of tex2, where the division was.
                Case 0
                    monst(number) = tex + "÷" + tex2 + "×" + tex3

                    stkota(number) = tex + "×" + ans6 + "×" + tex3

                Case 1
                    monst(number) = tex + "×" + tex3 + "÷" + tex2


                    stkota(number) = tex + "×" + tex3 + "×" + ans6

                Case 2
                    monst(number) = tex3 + "÷" + tex2 + "×" + tex


                    stkota(number) = tex3 + "×" + ans6 + "×" + tex

                Case 3
                    monst(number) = tex3 + "×" + tex + "÷" + tex2


                    stkota(number) = tex3 + "×" + tex + "×" + ans6

            End Select

            Dim kotabunsi As Integer
            Dim kotabunbo As Integer


            ' Answer of first × third ÷ second is kaz1·numer3·deno2 over deno1·deno3·numer2. For
            ' example, -2/3, 3/4 and -5/2 give 40 over 18, which reduces to 20/9.
            kotabunsi = kaz1 * numer3 * deno2
            kotabunbo = deno1 * deno3 * numer2

            ' The sign moves to the numerator so deno is always positive and only the "-#…#" form
            ' below has to carry it. For example, 5 over -6 becomes -5 over 6.
            If kotabunbo < 0 Then
                kotabunsi = -1 * kotabunsi
                kotabunbo = -1 * kotabunbo
            End If

            syoriti = 1
            ' The same 1000 limit applies here, since kotabunsi and kotabunbo are at most 729 in
            ' magnitude.
            For ii As Integer = 1 To 1000

                If kotabunsi Mod ii = 0 And kotabunbo Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer = kotabunsi / syoriti
            deno = kotabunbo / syoriti


            '約分終わり

            If deno = 1 Then
                ' numer is never zero, because every factor is 1 to 9 in magnitude, so these four
                ' cases cover every value. A coefficient of 1 is dropped, and -1 leaves only the
                ' sign before the variables.
                Select Case numer
                    Case Is < -1
                        kotae = numer.ToString
                    Case -1
                        kotae = "-"
                    Case 1
                        kotae = ""
                    Case Is > 1
                        kotae = numer.ToString

                End Select


            Else
                If numer < 0 Then
                    kotae = "-#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                Else
                    kotae = "#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            mkota(number) = kotae + tex02 + "~"
            ' stkota holds three blocks of ten: 1–10 the working with ans6, 11–20 the answers, and
            ' 21–30 cleared for each problem.
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            number += 1

        Loop While number <= 10

        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                ' Rows step 55 from y = 55, so problem 10 is drawn at 550, inside the 610-high
                ' area cleared at the start. With RadioButton5 checked, the answer follows an "=".
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i) + "=" + mkota(i), 25)

            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i), 25)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Same steps as Mon6. The terms are a coefficient with xy~, a coefficient with xy that is
    ''' always the divisor, and a coefficient with x. The answer's variable part is xy^.
    ''' </summary>
    Sub Mon7()
        Dim kouho, tasikake As Integer
        Dim tasikakenn As Integer
        Dim ax, ay, az, akijun, bx, by, bz, bkijun As Integer
        Dim kx, ky, kz, zx, zy, zz, zou As Integer


        Dim num As Integer
        Dim anum, anum2 As Integer


        Dim kaz1, kaz2 As Integer
        Dim pl, pl2 As Integer

        Dim numer1, numer2, numer3, numer As Integer
        Dim deno1, deno2, deno3, deno As Integer
        Dim syoriti As Integer

        Dim ax2, ay2, az2, akijun2, bx2, by2, bz2, bkijun2 As Integer
        Dim kx2, ky2, kz2, zx2, zy2, zz2, zou2 As Integer


        Dim kaz3, pl3 As Integer

        Dim ax3, ay3, az3, akijun3 As Integer
        Dim bx3, by3, bz3, bkijun3 As Integer
        Dim cx3, cy3, cz3, ckijun3 As Integer
        Dim zx3, zy3, zz3, zou3 As Integer

        Dim spmonA, spmonB, spmonC, spmonA2, spmonB2, spmonC2 As String
        Dim koumonA, koumonC, koumonB As String
        Dim spmonA1, spmonB1, spmonC1 As String

        'クラス変数に情報を振り分ける


        syoki()
        miti(1) = 22

        '画像の初期化
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"


        Dim kotae As String
        Dim ans2 As String

        Dim number As Integer

        Dim tex, tex2, tex3 As String
        Dim tex7, tex07, tex03 As String
        Dim ans, ans1, ans4, ans5, ans6 As String
        Dim ans0, ans01, ans02 As String
        Dim com, ans3, ans03 As String
        Dim com0 As String

        Dim ansk1, ansk2, ansk3 As String

        number = 1

        Do

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            tex = ""
            tex2 = ""
            tex7 = ""
            kotae = ""
            tex07 = ""
            tex03 = ""
            tex3 = ""
            ans = ""
            ans0 = ""
            ans6 = ""
            ans1 = ""
            ans01 = ""
            ans02 = ""

            kouho = rnd.Next(0, 10)


            If kouho >= 0 And kouho <= 4 Then
                tex7 = "x"
                tex07 = "y"
                tex03 = "z"
            ElseIf kouho >= 5 And kouho <= 9 Then
                tex7 = "a"
                tex07 = "b"
                tex03 = "c"
            End If


            Do


                kaz1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1

                deno1 = rnd.Next(1, 10)

                numer2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer2 = -1 * numer2
                deno2 = rnd.Next(1, 10)
                numer3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer3 = -1 * numer3
                deno3 = rnd.Next(1, 10)

                ' This must stay the same expression as kotabunsi over kotabunbo below, or the
                ' size check and the printed answer drift apart.
                numer = kaz1 * numer3 * deno2
                deno = deno1 * deno3 * numer2

                syoriti = 1

                ' The limit of 1000 covers products up to 9·9·9 = 729, so the greatest common
                ' divisor is always reached.
                For ii As Integer = 1 To 1000
                    If numer Mod ii = 0 And deno Mod ii = 0 Then
                        syoriti = ii
                    End If
                Next
                numer = numer / syoriti
                deno = deno / syoriti
            Loop While Math.Abs(numer) >= 100 Or Math.Abs(deno) >= 100

            numer = kaz1
            deno = deno1
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            kaz1 = numer / syoriti
            deno1 = deno / syoriti

            If deno1 = 1 Then


                Select Case kaz1
                    Case Is < -1
                        tex = "(" & kaz1.ToString + tex7 + tex07 + "~)"
                    Case -1
                        tex = "(-" + tex7 + tex07 + "~)"
                    Case 1
                        tex = tex7 + tex07 + "~"
                    Case Is > 1
                        tex = kaz1.ToString + tex7 + tex07 + "~"
                End Select

            Else
                If kaz1 < 0 Then
                    tex = "Í-#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex7 + tex07 + "~" + "Ì"

                Else
                    tex = "#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex7 + tex07 + "~"


                End If

            End If
            '以上で２つ目


            numer = numer2
            deno = deno2
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer2 = numer / syoriti
            deno2 = deno / syoriti

            If deno2 = 1 Then


                Select Case numer2
                    Case Is < -1

                        tex2 = "(" & numer2.ToString + tex7 + tex07 + ")"

                    Case -1

                        tex2 = "(-" + tex7 + tex07 + ")"

                    Case 1
                        tex2 = tex7 + tex07
                    Case Is > 1
                        tex2 = numer2.ToString + tex7 + tex07
                End Select


            Else

                If numer2 < 0 Then
                    tex2 = "Í-#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex7 + tex07 + "Ì"

                Else
                    tex2 = "#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex7 + tex07

                End If
            End If
            '以上で二人目
            If deno2 = 1 Then
                ' ans6 is the reciprocal of tex2, the divided term. A whole -1 gives Í-#1/xy#Ì.
                Select Case numer2
                    Case Is < -1
                        ans6 = "Í-#1/" & (-1 * numer2).ToString + tex7 + tex07 + "#Ì"
                    Case -1
                        ans6 = "Í-#1/" + tex7 + tex07 + "#Ì"
                    Case 1
                        ans6 = "#1/" + tex7 + tex07 + "#"
                    Case Is > 1
                        ans6 = "#1/" & numer2.ToString + tex7 + tex07 + "#"
                End Select

            Else

                If numer2 < 0 Then

                    ans6 = "Í-#" + deno2.ToString + "/" & Math.Abs(numer2).ToString + tex7 + tex07 + "#Ì"
                    ' A numerator of 1 is omitted, so numer2 = 1 with deno2 = 3 gives #3/xy#.
                    If Math.Abs(numer2) = 1 Then
                        ans6 = "Í-#" + deno2.ToString + "/" + tex7 + tex07 + "#Ì"
                    End If
                Else

                    ans6 = "#" + deno2.ToString + "/" & Math.Abs(numer2).ToString + tex7 + tex07 + "#"

                    If Math.Abs(numer2) = 1 Then
                        ans6 = "#" + deno2.ToString + "/" + tex7 + tex07 + "#"
                    End If
                End If

            End If

            '以上で二人目分数


            numer = numer3
            deno = deno3
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer3 = numer / syoriti
            deno3 = deno / syoriti

            If deno3 = 1 Then


                Select Case numer3
                    Case Is < -1

                        tex3 = "(" & numer3.ToString + tex7 + ")"

                    Case -1

                        tex3 = "(-" + tex7 + ")"

                    Case 1
                        tex3 = tex7
                    Case Is > 1
                        tex3 = numer3.ToString + tex7
                End Select


            Else

                If numer3 < 0 Then
                    tex3 = "Í-#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex7 + "Ì"

                Else
                    tex3 = "#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex7

                End If
            End If
            '上で３人目

            Select Case rnd.Next(0, 4)
                ' Every order divides only by tex2, so the single answer below fits all four.
                Case 0
                    monst(number) = tex + "÷" + tex2 + "×" + tex3

                    stkota(number) = tex + "×" + ans6 + "×" + tex3

                Case 1
                    monst(number) = tex + "×" + tex3 + "÷" + tex2


                    stkota(number) = tex + "×" + tex3 + "×" + ans6

                Case 2
                    monst(number) = tex3 + "÷" + tex2 + "×" + tex


                    stkota(number) = tex3 + "×" + ans6 + "×" + tex

                Case 3
                    monst(number) = tex3 + "×" + tex + "÷" + tex2


                    stkota(number) = tex3 + "×" + tex + "×" + ans6

            End Select


            Dim kotabunsi As Integer
            Dim kotabunbo As Integer


            ' kaz1·numer3·deno2 over deno1·deno3·numer2, matching the retry loop's bound.
            kotabunsi = kaz1 * numer3 * deno2
            kotabunbo = deno1 * deno3 * numer2

            ' Keeps the denominator positive so the sign appears only in the numerator.
            If kotabunbo < 0 Then
                kotabunsi = -1 * kotabunsi
                kotabunbo = -1 * kotabunbo
            End If

            syoriti = 1
            For ii As Integer = 1 To 1000

                If kotabunsi Mod ii = 0 And kotabunbo Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer = kotabunsi / syoriti
            deno = kotabunbo / syoriti


            '約分終わり

            If deno = 1 Then
                Select Case numer
                    Case Is < -1
                        kotae = numer.ToString
                    Case -1
                        kotae = "-"
                    Case 1
                        kotae = ""
                    Case Is > 1
                        kotae = numer.ToString

                End Select


            Else
                If numer < 0 Then
                    kotae = "-#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                Else
                    kotae = "#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            mkota(number) = kotae + tex7 + tex07 + "^"
            ' Entries 11–20 of stkota copy the answers, and entries 21–30 are cleared.
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            number += 1

        Loop While number <= 10

        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i) + "=" + mkota(i), 25)

            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Same steps, but here the divided term is tex3, a coefficient with xy. The answer is
    ''' therefore kaz1·numer2·deno3 over deno1·deno2·numer3, and ans6 is built from numer3 and
    ''' deno3.
    ''' </summary>
    Sub Mon8()
        Dim kouho As Integer
        Dim ax, ay, az, akijun, bx, by, bz, bkijun As Integer
        Dim kx, ky, kz, zx, zy, zz, zou As Integer


        Dim num As Integer
        Dim anum, anum2 As Integer


        Dim kaz1, kaz2 As Integer
        Dim pl, pl2 As Integer

        Dim numer1, numer2, numer3, numer As Integer
        Dim deno1, deno2, deno3, deno As Integer
        Dim syoriti As Integer

        Dim ax2, ay2, az2, akijun2, bx2, by2, bz2, bkijun2 As Integer
        Dim kx2, ky2, kz2, zx2, zy2, zz2, zou2 As Integer

        Dim kaz3, pl3 As Integer

        Dim ax3, ay3, az3, akijun3 As Integer
        Dim bx3, by3, bz3, bkijun3 As Integer
        Dim cx3, cy3, cz3, ckijun3 As Integer
        Dim zx3, zy3, zz3, zou3 As Integer

        Dim spmonA, spmonB, spmonC, spmonA2, spmonB2, spmonC2 As String
        Dim koumonA, koumonC, koumonB As String
        Dim spmonA1, spmonB1, spmonC1 As String

        'クラス変数に情報を振り分ける


        syoki()
        miti(1) = 22

        '画像の初期化
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"


        Dim kotae As String
        Dim ans2 As String

        Dim tex, tex2, tex3 As String
        Dim tex8, tex07, tex03 As String
        Dim ans, ans1, ans4, ans5, ans6 As String
        Dim ans0, ans01, ans02 As String
        Dim com, ans3, ans03 As String
        Dim com0 As String

        Dim ansk1, ansk2, ansk3 As String

        Dim number As Integer

        number = 1


        Do

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            tex = ""
            tex2 = ""
            tex8 = ""
            kotae = ""
            tex07 = ""
            tex03 = ""
            tex3 = ""
            ans = ""
            ans0 = ""
            ans1 = ""
            ans01 = ""
            ans6 = ""
            ans02 = ""

            kouho = rnd.Next(0, 10)


            If kouho >= 0 And kouho <= 4 Then
                tex8 = "x"
                tex07 = "y"
                tex03 = "z"
            ElseIf kouho >= 5 And kouho <= 9 Then
                tex8 = "a"
                tex07 = "b"
                tex03 = "c"
            End If

            Do

                kaz1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1

                deno1 = rnd.Next(1, 10)

                numer2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer2 = -1 * numer2
                deno2 = rnd.Next(1, 10)
                numer3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer3 = -1 * numer3
                deno3 = rnd.Next(1, 10)

                ' tex3 is the divisor in this method, so numer3 goes to the denominator. This must
                ' match kotabunsi and kotabunbo below.
                numer = kaz1 * numer2 * deno3
                deno = deno1 * deno2 * numer3

                syoriti = 1

                For ii As Integer = 1 To 1000
                    If numer Mod ii = 0 And deno Mod ii = 0 Then
                        syoriti = ii
                    End If
                Next
                numer = numer / syoriti
                deno = deno / syoriti
            Loop While Math.Abs(numer) >= 100 Or Math.Abs(deno) >= 100

            numer = kaz1
            deno = deno1
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            kaz1 = numer / syoriti
            deno1 = deno / syoriti

            If deno1 = 1 Then


                Select Case kaz1
                    Case Is < -1
                        tex = "(" & kaz1.ToString + tex8 + "^" + tex07 + ")"
                    Case -1
                        tex = "(-" + tex8 + "^" + tex07 + ")"
                    Case 1
                        tex = tex8 + "^" + tex07
                    Case Is > 1
                        tex = kaz1.ToString + tex8 + "^" + tex07
                End Select

            Else
                If kaz1 < 0 Then
                    tex = "Í-#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex8 + "^" + tex07 + "Ì"

                Else
                    tex = "#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex8 + "^" + tex07

                End If

            End If


            numer = numer2
            deno = deno2
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer2 = numer / syoriti
            deno2 = deno / syoriti

            If deno2 = 1 Then


                Select Case numer2
                    Case Is < -1

                        tex2 = "(" & numer2.ToString + tex07 + ")"

                    Case -1

                        tex2 = "(-" + tex07 + ")"

                    Case 1
                        tex2 = tex07
                    Case Is > 1
                        tex2 = numer2.ToString + tex07
                End Select


            Else

                If numer2 < 0 Then
                    tex2 = "Í-#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex07 + "Ì"

                Else
                    tex2 = "#" & Math.Abs(numer2).ToString + "/" + deno2.ToString + "#" + tex07

                End If
            End If

            numer = numer3
            deno = deno3
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer3 = numer / syoriti
            deno3 = deno / syoriti

            If deno3 = 1 Then


                Select Case numer3
                    Case Is < -1

                        tex3 = "(" & numer3.ToString + tex8 + tex07 + ")"

                    Case -1

                        tex3 = "(-" + tex8 + tex07 + ")"

                    Case 1
                        tex3 = tex8 + tex07
                    Case Is > 1
                        tex3 = numer3.ToString + tex8 + tex07
                End Select


            Else

                If numer3 < 0 Then
                    tex3 = "Í-#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex8 + tex07 + "Ì"

                Else
                    tex3 = "#" & Math.Abs(numer3).ToString + "/" + deno3.ToString + "#" + tex8 + tex07

                End If
            End If

            ' ans6 is the reciprocal of tex3 here, because tex3 is the term that is divided. For
            ' example, numer3 = 2 with deno3 = 5 gives #5/2xy#.
            If deno3 = 1 Then
                Select Case numer3
                    Case Is < -1
                        ans6 = "Í-#1/" & (-1 * numer3).ToString + tex8 + tex07 + "#Ì"
                    Case -1
                        ans6 = "Í-#1/" + tex8 + tex07 + "#Ì"
                    Case 1
                        ans6 = "#1/" + tex8 + tex07 + "#"
                    Case Is > 1
                        ans6 = "#1/" & numer3.ToString + tex8 + tex07 + "#"
                End Select
            Else
                If numer3 < 0 Then
                    ans6 = "Í-#" + deno3.ToString + "/" & Math.Abs(numer3).ToString + tex8 + tex07 + "#Ì"
                    If Math.Abs(numer3) = 1 Then
                        ans6 = "Í-#" + deno3.ToString + "/" + tex8 + tex07 + "#Ì"
                    End If
                Else
                    ans6 = "#" + deno3.ToString + "/" & Math.Abs(numer3).ToString + tex8 + tex07 + "#"
                    If Math.Abs(numer3) = 1 Then
                        ans6 = "#" + deno3.ToString + "/" + tex8 + tex07 + "#"
                    End If
                End If
            End If

            ' Only tex3 is divided in every order, so all four share one answer. stkota replaces
            ' that term with ans6.
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(number) = tex + "÷" + tex3 + "×" + tex2
                    stkota(number) = tex + "×" + ans6 + "×" + tex2
                Case 1
                    monst(number) = tex + "×" + tex2 + "÷" + tex3
                    stkota(number) = tex + "×" + tex2 + "×" + ans6
                Case 2
                    monst(number) = tex2 + "÷" + tex3 + "×" + tex
                    stkota(number) = tex2 + "×" + ans6 + "×" + tex
                Case 3
                    monst(number) = tex2 + "×" + tex + "÷" + tex3
                    stkota(number) = tex2 + "×" + tex + "×" + ans6
            End Select

            Dim kotabunsi As Integer
            Dim kotabunbo As Integer


            ' First × second ÷ third. For example, 1/2, -3 and 3/4 give -12 over 6, which after
            ' the sign check and reduction is -2.
            kotabunsi = kaz1 * numer2 * deno3
            kotabunbo = deno1 * deno2 * numer3

            If kotabunbo < 0 Then
                kotabunsi = -1 * kotabunsi
                kotabunbo = -1 * kotabunbo
            End If

            syoriti = 1
            For ii As Integer = 1 To 1000

                If kotabunsi Mod ii = 0 And kotabunbo Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer = kotabunsi / syoriti
            deno = kotabunbo / syoriti
            ' A zero result cannot occur, so these cases cover every reduced answer.
            If deno = 1 Then
                Select Case numer
                    Case Is < -1
                        kotae = numer.ToString
                    Case -1
                        kotae = "-"
                    Case 1
                        kotae = ""
                    Case Is > 1
                        kotae = numer.ToString

                End Select


            Else
                If numer < 0 Then
                    kotae = "-#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                Else
                    kotae = "#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''

            mkota(number) = kotae + tex8 + tex07
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            number += 1

        Loop While number <= 10
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i) + "=" + mkota(i), 25)

            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i), 25)
            End If
        Next
        PictureBox1.Image = img

    End Sub

End Class
