' Generates worksheets of ten monomial multiplication and division problems with reduced
' fractional or whole coefficients, draws them on a picture, and passes the results to follow-up
' forms. Each Mon generator calls syoki, clears g, and fills monst with a heading and ten
' problems. It fills stkota(1..10) with each problem rewritten so every division is a
' multiplication by a reciprocal, fills mkota and stkota(11..20) with the answers, and blanks
' stkota(21..30). It then draws every line through Gyou2 and assigns img to PictureBox1. The
' Button10, Button20 and Button21 handlers copy these arrays into mondai, monkotas, moniti and
' monstkota before reopening Form62, Form63 or Form64, so a generator must run first for the
' copies to hold a worksheet.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds ten problems from three terms: a dividend in moji and sob, a divisor in moji only,
    ''' and a multiplier in sob, each with coefficients a/e, b/f and c/h. moji cancels and sob
    ''' appears twice, so each answer is a coefficient followed by sob and ^.
    ''' </summary>
    Sub Mon9()
        Dim moji As String, ii As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer, i As Integer, j As Integer, k As Integer, l As Integer
        Dim moa As String, mob As String, moc As String, mod1 As String, moji3 As String
        Dim soa As String, sob As String, soc As String, sod As String
        Dim keiazero As String, keiazero1 As String, keiazero2 As String

        Dim nn As Integer, i1 As Integer

        syoki()

        miti(1) = 22
        ' Paints the whole 600 by 610 area of g white so the previous worksheet does not show
        ' through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        '小1
        nn = 1
        Do
            moa = "" : mob = "" : moji = "" : mod1 = "" : sob = "" : moji3 = "" : soc = "" : moc = "" : sod = "" : soa = "" : keiazero = "" : keiazero1 = "" : keiazero2 = ""

            ' i1 is 0..9, so values 0..4 pick x and y and values 5..9 pick a and b, an even split.
            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y" : moji3 = "z"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b" : moji3 = "c"
            End If

            ' Retries until the reduced answer has a numerator and denominator below 100 in
            ' magnitude. Numerators are ±1..±9 with a random sign and denominators are 1..9, so no
            ' coefficient is zero and each Select Case below always matches one branch.
            Do
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                ' (a/e) ÷ (b/f) × (c/h) = a·c·f / (e·h·b). Each side is at most 9·9·9 = 729 in
                ' magnitude, which is why the divisor scan stops at 1000.
                j = a * c * f : k = e * h * b

                ' Keeps the largest i that divides both values, which is their greatest common
                ' divisor. Mod gives zero for negative operands too, so the sign of k does not
                ' matter. Example: j = 60 and k = -12 give l = 12, so j becomes 5 and k becomes
                ' -1.
                l = 1
                For i = 1 To 1000
                    If j Mod i = 0 And k Mod i = 0 Then
                        l = i
                    End If
                Next

                ' l divides both values exactly, so the Double produced by / converts back to
                ' Integer without rounding.
                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100


            '小2，小3
            j = a : k = e

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            a = j / l
            e = k / l

            ' A whole coefficient is written bare, with 1 dropped, -1 reduced to a minus sign, and
            ' negatives put in parentheses. A true fraction goes between # markers with its sign
            ' before them, and negative fractions are also wrapped in Í and Ì.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        moa = "(" & a.ToString & moji & sob & ")"
                    Case -1
                        moa = "(" & "-" & moji & sob & ")"
                    Case 1
                        moa = moji & sob
                    Case Is > 1
                        moa = a.ToString & moji & sob
                End Select
            Else
                If a < 0 Then
                    moa = "Í" & "-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & sob & "Ì"
                Else
                    moa = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & sob
                End If
            End If

            '小4
            j = b : k = f

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            b = j / l
            f = k / l

            If f = 1 Then
                Select Case b
                    Case Is < -1
                        mob = "(" & b.ToString & moji & ")"
                    Case -1
                        mob = "(" & "-" & moji & ")"
                    Case 1
                        mob = moji
                    Case Is > 1
                        mob = b.ToString & moji
                End Select
            Else
                If b < 0 Then
                    mob = "Í" & "-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji & "Ì"
                Else
                    mob = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji
                End If
            End If

            '小5
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        soa = "Í-#" & "1/" & (-1 * b).ToString & moji & "#Ì"
                    Case -1
                        soa = "Í-#" & "1/" & moji & "#Ì"
                    Case 1
                        soa = "#" & "1/" & moji & "#"
                    Case Is > 1
                        soa = "#" & "1/" & b.ToString & moji & "#"
                End Select
            Else
                If b < 0 Then
                    soa = "Í-#" & f.ToString & "/" & Math.Abs(b).ToString & moji & "#Ì"
                    If Math.Abs(b) = 1 Then
                        soa = "Í-#" & f.ToString & "/" & moji & "#Ì"
                    End If
                Else
                    soa = "Í" & "#" & f.ToString & "/" & Math.Abs(b).ToString & moji & "#Ì"
                    If Math.Abs(b) = 1 Then
                        soa = "Í" & "#" & f.ToString & "/" & moji & "#Ì"
                    End If
                End If
            End If

            '小6，小7
            j = c : k = h

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            c = j / l
            h = k / l

            ' soc follows the same rules as moa but carries only sob.
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        soc = "(" & c.ToString & sob & ")"
                    Case -1
                        soc = "(" & "-" & sob & ")"
                    Case 1
                        soc = sob
                    Case Is > 1
                        soc = c.ToString & sob
                End Select
            Else
                If c < 0 Then
                    soc = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob & "Ì"
                Else
                    soc = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob
                End If
            End If

            '問題文の作成（分子だけ）
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & soc
                    stkota(nn) = moa & "×" & soa & "×" & soc

                Case 1
                    monst(nn) = moa & "×" & soc & "÷" & mob
                    stkota(nn) = moa & "×" & soc & "×" & soa

                Case 2
                    monst(nn) = soc & "÷" & mob & "×" & moa
                    stkota(nn) = soc & "×" & soa & "×" & moa

                Case 3
                    monst(nn) = soc & "×" & moa & "÷" & mob
                    stkota(nn) = soc & "×" & moa & "×" & soa
            End Select

            '小9
            j = a * c * f : k = e * h * b
            ' Moves the sign into the numerator so the printed denominator is positive.
            If k < 0 Then
                j = -1 * j : k = -1 * k
            End If

            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next

            ' Reuses i as the answer denominator. Example: a = 2, e = 3, b = -4, f = 5, c = 6, h =
            ' 1 give j = 60 and k = -12, then -60 and 12, then l = 12, d = -5 and i = 1, so mod1
            ' is "-5".
            d = j / l : i = k / l

            ' In a whole answer, 1 becomes an empty string and -1 a lone minus, so the coefficient
            ' reads naturally in front of the letter.
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        mod1 = d.ToString
                    Case -1
                        mod1 = "-"
                    Case 1
                        mod1 = ""
                    Case Is > 1
                        mod1 = d.ToString
                End Select
            Else
                If d < 0 Then
                    mod1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    mod1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If
            End If

            ' moji cancels and one sob multiplies another, so the letter part is sob followed by
            ' ^. stkota(11..20) mirror the answers and stkota(21..30) are blanked for every
            ' problem.
            mkota(nn) = mod1 & sob & "^"
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

            nn = nn + 1
        Loop Until nn > 10

        ' Draws the heading at the top in size 15, then problem n at y = 55·n (55 to 550) in size
        ' 25. When RadioButton5 is checked, each line also shows = and its answer.
        Gyou2(0, 0, monst(0), 15)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1) & "=" & mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Follows the same steps as Mon9, but the dividend is written moji ^ sob and the divisor
    ''' (b/f)moji is marked with ^ and counted twice in the arithmetic. The answer is again a
    ''' coefficient on sob followed by ^.
    ''' </summary>
    Sub Mon10()

        Dim moji As String, ii As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer, i As Integer, j As Integer, k As Integer, l As Integer
        Dim moa As String, mob As String, moc As String, mod1 As String, moji3 As String
        Dim soa As String, sob As String, soc As String, sod As String
        Dim keiazero As String, keiazero1 As String, keiazero2 As String

        Dim nn As Integer, i1 As Integer

        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        '小1
        nn = 1
        Do
            moa = "" : mob = "" : moji = "" : mod1 = "" : sob = "" : moji3 = "" : soc = "" : moc = "" : sod = "" : soa = "" : keiazero = "" : keiazero1 = "" : keiazero2 = ""

            '小1
            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y" : moji3 = "z"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b" : moji3 = "c"
            End If

            Do
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                ' The divisor is squared, so f and b enter twice: (a/e) ÷ (b/f)² × (c/h) = a·c·f²
                ' / (e·h·b²). Both reach 9^4 = 6561, so the divisor search runs to 10000.
                j = a * c * f * f : k = e * h * b * b

                l = 1
                For i = 1 To 10000
                    If j Mod i = 0 And k Mod i = 0 Then
                        l = i
                    End If
                Next

                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100

            '小2，小3
            j = a : k = e

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then

                    l = ii
                End If
            Next

            a = j / l
            e = k / l

            ' Writes the dividend as coefficient, moji, ^, sob, using the same sign and fraction
            ' rules as Mon9.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        moa = "(" & a.ToString & moji & "^" & sob & ")"
                    Case -1
                        moa = "(" & "-" & moji & "^" & sob & ")"
                    Case 1
                        moa = moji & "^" & sob
                    Case Is > 1
                        moa = a.ToString & moji & "^" & sob
                End Select
            Else
                If a < 0 Then
                    moa = "Í" & "-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & "^" & sob & "Ì"
                Else
                    moa = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & "^" & sob
                End If
            End If

            '小4
            j = b : k = f

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            b = j / l
            f = k / l

            ' Unlike Mon9, a whole divisor coefficient of 2 or more is also parenthesised here,
            ' and fractional divisors are wrapped in Í and ÌÒ whatever their sign.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        mob = "(" & b.ToString & moji & ")^"
                    Case -1
                        mob = "(" & "-" & moji & ")^"
                    Case 1
                        mob = moji & "^"
                    Case Is > 1
                        mob = "(" & b.ToString & moji & ")^"
                End Select
            Else
                If b < 0 Then
                    mob = "Í" & "-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji & "ÌÒ"

                Else
                    mob = "Í" & "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji & "ÌÒ"

                End If
            End If

            '小5
            If f = 1 Then
                soa = "#" & "1/" & (b * b).ToString & moji & "^#"
                If Math.Abs(b) = 1 Then
                    soa = "#" & "1/" & moji & "^#"
                End If
            Else
                ' f * f is an Integer joined with &, so its value is inserted as text.
                soa = "#" & f * f & "/" & (b * b).ToString & moji & "^#"
                If Math.Abs(b) = 1 Then
                    soa = "Í" & "#" & f * f & "/" & moji & "^#Ì"
                End If
            End If

            '小6，小7
            j = c : k = h

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then

                    l = ii
                End If
            Next

            c = j / l
            h = k / l

            If h = 1 Then
                Select Case c
                    Case Is < -1
                        soc = "(" & c.ToString & sob & ")"
                    Case -1
                        soc = "(" & "-" & sob & ")"
                    Case 1
                        soc = sob
                    Case Is > 1
                        soc = c.ToString & sob
                End Select
            Else
                If c < 0 Then
                    soc = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob & "Ì"
                Else
                    soc = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob
                End If
            End If

            '問題文の作成（分子だけ）
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & soc
                    stkota(nn) = moa & "×" & soa & "×" & soc

                Case 1
                    monst(nn) = moa & "×" & soc & "÷" & mob
                    stkota(nn) = moa & "×" & soc & "×" & soa

                Case 2
                    monst(nn) = soc & "÷" & mob & "×" & moa
                    stkota(nn) = soc & "×" & soa & "×" & moa

                Case 3
                    monst(nn) = soc & "×" & moa & "÷" & mob
                    stkota(nn) = soc & "×" & moa & "×" & soa

            End Select

            '小9
            j = a * c * f * f : k = e * h * b * b
            If k < 0 Then
                j = -1 * j : k = -1 * k
            End If


            l = 1
            For i = 1 To 10000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next

            d = j / l : i = k / l

            If i = 1 Then
                Select Case d

                    Case Is < -1
                        mod1 = d.ToString
                    Case -1
                        mod1 = "-"
                    Case 1
                        mod1 = ""
                    Case Is > 1
                        mod1 = d.ToString
                End Select
            Else

                If d < 0 Then
                    mod1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                Else
                    mod1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
                End If

            End If
            mkota(nn) = mod1 & sob & "^"
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

            nn = nn + 1
        Loop Until nn > 10

        Gyou2(0, 0, monst(0), 15)
        For i1 = 1 To 10

            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1) & "=" & mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Like Mon10, except the divisor carries both letters, so moji and sob cancel completely and
    ''' each answer is a plain number stored without a letter.
    ''' </summary>
    Sub Mon11()
        Dim moji As String, ii As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer, i As Integer, j As Integer, k As Integer, l As Integer
        Dim moa As String, mob As String, moc As String, mod1 As String, moji3 As String
        Dim soa As String, sob As String, soc As String, sod As String
        Dim keiazero As String, keiazero1 As String, keiazero2 As String

        Dim nn As Integer, i1 As Integer

        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        '小1
        nn = 1
        Do
            moa = "" : mob = "" : moji = "" : mod1 = "" : sob = "" : moji3 = "" : soc = "" : moc = "" : sod = "" : soa = "" : keiazero = "" : keiazero1 = "" : keiazero2 = ""

            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y" : moji3 = "z"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b" : moji3 = "c"
            End If

            Do
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                ' Uses the same answer formula as Mon10; both letters cancel, so only the
                ' coefficient decides whether the problem is kept.
                j = a * c * f * f : k = e * h * b * b

                l = 1
                For i = 1 To 10000
                    If j Mod i = 0 And k Mod i = 0 Then
                        l = i
                    End If
                Next

                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100

            '小2，小3
            j = a : k = e

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            a = j / l
            e = k / l

            If e = 1 Then
                Select Case a
                    Case Is < -1
                        moa = "(" & a.ToString & moji & "^" & sob & ")"
                    Case -1
                        moa = "(" & "-" & moji & "^" & sob & ")"
                    Case 1
                        moa = moji & "^" & sob
                    Case Is > 1
                        moa = a.ToString & moji & "^" & sob
                End Select
            Else
                If a < 0 Then
                    moa = "Í" & "-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & "^" & sob & "Ì"
                Else
                    moa = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & "^" & sob
                End If
            End If

            '小4
            j = b : k = f

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            b = j / l
            f = k / l

            ' Every whole divisor is parenthesised, including coefficient 1, so the ^ follows the
            ' whole coefficient and letter pair.
            If f = 1 Then
                Select Case b
                    Case Is < -1
                        mob = "(" & b.ToString & moji & sob & ")^"
                    Case -1
                        mob = "(" & "-" & moji & sob & ")^"
                    Case 1
                        mob = "(" & moji & sob & ")^"
                    Case Is > 1
                        mob = "(" & b.ToString & moji & sob & ")^"
                End Select
            Else
                If b < 0 Then
                    mob = "Í" & "-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji & sob & "ÌÒ"
                Else
                    mob = "Í" & "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & moji & sob & "ÌÒ"
                End If
            End If

            '小5
            If f = 1 Then
                soa = "#" & "1/" & (b * b).ToString & moji & "^" & sob & "^#"
                If Math.Abs(b) = 1 Then
                    soa = "#" & "1/" & moji & "^" & sob & "^#"
                End If
            Else
                soa = "#" & f * f & "/" & (b * b).ToString & moji & "^" & sob & "^#"
                If Math.Abs(b) = 1 Then
                    soa = "Í" & "#" & f * f & "/" & moji & "^" & sob & "^#Ì"
                End If
            End If

            '小6，小7
            j = c : k = h

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            c = j / l
            h = k / l

            If h = 1 Then
                Select Case c
                    Case Is < -1
                        soc = "(" & c.ToString & sob & ")"
                    Case -1
                        soc = "(" & "-" & sob & ")"
                    Case 1
                        soc = sob
                    Case Is > 1
                        soc = c.ToString & sob
                End Select
            Else
                If c < 0 Then
                    soc = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob & "Ì"
                Else
                    soc = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob
                End If
            End If

            '問題文の作成（分子だけ）
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & soc
                    stkota(nn) = moa & "×" & soa & "×" & soc


                Case 1
                    monst(nn) = moa & "×" & soc & "÷" & mob
                    stkota(nn) = moa & "×" & soc & "×" & soa

                Case 2
                    monst(nn) = soc & "÷" & mob & "×" & moa
                    stkota(nn) = soc & "×" & soa & "×" & moa


                Case 3
                    monst(nn) = soc & "×" & moa & "÷" & mob
                    stkota(nn) = soc & "×" & moa & "×" & soa

            End Select

            '小9
            j = a * c * f * f : k = e * h * b * b
            If k < 0 Then
                j = -1 * j : k = -1 * k
            End If

            l = 1
            For i = 1 To 10000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next

            d = j / l : i = k / l

            ' With no letter after it, a whole answer of ±1 must be written as "1" or "-1", not
            ' blank or a bare minus as in Mon9 and Mon10.
            If i = 1 Then
                Select Case d
                    Case Is < -1
                        mod1 = d.ToString
                    Case -1
                        mod1 = "-1"
                    Case 1
                        mod1 = "1"

                    Case Is > 1
                        mod1 = d.ToString
                End Select
            Else
                If d < 0 Then
                    mod1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"

                Else
                    mod1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"

                End If
            End If

            mkota(nn) = mod1
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

            nn = nn + 1
        Loop Until nn > 10

        Gyou2(0, 0, monst(0), 15)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1) & "=" & mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten problems of the form a·moji·sob ÷ b·sob ÷ c·moji. The letters cancel, so each
    ''' answer is the whole number a/(b·c).
    ''' </summary>
    Sub Mon12()

        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim moji As String, moji3 As String
        Dim moa As String, mob As String, moc As String, mod1 As String
        Dim soa As String, sob As String, soc As String, sod As String
        Dim keiazero As String, keiazero1 As String, keiazero2 As String

        Dim nn As Integer, i1 As Integer

        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For nn = 1 To 10
            moa = "" : mob = "" : moji = "" : sod = "" : sob = "" : moji3 = "" : moc = "" : mod1 = "" : keiazero = "" : soa = "" : keiazero1 = "" : soc = "" : keiazero2 = ""

            ' i1 is 0..8, so x and y are chosen with probability 8/9 and a and b with 1/9.
            i1 = rnd.Next(0, 9)
            If (i1 < 8 And i1 >= 0) Then
                moji = "x" : sob = "y" : moji3 = "z"
            ElseIf (i1 = 8) Then
                moji = "a" : sob = "b" : moji3 = "c"
            End If

            ' a is ±1..±99 and b and c are ±1..±9. The loop repeats until b·c divides a, so the
            ' answer is an integer. Example: a = -36, b = 3, c = -4 give 3.
            Do
                a = rnd.Next(1, 100) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until a Mod (b * c) = 0 And Math.Abs(a / b / c) < 100

            Select Case a
                Case Is < -1
                    moa = "(" & a.ToString & moji & sob & ")"
                Case -1
                    moa = "(" & "-" & moji & sob & ")"
                Case 1
                    moa = moji & sob
                Case Is > 1
                    moa = a.ToString & moji & sob
            End Select

            Select Case b
                Case Is < -1
                    mob = "(" & b.ToString & sob & ")"
                Case -1
                    mob = "(" & "-" & sob & ")"
                Case 1
                    mob = sob
                Case Is > 1
                    mob = b.ToString & sob
            End Select
            ' soa and soc are the reciprocals of the two divisors; stkota uses them where each ÷
            ' becomes ×.
            Select Case b
                Case Is < -1
                    soa = "Í" & "-#" & "1/" & (-1 * b).ToString & sob & "#Ì"
                Case -1
                    soa = "Í" & "-#" & "1/" & sob & "#Ì"
                Case 1
                    soa = "#" & "1/" & sob & "#"
                Case Is > 1
                    soa = "#" & "1/" & b.ToString & sob & "#"
            End Select
            Select Case c
                Case Is < -1
                    moc = "(" & c.ToString & moji & ")"
                Case -1
                    moc = "(" & "-" & moji & ")"
                Case 1
                    moc = moji
                Case Is > 1
                    moc = c.ToString & moji
            End Select

            Select Case c
                Case Is < -1
                    soc = "Í" & "-#" & "1/" & (-1 * c).ToString & moji & "#Ì"
                Case -1
                    soc = "Í" & "-#" & "1/" & moji & "#Ì"
                Case 1
                    soc = "#" & "1/" & moji & "#"
                Case Is > 1
                    soc = "#" & "1/" & c.ToString & moji & "#"
            End Select


            ' Chooses either divisor order with equal chance; stkota keeps the reciprocals in the
            ' matching order.
            If rnd.Next(0, 2) < 1 Then
                monst(nn) = moa & "÷" & mob & "÷" & moc
                stkota(nn) = moa & "×" & soa & "×" & soc
            Else
                monst(nn) = moa & "÷" & moc & "÷" & mob
                stkota(nn) = moa & "×" & soc & "×" & soa
            End If

            ' b·c divides a, so a is also divisible by b, and both divisions are exact; the Double
            ' result converts to Integer without rounding.
            d = a / b / c
            Select Case d
                Case Is < -1
                    sod = d.ToString
                Case -1
                    sod = "-1"
                Case 1
                    sod = "1"
                Case Is > 1
                    sod = d.ToString
            End Select

            mkota(nn) = sod
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For i1 = 1 To 10

            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1) & "=" & mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies indices 0..10 of the heading and problems, answers and miti, plus all of stkota
    ''' (0..100), into mondai, monkotas, moniti and monstkota. It then closes Form62 and shows it
    ''' again.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form62.Close()
        Form62.Show()
    End Sub
    ''' <summary>
    ''' Makes the same copy as Button10_Click, then closes and shows Form63.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form63.Close()
        Form63.Show()
    End Sub

    ''' <summary>
    ''' Makes the same copy as Button10_Click, then closes and shows Form64.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next

        Form64.Close()
        Form64.Show()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the picture's image on the clipboard. The True argument
    ''' keeps the data there after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'メッセージボックスを表示する
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "",
            MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If ret = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

    ''' <summary>
    ''' Buttons 1 to 4 each just call their generator: Mon1, Mon2, Mon3 or mon4.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub
End Class
