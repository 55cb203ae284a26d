' Builds ten randomized drills of multiplying and dividing monomials on each call, and draws them
' into img, which is then shown in PictureBox1. Each Mon method draws coefficients until the
' result stays within its limits and formats each factor as markup text, where #p/q# is a
' fraction, ^ a square and ~ a cube. For every problem it fills three shared arrays: monst with
' the question, mkota with the answer, and stkota with working text at num, num+10 and num+20.
' After all ten are built, Gyou2 draws the heading and one row per problem, adding the answer when
' RadioButton5 is checked. Every method calls syoki before it writes any array or draws anything.
Partial Public Class Form51
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Makes ten products of A1, (A2A3)² and A3 in random order, each with a signed coefficient
    ''' that may be a fraction, so every answer has the shape coefficient·A1 A2² A3³.
    ''' </summary>
    Public Sub Mon8()
        syoki()
        miti(1) = 22
        ' Paints a 600 by 610 white block over the previous drawing; the ten rows drawn at the end
        ' step 55 apart, from 55 to 550, inside it.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 holds the heading, meaning "Compute the following"; problems use slots 1 to 10.
        monst(0) = "次の計算をしなさい。"
        ' a, b and c are the signed numerators and e, f and k the positive denominators of the
        ' three coefficients; m, n and h are scratch values for reductions; i is a loop counter
        ' that also becomes the answer's denominator.
        Dim a, b, c, d, e, f, k, h, n, m, i As Integer
        Dim A1, A2, A3, B1, B2, B3, r, r1, r2, r3, r4, r5, r6 As String
        ' num is both the problem number 1 to 10 and the base for the stkota offsets +10 and +20.
        Dim num As Integer = 1
        ' Every string is cleared on each pass because the branches below assign only some of
        ' them, and a stale piece from the previous problem would leak in.
        Do
            A1 = ""
            A2 = ""
            A3 = ""
            B1 = ""
            B2 = ""
            B3 = ""
            r1 = ""
            r2 = ""
            r3 = ""
            r = ""
            r4 = ""
            r5 = ""
            r6 = ""
            ' Since Random.Next's upper bound is exclusive, this gives 0 to 8: x, y, z is chosen 8
            ' times in 9 and a, b, c once in 9.
            Select Case rnd.Next(0, 9)
                Case 0 To 7
                    A1 = "x"
                    A2 = "y"
                    A3 = "z"
                Case 8
                    A1 = "a"
                    A2 = "b"
                    A3 = "c"
            End Select

            ' Draws again until the reduced product has |numerator| < 100 and denominator < 100.
            ' e, f and k are 1 to 9, so only a, b and c carry a sign.
            Do
                'a、eを作る
                a = rnd.Next(1, 10)
                ' A coin flip negates half the draws, so a lies in ±1 to ±9 and is never zero; b
                ' and c work the same way below.
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                e = rnd.Next(1, 10)

                'b、cを作る
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                f = rnd.Next(1, 10)

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                k = rnd.Next(1, 10)
                'もとの形を作る　bを２乗
                m = a * b * b * c
                n = e * f * f * k
                'm/nを約分
                h = 1
                ' This is a brute-force gcd: h ends as the largest i up to 10000 that divides both,
                ' since n = e·f²·k reaches 9^4 = 6561.
                ' VB Mod keeps the dividend's sign, so a negative m still gives 0 when divisible.
                ' h stays positive, so the sign stays on m.
                For i = 1 To 10000
                    If (m Mod i = 0) And (n Mod i = 0) Then
                        h = i
                    End If
                Next
                ' / yields a Double, and storing it back in an Integer is exact because h divides
                ' both values.
                m = m / h
                n = n / h
            Loop Until Math.Abs(m) < 100 And n < 100
            '分数の約分　

            m = a
            ' Each coefficient is reduced on its own for display. The product's value does not
            ' change, so the answer below still meets the loop's bound. Example: a=-6, e=4 gives
            ' h=2, so a=-3, e=2.
            n = e
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            a = m / h
            e = n / h
            ' Whole coefficient: 1 is left out, -1 leaves only a minus sign, and a negative value
            ' is parenthesized so it can follow ×.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        B2 = "(" & a.ToString & A1 & ")"
                    Case -1
                        B2 = "(-" & A1 & ")"
                    Case 1
                        B2 = A1
                    Case Is > 1
                        B2 = a.ToString & A1
                End Select
            Else
                ' Fraction coefficient, written #|a|/e# before the letter; a negative one gets
                ' Í-…Ì around it. With a=-3, e=2 this gives Í-#3/2#xÌ.
                If a < 0 Then
                    B2 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "Ì"
                Else
                    B2 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1
                End If
            End If

            ' The coefficient b/f applies to both A2 and A3, and ^ squares them. Parentheses
            ' appear even when b is 1, so the square covers both letters.
            m = b
            n = f
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            b = m / h
            f = n / h
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        B1 = "(" & b.ToString & A2 & A3 & ")^"
                    Case -1
                        B1 = "(-" & A2 & A3 & ")^"
                    Case 1
                        B1 = "(" & A2 & A3 & ")^"
                    Case Is > 1
                        B1 = "(" & b.ToString & A2 & A3 & ")^"
                End Select
            Else
                ' A fraction here is wrapped in Í…Ì whatever its sign, and Ò follows where the
                ' whole-number form ends in ^.
                If b < 0 Then
                    B1 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3 & "ÌÒ"
                Else
                    B1 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & A3 & "ÌÒ"
                End If
            End If

            ' The third factor, c/k with letter A3, uses the same rules as the first.
            m = c
            n = k
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            c = m / h
            k = n / h
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        B3 = "(" & c.ToString & A3 & ")"
                    Case -1
                        B3 = "(-" & A3 & ")"
                    Case 1
                        B3 = A3
                    Case Is > 1
                        B3 = c.ToString & A3
                End Select
            Else
                If c < 0 Then
                    B3 = "Í-#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3 & "Ì"
                Else
                    B3 = "#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3
                End If
            End If

            ' Picks one of the six orders of the three factors. The order changes only the
            ' question text, not mkota or stkota.
            Select Case rnd.Next(0, 6)
                Case 0
                    monst(num) = B2 & "×" & B1 & "×" & B3
                Case 1
                    monst(num) = B2 & "×" & B3 & "×" & B1
                Case 2
                    monst(num) = B1 & "×" & B2 & "×" & B3
                Case 3
                    monst(num) = B1 & "×" & B3 & "×" & B2
                Case 4
                    monst(num) = B3 & "×" & B1 & "×" & B2
                Case 5
                    monst(num) = B3 & "×" & B2 & "×" & B1
            End Select
            '計算
            m = a * b * b * c
            n = e * f * f * k
            'm/nを約分
            h = 1
            For i = 1 To 10000
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            d = m / h
            ' i now holds the reduced denominator; the drawing loop at the end resets it with its
            ' own For.
            i = n / h
            ' Whole answer: d=1 shows no digit and d=-1 only a minus. d is never zero because a, b
            ' and c are non-zero, so one of the four cases always applies.
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        r = d.ToString
                    Case -1
                        r = "-"
                    Case 1
                        r = ""
                    Case Is > 1
                        r = d.ToString
                End Select
            Else
                If d < 0 Then
                    r = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    r = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If
            End If
            ' The answer is stored here because r is reused below for the step text. ^ marks the
            ' square and ~ the cube, from x·(yz)²·z = x y² z³.
            mkota(num) = r & A1 & A2 & "^" & A3 & "~"
            ' Step pieces: r4 and r5 carry a and e, r6 and r carry b² and f², r1 and r2 carry c
            ' and k. Each piece ends in "× " unless it is last in its numerator or denominator,
            ' and a denominator of 1 adds nothing.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        r4 = "(" & a.ToString & ")× "
                    Case -1
                        r4 = "(-1)× "
                    Case 1
                        r4 = ""
                    Case Is > 1
                        r4 = a.ToString & "× "
                End Select
                r5 = ""
            Else
                If a < 0 Then
                    r4 = "(" & a.ToString & ")× "
                Else
                    r4 = a.ToString & "× "
                    If a = 1 Then
                        r4 = ""
                    End If
                End If
                r5 = e.ToString & "× "
            End If
            ' r is overwritten on both branches here; it held the answer text, which mkota already
            ' keeps.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        r6 = "(" & b.ToString & ")^× "
                    Case -1
                        r6 = "(-1)^× "
                    Case 1
                        r6 = ""
                    Case Is > 1
                        r6 = b.ToString & "^× "
                End Select
                r = ""
            Else
                If b < 0 Then
                    r6 = "(" & b.ToString & ")^× "
                Else
                    r6 = b.ToString & "^× "
                End If
                If b = 1 Then
                    r6 = ""
                End If
                r = f.ToString & "^× "
            End If
            ' r1 and r2 close the numerator and the denominator, so neither gets a trailing "× ".
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        r1 = "(" & c.ToString & ")"
                    Case -1
                        r1 = "(-1)"
                    Case 1
                        r1 = ""
                    Case Is > 1
                        r1 = c.ToString
                End Select
                r2 = ""
            Else
                If c < 0 Then
                    r1 = "(" & c.ToString & ")"
                Else
                    r1 = c.ToString
                    If c = 1 Then
                        r1 = ""
                    End If
                End If
                r2 = k.ToString
            End If
            ' When k is 1, f² becomes the last denominator piece, so r is rebuilt without "× ";
            ' f=1 leaves it empty.
            If r2 = "" Then
                r = f.ToString & "^"
                If f = 1 Then
                    r = ""
                End If
            End If
            ' In the same way, when c's piece is empty, b² closes the numerator and loses its "×
            ' ".
            If r1 = "" Then
                If b < 0 Then
                    r6 = "(" & b.ToString & ")^"
                Else
                    r6 = b.ToString & "^"
                End If
                If b = 1 Then
                    r6 = ""
                End If
            End If
            ' With r6 and r1 both empty, r4 closes the numerator and drops its "× "; when a is 1 too,
            ' the numerator reads 1.
            If r1 = "" And r6 = "" Then
                r4 = r4.Replace("× ", "")
                If a = 1 Then
                    r4 = "1"
                End If
            End If
            ' With k and f both 1, e stands alone in the denominator. If e is 1 as well, the
            ' branch below replaces the whole step anyway.
            If r2 = "" And r = "" Then
                r5 = e.ToString
                If e = 1 Then
                    r5 = "1"
                End If
            End If
            ' The step is a single fraction over e·f²·k. Example: a=2, e=3, b=-1, f=2, c=3, k=1
            ' gives #2× (-1)^× 3/3× 2^#×xy^z~.
            stkota(num) = "#" & r4 & r6 & r1 & "/" & r5 & r & r2 & "#×" & A1 & A2 & "^" & A3 & "~"
            ' With every denominator equal to 1, the step is a plain product of the numerator
            ' pieces and drops the fraction.
            If e = 1 And f = 1 And k = 1 Then
                stkota(num) = r4 & r6 & r1 & "×" & A1 & A2 & "^" & A3 & "~"
            End If
            ' Slot num+10 repeats the answer and slot num+20 is blanked, so stkota indices reach
            ' 30.
            stkota(num + 10) = mkota(num)
            stkota(num + 20) = ""
            num = num + 1
        Loop Until num > 10

        ' Draws the heading first, then one row per problem; the second argument 55·(i−1)+55
        ' equals 55·i, giving 55, 110, … 550.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' When RadioButton5 is checked, each row shows "=" and the answer after the question.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        ' Gives PictureBox1 the finished img so the new rows appear.
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Same steps as Mon8, except that the middle factor is (b/f·A2)³. Every answer has the shape
    ''' coefficient·A1 A2³ A3, and ~ replaces ^ throughout.
    ''' </summary>
    Public Sub Mon9()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, k, h, n, m, i As Integer
        Dim A1, A2, A3, B1, B2, B3, r, r1, r2, r3, r4, r5, r6 As String
        Dim num As Integer = 1
        Do
            A1 = ""
            A2 = ""
            A3 = ""
            B1 = ""
            B2 = ""
            B3 = ""
            r1 = ""
            r2 = ""
            r3 = ""
            r = ""
            r4 = ""
            r5 = ""
            r6 = ""
            Select Case rnd.Next(0, 9)
                Case 0 To 7
                    A1 = "x"
                    A2 = "y"
                    A3 = "z"
                Case 8
                    A1 = "a"
                    A2 = "b"
                    A3 = "c"
            End Select

            ' Same retry as Mon8, but with b cubed: a·b³·c / (e·f³·k), which reaches 9^5 = 59049.
            Do
                'a、eを作る
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                e = rnd.Next(1, 10)

                'b、cを作る
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                f = rnd.Next(1, 10)

                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
                k = rnd.Next(1, 10)
                'もとの形を作る　bを３乗
                m = a * b * b * b * c
                n = e * f * f * f * k
                'm/nを約分
                h = 1
                ' Runs the full range even after finding a divisor; h keeps the last, and largest,
                ' value of i that divides both.
                For i = 1 To 100000
                    If (m Mod i = 0) And (n Mod i = 0) Then
                        h = i
                    End If
                Next
                m = m / h
                n = n / h
            Loop Until Math.Abs(m) < 100 And n < 100
            '分数の約分　

            m = a
            n = e
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            a = m / h
            e = n / h
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        B2 = "(" & a.ToString & A1 & ")"
                    Case -1
                        B2 = "(-" & A1 & ")"
                    Case 1
                        B2 = A1
                    Case Is > 1
                        B2 = a.ToString & A1
                End Select
            Else
                If a < 0 Then
                    B2 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1 & "Ì"
                Else
                    B2 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & A1
                End If
            End If

            m = b
            n = f
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            b = m / h
            f = n / h
            ' With b=1 the term is A2~ with no parentheses, because only one letter is cubed;
            ' every other whole b is parenthesized.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        B1 = "(" & b.ToString & A2 & ")~"
                    Case -1
                        B1 = "(-" & A2 & ")~"
                    Case 1
                        B1 = A2 & "~"
                    Case Is > 1
                        B1 = "(" & b.ToString & A2 & ")~"
                End Select
            Else
                ' The fraction is wrapped in Í…Ì with Ó after it, where the whole-number form ends
                ' in )~.
                If b < 0 Then
                    B1 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & "ÌÓ"
                Else
                    B1 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & A2 & "ÌÓ"
                End If
            End If

            m = c
            n = k
            h = 1
            For i = 1 To 10
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            c = m / h
            k = n / h
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        B3 = "(" & c.ToString & A3 & ")"
                    Case -1
                        B3 = "(-" & A3 & ")"
                    Case 1
                        B3 = A3
                    Case Is > 1
                        B3 = c.ToString & A3
                End Select
            Else
                If c < 0 Then
                    B3 = "Í-#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3 & "Ì"
                Else
                    B3 = "#" & Math.Abs(c).ToString & "/" & k.ToString & "#" & A3
                End If
            End If

            Select Case rnd.Next(0, 6)
                Case 0
                    monst(num) = B2 & "×" & B1 & "×" & B3
                Case 1
                    monst(num) = B2 & "×" & B3 & "×" & B1
                Case 2
                    monst(num) = B1 & "×" & B2 & "×" & B3
                Case 3
                    monst(num) = B1 & "×" & B3 & "×" & B2
                Case 4
                    monst(num) = B3 & "×" & B1 & "×" & B2
                Case 5
                    monst(num) = B3 & "×" & B2 & "×" & B1
            End Select
            '計算
            m = a * b * b * b * c
            ' Example: a=-2, e=1, b=2, f=1, c=3, k=1 gives m=-48 and n=1, so r is -48 and the
            ' answer is -48xy~z.
            n = e * f * f * f * k
            'm/nを約分
            h = 1
            For i = 1 To 100000
                If (m Mod i = 0) And (n Mod i = 0) Then
                    h = i
                End If
            Next
            d = m / h
            i = n / h
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        r = d.ToString
                    Case -1
                        r = "-"
                    Case 1
                        r = ""
                    Case Is > 1
                        r = d.ToString
                End Select
            Else
                If d < 0 Then
                    r = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    r = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If
            End If
            ' Here the cube sits on A2 and A3 stays plain, so the letter order differs from Mon8,
            ' where A3 carries the cube.
            mkota(num) = r & A1 & A2 & "~" & A3
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        r4 = "(" & a.ToString & ")× "
                    Case -1
                        r4 = "(-1)× "
                    Case 1
                        r4 = ""
                    Case Is > 1
                        r4 = a.ToString & "× "
                End Select
                r5 = ""
            Else
                If a < 0 Then
                    r4 = "(" & a.ToString & ")× "
                Else
                    r4 = a.ToString & "× "
                    If a = 1 Then
                        r4 = ""
                    End If
                End If
                r5 = e.ToString & "× "
            End If
            ' Builds the step pieces as in Mon8, with "~" in place of "^" for b³ and f³.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        r6 = "(" & b.ToString & ")~× "
                    Case -1
                        r6 = "(-1)~× "
                    Case 1
                        r6 = ""
                    Case Is > 1
                        r6 = b.ToString & "~× "
                End Select
                r = ""
            Else
                If b < 0 Then
                    r6 = "(" & b.ToString & ")~× "
                Else
                    r6 = b.ToString & "~× "
                End If
                If b = 1 Then
                    r6 = ""
                End If
                r = f.ToString & "~× "
            End If
            If k = 1 Then
                Select Case c
                    Case Is < -1
                        r1 = "(" & c.ToString & ")"
                    Case -1
                        r1 = "(-1)"
                    Case 1
                        r1 = ""
                    Case Is > 1
                        r1 = c.ToString
                End Select
                r2 = ""
            Else
                If c < 0 Then
                    r1 = "(" & c.ToString & ")"
                Else
                    r1 = c.ToString
                    If c = 1 Then
                        r1 = ""
                    End If
                End If
                r2 = k.ToString
            End If
            If r2 = "" Then
                r = f.ToString & "~"
                If f = 1 Then
                    r = ""
                End If
            End If
            If r1 = "" Then
                If b < 0 Then
                    r6 = "(" & b.ToString & ")~"
                Else
                    r6 = b.ToString & "~"
                End If
                If b = 1 Then
                    r6 = ""
                End If
            End If
            ' With r6 and r1 both empty, r4 closes the numerator and drops its "× "; when a is 1 too,
            ' the numerator reads 1.
            If r1 = "" And r6 = "" Then
                r4 = r4.Replace("× ", "")
                If a = 1 Then
                    r4 = "1"
                End If
            End If
            If r2 = "" And r = "" Then
                r5 = e.ToString
                If e = 1 Then
                    r5 = "1"
                End If
            End If
            ' The same step layout as Mon8: one fraction, then × and the variable part.
            stkota(num) = "#" & r4 & r6 & r1 & "/" & r5 & r & r2 & "#×" & A1 & A2 & "~" & A3
            If e = 1 And f = 1 And k = 1 Then
                stkota(num) = r4 & r6 & r1 & "×" & A1 & A2 & "~" & A3
            End If
            ' As in Mon8, num+10 holds the answer and num+20 stays blank.
            stkota(num + 10) = mkota(num)
            stkota(num + 20) = ""
            num = num + 1
        Loop Until num > 10

        ' Draws the heading and the ten rows, adding answers only when RadioButton5 is checked.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i) + "=" + mkota(i), 30)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" + i.ToString + ") " + monst(i), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Makes ten problems of the form a·A1A2 × b·A2 ÷ c·A2², with the division in either place. The
    ''' A2 parts cancel, so every answer is (a·b/c)·A1.
    ''' </summary>
    Public Sub Mon10()
        syoki()
        ' Mon10 is the only method here that sets miti(1) to 1; the other three set 22.
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        ' a, b and c are signed coefficients in ±1 to ±9; d is the answer's coefficient.
        Dim a, b, c, d As Integer
        Dim A1, A2, B1, B2, B3, C1, C2, C3, D1, D2, D3, e, e1, e2, f, f1 As String
        Dim num As Integer = 1
        Dim h As Integer
        Do
            A1 = ""
            A2 = ""
            B1 = ""
            C1 = ""
            B2 = ""
            B3 = ""
            C2 = ""
            C3 = ""
            D1 = ""
            D2 = ""
            D3 = ""
            e = ""
            e1 = ""
            e2 = ""
            f = ""
            f1 = ""
            ' rnd.Next(0, 10) gives 0 to 9, so each letter set is chosen half the time.
            Select Case rnd.Next(0, 10)
                Case 0 To 4
                    B1 = "x"
                    B2 = "y"
                    B3 = "z"
                Case 5 To 9
                    B1 = "a"
                    B2 = "b"
                    B3 = "c"
            End Select

            ' Draws again until c divides a·b, which makes the answer coefficient whole. Mod binds
            ' more loosely than *, so the test is (a·b) Mod c. Example: 6, -2, 4 passes, while 3,
            ' 1, 2 is drawn again.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
            Loop Until a * b Mod c = 0 And Math.Abs(a * b / c) < 100
            ' e comes first in both orders below, so a negative coefficient needs no parentheses.
            Select Case a
                Case Is < -1
                    e = a.ToString & B1 & B2
                Case -1
                    e = "-" & B1 & B2
                Case 1
                    e = B1 & B2
                Case Is > 1
                    e = a.ToString & B1 & B2
            End Select
            Select Case b
                Case Is < -1
                    f = "(" & b.ToString & B2 & ")"
                Case -1
                    f = "(-" & B2 & ")"
                Case 1
                    f = B2
                Case Is > 1
                    f = b.ToString & B2
            End Select
            ' C1 is the divisor c·A2²; it follows ÷ or sits between operators, so a negative one
            ' is parenthesized.
            Select Case c
                Case Is < -1
                    C1 = "(" & c.ToString & B2 & "^)"
                Case -1
                    C1 = "(-" & B2 & "^)"
                Case 1
                    C1 = B2 & "^"
                Case Is > 1
                    C1 = c.ToString & B2 & "^"
            End Select
            ' D3 is the reciprocal 1/(c·A2²), which the step text uses to turn ÷ into ×. A
            ' negative reciprocal moves its sign outside and prints -c as a positive magnitude.
            Select Case c
                Case Is < -1
                    D3 = "Í-#1/" & (-1 * c).ToString & B2 & "^#Ì"
                Case -1
                    D3 = "Í-#1/" & B2 & "^#Ì"
                Case 1
                    D3 = "#1/" & B2 & "^#"
                Case Is > 1
                    D3 = "#1/" & c.ToString & B2 & "^#"
            End Select
            ' stkota(num) copies the chosen question order with ÷ C1 replaced by × D3.
            Select Case rnd.Next(0, 2)
                Case 0
                    monst(num) = e & "×" & f & "÷" & C1
                    stkota(num) = e & "×" & f & "×" & D3
                Case 1
                    monst(num) = e & "÷" & C1 & "×" & f
                    stkota(num) = e & "×" & D3 & "×" & f
            End Select

            ' Double division stored in an Integer, which is exact because the loop ensured
            ' divisibility. Example: a=6, b=-2, c=4 gives d=-3, shown as -3x.
            d = a * b / c
            Select Case d
                Case Is < -1
                    D1 = d.ToString
                Case -1
                    D1 = "-"
                Case 1
                    D1 = ""
                Case Is > 1
                    D1 = d.ToString
            End Select
            ' A2·A2 over A2² cancels, leaving only A1 next to the coefficient.
            mkota(num) = D1 & B1

            ' The expanded working multiplies magnitudes and letters one by one over |c|× A2× A2,
            ' with the sign taken from d; magnitudes of 1 are left out. With 6, -2, 4 it reads
            ' -#6× 2× x× y× y/4× y× y#.
            A1 = Math.Abs(a).ToString & "× "
            If Math.Abs(a) = 1 Then
                A1 = ""
            End If
            A2 = Math.Abs(b).ToString & "× "
            If Math.Abs(b) = 1 Then
                A2 = ""
            End If
            D3 = Math.Abs(c).ToString & "× " & B2 & "× " & B2
            If Math.Abs(c) = 1 Then
                D3 = B2 & "× " & B2
            End If
            ' The sign goes outside the fraction, and only d decides it, since all three
            ' magnitudes are written unsigned.
            If d < 0 Then
                stkota(num + 10) = "-#" & A1 & A2 & B1 & "× " & B2 & "× " & B2 & "/" & D3 & "#"
            Else
                stkota(num + 10) = "#" & A1 & A2 & B1 & "× " & B2 & "× " & B2 & "/" & D3 & "#"
            End If
            If D3 = "" And A2 = "" Then
                If d < 0 Then
                    stkota(num + 10) = "-#" & B1 & "× " & B2 & "× " & B2 & "/" & D3 & "#"
                Else
                    stkota(num + 10) = "#" & B1 & "× " & B2 & "× " & B2 & "/" & D3 & "#"
                End If
            End If
            ' Mon10 shifts the answer to slot num+20; slot num+10 holds the expanded fraction.
            stkota(num + 20) = mkota(num)

            num = num + 1
        Loop Until num > 10

        Gyou2(0, 0, monst(0), 15)
        ' h serves as the row counter here, because i is not declared in this method.
        For h = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (h - 1) + 55, "(" + h.ToString + ") " + monst(h) + "=" + mkota(h), 30)
            Else
                Gyou2(0, 55 * (h - 1) + 55, "(" + h.ToString + ") " + monst(h), 30)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Makes ten problems from a·A1A2², b·A1 and c·A2, where b·A1 is always the divisor, so every
    ''' answer is (a·c/b)·A2³.
    ''' </summary>
    Public Sub Mon11()
        syoki()
        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim A1, A2, B1, B2, B3, C1, C2, C3, D1, D2, D3, e, e1, e2, f, f1 As String
        Dim num As Integer = 1
        Dim h As Integer
        Do
            A1 = ""
            A2 = ""
            B1 = ""
            B2 = ""
            C1 = ""
            B3 = ""
            C2 = ""
            C3 = ""
            D1 = ""
            D2 = ""
            D3 = ""
            e = ""
            e1 = ""
            e2 = ""
            f = ""
            f1 = ""
            Select Case rnd.Next(0, 10)
                Case 0 To 4
                    B1 = "x"
                    B2 = "y"
                    B3 = "z"
                Case 5 To 9
                    B1 = "a"
                    B2 = "b"
                    B3 = "c"
            End Select

            ' Draws again until b divides a·c, so the answer coefficient is whole.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If
            Loop Until a * c Mod b = 0 And Math.Abs(a * c / b) < 100

            ' e can come second or last in the orders below, so unlike Mon10 a negative
            ' coefficient here is parenthesized.
            Select Case a
                Case Is < -1
                    e = "(" & a.ToString & B1 & B2 & "^)"
                Case -1
                    e = "(-" & B1 & B2 & "^)"
                Case 1
                    e = B1 & B2 & "^"
                Case Is > 1
                    e = a.ToString & B1 & B2 & "^"
            End Select
            Select Case b
                Case Is < -1
                    f = "(" & b.ToString & B1 & ")"
                Case -1
                    f = "(-" & B1 & ")"
                Case 1
                    f = B1
                Case Is > 1
                    f = b.ToString & B1
            End Select
            Select Case c
                Case Is < -1
                    C1 = "(" & c.ToString & B2 & ")"
                Case -1
                    C1 = "(-" & B2 & ")"
                Case 1
                    C1 = B2
                Case Is > 1
                    C1 = c.ToString & B2
            End Select
            ' D3 is the reciprocal 1/(b·A1) of the divisor, formatted as in Mon10.
            Select Case b
                Case Is < -1
                    D3 = "Í-#1/" & (-1 * b).ToString & B1 & "#Ì"
                Case -1
                    D3 = "Í-#1/" & B1 & "#Ì"
                Case 1
                    D3 = "#1/" & B1 & "#"
                Case Is > 1
                    D3 = "#1/" & b.ToString & B1 & "#"
            End Select
            ' Four orders, and f always sits right after ÷. stkota(num) copies each order with ÷ f
            ' replaced by × D3.
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(num) = e & "÷" & f & "×" & C1
                    stkota(num) = e & "×" & D3 & "×" & C1
                Case 1
                    monst(num) = e & "×" & C1 & "÷" & f
                    stkota(num) = e & "×" & C1 & "×" & D3
                Case 2
                    monst(num) = C1 & "÷" & f & "×" & e
                    stkota(num) = C1 & "×" & D3 & "×" & e
                Case 3
                    monst(num) = C1 & "×" & e & "÷" & f
                    stkota(num) = C1 & "×" & e & "×" & D3
            End Select
            ' Exact because b divides a·c. Example: a=-3, b=2, c=4 gives d=-6, so the answer is
            ' -6y~.
            d = a * c / b
            Select Case d
                Case Is < -1
                    D1 = d.ToString
                Case -1
                    D1 = "-"
                Case 1
                    D1 = ""
                Case Is > 1
                    D1 = d.ToString
            End Select
            ' A1 cancels against the divisor's A1, and A2²·A2 becomes the cube written as ~.
            mkota(num) = D1 & B2 & "~"

            '補足
            stkota(num + 10) = mkota(num)
            ' Only the answer goes into the working slots; num+20 is blanked as in Mon8.
            stkota(num + 20) = ""
            '補足

            num = num + 1
        Loop Until num > 10
        ' Draws the heading and the ten rows at the same 55-unit spacing as the other methods.
        Gyou2(0, 0, monst(0), 15)
        For h = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (h - 1) + 55, "(" + h.ToString + ") " + monst(h) + "=" + mkota(h), 30)
            Else
                Gyou2(0, 55 * (h - 1) + 55, "(" + h.ToString + ") " + monst(h), 30)
            End If
        Next
        ' Shows the finished img in PictureBox1.
        PictureBox1.Image = img

    End Sub
End Class
