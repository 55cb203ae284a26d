' Generates worksheets of ten monomial multiplication-and-division problems and draws them into
' img, which is then handed to PictureBox1. Each Mon routine first calls syoki, then builds every
' problem the same way: it picks the letter pair x, y or a, b, draws random signed coefficients
' until the simplified answer stays small, and formats three terms. The results go into monst
' (problem text), stkota (a working line with the division turned into multiplication by a
' reciprocal) and mkota (the answer, also copied into stkota). For problem n, stkota slot n holds
' the working line, n+10 the answer and n+20 is blanked. Mon1 to mon4 use integer coefficients
' chosen so the answer is an integer, while Mon5 to Mon8 use fractional coefficients reduced to
' lowest terms. Drawing comes last: the heading in monst(0), then the ten problems, with answers
' appended when RadioButton5 is checked.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the state shared by every generator below, which each call it before filling monst,
    ''' mkota and stkota.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Button12 is hidden at every reset and shown again only when RadioButton6 is checked, so
        ' its visibility follows that radio button each time a worksheet is generated.
        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()

        ' Clears indexes 1 to 100 of the working lines.
        For I = 1 To 100
            stkota(I) = ""
        Next
    End Sub

    ''' <summary>
    ''' Integer-coefficient variant: a·x²y × b·y ÷ c·xy, whose answer is (ab/c)xy.
    ''' </summary>
    Sub Mon1()

        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim moji As String
        Dim moa As String, mob As String, moc As String, mod1 As String
        Dim sob As String, soc As String

        Dim nn As Integer, i1 As Integer

        ' syoki must run first: it whitens img and blanks stkota slots 1 to 100, so no working
        ' line from an earlier worksheet survives in a slot this routine does not write.
        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Slot 0 holds the heading drawn above the problems; the problems themselves use slots 1
        ' to 10.
        monst(0) = "次の計算をしなさい。"

        ' Problem nn fills monst(nn), mkota(nn) and stkota slots nn, nn+10 and nn+20.
        For nn = 1 To 10
            ' Every piece is reset per problem, so a string from the previous problem cannot carry
            ' over into this one.
            moa = "" : mob = "" : moji = "" : sob = "" : moc = "" : mod1 = "" : soc = ""

            ' rnd.Next(0, 10) returns 0 to 9, so x/y and a/b each come up half the time, and
            ' because the two ranges cover every value, moji and sob are always set.
            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b"
            End If

            ' Redraws until c divides a·b, so the answer is always an integer.
            Do
                ' Next(1, 10) excludes 10, so each coefficient is 1 to 9; it is negated when
                ' Next(0, 2) returns 0. Values are therefore ±1 to ±9 and never zero, which keeps
                ' the division by c defined. With |a·b| at most 81, the size test passes whenever
                ' c divides a·b.
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until a * b Mod c = 0 And Math.Abs(a * b / c) < 100

            ' A coefficient of ±1 is written as its sign alone, and a negative term is wrapped in
            ' parentheses: a = -3 gives "(-3x^y)", a = -1 gives "(-x^y)" and a = 1 gives "x^y".
            ' The four cases cover every nonzero value the loop can produce.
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

            ' The same rule applies to the b·y term: b = -1 gives "(-y)" and b = 4 gives "4y".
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

            ' moc is the divisor written in the problem text; for example, c = 2 gives "2xy" and c
            ' = -2 gives "(-2xy)".
            Select Case c
                Case Is < -1
                    moc = "(" & c.ToString & moji & sob & ")"
                Case -1
                    moc = "(" & "-" & moji & sob & ")"
                Case 1
                    moc = moji & sob
                Case Is > 1
                    moc = c.ToString & moji & sob
            End Select
            ' soc is the reciprocal 1/(c xy) used in the working line, with the sign in front.
            Select Case c
                ' For negative c, the minus is put before the fraction and only |c| goes under the
                ' 1, so c = -3 gives Í-#1/3xy#Ì; when c = ±1 the 1 is left out, giving #1/xy#.
                Case Is < -1
                    soc = "Í" & "-#" & "1/" & (-1 * c).ToString & moji & sob & "#Ì"
                Case -1
                    soc = "Í" & "-#" & "1/" & moji & sob & "#Ì"
                Case 1
                    soc = "#" & "1/" & moji & sob & "#"
                Case Is > 1
                    soc = "#" & "1/" & c.ToString & moji & sob & "#"
            End Select

            ' The divisor moc never comes first; the working line follows the same order.
            Select Case rnd.Next(0, 4)
                Case 0
                    ' In the working line, ÷ moc becomes × soc in the same position, so the
                    ' problem and its working line read term for term alike.
                    monst(nn) = moa & "÷" & moc & "×" & mob
                    stkota(nn) = moa & "×" & soc & "×" & mob
                Case 1
                    monst(nn) = moa & "×" & mob & "÷" & moc
                    stkota(nn) = moa & "×" & mob & "×" & soc
                Case 2
                    monst(nn) = mob & "÷" & moc & "×" & moa
                    stkota(nn) = mob & "×" & soc & "×" & moa
                Case 3
                    monst(nn) = mob & "×" & moa & "÷" & moc
                    stkota(nn) = mob & "×" & moa & "×" & soc
            End Select

            ' Exact, because the loop above makes c divide a·b.
            d = a * b / c
            ' The answer coefficient follows the ±1 rule, and d can never be 0 because a and b are
            ' nonzero. Example: a = -6, b = 2, c = 4 passes the loop (-12 Mod 4 = 0) and gives d =
            ' -3, so the answer is "-3xy"; d = 1 gives plain "xy".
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

            ' x²y·y ÷ xy leaves xy.
            mkota(nn) = mod1 & moji & sob
            ' The answer is copied into slot nn+10 as the final working line, and slot nn+20 is
            ' blanked, so every problem owns exactly slots nn, nn+10 and nn+20.
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

        Next

        ' The heading is drawn with 15 as the last argument and the problems with 25. The second
        ' argument, 55·(i1−1)+55, gives 55, 110, … up to 550 for problems 1 to 10.
        Gyou2(0, 0, monst(0), 15)
        For i1 = 1 To 10

            ' When RadioButton5 is checked, the answer from mkota follows an "=" sign; otherwise
            ' only the problem is drawn. mkota and stkota are filled either way.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1) & "=" & mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next

        ' Hands img to PictureBox1 only after the heading and all ten lines have been drawn.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Integer-coefficient variant: a·xy ÷ b·x × c·y, whose answer is (ac/b)y².
    ''' </summary>
    Sub Mon2()

        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim moji As String
        Dim moa As String, mob As String, moc As String, mod1 As String
        Dim soa As String, sob As String

        Dim nn As Integer, i1 As Integer

        ' Same reset and heading as Mon1, so the slot layout in monst, mkota and stkota matches
        ' across generators.
        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For nn = 1 To 10
            moa = "" : mob = "" : moji = "" : sob = "" : moc = "" : mod1 = "" : soa = ""

            ' Half of the draws use x/y and half use a/b; every value from 0 to 9 falls in one of
            ' the two ranges.
            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b"
            End If

            ' Redraws until b divides a·c, so the answer is always an integer.
            Do
                ' Here b is the divisor, so the loop waits for b to divide a·c. Example: a = 6, c
                ' = 2, b = -3 passes because 12 Mod -3 = 0. All three values stay in ±1 to ±9.
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until a * c Mod b = 0 And Math.Abs(a * c / b) < 100

            ' The a·xy term uses the ±1 rule: a = -1 gives "(-xy)" and a = 5 gives "5xy".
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

            ' mob is the divisor b·x as written in the problem; b = -3 gives "(-3x)".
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
            ' soa is the reciprocal 1/(b x) used in the working line.
            Select Case b
                ' b = -3 gives Í-#1/3x#Ì: the minus goes before the fraction and only |b| sits
                ' under the 1. For b = 1 the coefficient is dropped, giving #1/x#.
                Case Is < -1
                    soa = "Í" & "-#" & "1/" & (-1 * b).ToString & moji & "#Ì"
                Case -1
                    soa = "Í" & "-#" & "1/" & moji & "#Ì"
                Case 1
                    soa = "#" & "1/" & moji & "#"
                Case Is > 1
                    soa = "#" & "1/" & b.ToString & moji & "#"
            End Select

            Select Case c
                Case Is < -1
                    moc = "(" & c.ToString & sob & ")"
                Case -1
                    moc = "(" & "-" & sob & ")"
                Case 1
                    moc = sob
                Case Is > 1
                    moc = c.ToString & sob
            End Select

            ' rnd.Next(0, 4) yields 0 to 3, one value per order. mob always follows ÷, and soa
            ' takes its place in the working line.
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & moc
                    stkota(nn) = moa & "×" & soa & "×" & moc
                Case 1
                    monst(nn) = moa & "×" & moc & "÷" & mob
                    stkota(nn) = moa & "×" & moc & "×" & soa
                Case 2
                    monst(nn) = moc & "÷" & mob & "×" & moa
                    stkota(nn) = moc & "×" & soa & "×" & moa
                Case 3
                    monst(nn) = moc & "×" & moa & "÷" & mob
                    stkota(nn) = moc & "×" & moa & "×" & soa
            End Select

            ' The division is exact after the loop. For a = 6, c = 2, b = -3, d = -4, and the
            ' answer becomes "-4y^".
            d = a * c / b
            ' d = ±1 is written as "-" or nothing before the letter, as in Mon1.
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

            ' xy ÷ x · y leaves y².
            mkota(nn) = mod1 & sob & "^"
            ' This uses the same slot layout as Mon1: the answer goes into nn+10 and a blank into
            ' nn+20.
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

        Next

        ' Drawing matches Mon1: the heading, then problems at 55-unit steps, with answers shown
        ' only when RadioButton5 is checked.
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
    ''' Integer-coefficient variant: a·x²y ÷ (b·x)² × c·y, whose answer is (ac/b²)y².
    ''' </summary>
    Sub Mon3()

        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim moji As String
        Dim moa As String, mob As String, moc As String, mod1 As String
        Dim soa As String, sob As String

        Dim nn As Integer, i1 As Integer

        ' Resets the picture and all working-line slots before this worksheet is built.
        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For nn = 1 To 10
            moa = "" : mob = "" : moji = "" : sob = "" : moc = "" : mod1 = "" : soa = ""

            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b"
            End If

            ' The divisor is squared, so b² must divide a·c.
            Do
                ' Because the divisor term is squared, b² takes the values 1, 4, 9, … up to 81,
                ' and a draw passes only when it divides a·c. Example: a = 8, c = 2, b = -4 passes
                ' (16 Mod 16 = 0).
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until a * c Mod (b * b) = 0 And Math.Abs(a * c / b / b) < 100

            ' The first term a·x^y follows the same formatting as in Mon1.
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

            ' A positive b > 1 is also wrapped, as "(4x)^", so the mark applies to the whole
            ' product; only b = 1 is left bare as "x^". A negative b keeps its minus inside the
            ' parentheses.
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
            ' The square drops the sign, so the reciprocal 1/(b² x²) is always positive.
            If Math.Abs(b) = 1 Then
                soa = "#" & "1/" & moji & "^#"
            Else
                ' b·b is written out in full, so b = -4 gives #1/16x^#.
                soa = "#" & "1/" & (b * b).ToString & moji & "^#"
            End If

            Select Case c
                Case Is < -1
                    moc = "(" & c.ToString & sob & ")"
                Case -1
                    moc = "(" & "-" & sob & ")"
                Case 1
                    moc = sob
                Case Is > 1
                    moc = c.ToString & sob
            End Select

            ' As in Mon2, mob always follows ÷, and soa replaces it in the working line.
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & moc
                    stkota(nn) = moa & "×" & soa & "×" & moc
                Case 1
                    monst(nn) = moa & "×" & moc & "÷" & mob
                    stkota(nn) = moa & "×" & moc & "×" & soa
                Case 2
                    monst(nn) = moc & "÷" & mob & "×" & moa
                    stkota(nn) = moc & "×" & soa & "×" & moa
                Case 3
                    monst(nn) = moc & "×" & moa & "÷" & mob
                    stkota(nn) = moc & "×" & moa & "×" & soa
            End Select

            ' For a = 8, c = 2, b = -4, the result is 16 / -4 / -4 = 1, so mod1 becomes "" and the
            ' answer is "y^".
            d = a * c / b / b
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

            ' x²y ÷ x² · y leaves y².
            mkota(nn) = mod1 & sob & "^"
            ' The answer is stored both in mkota and as the last working line in slot nn+10.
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
    ''' Integer-coefficient variant: a·x²y ÷ (b·xy)² × c·y. Both letters cancel, so the answer is
    ''' the number ac/b².
    ''' </summary>
    Sub mon4()

        Dim a As Integer, b As Integer, c As Integer, d As Integer
        Dim moji As String
        Dim moa As String, mob As String, moc As String
        Dim soa As String, sob As String, sod As String

        Dim nn As Integer, i1 As Integer

        ' Resets the picture and the working lines first, like the other generators.
        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        For nn = 1 To 10
            moa = "" : mob = "" : moji = "" : sob = "" : moc = "" : sod = "" : soa = ""

            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b"
            End If

            ' This uses the same screen as Mon3, because the divisor (b·xy)² again contributes b²
            ' to the coefficient.
            Do
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            Loop Until a * c Mod (b * b) = 0 And Math.Abs(a * c / b / b) < 100

            ' The first term a·x^y follows the same formatting as in Mon1 and Mon3.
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

            ' With two letters, even b = 1 needs parentheses around xy.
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
            ' This is the reciprocal of (b·xy)²: |b| = 1 leaves no coefficient, giving #1/x^y^#,
            ' and otherwise b² is written, so b = 3 gives #1/9x^y^#.
            If Math.Abs(b) = 1 Then
                soa = "#" & "1/" & moji & "^" & sob & "^#"
            Else
                soa = "#" & "1/" & (b * b).ToString & moji & "^" & sob & "^#"
            End If

            ' The c·y term uses the same ±1 rule as in the earlier generators.
            Select Case c
                Case Is < -1
                    moc = "(" & c.ToString & sob & ")"
                Case -1
                    moc = "(" & "-" & sob & ")"
                Case 1
                    moc = sob
                Case Is > 1
                    moc = c.ToString & sob
            End Select

            ' The squared divisor mob always follows ÷, and soa replaces it in the working line.
            Select Case rnd.Next(0, 4)
                Case 0
                    monst(nn) = moa & "÷" & mob & "×" & moc
                    stkota(nn) = moa & "×" & soa & "×" & moc
                Case 1
                    monst(nn) = moa & "×" & moc & "÷" & mob
                    stkota(nn) = moa & "×" & moc & "×" & soa
                Case 2
                    monst(nn) = moc & "÷" & mob & "×" & moa
                    stkota(nn) = moc & "×" & soa & "×" & moa
                Case 3
                    monst(nn) = moc & "×" & moa & "÷" & mob
                    stkota(nn) = moc & "×" & moa & "×" & soa
            End Select

            ' Example: a = -9, c = 4, b = 3 passes (-36 Mod 9 = 0) and gives -36 / 3 / 3 = -4, so
            ' the answer is "-4".
            d = a * c / b / b
            ' No letter follows, so ±1 keeps its digit.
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

            ' The answer is the bare number; it still fills slot nn+10, and slot nn+20 is blanked.
            mkota(nn) = sod
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

        Next

        ' This drawing step is shared in form with every generator in the class.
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
    ''' Builds ten problems of the form (a/e)xy × (b/f)y ÷ (c/h)y²: problem text in monst, working
    ''' lines in stkota, answers in mkota. The answer is (abh/efc)x.
    ''' </summary>
    Sub Mon5()
        Dim moji As String, ii As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer, i As Integer, j As Integer, k As Integer, l As Integer
        Dim moa As String, mob As String, moc As String, mod1 As String
        Dim sob As String, soc As String

        Dim nn As Integer, i1 As Integer

        syoki()

        miti(1) = 22
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        ' A counted Do loop is used here: nn starts at 1 and is advanced at the end of the body,
        ' so Loop Until nn > 10 stops after problem 10.
        nn = 1
        Do
            moa = "" : mob = "" : moji = "" : mod1 = "" : sob = "" : soc = "" : moc = ""

            ' The letter pair is chosen as before, with half of the draws giving x/y and half
            ' giving a/b.
            i1 = rnd.Next(0, 10)
            If (i1 < 5 And i1 >= 0) Then
                moji = "x" : sob = "y"
            ElseIf (i1 <= 9 And i1 >= 5) Then
                moji = "a" : sob = "b"
            End If

            ' The numerators a, b and c are signed ±1 to ±9, while the denominators e, f and h are
            ' 1 to 9. Every denominator is therefore positive, and any sign lives in a numerator.
            Do
                a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
                e = rnd.Next(1, 10)
                b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b
                f = rnd.Next(1, 10)
                c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
                h = rnd.Next(1, 10)

                ' Final coefficient before reduction: (a/e) × (b/f) ÷ (c/h) = a·b·h / (e·f·c).
                j = a * b * h : k = e * f * c

                ' Finds the greatest common divisor by trying each i from 1 to 1000 and keeping
                ' the last one that divides both. Since |j| and |k| are at most 9·9·9 = 729, the
                ' search always reaches it. VB's Mod takes the sign of the dividend, so a negative
                ' j still leaves remainder 0 for a true divisor.
                l = 1
                For i = 1 To 1000
                    If j Mod i = 0 And k Mod i = 0 Then
                        l = i
                    End If
                Next

                ' After dividing, j/k is in lowest terms, and the draw repeats until both parts
                ' are below 100 in size. Example: a = 9, b = 9, h = 8 with e = f = c = 1 gives
                ' 648/1, which is redrawn.
                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100

            ' Reduces a/e on its own. Both values are at most 9 in size, so trying divisors 1 to
            ' 10 finds their greatest common divisor; for example, a = -6, e = 4 becomes -3/4.
            j = a : k = e

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            a = j / l
            e = k / l

            ' moa always opens the expression, so a negative whole coefficient needs no
            ' parentheses.
            If e = 1 Then
                Select Case a
                    Case Is < -1
                        moa = a.ToString & moji & sob
                    Case -1
                        moa = "-" & moji & sob
                    Case 1
                        moa = moji & sob
                    Case Is > 1
                        moa = a.ToString & moji & sob
                End Select
            Else
                ' A fractional coefficient is written with its sign before the fraction and |a| on
                ' top: a = -3, e = 4 gives Í-#3/4#xyÌ, and a = 3 gives #3/4#xy.
                If a < 0 Then
                    moa = "Í" & "-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & sob & "Ì"
                Else
                    moa = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & moji & sob
                End If
            End If

            ' Reduces b/f in the same way; for example, b = 6, f = 8 becomes 3/4.
            j = b : k = f

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            b = j / l
            f = k / l

            ' When f is 1, the integer rule applies. A negative whole b is parenthesised here
            ' because mob can follow a ×.
            If f = 1 Then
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
            Else
                If b < 0 Then
                    mob = "Í" & "-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sob & "Ì"
                Else
                    mob = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sob
                End If
            End If

            ' Reduces c/h in the same way before the divisor is formatted.
            j = c : k = h

            l = 1
            For ii = 1 To 10
                If j Mod ii = 0 And k Mod ii = 0 Then
                    l = ii
                End If
            Next

            c = j / l
            h = k / l

            ' The divisor term c·y carries the ^ mark after the letter. For a negative whole c,
            ' the mark sits inside the parentheses, as in "(-2y^)".
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        moc = "(" & c.ToString & sob & "^)"
                    Case -1
                        moc = "(" & "-" & sob & "^)"
                    Case 1
                        moc = sob & "^"
                    Case Is > 1
                        moc = c.ToString & sob & "^"
                End Select
            Else
                ' A negative fractional c such as -2/3 gives Í-#2/3#y^Ì.
                If c < 0 Then
                    moc = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob & "^Ì"
                Else
                    moc = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sob & "^"
                End If
            End If

            ' soc is the reciprocal of the divisor moc: (c/h)y² becomes h/(c y²). The sign stays in
            ' front, and a coefficient of 1 is left out of the denominator.
            If h = 1 Then
                Select Case c
                    Case Is < -1
                        soc = "Í-#" & "1/" & (-1 * c).ToString & sob & "^#Ì"
                    Case -1
                        soc = "Í-#" & "1/" & sob & "^#Ì"
                    Case 1
                        soc = "#" & "1/" & sob & "^#"
                    Case Is > 1
                        soc = "#" & "1/" & c.ToString & sob & "^#"
                End Select
            Else
                ' Example: c = -2, h = 3 gives Í-#3/2y^#Ì. When |c| = 1 the 1 is dropped from the
                ' denominator, giving Í-#3/y^#Ì.
                If c < 0 Then
                    soc = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & sob & "^#Ì"
                    If Math.Abs(c) = 1 Then
                        soc = "Í-#" & h.ToString & "/" & sob & "^#Ì"
                    End If
                Else
                    soc = "#" & h.ToString & "/" & Math.Abs(c).ToString & sob & "^#"
                    If Math.Abs(c) = 1 Then
                        soc = "#" & h.ToString & "/" & sob & "^#"
                    End If
                End If
            End If

            ' Both orders start with moa; the working line puts soc where the division was.
            Select Case rnd.Next(0, 2)
                Case 0
                    monst(nn) = moa & "×" & mob & "÷" & moc
                    stkota(nn) = moa & "×" & mob & "×" & soc
                Case 1
                    monst(nn) = moa & "÷" & moc & "×" & mob
                    stkota(nn) = moa & "×" & soc & "×" & mob
            End Select

            ' These values are recomputed from the reduced parts. The ratio is the same one the
            ' loop screened, so its lowest terms again have both parts below 100.
            j = a * b * h : k = e * f * c
            ' Only c can make k negative; the sign moves into j so the minus is written in front.
            If k < 0 Then
                j = -1 * j : k = -1 * k
            End If

            ' This uses the same 1-to-1000 divisor search as the screen above.
            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next

            ' Here i is reused as the reduced denominator, replacing the finished loop counter.
            ' Example: a = 2, e = 3, b = -3, f = 4, c = 1, h = 2 gives j = -12, k = 12 and l = 12,
            ' so d = -1, i = 1, and the answer is "-x".
            d = j / l : i = k / l

            ' A denominator of 1 uses the whole-number ±1 rule. Otherwise the fraction is written
            ' with its sign in front, so d = -5, i = 6 gives -#5/6#.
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

            ' xy·y ÷ y² leaves x.
            mkota(nn) = mod1 & moji
            ' The answer also becomes the last working line, in slot nn+10, and slot nn+20 is
            ' blanked.
            stkota(nn + 10) = mkota(nn)
            stkota(nn + 20) = ""

            ' nn advances only here, after all of this problem's slots have been written.
            nn = nn + 1
        Loop Until nn > 10

        ' The heading and the ten problems are drawn in the same positions as the other
        ' generators.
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
    ''' Builds ten problems from three terms with fractional coefficients: the first on both letters
    ''' plus a ^ mark, the second on the first letter alone (always the divisor), and the third on
    ''' the second letter. The answer is the coefficient kaz1·numer3·deno2 / (deno1·deno3·numer2) in
    ''' lowest terms, followed by the second letter and a ~ mark. Slot usage and drawing match the
    ''' other generators.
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
        ' number counts problems from 1 to 10; the Loop While test stops after it passes 10.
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

            ' kouho from 0 to 4 selects x, y, z, and 5 to 9 selects a, b, c; the two ranges cover
            ' every value Next(0, 10) returns.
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


            Do

                ' The numerators kaz1, numer2 and numer3 are signed ±1 to ±9, and the denominators
                ' are 1 to 9, so every denominator is positive.
                kaz1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kaz1 = -1 * kaz1

                deno1 = rnd.Next(1, 10)

                numer2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer2 = -1 * numer2
                deno2 = rnd.Next(1, 10)
                numer3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then numer3 = -1 * numer3
                deno3 = rnd.Next(1, 10)

                ' numer/deno is the answer coefficient (kaz1/deno1) ÷ (numer2/deno2) ×
                ' (numer3/deno3). After reduction the draw repeats until both parts are below 100
                ' in size. Example: kaz1 = 4, deno1 = 3, numer2 = -2, deno2 = 5, numer3 = 3, deno3
                ' = 2 gives 60 over -12, which reduces to 5 over -1.
                numer = kaz1 * numer3 * deno2
                deno = deno1 * deno3 * numer2

                syoriti = 1

                ' Keeps the largest i up to 1000 that divides both values. Their sizes are at most
                ' 729, so this is their greatest common divisor.
                For ii As Integer = 1 To 1000
                    If numer Mod ii = 0 And deno Mod ii = 0 Then
                        syoriti = ii
                    End If
                Next
                numer = numer / syoriti
                deno = deno / syoriti
            Loop While Math.Abs(numer) >= 100 Or Math.Abs(deno) >= 100

            ' Reduces the first coefficient on its own; both parts are at most 9, so divisors 1 to
            ' 10 are enough.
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


                ' The ^ mark stays inside the parentheses for a negative whole coefficient, as in
                ' "(-3xy^)".
                Select Case kaz1
                    Case Is < -1
                        tex = "(" & kaz1.ToString + tex0 + tex02 + "^)"
                    Case -1
                        tex = "(-" + tex0 + tex02 + "^)"
                    Case 1
                        tex = tex0 + tex02 + "^"
                    Case Is > 1
                        tex = kaz1.ToString + tex0 + tex02 + "^"
                End Select

            Else
                ' A negative fraction is written with the minus first and |kaz1| on top, for
                ' example Í-#4/3#xy^Ì.
                If kaz1 < 0 Then
                    tex = "Í-#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex0 + tex02 + "^" + "Ì"

                Else
                    tex = "#" & Math.Abs(kaz1).ToString + "/" + deno1.ToString + "#" + tex0 + tex02 + "^"

                End If

            End If
            '以上で２つ目
            numer = numer2
            ' Reduces the divisor's coefficient numer2/deno2.
            deno = deno2
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer2 = numer / syoriti
            deno2 = deno / syoriti

            ' The divisor term sits on the first letter only, so numer2 = -2, deno2 = 1 gives
            ' "(-2x)".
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
                ' ans6 is the reciprocal of the divisor: numer2/deno2 on the first letter becomes
                ' deno2 over numer2 times that letter, with the minus placed before the fraction.
                ' For deno2 = 1, numer2 = -3 gives Í-#1/3x#Ì.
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

                ' Example: numer2 = -2, deno2 = 5 gives Í-#5/2x#Ì.
                If numer2 < 0 Then

                    ans6 = "Í-#" & deno2.ToString + "/" & Math.Abs(numer2).ToString + tex0 + "#Ì"
                    ' When |numer2| = 1, the 1 is dropped, leaving the letter alone under deno2.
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
            ' Reduces the third coefficient, which sits on the second letter.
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
                ' tex2 always follows ÷ in the problem, and ans6 takes its place in the working
                ' line.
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


            ' These are recomputed from the reduced fractions. The value is the same one screened
            ' above, so the final lowest terms have both parts below 100.
            kotabunsi = kaz1 * numer3 * deno2
            kotabunbo = deno1 * deno3 * numer2

            ' The denominators are all positive, so only numer2 can make kotabunbo negative. The
            ' sign is moved to the top so that the minus is written in front.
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
            ' Continuing the example: -60 over 12 reduces to -5 over 1, so kotae is "-5" and the
            ' answer reads "-5y~".
            numer = kotabunsi / syoriti
            deno = kotabunbo / syoriti


            '約分終わり

            If deno = 1 Then
                ' A whole coefficient of -1 is written as "-" and 1 as nothing; the value can
                ' never be 0, since every numerator is nonzero.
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
                ' A fractional answer carries its sign before the # marks, with no Í or Ì around
                ' it.
                If numer < 0 Then
                    kotae = "-#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                Else
                    kotae = "#" & Math.Abs(numer).ToString + "/" + deno.ToString + "#"

                End If
            End If

            ''''''''''''''''''''''''''''''''''''''''''''''''''''''''
            mkota(number) = kotae + tex02 + "~"
            ' The answer also fills slot number+10, and slot number+20 is blanked, the same layout
            ' as the other generators.
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            ' number advances only after all of this problem's slots have been written.
            number += 1

        Loop While number <= 10

        ' The heading is drawn at the top, then each problem 55 units below the previous one,
        ' starting at 55.
        Gyou2(0, 0, monst(0), 15)

        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i) + "=" + mkota(i), 25)

            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i), 25)
            End If
        Next
        ' Hands img to PictureBox1 once all eleven lines have been drawn.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Builds its problems the same way as Mon6, with different letter parts. The first term is on
    ''' both letters plus a ~ mark, the divisor tex2 is on both letters, and the third term is on
    ''' the first letter. The answer is the reduced coefficient kaz1·numer3·deno2 /
    ''' (deno1·deno3·numer2), followed by both letters and a ^ mark.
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

        ' Each pass builds one problem, and number runs from 1 to 10.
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

            ' Chooses the letters x/y or a/b with equal chance; the third letter is assigned as
            ' well.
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


            ' Redraws until the reduced answer coefficient has both parts below 100 in size, using
            ' the same product as Mon6.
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

                ' Example: kaz1 = 9, numer3 = 8, deno2 = 9 over deno1 = deno3 = numer2 = 1 gives
                ' 648/1, which is redrawn.
                numer = kaz1 * numer3 * deno2
                deno = deno1 * deno3 * numer2

                syoriti = 1

                For ii As Integer = 1 To 1000
                    If numer Mod ii = 0 And deno Mod ii = 0 Then
                        syoriti = ii
                    End If
                Next
                numer = numer / syoriti
                deno = deno / syoriti
            Loop While Math.Abs(numer) >= 100 Or Math.Abs(deno) >= 100

            ' Reduces kaz1/deno1 with divisors 1 to 10, which is enough for values up to 9.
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

            ' For a negative whole kaz1, the ~ mark sits inside the parentheses, as in "(-2xy~)".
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
            ' Reduces the divisor's coefficient, numer2/deno2.
            deno = deno2
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer2 = numer / syoriti
            deno2 = deno / syoriti

            ' The divisor is on both letters: numer2 = -1 gives "(-xy)", and -3/4 gives
            ' Í-#3/4#xyÌ.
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
                ' ans6 is the reciprocal of the divisor, with the minus in front. numer2 = 2,
                ' deno2 = 1 gives #1/2xy#, and numer2 = -3, deno2 = 4 gives Í-#4/3xy#Ì.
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

                ' When |numer2| = 1, only deno2 remains over the letters, as in #4/xy#.
                If numer2 < 0 Then

                    ans6 = "Í-#" + deno2.ToString + "/" & Math.Abs(numer2).ToString + tex7 + tex07 + "#Ì"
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
            ' Reduces the third coefficient, which sits on the first letter alone.
            deno = deno3
            syoriti = 1
            For ii As Integer = 1 To 10

                If numer Mod ii = 0 And deno Mod ii = 0 Then
                    syoriti = ii
                End If
            Next
            numer3 = numer / syoriti
            deno3 = deno / syoriti

            ' numer3 = 5 with deno3 = 1 gives "5x"; a negative whole value gives "(-5x)".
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
                ' The divisor tex2 always follows ÷, and ans6 replaces it in the working line.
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


            ' This is the same product as the screen, computed from the reduced parts, so its
            ' lowest terms stay below 100.
            kotabunsi = kaz1 * numer3 * deno2
            kotabunbo = deno1 * deno3 * numer2

            ' Only numer2 can be negative in the denominator; flipping both signs moves the minus
            ' to the numerator.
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
                ' Example: kotabunsi = 12, kotabunbo = 12 reduce to 1 over 1, so kotae is "" and
                ' the answer is "xy^".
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
            ' The answer becomes the last working line in slot number+10, and slot number+20 is
            ' blanked.
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            ' number advances only after this problem's slots are complete.
            number += 1

        Loop While number <= 10

        ' The drawing step is the same as in the other generators.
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
    ''' Same construction as Mon6 with a different divisor. The first term is on the first letter, a
    ''' ^ mark and the second letter; the second term is on the second letter; and the divisor tex3
    ''' is on both letters. The answer is the reduced kaz1·numer2·deno3 / (deno1·deno2·numer3)
    ''' followed by both letters.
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


        ' Builds one problem per pass for number 1 to 10.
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

            ' Numerators are ±1 to ±9 and denominators 1 to 9; the draw repeats until the reduced
            ' coefficient has both parts below 100.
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

                ' Here numer3 is the divisor's numerator, so it appears in the denominator
                ' product. Example: kaz1 = -3, deno1 = 2, numer2 = 4, deno2 = 9, numer3 = 2, deno3
                ' = 3 gives -36 over 36.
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

            ' Reduces kaz1/deno1; divisors 1 to 10 cover values up to 9.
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

            ' The first term keeps the ^ mark between the letters: kaz1 = -2 gives "(-2x^y)".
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


            ' Reduces numer2/deno2, the coefficient on the second letter.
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

            ' numer2 = -1 gives "(-y)", and 3/4 gives #3/4#y.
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

            ' Reduces numer3/deno3, the divisor's coefficient.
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

            ' The divisor is on both letters: numer3 = 2 gives "2xy", and -2/3 gives Í-#2/3#xyÌ.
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

            ' ans6 is the reciprocal of the divisor tex3, with the minus in front. numer3 = 2,
            ' deno3 = 3 gives #3/2xy#.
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
                ' When |numer3| = 1, the 1 is left out, so only deno3 stands over the letters.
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

            ' tex3 always follows ÷, and ans6 takes its place in the working line.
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


            ' This is the same product as the screen, computed from the reduced parts, so the
            ' final lowest terms stay below 100.
            kotabunsi = kaz1 * numer2 * deno3
            kotabunbo = deno1 * deno2 * numer3

            ' All denominators are positive, so a negative kotabunbo comes only from numer3;
            ' flipping both signs puts the minus on top.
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
            ' Continuing the example: -36 over 36 reduces to -1 over 1, so kotae is "-" and the
            ' answer reads "-xy".
            numer = kotabunsi / syoriti
            deno = kotabunbo / syoriti
            ' A whole coefficient follows the ±1 rule; otherwise the fraction is written with its
            ' sign before the # marks.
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
            ' The answer also becomes slot number+10, and slot number+20 is blanked, the same
            ' layout as the other generators.
            stkota(number + 10) = mkota(number)
            stkota(number + 20) = ""
            ' number advances only after this problem's slots are complete.
            number += 1

        Loop While number <= 10
        ' The heading is drawn, then the ten problems; answers appear only when RadioButton5 is
        ' checked.
        Gyou2(0, 0, monst(0), 15)
        For i As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i) + "=" + mkota(i), 25)

            Else

                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString + ") " + monst(i), 25)
            End If
        Next
        ' Hands img to PictureBox1 after all drawing is finished.
        PictureBox1.Image = img

    End Sub

End Class
