' Generates three kinds of sheets of ten random monomial division exercises, and draws each sheet
' into img, which is then shown in PictureBox1. Each method builds every problem backwards: it
' draws a divisor coefficient and an answer coefficient as reduced fractions, and their reduced
' product becomes the dividend's coefficient, so each division comes out exactly to the stored
' answer. Mon5 divides a term marked with ^ (spelled as two factors of the letter) by a one-letter
' term. Mon6 divides a term marked with ~ (three factors) and answers with ^. Mon7 divides an
' xy-style term by another, so its answer is a pure number. Every method calls syoki, writes
' monst(0..10), mkota(1..10) and stkota(1..30), then clears the drawing area, writes the heading
' and the rows with Gyou2, and assigns img to PictureBox1 last.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten problems whose dividend is the single letter marked with ^, then draws them. Each
    ''' pass writes indexes 1 to 10 of monst and mkota and 1 to 30 of stkota, so a call replaces
    ''' whatever an earlier Mon method left there.
    ''' </summary>
    Sub Mon5()

        syoki()

        miti(1) = 1

        miti(10) = 3

        ' Paints the 600 by 610 area white before any row is drawn, so text from an earlier sheet
        ' does not show under the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Heading text, a Japanese instruction to work out the following calculations. The first
        ' Gyou2 call draws it at the top.
        monst(0) = "次の計算をしなさい。"


        Dim ruto As Integer

        For i = 1 To 10

            Dim pas1, bun1, bos1, pas2, bun2, bos2, bos3, bun3, pas3 As Integer

            Dim moji1, moji2, mozi As String

            ' These are reset on every pass because Visual Basic keeps a local declared without an
            ' initializer inside a loop from one iteration to the next. The stkota builders below
            ' treat an empty bunbi1 or bunbi3 as meaning that there is no denominator.
            moji1 = ""
            moji2 = ""
            mozi = ""
            Dim pasbi1 As String = ""
            Dim bunbi1 As String = ""
            Dim bosbi4 As String = ""
            Dim bunbi3 As String = ""
            Dim bosbi2 As String = ""


            ' rnd.Next(0, 9) yields 0 to 8, so the letter is x for eight of the nine outcomes and
            ' a for the remaining one.
            ruto = rnd.Next(0, 9)

            If ruto >= 0 And ruto <= 7 Then
                ' moji2 is only a placeholder here. The divisor branches below always overwrite
                ' it, because bun1 can never be zero.
                mozi = "x"
                moji2 = "y"
            ElseIf ruto = 8 Then
                mozi = "a"
                moji2 = "b"
            End If


            ' Numerator of the divisor coefficient, from 1 to 9. It is negated whenever
            ' rnd.Next(0, 2) returns 0, which is about half of the draws.
            bun1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun1 = -1 * bun1
            End If

            ' The denominator is always 1 to 9 and positive, so the sign lives only in the
            ' numerator.
            bos1 = rnd.Next(1, 10)

            bun3 = bun1
            bos3 = bos1
            pas2 = 1
            ' Keeps the largest v that divides both values, which is their greatest common
            ' divisor. A limit of 10 is enough because bos3 is at most 9. Mod of a negative
            ' numerator is still 0 for its divisors, so the sign does not disturb the search.
            ' Example: -4 and 6 leave pas2 = 2.
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            ' The / operator yields a Double that is converted back to Integer on assignment. The
            ' result is exact because pas2 divides both values, so -4/6 becomes -2/3.
            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun1 = bun3
            bos1 = bos3

            ' The answer coefficient bun2/bos2 is drawn and reduced in the same way as the
            ' divisor.
            bun2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun2 = -1 * bun2
            End If
            bos2 = rnd.Next(1, 10)

            bun3 = bun2
            bos3 = bos2
            pas2 = 1
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun2 = bun3
            bos2 = bos3


            ' The dividend coefficient is the divisor's coefficient times the answer's, so
            ' dividing it by the divisor returns exactly bun2/bos2. Example: -2/3 times 3/4 gives
            ' -6/12.
            bun3 = bun1 * bun2

            bos3 = bos1 * bos2

            pas2 = 1
            ' The product's denominator can reach 81, so this search runs to 100. For -6/12 it
            ' settles on 6, which leaves pas1 = -1 and pas3 = 2.
            For v = 1 To 100
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            pas1 = bun3
            pas3 = bos3


            ' Whole-number dividend: a coefficient of 1 is dropped, and -1 shows as a bare minus
            ' sign. pasbi1 writes the coefficient and two letter factors without a sign, because
            ' the sign is added once, later, from pas1 * bun1.
            If pas3 = 1 Then
                Select Case pas1
                    Case Is < -1
                        moji1 = pas1.ToString & mozi & "^"
                        pasbi1 = (-1 * pas1).ToString & "× " & mozi & "× " & mozi
                    Case -1
                        moji1 = "-" & mozi & "^"
                        pasbi1 = mozi & "× " & mozi
                    Case 1
                        moji1 = mozi & "^"
                        pasbi1 = mozi & "× " & mozi
                    Case Is > 1
                        moji1 = pas1.ToString & mozi & "^"
                        pasbi1 = pas1.ToString & "× " & mozi & "× " & mozi
                End Select

                ' An empty bunbi1 tells the builders of the expanded fraction that the dividend
                ' has no denominator to place under the bar.
                bunbi1 = ""


            Else
                ' Fractional dividend: the fraction is wrapped in #numerator/denominator# with the
                ' minus sign outside it. For -1/2 and x this gives -#1/2#x^. bunbi1 carries the
                ' denominator into the expanded fraction, and a numerator of 1 is left out of
                ' pasbi1.
                If pas1 < 0 Then
                    moji1 = "-#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & "^"
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi
                    End If
                Else
                    moji1 = "#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & "^"
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi
                    End If

                End If


            End If

            ' Builds four strings together: the divisor text moji2, its reciprocal bosbi4, its
            ' denominator bunbi3, and its unsigned letter factors bosbi2. A negative whole divisor
            ' is wrapped in parentheses so that it reads correctly after the division sign.
            If bos1 = 1 Then
                Select Case bun1
                    Case Is < -1
                        moji2 = "(" & bun1.ToString & mozi & ")"
                        ' The reciprocal of a whole divisor puts 1 over the coefficient and the
                        ' letter. Its negative form is enclosed in Í and Ì, the same pair that the
                        ' negative fraction divisor below uses where the whole-number text uses
                        ' parentheses.
                        bosbi4 = "Í-#1/" & Math.Abs(bun1).ToString & mozi & "#Ì"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    Case -1
                        moji2 = "(-" & mozi & ")"
                        bosbi4 = "Í-#1/" & mozi & "#Ì"
                        bunbi3 = ""
                        bosbi2 = mozi

                    Case 1
                        moji2 = mozi
                        bosbi4 = "#1/" & mozi & "#"
                        bunbi3 = ""
                        bosbi2 = mozi

                    Case Is > 1
                        moji2 = bun1.ToString & mozi
                        bosbi4 = "#1/" & Math.Abs(bun1).ToString & mozi & "#"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi

                End Select
            Else
                ' Fractional divisor: the reciprocal swaps numerator and denominator and moves the
                ' letter to the bottom, so -2/3 x becomes Í-#3/2x#Ì. bunbi3 keeps the divisor's
                ' denominator, which rises into the numerator of the expanded fraction.
                If bun1 < 0 Then
                    moji2 = "Í-#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi & "Ì"
                    bosbi4 = "Í-#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & "#Ì"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    ' A numerator of 1 is left out of both the factor list and the reciprocal's
                    ' denominator, so the text shows x rather than 1x.
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi
                        bosbi4 = "Í-#" & bos1.ToString & "/" & mozi & "#Ì"
                    End If
                Else
                    moji2 = "#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi
                    bosbi4 = "#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & "#"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi
                        bosbi4 = "#" & bos1.ToString & "/" & mozi & "#"
                    End If
                End If

            End If

            ' Problem text: the dividend, the division sign, then the divisor.
            monst(i) = moji1 & "÷" & moji2

            Select Case bun2
                Case Is < -1
                    mkota(i) = bun2.ToString & mozi
                Case -1
                    mkota(i) = "-" & mozi
                Case 1
                    mkota(i) = mozi
                Case Is > 1
                    mkota(i) = bun2.ToString & mozi
            End Select
            ' The answer is written in lowest terms with the letter to the first power. The
            ' dividend's two letter factors lose one to the divisor. A fractional answer keeps its
            ' minus sign outside the #…# wrapper.
            If bos2 = 1 Then
                Select Case bun2
                    Case Is < -1
                        mkota(i) = bun2.ToString & mozi
                    Case -1
                        mkota(i) = "-" & mozi
                    Case 1
                        mkota(i) = mozi
                    Case Is > 1
                        mkota(i) = bun2.ToString & mozi
                End Select
            Else
                If bun2 < 0 Then
                    mkota(i) = "-#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#" & mozi
                Else
                    mkota(i) = "#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#" & mozi
                End If
            End If
            ' First working line: the division rewritten as multiplication by the reciprocal of
            ' the divisor.
            stkota(i) = moji1 & "×" & bosbi4
            ' Second working line: a single fraction. Its top is the dividend's factors times the
            ' divisor's denominator. Its bottom is the dividend's denominator times the divisor's
            ' factors. The fraction is negative exactly when the dividend and divisor signs
            ' differ, which the sign of pas1 * bun1 reveals.
            If pas1 * bun1 < 0 Then

                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            Else

                ' The nested branches only decide which of bunbi3 and bunbi1 are present, so no
                ' empty factor or stray × is written. Example: the dividend -1/2 x^ with the
                ' divisor -2/3 x takes this path and gives #x× x× 3/2× 2× x#, which reduces to the
                ' answer #3/4#x.
                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            End If
            ' Third working line is simply the answer.
            stkota(i + 20) = mkota(i)

        Next

        Gyou2(0, 0, monst(0), 30)

        For i = 1 To 10

            ' RadioButton5 decides whether each row also shows = and the answer. Rows sit at y =
            ' 55, 110 and so on up to 550, inside the 610-high area cleared above.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 15)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 15)
            End If

        Next
        ' Assigned once, after the heading and all ten rows are drawn.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Same generation as Mon5, except for three differences. The dividend carries ~ and is spelled
    ''' with three letter factors in pasbi1. The answer carries ^. The Gyou2 arguments differ.
    ''' </summary>
    Sub Mon6()

        syoki()

        miti(1) = 1

        miti(10) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"


        Dim ruto As Integer

        For i = 1 To 10

            Dim pas1, bun1, bos1, pas2, bun2, bos2, bos3, bun3, pas3 As Integer

            Dim moji1, moji2, mozi As String

            moji1 = ""
            moji2 = ""
            mozi = ""
            Dim pasbi1 As String = ""
            Dim bunbi1 As String = ""
            Dim bosbi4 As String = ""
            Dim bunbi3 As String = ""
            Dim bosbi2 As String = ""


            ruto = rnd.Next(0, 9)

            If ruto >= 0 And ruto <= 7 Then
                mozi = "x"
                moji2 = "y"
            ElseIf ruto = 8 Then
                mozi = "a"
                moji2 = "b"
            End If


            bun1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun1 = -1 * bun1
            End If

            bos1 = rnd.Next(1, 10)

            bun3 = bun1
            bos3 = bos1
            pas2 = 1
            ' Same greatest-common-divisor search as in Mon5. With -6 and 9 it settles on 3,
            ' giving -2/3.
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun1 = bun3
            bos1 = bos3

            bun2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun2 = -1 * bun2
            End If
            bos2 = rnd.Next(1, 10)

            bun3 = bun2
            bos3 = bos2
            pas2 = 1
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun2 = bun3
            bos2 = bos3


            bun3 = bun1 * bun2

            bos3 = bos1 * bos2

            pas2 = 1
            ' Reduces divisor times answer. Example: 2/1 and -5/3 give -10/3, where no v above 1
            ' divides both parts, so pas1 = -10 and pas3 = 3.
            For v = 1 To 100
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            pas1 = bun3
            pas3 = bos3


            ' pasbi1 now lists the letter three times, to match the ~ on the dividend text.
            ' Removing the divisor's single letter leaves two, which matches the ^ on the answer.
            If pas3 = 1 Then
                Select Case pas1
                    Case Is < -1
                        moji1 = pas1.ToString & mozi & "~"
                        pasbi1 = (-1 * pas1).ToString & "× " & mozi & "× " & mozi & "× " & mozi
                    Case -1
                        moji1 = "-" & mozi & "~"
                        pasbi1 = mozi & "× " & mozi & "× " & mozi
                    Case 1
                        moji1 = mozi & "~"
                        pasbi1 = mozi & "× " & mozi & "× " & mozi
                    Case Is > 1
                        moji1 = pas1.ToString & mozi & "~"
                        pasbi1 = pas1.ToString & "× " & mozi & "× " & mozi & "× " & mozi
                End Select

                bunbi1 = ""


            Else
                ' For pas1 = -10, pas3 = 3 and the letter x, this yields -#10/3#x~. The factor
                ' list is 10× x× x× x, with bunbi1 = 3.
                If pas1 < 0 Then
                    moji1 = "-#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & "~"
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi & "× " & mozi
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi & "× " & mozi
                    End If
                Else
                    moji1 = "#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & "~"
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi & "× " & mozi
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi & "× " & mozi
                    End If

                End If


            End If

            ' The divisor is handled exactly as in Mon5: a single letter to the first power, with
            ' the same parentheses and Í…Ì wrappers.
            If bos1 = 1 Then
                Select Case bun1
                    Case Is < -1
                        moji2 = "(" & bun1.ToString & mozi & ")"
                        bosbi4 = "Í-#1/" & Math.Abs(bun1).ToString & mozi & "#Ì"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    Case -1
                        moji2 = "(-" & mozi & ")"
                        bosbi4 = "Í-#1/" & mozi & "#Ì"
                        bunbi3 = ""
                        bosbi2 = mozi

                    Case 1
                        moji2 = mozi
                        bosbi4 = "#1/" & mozi & "#"
                        bunbi3 = ""
                        bosbi2 = mozi

                    Case Is > 1
                        moji2 = bun1.ToString & mozi
                        bosbi4 = "#1/" & Math.Abs(bun1).ToString & mozi & "#"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi

                End Select
            Else
                If bun1 < 0 Then
                    moji2 = "Í-#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi & "Ì"
                    bosbi4 = "Í-#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & "#Ì"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi
                        bosbi4 = "Í-#" & bos1.ToString & "/" & mozi & "#Ì"
                    End If
                Else
                    moji2 = "#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi
                    bosbi4 = "#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & "#"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi
                        bosbi4 = "#" & bos1.ToString & "/" & mozi & "#"
                    End If
                End If

            End If

            monst(i) = moji1 & "÷" & moji2

            ' Unlike Mon5, there is only one answer pass, and every form ends with ^. For bun2 =
            ' -5 and bos2 = 3 it gives -#5/3#x^.
            If bos2 = 1 Then
                Select Case bun2
                    Case Is < -1
                        mkota(i) = bun2.ToString & mozi & "^"
                    Case -1
                        mkota(i) = "-" & mozi & "^"
                    Case 1
                        mkota(i) = mozi & "^"
                    Case Is > 1
                        mkota(i) = bun2.ToString & mozi & "^"
                End Select
            Else
                If bun2 < 0 Then
                    mkota(i) = "-#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#" & mozi & "^"
                Else
                    mkota(i) = "#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#" & mozi & "^"
                End If
            End If
            stkota(i) = moji1 & "×" & bosbi4
            ' The sign test and the four layouts of the expanded fraction match Mon5. Only pasbi1
            ' differs, because it carries three letter factors.
            If pas1 * bun1 < 0 Then

                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            Else

                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            End If
            stkota(i + 20) = mkota(i)

        Next

        ' Here the last Gyou2 argument is 15 for the heading and 30 for the rows, the reverse of
        ' the pair Mon5 passes.
        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10

            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 30)
            End If

        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Divides a two-letter term by a two-letter term, so both letters cancel and the answer is a
    ''' number. mozi2 supplies the second letter that Mon5 and Mon6 do not use.
    ''' </summary>
    Sub Mon7()

        syoki()

        miti(1) = 1

        miti(10) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"


        Dim ruto As Integer

        For i = 1 To 10

            Dim pas1, bun1, bos1, pas2, bun2, bos2, bos3, bun3, pas3 As Integer

            ' mozi2 is the second letter: y goes with x and b goes with a. The same ruto draw
            ' chooses both letters.
            Dim moji1, moji2, mozi, mozi2 As String

            moji1 = ""
            moji2 = ""
            mozi = ""
            mozi2 = ""
            Dim pasbi1 As String = ""
            Dim bunbi1 As String = ""
            Dim bosbi4 As String = ""
            Dim bunbi3 As String = ""
            Dim bosbi2 As String = ""


            ruto = rnd.Next(0, 9)

            If ruto >= 0 And ruto <= 7 Then
                mozi = "x"
                mozi2 = "y"
            ElseIf ruto = 8 Then
                mozi = "a"
                mozi2 = "b"
            End If


            bun1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun1 = -1 * bun1
            End If

            bos1 = rnd.Next(1, 10)

            bun3 = bun1
            bos3 = bos1
            pas2 = 1
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun1 = bun3
            bos1 = bos3

            bun2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bun2 = -1 * bun2
            End If
            bos2 = rnd.Next(1, 10)

            bun3 = bun2
            bos3 = bos2
            pas2 = 1
            For v = 1 To 10
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            bun2 = bun3
            bos2 = bos3


            bun3 = bun1 * bun2

            bos3 = bos1 * bos2

            pas2 = 1
            ' Example: the divisor 3/2 and the answer -4/9 give -12/18, which is reduced by 6 to
            ' pas1 = -2 and pas3 = 3.
            For v = 1 To 100
                If bun3 Mod v = 0 And bos3 Mod v = 0 Then
                    pas2 = v
                End If
            Next

            bun3 = bun3 / pas2
            bos3 = bos3 / pas2

            pas1 = bun3
            pas3 = bos3


            ' pasbi1 spells the two letters as separate factors, for example 2× x× y, so that they
            ' pair off one by one with the divisor's factors in the expanded fraction.
            If pas3 = 1 Then
                Select Case pas1
                    Case Is < -1
                        moji1 = pas1.ToString & mozi & mozi2
                        pasbi1 = (-1 * pas1).ToString & "× " & mozi & "× " & mozi2
                    Case -1
                        moji1 = "-" & mozi & mozi2
                        pasbi1 = mozi & "× " & mozi2
                    Case 1
                        moji1 = mozi & mozi2
                        pasbi1 = mozi & "× " & mozi2
                    Case Is > 1
                        moji1 = pas1.ToString & mozi & mozi2
                        pasbi1 = pas1.ToString & "× " & mozi & "× " & mozi2
                End Select

                bunbi1 = ""


            Else
                If pas1 < 0 Then
                    moji1 = "-#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & mozi2
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi2
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi2
                    End If
                Else
                    moji1 = "#" & Math.Abs(pas1).ToString & "/" & pas3.ToString & "#" & mozi & mozi2
                    pasbi1 = Math.Abs(pas1).ToString & "× " & mozi & "× " & mozi2
                    bunbi1 = pas3.ToString
                    If Math.Abs(pas1) = 1 Then
                        pasbi1 = mozi & "× " & mozi2
                    End If

                End If


            End If

            ' Every divisor string now carries both letters. bosbi2 lists them as two factors, and
            ' the reciprocal puts both letters under the bar, for example #1/3xy#.
            If bos1 = 1 Then
                Select Case bun1
                    Case Is < -1
                        moji2 = "(" & bun1.ToString & mozi & mozi2 & ")"
                        bosbi4 = "Í-#1/" & Math.Abs(bun1).ToString & mozi & mozi2 & "#Ì"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi & "× " & mozi2
                    Case -1
                        moji2 = "(-" & mozi & mozi2 & ")"
                        bosbi4 = "Í-#1/" & mozi & mozi2 & "#Ì"
                        bunbi3 = ""
                        bosbi2 = mozi & "× " & mozi2

                    Case 1
                        moji2 = mozi & mozi2
                        bosbi4 = "#1/" & mozi & mozi2 & "#"
                        bunbi3 = ""
                        bosbi2 = mozi & "× " & mozi2

                    Case Is > 1
                        moji2 = bun1.ToString & mozi & mozi2
                        bosbi4 = "#1/" & Math.Abs(bun1).ToString & mozi & mozi2 & "#"
                        bunbi3 = ""
                        bosbi2 = Math.Abs(bun1).ToString & "× " & mozi & "× " & mozi2

                End Select
            Else
                If bun1 < 0 Then
                    moji2 = "Í-#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi & mozi2 & "Ì"
                    bosbi4 = "Í-#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & mozi2 & "#Ì"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi & "× " & mozi2
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi & "× " & mozi2
                        bosbi4 = "Í-#" & bos1.ToString & "/" & mozi & mozi2 & "#Ì"
                    End If
                Else
                    moji2 = "#" & Math.Abs(bun1).ToString & "/" & bos1.ToString & "#" & mozi & mozi2
                    bosbi4 = "#" & bos1.ToString & "/" & Math.Abs(bun1).ToString & mozi & mozi2 & "#"
                    bunbi3 = bos1.ToString
                    bosbi2 = Math.Abs(bun1).ToString & "× " & mozi & "× " & mozi2
                    If Math.Abs(bun1) = 1 Then
                        bosbi2 = mozi & "× " & mozi2
                        bosbi4 = "#" & bos1.ToString & "/" & mozi & mozi2 & "#"
                    End If
                End If

            End If

            monst(i) = moji1 & "÷" & moji2

            ' The answer has no letter. A whole bun2 is written with its own sign, for example -4,
            ' and a fraction uses the #…# form with the sign outside.
            If bos2 = 1 Then
                mkota(i) = bun2.ToString
            Else
                If bun2 < 0 Then
                    mkota(i) = "-#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#"
                Else
                    mkota(i) = "#" & Math.Abs(bun2).ToString & "/" & bos2.ToString & "#"
                End If
            End If
            ' The working lines follow the same three-slot scheme as in Mon5 and Mon6: the
            ' reciprocal form in i, the expanded fraction in i + 10, and the answer in i + 20.
            stkota(i) = moji1 & "×" & bosbi4
            If pas1 * bun1 < 0 Then

                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "-#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            Else

                If bunbi3 = "" Then
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                Else
                    If bunbi1 = "" Then
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bosbi2 & "#"
                    Else
                        stkota(i + 10) = "#" & pasbi1 & "× " & bunbi3 & "/" & bunbi1 & "× " & bosbi2 & "#"
                    End If

                End If
            End If
            stkota(i + 20) = mkota(i)

        Next

        Gyou2(0, 0, monst(0), 15)

        For i = 1 To 10

            ' Rows again depend on RadioButton5 for showing the answer. Here they pass 25 as
            ' Gyou2's last argument.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If

        Next
        PictureBox1.Image = img

    End Sub

End Class
