' Three generators each fill a set of ten problems in which one term is divided by two others,
' with the rational coefficients kept as marked-up strings. Each routine paints the drawing area
' white and fills three arrays. monst holds the problem texts, with the title at index 0 and
' problems at 1 to 10. stkota holds the rewritten multiplication form at 1 to 10 and the answer at
' 11 to 20, and mkota holds the answer. Every line is then drawn through Gyou2 and img is attached
' to PictureBox1. A problem is redrawn until its reduced answer has numerator and denominator
' under 100 in absolute value; Mon7 builds the dividend from the divisors so its quotient is a
' whole number.
Imports System.Math

Partial Public Class Form71
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds ten problems of the form (a/d)x~y ÷ (b/e)xy ÷ (c/f)x, taking x and y from m3 and m4.
    ''' The answer coefficient is a·e·f / (d·b·c) and is attached to the first letter only.
    ''' </summary>
    Sub Mon6()
        syoki()
        miti(1) = 22

        ' Paints the full 600 by 610 area white before any text is drawn, so nothing from an
        ' earlier problem set remains visible.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"  'タイトル
        '＊＊＊＊＊＊＊＊＊＊＊

        Dim a, b, c, d, e, f, h, i, j, k, l, i2, i3, l2 As Integer
        ' m1, m2 and m6 hold the three terms of the problem, m11 and m13 the reciprocals of the
        ' two divisors, m7 the answer coefficient, and m3 to m5 the variable letters.
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11, m12, m13 As String '有理式なので文字列とする
        ' mondai runs from 1 to 10 and indexes monst, stkota and mkota; the outer loop stops once
        ' it passes 10.
        Dim mondai As Integer = 1
        Do
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m6 = ""
            m7 = ""
            m8 = ""
            m9 = ""
            m10 = ""
            m11 = ""
            m12 = ""
            m13 = ""

            ' rnd.Next(0, 9) returns 0 to 8, so x, y, z are used for eight of the nine values and
            ' a, b, c only for 8; these letters are unrelated to the Integer variables of the same
            ' names.
            i = rnd.Next(0, 9)
            If i >= 0 AndAlso i <= 7 Then
                m3 = "x"
                m4 = "y"
                m5 = "z"
            ElseIf i = 8 Then
                m3 = "a"
                m4 = "b"
                m5 = "c"
            End If
            ' Redraws all six values until the reduced quotient has both parts below 100 in
            ' absolute value; for example a = 9, f = 9, e = 7 with d = c = b = 1 gives 567/1 and
            ' is redrawn.
            Do
                ' Each coefficient pair is numerator over denominator (a/d, b/e, c/f): numerators
                ' are 1 to 9 with a random sign and denominators are 1 to 9 and positive, so no
                ' coefficient is zero and no denominator is zero.
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                d = rnd.Next(1, 10)
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                e = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                f = rnd.Next(1, 10)
                '--
                k = a * f * e
                ' k/h is the quotient a·f·e / (d·c·b) of the three coefficients, and here it is
                ' reduced only for the size test below.
                h = d * c * b
                ' Each pass keeps the largest i3 up to 100 that divides both values; Mod keeps the
                ' sign of the dividend, so the zero test also works for negatives. A second pass
                ' is needed because the common factor can exceed 100: with k = h = 729 the first
                ' pass divides by 81, leaving 9 and 9, and the second divides by 9.
                i2 = 1
                For i3 = 1 To 100
                    If k Mod i3 = 0 And h Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                ' Integer / Integer yields a Double that is converted back on assignment; the
                ' result is exact because i2 divides both values.
                k = k / i2
                h = h / i2
                i2 = 1
                For i3 = 1 To 100
                    If k Mod i3 = 0 And h Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                k = k / i2
                h = h / i2
                '--
            Loop Until Abs(k) < 100 And Abs(h) < 100

            '約分返却
            k = a
            h = d
            l = 1
            ' Both values lie between 1 and 9 in size, so the largest common divisor up to 10 is
            ' their full greatest common divisor; 6/4 becomes 3/2.
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next
            a = k / l
            d = h / l
            '分母が1の時
            If d = 1 Then
                ' A whole coefficient shows -1 and 1 as a sign only and puts negatives in
                ' parentheses, so -3 with x and y gives (-3x~y) and 1 gives x~y.
                Select Case a
                    Case Is < -1
                        m1 = "(" & a.ToString & m3 & "~" & m4 & ")"
                    Case -1
                        m1 = "(-" & m3 & "~" & m4 & ")"
                    Case 1
                        m1 = "" & m3 & "~" & m4 & ""
                    Case Is > 1
                        m1 = "" & a.ToString & m3 & "~" & m4 & ""
                End Select
            Else
                '分数小テスト 対応

                If a < 0 Then
                    ' A fraction is written as #num/den# before the letters; a negative one keeps
                    ' its minus ahead of it and is wrapped in the Í … Ì pair, while a positive one
                    ' is not.
                    m1 = "Í-#" & Abs(a).ToString & "/" & d.ToString & "#" & m3 & "~" & m4 & "Ì"
                Else
                    m1 = "#" & Abs(a).ToString & "/" & d.ToString & "#" & m3 & "~" & m4
                End If
            End If
            '約分返却
            k = b
            ' Same reduction and layout for the first divisor b/e, whose term carries both letters
            ' side by side.
            h = e
            l = 1
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next

            b = k / l
            e = h / l

            '分母が1の時

            If e = 1 Then
                Select Case b
                    Case Is < -1
                        m2 = "(" & b.ToString & m3 & m4 & ")"
                    Case -1
                        m2 = "(-" & m3 & m4 & ")"
                    Case 1
                        m2 = "" & m3 & m4 & ""
                    Case Is > 1
                        m2 = "" & b.ToString & m3 & m4 & ""
                End Select
            Else
                '分数小テスト 対応

                If b < 0 Then
                    m2 = "Í-#" & Abs(b).ToString & "/" & e.ToString & "#" & m3 & m4 & "Ì"
                Else
                    m2 = "#" & Abs(b).ToString & "/" & e.ToString & "#" & m3 & m4
                End If
            End If
            '約分返却
            k = c
            ' Same again for the second divisor c/f, whose term carries only the first letter.
            h = f
            l = 1
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next

            c = k / l
            f = h / l
            '分母が1の時

            If f = 1 Then
                Select Case c
                    Case Is < -1
                        m6 = "(" & c.ToString & m3 & ")"
                    Case -1
                        m6 = "(-" & m3 & ")"
                    Case 1
                        m6 = "" & m3 & ""
                    Case Is > 1
                        m6 = "" & c.ToString & m3 & ""
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m6 = "Í-#" & Abs(c).ToString & "/" & f.ToString & "#" & m3 & "Ì"
                Else
                    m6 = "#" & Abs(c).ToString & "/" & f.ToString & "#" & m3
                End If
            End If


            'その他の処理
            If e = 1 Then
                ' m11 is the reciprocal of the b/e term for the multiplication form: the
                ' coefficient flips to e/b, the letters move below the fraction bar, and negatives
                ' take the Í … Ì pair; b = -3, e = 1 with x and y gives Í-#1/3xy#Ì.
                Select Case b
                    Case Is < -1
                        m11 = "Í-#1/" & (-1 * b).ToString & m3 & m4 & "#Ì"
                    Case -1
                        m11 = "Í-#1/" & m3 & m4 & "#Ì"
                    Case 1
                        m11 = "#1/" & m3 & m4 & "#"
                    Case Is > 1
                        m11 = "#1/" & b.ToString & m3 & m4 & "#"
                End Select
            Else
                '分数小テスト 対応

                If b < 0 Then
                    m11 = "Í-#" & e.ToString & "/" & Abs(b).ToString & m3 & m4 & "#Ì"
                    ' When |b| is 1 the 1 is dropped from the denominator, so e = 2, b = -1 gives
                    ' Í-#2/xy#Ì.
                    If Abs(b) = 1 Then m11 = "Í-#" & e.ToString & "/" & m3 & m4 & "#Ì"
                Else
                    m11 = "#" & e.ToString & "/" & Abs(b).ToString & m3 & m4 & "#"
                    If Abs(b) = 1 Then m11 = "#" & e.ToString & "/" & m3 & m4 & "#"
                End If
            End If


            'その他の処理
            If f = 1 Then
                ' m13 is the reciprocal of the c/f term, built by the same rules with only the
                ' first letter.
                Select Case c
                    Case Is < -1
                        m13 = "Í-#1/" & (-1 * c).ToString & m3 & "#Ì"
                    Case -1
                        m13 = "Í-#1/" & m3 & "#Ì"
                    Case 1
                        m13 = "#1/" & m3 & "#"
                    Case Is > 1
                        m13 = "#1/" & c.ToString & m3 & "#"
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m13 = "Í-#" & f.ToString & "/" & Abs(c).ToString & m3 & "#Ì"
                    If Abs(c) = 1 Then m13 = "Í-#" & f.ToString & "/" & m3 & "#Ì"
                Else
                    m13 = "#" & f.ToString & "/" & Abs(c).ToString & m3 & "#"
                    If Abs(c) = 1 Then m13 = "#" & f.ToString & "/" & m3 & "#"
                End If
            End If

            ' A coin flip sets the order of the two divisors; stkota lists the reciprocals in the
            ' matching order, and the answer computed below is the same for either order.
            If rnd.Next(0, 2) < 1 Then
                monst(mondai) = m1 & "÷" & m2 & "÷" & m6
                stkota(mondai) = m1 & "×" & m11 & "×" & m13
            Else
                monst(mondai) = m1 & "÷" & m6 & "÷" & m2
                stkota(mondai) = m1 & "×" & m13 & "×" & m11
            End If
            '＊＊＊＊＊＊＊
            k = a * f * e
            h = d * c * b
            ' Moves the sign into the numerator, so 3/-4 becomes -3/4 and -3/-4 becomes 3/4, and
            ' the denominator j is positive from here on.
            If h < 0 Then
                k = -1 * k
                h = -1 * h
            End If

            ' Same two-pass reduction as in the retry loop, so i/j ends in lowest terms.
            i2 = 1
            For i3 = 1 To 100
                If k Mod i3 = 0 And h Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            k = k / i2
            h = h / i2
            '約分2
            i2 = 1
            For i3 = 1 To 100
                If k Mod i3 = 0 And h Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            i = k / i2
            j = h / i2
            ' For a whole answer, -1 becomes a lone minus and 1 becomes nothing, so the letter
            ' follows directly. Otherwise the fraction is written as #num/den# with a leading
            ' minus, without the marker pair used in the problem text.
            If j = 1 Then
                Select Case i
                    Case Is < -1
                        m7 = i.ToString
                    Case -1
                        m7 = "-"
                    Case 1
                        m7 = ""
                    Case Is > 1
                        m7 = i.ToString
                End Select
            Else
                If i < 0 Then
                    m7 = "-#" & Abs(i).ToString & "/" & j.ToString & "#"
                Else
                    m7 = "#" & Abs(i).ToString & "/" & j.ToString & "#"
                End If
            End If

            ' The answer carries only the first letter. stkota keeps a copy at mondai + 10 and
            ' clears mondai + 20, so one run writes indexes 1 to 30.
            mkota(mondai) = m7 & m3
            stkota(mondai + 10) = mkota(mondai)
            stkota(mondai + 20) = ""

            mondai = mondai + 1
        Loop Until mondai > 10



        'タイトル
        Gyou2(0, 0, monst(0), 15)


        ' The title is drawn first with size 15. The problems follow with a second argument that
        ' steps by 55 from 55 to 550, and each line ends with = and the answer when RadioButton5
        ' is checked.
        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next


        '*******************
        PictureBox1.Image = img  'Bitmapをアタッチ

    End Sub

    ''' <summary>
    ''' Builds ten problems of the form (a/e)x~y^ ÷ (b/f)x^ ÷ (c/h)y, with the answer attached to
    ''' both letters. The dividend coefficient is built from the divisors, so the quotient always
    ''' comes out as a whole number from 1 to 5.
    ''' </summary>
    Sub Mon7()
        syoki()
        miti(1) = 22

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"  'タイトル
        '＊＊＊＊＊＊＊＊＊＊＊

        Dim a, b, c, e, f, h, i, j, k, l, i2, i3, l2 As Integer
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11, m12, m13 As String '有理式なので文字列とする
        Dim mondai As Integer = 1
        Do
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m6 = ""
            m7 = ""
            m8 = ""
            m9 = ""
            m10 = ""
            m11 = ""
            m12 = ""
            m13 = ""

            i = rnd.Next(0, 9)
            If i >= 0 AndAlso i <= 7 Then
                m3 = "x"
                m4 = "y"
                m5 = "z"
            ElseIf i = 8 Then
                m3 = "a"
                m4 = "b"
                m5 = "c"
            End If
            Do
                ' The divisors are drawn first, b/f with a random sign and then c/h, and each is
                ' reduced at once by its largest common divisor up to 10.
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                j = b
                k = f
                l = 1
                For l2 = 1 To 10
                    If j Mod l2 = 0 And k Mod l2 = 0 Then
                        l = l2
                    End If
                Next
                b = j / l
                f = k / l

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)
                j = c
                k = h
                l = 1
                For l2 = 1 To 10
                    If j Mod l2 = 0 And k Mod l2 = 0 Then
                        l = l2
                    End If
                Next
                c = j / l
                h = k / l

                ' The dividend is b·c·b·n over f·f·h, with n from rnd.Next(1, 6), which is 1 to 5.
                ' The answer below is a·h·f·f / (e·c·b·b), so it always reduces to n. For example
                ' b = 2, f = 3, c = -1, h = 1, n = 4 gives a = -16, e = 9 and answer 4.
                a = b * c * b * rnd.Next(1, 6)
                e = f * f * h

                ' The dividend is reduced twice, as in Mon6, and the draw repeats until both of
                ' its parts are under 100 in absolute value, since this reduced form is what gets
                ' shown.
                j = a
                k = e
                i2 = 1
                For i3 = 1 To 100
                    If j Mod i3 = 0 And k Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                j = j / i2
                k = k / i2
                i2 = 1
                For i3 = 1 To 100
                    If j Mod i3 = 0 And k Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                a = j / i2
                e = k / i2
                '-----

            Loop Until Abs(a) < 100 And Abs(e) < 100

            '約分返却
            j = a
            k = e
            l = 1
            For l2 = 1 To 10
                If j Mod l2 = 0 And k Mod l2 = 0 Then
                    l = l2
                End If
            Next
            a = j / l
            e = k / l
            '分母が1の時
            If e = 1 Then
                ' Same layout as Mon6's dividend, with the ^ marker after the second letter and
                ' inside any parentheses or marker pair.
                Select Case a
                    Case Is < -1
                        m1 = "(" & a.ToString & m3 & "~" & m4 & "^)"
                    Case -1
                        m1 = "(-" & m3 & "~" & m4 & "^)"
                    Case 1
                        m1 = "" & m3 & "~" & m4 & "^"
                    Case Is > 1
                        m1 = "" & a.ToString & m3 & "~" & m4 & "^"
                End Select
            Else
                '分数小テスト 対応

                If a < 0 Then
                    m1 = "Í-#" & Abs(a).ToString & "/" & e.ToString & "#" & m3 & "~" & m4 & "^Ì"
                Else
                    m1 = "#" & Abs(a).ToString & "/" & e.ToString & "#" & m3 & "~" & m4 & "^"
                End If
            End If
            '約分2
            j = b
            k = f
            l = 1
            For l2 = 1 To 10
                If j Mod l2 = 0 And k Mod l2 = 0 Then
                    l = l2
                End If
            Next

            b = j / l
            f = k / l
            '分母が1の時
            If f = 1 Then
                ' A whole coefficient other than 1 is parenthesized before the ^ marker, as in
                ' (-2x)^ or (3x)^, and 1 gives x^. A fraction is always wrapped in Í … Ì and
                ' followed by Ò, whatever its sign.
                Select Case b
                    Case Is < -1
                        m2 = "(" & b.ToString & m3 & ")^"
                    Case -1
                        m2 = "(-" & m3 & ")^"
                    Case 1
                        m2 = "" & m3 & "^"
                    Case Is > 1
                        m2 = "(" & b.ToString & m3 & ")^"
                End Select
            Else
                '分数小テスト 対応

                If b < 0 Then
                    m2 = "Í-#" & Abs(b).ToString & "/" & f.ToString & "#" & m3 & "ÌÒ"
                Else
                    m2 = "Í#" & Abs(b).ToString & "/" & f.ToString & "#" & m3 & "ÌÒ"
                End If
            End If
            '約分3
            j = c
            k = h
            l = 1
            For l2 = 1 To 10
                If j Mod l2 = 0 And k Mod l2 = 0 Then
                    l = l2
                End If
            Next

            c = j / l
            h = k / l
            '分母が1の時

            If h = 1 Then
                ' The second divisor c/h uses the second letter, so the first letter appears only
                ' in the dividend and the squared divisor.
                Select Case c
                    Case Is < -1
                        m6 = "(" & c.ToString & m4 & ")"
                    Case -1
                        m6 = "(-" & m4 & ")"
                    Case 1
                        m6 = "" & m4 & ""
                    Case Is > 1
                        m6 = "" & c.ToString & m4 & ""
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m6 = "Í-#" & Abs(c).ToString & "/" & h.ToString & "#" & m4 & "Ì"
                Else
                    m6 = "#" & Abs(c).ToString & "/" & h.ToString & "#" & m4
                End If
            End If


            'その他の処理
            If f = 1 Then
                ' m10 is the reciprocal of the b/f term with both parts squared, f²/b², and x^
                ' goes below the bar. Squaring removes the sign, so no marker pair is needed: b =
                ' -2, f = 3 gives #9/4x^#.
                m10 = "#1/" & (b * b).ToString & m3 & "^#"
                If Abs(b) = 1 Then m10 = "#1/" & m3 & "^#"
            Else
                m10 = "#" & (f * f).ToString & "/" & (b * b).ToString & m3 & "^#"
                If Abs(b) = 1 Then m10 = "#" & (f * f).ToString & "/" & m3 & "^#"
            End If


            'その他の処理
            If h = 1 Then
                ' m13 is the reciprocal of c/h with the second letter, using the same sign and |c|
                ' = 1 rules as Mon6.
                Select Case c
                    Case Is < -1
                        m13 = "Í-#1/" & (-1 * c).ToString & m4 & "#Ì"
                    Case -1
                        m13 = "Í-#1/" & m4 & "#Ì"
                    Case 1
                        m13 = "#1/" & m4 & "#"
                    Case Is > 1
                        m13 = "#1/" & c.ToString & m4 & "#"
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m13 = "Í-#" & h.ToString & "/" & Abs(c).ToString & m4 & "#Ì"
                    If Abs(c) = 1 Then m13 = "Í-#" & h.ToString & "/" & m4 & "#Ì"
                Else
                    m13 = "#" & h.ToString & "/" & Abs(c).ToString & m4 & "#"
                    If Abs(c) = 1 Then m13 = "#" & h.ToString & "/" & m4 & "#"
                End If
            End If

            ' As in Mon6, the divisor order is chosen at random, and stkota keeps the reciprocals
            ' in the same order.
            If rnd.Next(0, 2) < 1 Then
                monst(mondai) = m1 & "÷" & m2 & "÷" & m6
                stkota(mondai) = m1 & "×" & m10 & "×" & m13
            Else
                monst(mondai) = m1 & "÷" & m6 & "÷" & m2
                stkota(mondai) = m1 & "×" & m13 & "×" & m10
            End If
            '＊＊＊＊＊＊＊　答えSTKOTAを入れる
            '-----------------------
            j = a * h * f * f
            ' j/k is (a/e) ÷ (b/f)² ÷ (c/h), where f·f and b·b come from squaring the middle
            ' divisor; the sign flip then makes k positive.
            k = e * c * b * b
            If k < 0 Then
                j = -1 * j
                k = -1 * k
            End If
            '$$$$$$$$$$$$
            i2 = 1
            ' Because k is positive, this loop can try every i3 up to k and find the full greatest
            ' common divisor in one pass. In the example above, 144/36 becomes 4/1, and the pass
            ' capped at 100 then finds only 1.
            For i3 = 1 To k
                If j Mod i3 = 0 And k Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            j = j / i2
            k = k / i2
            '$$$$$$
            i2 = 1
            For i3 = 1 To 100
                If j Mod i3 = 0 And k Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            i = j / i2
            j = k / i2
            'END
            If j = 1 Then
                Select Case i
                    Case Is < -1
                        m7 = i.ToString
                    Case -1
                        m7 = "-"
                    Case 1
                        m7 = ""
                    Case Is > 1
                        m7 = i.ToString
                End Select
            Else
                If i < 0 Then
                    m7 = "-#" & Abs(i).ToString & "/" & j.ToString & "#"
                Else
                    m7 = "#" & Abs(i).ToString & "/" & j.ToString & "#"
                End If
            End If

            ' The answer carries both letters, so the example above is stored as 4xy.
            mkota(mondai) = m7 & m3 & m4
            stkota(mondai + 10) = mkota(mondai)
            stkota(mondai + 20) = ""

            mondai = mondai + 1
        Loop Until mondai > 10
        'タイトル
        Gyou2(0, 0, monst(0), 15)

        'mondaiの表示
        For i = 1 To 10
            ' Same drawing layout as Mon6, with the answer appended after = only when RadioButton5
            ' is checked.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next
        '*******************
        PictureBox1.Image = img  'Bitmapをアタッチ

    End Sub

    ''' <summary>
    ''' Builds ten problems of the form (a/d·xy)^ ÷ (b/e)xy ÷ (c/f)x, in which the dividend
    ''' coefficient enters squared. The answer coefficient a²·f·e / (d²·c·b) is attached to the
    ''' second letter only.
    ''' </summary>
    Sub Mon8()
        syoki()
        miti(1) = 22

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"  'タイトル
        '＊＊＊＊＊＊＊＊＊＊＊

        Dim a, b, c, d, e, f, h, i, j, k, l, i2, i3, l2 As Integer
        Dim m1, m2, m3, m4, m5, m6, m7, m8, m9, m10, m11, m12, m13 As String '有理式なので文字列とする
        Dim mondai As Integer = 1
        Do
            m1 = ""
            m2 = ""
            m3 = ""
            m4 = ""
            m5 = ""
            m6 = ""
            m7 = ""
            m8 = ""
            m9 = ""
            m10 = ""
            m11 = ""
            m12 = ""
            m13 = ""

            i = rnd.Next(0, 9)
            If i >= 0 AndAlso i <= 7 Then
                m3 = "x"
                m4 = "y"
                m5 = "z"
            ElseIf i = 8 Then
                m3 = "a"
                m4 = "b"
                m5 = "c"
            End If
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                d = rnd.Next(1, 10)
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                e = rnd.Next(1, 10)
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c
                f = rnd.Next(1, 10)
                '--
                k = a * a * f * e
                ' The size test uses the squared dividend coefficient: a = 9 with every other
                ' value 1 gives 81 and passes, while a = 9, f = 2 gives 162 and is redrawn.
                h = d * d * c * b
                i2 = 1
                For i3 = 1 To 100
                    If k Mod i3 = 0 And h Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                k = k / i2
                h = h / i2
                i2 = 1
                For i3 = 1 To 100
                    If k Mod i3 = 0 And h Mod i3 = 0 Then
                        i2 = i3
                    End If
                Next
                k = k / i2
                h = h / i2
                '--
            Loop Until Abs(k) < 100 And Abs(h) < 100

            '約分1
            k = a
            h = d
            l = 1
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next
            a = k / l
            d = h / l
            '分母が1の時

            If d = 1 Then
                ' The dividend term is always parenthesized before ^, even for coefficient 1,
                ' which gives (xy)^. A fraction is wrapped in Í … ÌÒ whatever its sign.
                Select Case a
                    Case Is < -1
                        m1 = "(" & a.ToString & m3 & m4 & ")^"
                    Case -1
                        m1 = "(-" & m3 & m4 & ")^"
                    Case 1
                        m1 = "(" & m3 & m4 & ")^"
                    Case Is > 1
                        m1 = "(" & a.ToString & m3 & m4 & ")^"
                End Select
            Else
                '分数小テスト 対応

                If a < 0 Then
                    m1 = "Í-#" & Abs(a).ToString & "/" & d.ToString & "#" & m3 & m4 & "ÌÒ"
                Else
                    m1 = "Í#" & Abs(a).ToString & "/" & d.ToString & "#" & m3 & m4 & "ÌÒ"
                End If
            End If
            '分母が1の時
            If d = 1 Then
                ' m8 is the dividend with its square written out for the multiplication form, as
                ' a² followed by x^y^. A fraction becomes #a²x^y^/d²#, so a = -3, d = 2 gives
                ' #9x^y^/4#, and |a| = 1 drops the 1.
                m8 = (a * a).ToString & m3 & "^" & m4 & "^"
                If Abs(a) = 1 Then m8 = m3 & "^" & m4 & "^"
            Else
                '分数小テスト 対応

                m8 = "#" & (a * a).ToString & m3 & "^" & m4 & "^/" & (d * d).ToString & "#"
                If Abs(a) = 1 Then m8 = "#" & m3 & "^" & m4 & "^/" & (d * d).ToString & "#"
            End If


            '約分2
            k = b
            h = e
            l = 1
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next

            b = k / l
            e = h / l

            '分母が1の時

            If e = 1 Then
                ' The b/e divisor is laid out like Mon6's, except that a positive fraction also
                ' gets the Í … Ì pair here.
                Select Case b
                    Case Is < -1
                        m2 = "(" & b.ToString & m3 & m4 & ")"
                    Case -1
                        m2 = "(-" & m3 & m4 & ")"
                    Case 1
                        m2 = "" & m3 & m4 & ""
                    Case Is > 1
                        m2 = "" & b.ToString & m3 & m4 & ""
                End Select
            Else
                '分数小テスト 対応

                If b < 0 Then
                    m2 = "Í-#" & Abs(b).ToString & "/" & e.ToString & "#" & m3 & m4 & "Ì"
                Else
                    m2 = "Í#" & Abs(b).ToString & "/" & e.ToString & "#" & m3 & m4 & "Ì"
                End If
            End If
            '約分3
            k = c
            h = f
            l = 1
            For l2 = 1 To 10
                If k Mod l2 = 0 And h Mod l2 = 0 Then
                    l = l2
                End If
            Next

            ' The c/f divisor carries only the first letter, as in Mon6.
            c = k / l
            f = h / l
            '分母が1の時

            If f = 1 Then
                Select Case c
                    Case Is < -1
                        m6 = "(" & c.ToString & m3 & ")"
                    Case -1
                        m6 = "(-" & m3 & ")"
                    Case 1
                        m6 = "" & m3 & ""
                    Case Is > 1
                        m6 = "" & c.ToString & m3 & ""
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m6 = "Í-#" & Abs(c).ToString & "/" & f.ToString & "#" & m3 & "Ì"
                Else
                    m6 = "#" & Abs(c).ToString & "/" & f.ToString & "#" & m3
                End If
            End If


            'その他の処理
            If e = 1 Then
                ' m11 and m13 below are the reciprocals of the two divisors, built exactly as in
                ' Mon6.
                Select Case b
                    Case Is < -1
                        m11 = "Í-#1/" & (-1 * b).ToString & m3 & m4 & "#Ì"
                    Case -1
                        m11 = "Í-#1/" & m3 & m4 & "#Ì"
                    Case 1
                        m11 = "#1/" & m3 & m4 & "#"
                    Case Is > 1
                        m11 = "#1/" & b.ToString & m3 & m4 & "#"
                End Select
            Else
                '分数小テスト 対応

                If b < 0 Then
                    m11 = "Í-#" & e.ToString & "/" & Abs(b).ToString & m3 & m4 & "#Ì"
                    If Abs(b) = 1 Then m11 = "Í-#" & e.ToString & "/" & m3 & m4 & "#Ì"
                Else
                    m11 = "#" & e.ToString & "/" & Abs(b).ToString & m3 & m4 & "#"
                    If Abs(b) = 1 Then m11 = "#" & e.ToString & "/" & m3 & m4 & "#"
                End If
            End If


            'その他の処理
            If f = 1 Then
                Select Case c
                    Case Is < -1
                        m13 = "Í-#1/" & (-1 * c).ToString & m3 & "#Ì"
                    Case -1
                        m13 = "Í-#1/" & m3 & "#Ì"
                    Case 1
                        m13 = "#1/" & m3 & "#"
                    Case Is > 1
                        m13 = "#1/" & c.ToString & m3 & "#"
                End Select
            Else
                '分数小テスト 対応

                If c < 0 Then
                    m13 = "Í-#" & f.ToString & "/" & Abs(c).ToString & m3 & "#Ì"
                    If Abs(c) = 1 Then m13 = "Í-#" & f.ToString & "/" & m3 & "#Ì"
                Else
                    m13 = "#" & f.ToString & "/" & Abs(c).ToString & m3 & "#"
                    If Abs(c) = 1 Then m13 = "#" & f.ToString & "/" & m3 & "#"
                End If
            End If

            ' Same divisor-order flip as in Mon6, but the rewritten form starts with the expanded
            ' square m8 rather than m1.
            If rnd.Next(0, 2) < 1 Then
                monst(mondai) = m1 & "÷" & m2 & "÷" & m6
                stkota(mondai) = m8 & "×" & m11 & "×" & m13
            Else
                monst(mondai) = m1 & "÷" & m6 & "÷" & m2
                stkota(mondai) = m8 & "×" & m13 & "×" & m11
            End If
            '＊＊＊＊＊＊＊
            k = a * a * f * e
            ' The numerator uses a·a to match the squared dividend; as before, the sign moves to
            ' the numerator and two reduction passes follow.
            h = d * d * c * b
            If h < 0 Then
                k = -1 * k
                h = -1 * h
            End If

            i2 = 1
            For i3 = 1 To 100
                If k Mod i3 = 0 And h Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            k = k / i2
            h = h / i2
            '約分2
            i2 = 1
            For i3 = 1 To 100
                If k Mod i3 = 0 And h Mod i3 = 0 Then
                    i2 = i3
                End If
            Next
            i = k / i2
            j = h / i2
            If j = 1 Then
                Select Case i
                    Case Is < -1
                        m7 = i.ToString
                    Case -1
                        m7 = "-"
                    Case 1
                        m7 = ""
                    Case Is > 1
                        m7 = i.ToString
                End Select
            Else
                If i < 0 Then
                    m7 = "-#" & Abs(i).ToString & "/" & j.ToString & "#"
                Else
                    m7 = "#" & Abs(i).ToString & "/" & j.ToString & "#"
                End If
            End If

            ' Only the second letter is attached to this answer, and it is copied to stkota at
            ' mondai + 10 as in the other routines.
            mkota(mondai) = m7 & m4

            stkota(mondai + 10) = mkota(mondai)
            stkota(mondai + 20) = ""

            mondai = mondai + 1
        Loop Until mondai > 10



        'タイトル
        Gyou2(0, 0, monst(0), 15)


        For i = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next


        '*******************
        PictureBox1.Image = img  'Bitmapをアタッチ

    End Sub

End Class
