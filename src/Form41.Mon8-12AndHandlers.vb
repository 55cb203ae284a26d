' Generates sets of ten monomial exercises. Mon8 and Mon9 build monomial division problems, and
' Mon10 to Mon12 build products of three monomials. Each generator fills the shared arrays: monst
' holds the problem text, with slot 0 as the heading; mkota holds the answers; stkota holds worked
' steps at index n, n + 10 and n + 20. Each generator calls syoki first, then draws every row
' through Gyou2 and assigns img to PictureBox1. The Button10 and Button20 handlers copy those
' arrays into mondai, monkotas, moniti and monstkota and then reopen Form42 or Form43, so a
' generator must run before either button for the copies to hold a new set.
Partial Public Class Form41
    Inherits System.Windows.Forms.Form


#Region "モジュール レベル変数の宣言"
#End Region

    ''' <summary>
    ''' Builds ten divisions of a signed coefficient with kamay, "^" and junew by a signed
    ''' coefficient with kamay and junew. It works backwards from the answer: it draws and reduces a
    ''' divisor fraction ya1/kai1 and an answer fraction ya2/kai2, and their product becomes the
    ''' dividend coefficient xx1/xx2. The quotient therefore always comes out to exactly ya2/kai2
    ''' times kamay.
    ''' </summary>
    Sub Mon8()

        ' 基本データーの設定
        syoki()
        ' miti(1) is 1 in Mon8 and Mon9 and 2 in Mon10 to Mon12; the button handlers carry it to
        ' moniti along with the problems.
        miti(1) = 1
        ' Clears a 600 by 610 area of the shared drawing surface to white so the new rows are not
        ' drawn over the previous set.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Slot 0 of monst is the heading drawn at the top; the problems occupy slots 1 to 10.
        monst(0) = "次の計算をしなさい。"
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim ya1 As Integer
        Dim ya2 As Integer
        Dim kai1 As Integer
        Dim kai2 As Integer
        Dim y As Integer
        Dim y1 As Integer
        Dim y2 As Integer

        Dim kama1 As String
        Dim kama2 As String
        Dim kamay As String
        Dim june1 As String
        Dim june2 As String
        Dim junea As String
        Dim junej As String
        Dim junev As String
        Dim junew As String
        Dim junex As String

        ' Index into stkota for the second and third step slots of the current problem, gyout + 10
        ' and gyout + 20.
        Dim gyoutx As Integer

        'ランダムに数を選ぶ
        rnd = New Random
        For gyout = 1 To 10
            ' All strings are reset on each pass because several branches below leave some of them
            ' unset, and text from the previous problem would otherwise remain.
            kama1 = ""
            kama2 = ""
            kamay = ""
            junea = ""
            junej = ""
            june1 = ""
            june2 = ""
            junev = ""
            junew = ""
            junex = ""
            ' The upper bound of Random.Next is exclusive, so y is 0 to 8. Eight problems in nine
            ' use x and y as the letters, and one in nine uses a and b.
            y = rnd.Next(0, 9)
            Select Case y
                Case 0 To 7
                    kamay = "x"
                    junew = "y"
                Case 8
                    kamay = "a"
                    junew = "b"
            End Select
            ' Numerators are 1 to 9 and are made negative when Next(0, 2) returns 0, a one in two
            ' chance. The denominators kai1 and kai2 are 1 to 9 and always positive.
            ya1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ya1 = -1 * ya1
            End If
            kai1 = rnd.Next(1, 10)

            y1 = ya1
            y2 = kai1
            ' The loop keeps in the variable named lcm the largest number from 1 to 10 that
            ' divides both values; 10 is enough because both are at most 9 in magnitude. VB Mod
            ' returns 0 for exact multiples even with a negative dividend, so negative numerators
            ' test correctly. Example: -6 and 4 leave lcm = 2 and reduce to -3/2.
            Dim lcm As Integer
            lcm = 1
            For gcd = 1 To 10
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            ' The / operator yields a Double, but the division is exact because lcm divides both
            ' values, so assigning the result back to an Integer loses nothing.
            y1 = y1 / lcm
            y2 = y2 / lcm
            ya1 = y1
            kai1 = y2

            ' The second fraction, ya2/kai2, is the answer coefficient, and it is reduced the same
            ' way.
            ya2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ya2 = -1 * ya2
            End If
            kai2 = rnd.Next(1, 10)

            y1 = ya2
            y2 = kai2
            lcm = 1
            ' Example: 3/6 has common divisors 1 and 3, which leaves lcm = 3 and reduces the
            ' answer to 1/2.
            For gcd = 1 To 10
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            y1 = y1 / lcm
            y2 = y2 / lcm
            ya2 = y1
            kai2 = y2

            ' The dividend coefficient is the divisor times the answer, so dividing it by the
            ' divisor gives back ya2/kai2. Products reach 81 in magnitude, which is why this
            ' search runs to 100. Example: a divisor of -1/2 and an answer of 1/2 give -1/4, so
            ' xx1 = -1 and xx2 = 4.
            y1 = ya1 * ya2
            y2 = kai1 * kai2
            lcm = 1
            For gcd = 1 To 100
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            y1 = y1 / lcm
            y2 = y2 / lcm
            xx1 = y1
            xx2 = y2

            ' Whole-number dividend: kama1 is the displayed term, with 1 shown bare and -1 as a
            ' lone minus sign. kama2 is the expanded factor list, with the absolute coefficient
            ' and kamay listed twice. junea stays empty because there is no denominator.
            If xx2 = 1 Then
                Select Case xx1
                    Case Is < -1
                        kama1 = xx1.ToString + kamay + "^" + junew
                        kama2 = (-1 * xx1).ToString + "× " + kamay + "× " + kamay + "× " + junew
                    Case -1
                        kama1 = "-" + kamay + "^" + junew
                        kama2 = kamay + "× " + kamay + "× " + junew
                    Case 1
                        kama1 = kamay + "^" + junew
                        kama2 = kamay + "× " + kamay + "× " + junew
                    Case Is > 1
                        kama1 = xx1.ToString + kamay + "^" + junew
                        kama2 = xx1.ToString + "× " + kamay + "× " + kamay + "× " + junew
                End Select
                junea = ""
            Else
                ' Fractional dividend: the numerator and denominator sit between # markers with
                ' the sign outside them. kama2 keeps only the absolute numerator, which is dropped
                ' when it is 1, and junea holds the denominator for the expanded step.
                If xx1 < 0 Then
                    kama1 = "-#" + Math.Abs(xx1).ToString + "/" + xx2.ToString + "#" + kamay + "^" + junew
                    kama2 = Math.Abs(xx1).ToString + "× " + kamay + "× " + kamay + "× " + junew
                    junea = xx2.ToString
                    If Math.Abs(xx1) = 1 Then
                        kama2 = kamay + "× " + kamay + "× " + junew
                    End If
                Else
                    kama1 = "#" + Math.Abs(xx1).ToString + "/" + xx2.ToString + "#" + kamay + "^" + junew
                    kama2 = Math.Abs(xx1).ToString + "× " + kamay + "× " + kamay + "× " + junew
                    junea = xx2.ToString
                    If Math.Abs(xx1) = 1 Then
                        kama2 = kamay + "× " + kamay + "× " + junew
                    End If
                End If
            End If

            ' Divisor strings: june1 is the term shown in the problem, wrapped when negative;
            ' june2 is the reciprocal form used in the first step; junex is the absolute expanded
            ' factor list; junev is the divisor's denominator, left empty when kai1 is 1.
            If kai1 = 1 Then
                Select Case ya1
                    Case Is < -1
                        june1 = "(" + ya1.ToString + kamay + junew + ")"
                        june2 = "Í-#1/" + Math.Abs(ya1).ToString + kamay + junew + "#Ì"
                        junev = ""
                        junex = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    Case -1
                        june1 = "(-" + kamay + junew + ")"
                        june2 = "Í-#1/" + kamay + junew + "#Ì"
                        junev = ""
                        junex = kamay + "× " + junew
                    Case 1
                        june1 = kamay + junew
                        june2 = "#1/" + kamay + junew + "#"
                        junev = ""
                        junex = kamay + "× " + junew
                    Case Is > 1
                        june1 = ya1.ToString + kamay + junew
                        june2 = "#1/" + Math.Abs(ya1).ToString + kamay + junew + "#"
                        junev = ""
                        junex = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                End Select
            Else
                ' A fractional divisor flips to kai1 over the absolute numerator in june2. When
                ' that numerator is 1, it is left out of both junex and june2 so that only the
                ' letters remain.
                If ya1 < 0 Then
                    june1 = "Í-#" + Math.Abs(ya1).ToString + "/" + kai1.ToString + "#" + kamay + junew + "Ì"
                    june2 = "Í-#" + kai1.ToString + "/" + Math.Abs(ya1).ToString + kamay + junew + "#Ì"
                    junev = kai1.ToString
                    junex = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    If Math.Abs(ya1) = 1 Then
                        junex = kamay + "× " + junew
                        june2 = "Í-#" + kai1.ToString + "/" + kamay + junew + "#Ì"
                    End If
                Else
                    june1 = "#" + Math.Abs(ya1).ToString + "/" + kai1.ToString + "#" + kamay + junew
                    june2 = "#" + kai1.ToString + "/" + Math.Abs(ya1).ToString + kamay + junew + "#"
                    junev = kai1.ToString
                    junex = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    If Math.Abs(ya1) = 1 Then
                        junex = kamay + "× " + junew
                        june2 = "#" + kai1.ToString + "/" + kamay + junew + "#"
                    End If
                End If
            End If

            ' The problem text joins the dividend and the divisor with ÷. The answer is built
            ' separately from ya2 and kai2, since it was chosen in advance.
            monst(gyout) = kama1 + "÷" + june1

            ' The answer carries only kamay, because the dividend has one more kamay than the
            ' divisor and the same junew, so kamay is the letter left in the quotient.
            If kai2 = 1 Then
                Select Case ya2
                    Case Is < -1
                        mkota(gyout) = ya2.ToString + kamay
                    Case -1
                        mkota(gyout) = "-" + kamay
                    Case 1
                        mkota(gyout) = kamay
                    Case Is > 1
                        mkota(gyout) = ya2.ToString + kamay
                End Select
            Else
                If ya2 < 0 Then
                    mkota(gyout) = "-#" + Math.Abs(ya2).ToString + "/" + kai2.ToString + "#" + kamay
                Else
                    mkota(gyout) = "#" + Math.Abs(ya2).ToString + "/" + kai2.ToString + "#" + kamay
                End If
            End If

            ' First step: the dividend multiplied by the divisor's reciprocal.
            stkota(gyout) = kama1 + "×" + june2
            gyoutx = gyout + 10
            ' The quotient is negative exactly when the dividend and divisor coefficients differ
            ' in sign, which xx1 * ya1 < 0 tests. Every part of the expanded fraction uses
            ' absolute values, so this sign is the only one written. Example: xx1 = -1 and ya1 =
            ' -1 give 1, so the step is positive.
            If xx1 * ya1 < 0 Then
                ' The four branches write a/b divided by c/d as a×d over b×c: kama2 times junev on
                ' top and junea times junex below, leaving out any denominator part that is empty.
                If junev = "" Then
                    If junea = "" Then
                        stkota(gyoutx) = "-#" + kama2 + "/" + junex + "#"
                    Else
                        stkota(gyoutx) = "-#" + kama2 + "/" + junea + "× " + junex + "#"
                    End If
                Else
                    If junea = "" Then
                        stkota(gyoutx) = "-#" + kama2 + "× " + junev + "/" + junex + "#"
                    Else
                        stkota(gyoutx) = "-#" + kama2 + "× " + junev + "/" + junea + "× " + junex + "#"
                    End If
                End If
            Else
                If junev = "" Then
                    If junea = "" Then
                        stkota(gyoutx) = "#" + kama2 + "/" + junex + "#"
                    Else
                        stkota(gyoutx) = "#" + kama2 + "/" + junea + "× " + junex + "#"
                    End If
                Else
                    If junea = "" Then
                        stkota(gyoutx) = "#" + kama2 + "× " + junev + "/" + junex + "#"
                    Else
                        stkota(gyoutx) = "#" + kama2 + "× " + junev + "/" + junea + "× " + junex + "#"
                    End If
                End If
            End If
            ' The third step slot is the finished answer itself.
            gyoutx = gyout + 20
            stkota(gyoutx) = mkota(gyout)


        Next

        ' The heading is drawn at the top with size argument 15. Each problem row sits 55 units
        ' below the previous one, so rows 1 to 10 start at 55 through 550.
        Gyou2(0, 0, monst(0), 15)
        For gyout = 1 To 10
            ' When RadioButton5 is checked, the answer from mkota is appended after an equals
            ' sign; otherwise only the problem is drawn.
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout) + "=" + mkota(gyout), 25)
            Else
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout), 25)
            End If
        Next
        ' img is assigned after every row is drawn, so the picture box shows the finished sheet.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Uses the same backward construction as Mon8, but the dividend ends in kamay, junew and "^",
    ''' and the answer letter is junew. The divisor strings swap roles relative to Mon8: here junex
    ''' is the reciprocal form and june2 the expanded factor list, and the step code below depends
    ''' on that swap.
    ''' </summary>
    Sub Mon9()

        ' 基本データーの設定
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"
        Dim xx1 As Integer
        Dim xx2 As Integer
        Dim ya1 As Integer
        Dim ya2 As Integer
        Dim kai1 As Integer
        Dim kai2 As Integer
        Dim y As Integer
        Dim y1 As Integer
        Dim y2 As Integer

        Dim kama1 As String
        Dim kama2 As String
        Dim kamay As String
        Dim june1 As String
        Dim june2 As String
        Dim junea As String
        Dim junej As String
        Dim junev As String
        Dim junew As String
        Dim junex As String

        Dim gyoutx As Integer
        'ランダムに数を選ぶ
        rnd = New Random
        For gyout = 1 To 10
            kama1 = ""
            kama2 = ""
            kamay = ""
            junea = ""
            junej = ""
            june1 = ""
            june2 = ""
            junev = ""
            junew = ""
            junex = ""
            y = rnd.Next(0, 9)
            Select Case y
                Case 0 To 7
                    kamay = "x"
                    junew = "y"
                Case 8
                    kamay = "a"
                    junew = "b"
            End Select
            ' Coefficient and denominator ranges and the one-in-two sign chance match Mon8.
            ya1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ya1 = -1 * ya1
            End If
            kai1 = rnd.Next(1, 10)

            y1 = ya1
            y2 = kai1
            Dim lcm As Integer
            lcm = 1
            For gcd = 1 To 10
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            y1 = y1 / lcm
            y2 = y2 / lcm
            ya1 = y1
            kai1 = y2

            ya2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ya2 = -1 * ya2
            End If
            kai2 = rnd.Next(1, 10)

            y1 = ya2
            y2 = kai2
            lcm = 1
            For gcd = 1 To 10
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            y1 = y1 / lcm
            y2 = y2 / lcm
            ya2 = y1
            kai2 = y2
            ' The dividend coefficient is the product of the reduced divisor and answer fractions,
            ' reduced again with the search up to 100 because products reach 81.
            y1 = ya1 * ya2
            y2 = kai1 * kai2
            lcm = 1
            For gcd = 1 To 100
                If y1 Mod gcd = 0 And y2 Mod gcd = 0 Then
                    lcm = gcd
                End If
            Next
            y1 = y1 / lcm
            y2 = y2 / lcm

            xx1 = y1
            xx2 = y2


            ' The expanded dividend lists kamay once and junew twice, to match the "^" marker
            ' placed after junew in kama1.
            If xx2 = 1 Then
                Select Case xx1
                    Case Is < -1
                        kama1 = xx1.ToString + kamay + junew + "^"
                        kama2 = (-1 * xx1).ToString + "× " + kamay + "× " + junew + "× " + junew
                    Case -1
                        kama1 = "-" + kamay + junew + "^"
                        kama2 = kamay + "× " + junew + "× " + junew
                    Case 1
                        kama1 = kamay + junew + "^"
                        kama2 = kamay + "× " + junew + "× " + junew
                    Case Is > 1
                        kama1 = xx1.ToString + kamay + junew + "^"
                        kama2 = xx1.ToString + "× " + kamay + "× " + junew + "× " + junew
                End Select
                junea = ""
            Else
                If xx1 < 0 Then
                    kama1 = "-#" + Math.Abs(xx1).ToString + "/" + xx2.ToString + "#" + kamay + junew + "^"
                    kama2 = Math.Abs(xx1).ToString + "× " + kamay + "× " + junew + "× " + junew
                    junea = xx2.ToString
                    If Math.Abs(xx1) = 1 Then
                        kama2 = kamay + "× " + junew + "× " + junew
                    End If
                Else
                    kama1 = "#" + Math.Abs(xx1).ToString + "/" + xx2.ToString + "#" + kamay + junew + "^"
                    kama2 = Math.Abs(xx1).ToString + "× " + kamay + "× " + junew + "× " + junew
                    junea = xx2.ToString
                    If Math.Abs(xx1) = 1 Then
                        kama2 = kamay + "× " + junew + "× " + junew
                    End If
                End If
            End If

            ' june1 is the displayed divisor, junex the reciprocal used in the first step, june2
            ' the absolute expanded factors, and junev the divisor's denominator.
            If kai1 = 1 Then
                Select Case ya1
                    Case Is < -1
                        june1 = "(" + ya1.ToString + kamay + junew + ")"
                        junex = "Í-#1/" + Math.Abs(ya1).ToString + kamay + junew + "#Ì"
                        junev = ""
                        june2 = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    Case -1
                        june1 = "(-" + kamay + junew + ")"
                        junex = "Í-#1/" + kamay + junew + "#Ì"
                        junev = ""
                        june2 = kamay + "× " + junew
                    Case 1
                        june1 = kamay + junew
                        junex = "#1/" + kamay + junew + "#"
                        junev = ""
                        june2 = kamay + "× " + junew
                    Case Is > 1
                        june1 = ya1.ToString + kamay + junew
                        junex = "#1/" + Math.Abs(ya1).ToString + kamay + junew + "#"
                        junev = ""
                        june2 = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                End Select
            Else
                If ya1 < 0 Then
                    june1 = "Í-#" + Math.Abs(ya1).ToString + "/" + kai1.ToString + "#" + kamay + junew + "Ì"
                    junex = "Í-#" + kai1.ToString + "/" + Math.Abs(ya1).ToString + kamay + junew + "#Ì"
                    junev = kai1.ToString
                    june2 = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    If Math.Abs(ya1) = 1 Then
                        june2 = kamay + "× " + junew
                        junex = "Í-#" + kai1.ToString + "/" + kamay + junew + "#Ì"
                    End If
                Else
                    june1 = "#" + Math.Abs(ya1).ToString + "/" + kai1.ToString + "#" + kamay + junew
                    junex = "#" + kai1.ToString + "/" + Math.Abs(ya1).ToString + kamay + junew + "#"
                    junev = kai1.ToString
                    june2 = Math.Abs(ya1).ToString + "× " + kamay + "× " + junew
                    If Math.Abs(ya1) = 1 Then
                        june2 = kamay + "× " + junew
                        junex = "#" + kai1.ToString + "/" + kamay + junew + "#"
                    End If
                End If
            End If

            ' Example: a divisor of 2 and an answer of 3 give a dividend of 6, so the problem is 6
            ' with kamay, junew and "^", divided by 2 with kamay and junew, and the answer is 3
            ' junew.
            monst(gyout) = kama1 + "÷" + june1

            ' The answer uses junew as its letter, with 1 and -1 shown as in Mon8.
            If kai2 = 1 Then
                Select Case ya2
                    Case Is < -1
                        mkota(gyout) = ya2.ToString + junew
                    Case -1
                        mkota(gyout) = "-" + junew
                    Case 1
                        mkota(gyout) = junew
                    Case Is > 1
                        mkota(gyout) = ya2.ToString + junew
                End Select
            Else
                If ya2 < 0 Then
                    mkota(gyout) = "-#" + Math.Abs(ya2).ToString + "/" + kai2.ToString + "#" + junew
                Else
                    mkota(gyout) = "#" + Math.Abs(ya2).ToString + "/" + kai2.ToString + "#" + junew
                End If
            End If
            ' The first step multiplies the dividend by junex, which is the reciprocal string in
            ' this method.
            stkota(gyout) = kama1 + "×" + junex
            gyoutx = gyout + 10
            ' The sign test and fraction layout follow Mon8, with june2 taking junex's place as
            ' the expanded divisor factors.
            If xx1 * ya1 < 0 Then
                If junev = "" Then
                    If junea = "" Then
                        stkota(gyoutx) = "-#" + kama2 + "/" + june2 + "#"
                    Else
                        stkota(gyoutx) = "-#" + kama2 + "/" + junea + "× " + june2 + "#"
                    End If
                Else
                    If junea = "" Then
                        stkota(gyoutx) = "-#" + kama2 + "× " + junev + "/" + june2 + "#"
                    Else
                        stkota(gyoutx) = "-#" + kama2 + "× " + junev + "/" + junea + "× " + june2 + "#"
                    End If
                End If
            Else
                If junev = "" Then
                    If junea = "" Then
                        stkota(gyoutx) = "#" + kama2 + "/" + june2 + "#"
                    Else
                        stkota(gyoutx) = "#" + kama2 + "/" + junea + "× " + june2 + "#"
                    End If
                Else
                    If junea = "" Then
                        stkota(gyoutx) = "#" + kama2 + "× " + junev + "/" + june2 + "#"
                    Else
                        stkota(gyoutx) = "#" + kama2 + "× " + junev + "/" + junea + "× " + june2 + "#"
                    End If
                End If
            End If
            gyoutx = gyout + 20
            stkota(gyoutx) = mkota(gyout)

        Next

        ' Drawing works the same as in Mon8.
        Gyou2(0, 0, monst(0), 15)
        For gyout = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout) + "=" + mkota(gyout), 25)
            Else
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Builds ten products of three single-letter monomials, each coefficient a signed whole number
    ''' from 1 to 9, and writes the product coefficient followed by the three letters as the answer.
    ''' There are only two steps: the regrouped multiplication goes in stkota(gyout) and the answer
    ''' in stkota(gyout + 10), while stkota(gyout + 20) is set empty.
    ''' </summary>
    Sub Mon10()

        ' 基本データーの設定
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"
        Dim ya1 As Integer
        Dim ya2 As Integer
        Dim ya3 As Integer
        Dim y2 As Integer
        Dim y As Integer

        Dim kama1 As String
        Dim kama2 As String
        Dim kama3 As String
        Dim kamax As String
        Dim kamay As String
        Dim kamaz As String
        Dim june1 As String

        Dim gyoutx As Integer
        'ランダムに数を選ぶ
        rnd = New Random
        For gyout = 1 To 10
            kama1 = ""
            kama2 = ""
            kamax = ""
            june1 = ""
            kamay = ""
            kamaz = ""
            kama3 = ""
            ' As in Mon8, eight problems in nine use x, y and z, and one in nine uses a, b and c.
            y = rnd.Next(0, 9)
            Select Case y
                Case 0 To 7
                    kamax = "x"
                    kamay = "y"
                    kamaz = "z"
                Case 8
                    kamax = "a"
                    kamay = "b"
                    kamaz = "c"
            End Select
            ' All three coefficients are redrawn until the magnitude of their product is under
            ' 100, so answers stay at two digits. Example: 9, -9 and 2 give -162 and are redrawn;
            ' 3, -4 and 2 give -24 and are kept.
            Do
                ya1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya1 = -1 * ya1
                End If
                ya2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya2 = -1 * ya2
                End If
                ya3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya3 = -1 * ya3
                End If
            Loop Until Math.Abs(ya1 * ya2 * ya3) < 100
            ' Negative coefficients are wrapped in parentheses so a × sign never sits directly
            ' before a minus sign. A coefficient of 1 shows the bare letter, and -1 shows the
            ' letter negated in parentheses.
            Select Case ya1
                Case Is < -1
                    kama1 = "(" + ya1.ToString + kamax + ")"
                Case -1
                    kama1 = "(-" + kamax + ")"
                Case 1
                    kama1 = kamax
                Case Is > 1
                    kama1 = ya1.ToString + kamax
            End Select
            Select Case ya2
                Case Is < -1
                    kama2 = "(" + ya2.ToString + kamay + ")"
                Case -1
                    kama2 = "(-" + kamay + ")"
                Case 1
                    kama2 = kamay
                Case Is > 1
                    kama2 = ya2.ToString + kamay
            End Select
            Select Case ya3
                Case Is < -1
                    kama3 = "(" + ya3.ToString + kamaz + ")"
                Case -1
                    kama3 = "(-" + kamaz + ")"
                Case 1
                    kama3 = kamaz
                Case Is > 1
                    kama3 = ya3.ToString + kamaz
            End Select
            ' Next(0, 6) picks one of the six orders of the three factors, so the problem text
            ' varies its order while the answer does not.
            y = rnd.Next(0, 6)
            Select Case y
                Case 0
                    monst(gyout) = kama1 + "×" + kama2 + "×" + kama3
                Case 1
                    monst(gyout) = kama1 + "×" + kama3 + "×" + kama2
                Case 2
                    monst(gyout) = kama2 + "×" + kama1 + "×" + kama3
                Case 3
                    monst(gyout) = kama2 + "×" + kama3 + "×" + kama1
                Case 4
                    monst(gyout) = kama3 + "×" + kama2 + "×" + kama1
                Case 5
                    monst(gyout) = kama3 + "×" + kama1 + "×" + kama2
            End Select
            ' A product of 1 is omitted and -1 is written as a lone minus, so those answers show
            ' only the letters, negated for -1.
            y2 = ya1 * ya2 * ya3
            Select Case y2
                Case Is < -1
                    june1 = y2.ToString
                Case -1
                    june1 = "-"
                Case 1
                    june1 = ""
                Case Is > 1
                    june1 = y2.ToString
            End Select
            ' The answer always lists the letters in kamax, kamay, kamaz order, whatever factor
            ' order the problem shows.
            mkota(gyout) = june1 + kamax + kamay + kamaz

            ' 途中式の設定
            If ya1 < 0 Then
                ' Step coefficients: a negative value is written in parentheses followed by ×, a
                ' positive one plain followed by ×, and exactly 1 is dropped. -1 is kept as (-1)×,
                ' because only the value 1 is removed. Example: -3, 2 and 1 give (-3)×2× in front
                ' of the letters.
                kama1 = "(" + ya1.ToString + ")×"
            Else
                kama1 = ya1.ToString + "×"
            End If
            If ya1 = 1 Then
                kama1 = ""
            End If
            If ya2 < 0 Then
                kama2 = "(" + ya2.ToString + ")×"
            Else
                kama2 = ya2.ToString + "×"
            End If
            If ya2 = 1 Then
                kama2 = ""
            End If
            If ya3 < 0 Then
                kama3 = "(" + ya3.ToString + ")×"
            Else
                kama3 = ya3.ToString + "×"
            End If
            If ya3 = 1 Then
                kama3 = ""
            End If

            ' The step writes all the coefficients first and then the letters in the fixed x, y, z
            ' order.
            stkota(gyout) = kama1 + kama2 + kama3 + kamax + "×" + kamay + "×" + kamaz
            gyoutx = gyout + 10
            stkota(gyoutx) = mkota(gyout)
            gyoutx = gyout + 20
            ' Products have only two steps, so the third slot is set empty, whereas Mon8 and Mon9
            ' fill it with the answer.
            stkota(gyoutx) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For gyout = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout) + "=" + mkota(gyout), 25)
            Else
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Works like Mon10, except the factors are a coefficient with kamax kamay, a coefficient with
    ''' kamay, and a coefficient with kamax kamaz. In the answer, kamax and kamay each carry a "^"
    ''' marker, and the expanded step lists each of them twice.
    ''' </summary>
    Sub Mon11()

        ' 基本データーの設定
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"
        Dim ya1 As Integer
        Dim ya2 As Integer
        Dim ya3 As Integer
        Dim y2 As Integer
        Dim y As Integer

        Dim kama1 As String
        Dim kama2 As String
        Dim kama3 As String
        Dim kamax As String
        Dim kamay As String
        Dim kamaz As String
        Dim june1 As String

        Dim gyoutx As Integer
        'ランダムに数を選ぶ
        rnd = New Random
        For gyout = 1 To 10
            kama1 = ""
            kama2 = ""
            kamax = ""
            june1 = ""
            kamay = ""
            kamaz = ""
            kama3 = ""
            y = rnd.Next(0, 9)
            Select Case y
                Case 0 To 7
                    kamax = "x"
                    kamay = "y"
                    kamaz = "z"
                Case 8
                    kamax = "a"
                    kamay = "b"
                    kamaz = "c"
            End Select
            ' The rejection loop works as in Mon10, keeping the product of the coefficients under
            ' 100 in magnitude.
            Do
                ya1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya1 = -1 * ya1
                End If
                ya2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya2 = -1 * ya2
                End If
                ya3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya3 = -1 * ya3
                End If
            Loop Until Math.Abs(ya1 * ya2 * ya3) < 100
            Select Case ya1
                Case Is < -1
                    kama1 = "(" + ya1.ToString + kamax + kamay + ")"
                Case -1
                    kama1 = "(-" + kamax + kamay + ")"
                Case 1
                    kama1 = kamax + kamay
                Case Is > 1
                    kama1 = ya1.ToString + kamax + kamay
            End Select
            Select Case ya2
                Case Is < -1
                    kama2 = "(" + ya2.ToString + kamay + ")"
                Case -1
                    kama2 = "(-" + kamay + ")"
                Case 1
                    kama2 = kamay
                Case Is > 1
                    kama2 = ya2.ToString + kamay
            End Select
            Select Case ya3
                Case Is < -1
                    kama3 = "(" + ya3.ToString + kamax + kamaz + ")"
                Case -1
                    kama3 = "(-" + kamax + kamaz + ")"
                Case 1
                    kama3 = kamax + kamaz
                Case Is > 1
                    kama3 = ya3.ToString + kamax + kamaz
            End Select
            ' One of six factor orders is chosen for display, as in Mon10.
            y = rnd.Next(0, 6)
            Select Case y
                Case 0
                    monst(gyout) = kama1 + "×" + kama2 + "×" + kama3
                Case 1
                    monst(gyout) = kama1 + "×" + kama3 + "×" + kama2
                Case 2
                    monst(gyout) = kama2 + "×" + kama1 + "×" + kama3
                Case 3
                    monst(gyout) = kama2 + "×" + kama3 + "×" + kama1
                Case 4
                    monst(gyout) = kama3 + "×" + kama2 + "×" + kama1
                Case 5
                    monst(gyout) = kama3 + "×" + kama1 + "×" + kama2
            End Select
            y2 = ya1 * ya2 * ya3
            Select Case y2
                Case Is < -1
                    june1 = y2.ToString
                Case -1
                    june1 = "-"
                Case 1
                    june1 = ""
                Case Is > 1
                    june1 = y2.ToString
            End Select
            ' 模範解答の設定
            mkota(gyout) = june1 + kamax + "^" + kamay + "^" + kamaz

            ' 途中式の設定
            If ya1 < 0 Then
                kama1 = "(" + ya1.ToString + ")×"
            Else
                kama1 = ya1.ToString + "×"
            End If
            If ya1 = 1 Then
                kama1 = ""
            End If
            If ya2 < 0 Then
                kama2 = "(" + ya2.ToString + ")×"
            Else
                kama2 = ya2.ToString + "×"
            End If
            If ya2 = 1 Then
                kama2 = ""
            End If
            If ya3 < 0 Then
                kama3 = "(" + ya3.ToString + ")×"
            Else
                kama3 = ya3.ToString + "×"
            End If
            If ya3 = 1 Then
                kama3 = ""
            End If

            ' The expanded letters are kamax twice, kamay twice and kamaz once, which is what the
            ' three factors contribute together.
            stkota(gyout) = kama1 + kama2 + kama3 + kamax + "×" + kamax + "×" + kamay + "×" + kamay + "×" + kamaz
            gyoutx = gyout + 10
            stkota(gyoutx) = mkota(gyout)
            gyoutx = gyout + 20
            stkota(gyoutx) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For gyout = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout) + "=" + mkota(gyout), 25)
            Else
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Works like Mon10, but the first factor is a bracketed coefficient with kamax followed by
    ''' "^". Its coefficient therefore enters the answer as ya1 * ya1, and kamax appears twice in
    ''' the expanded step. The other two factors are a coefficient with kamay kamaz and a
    ''' coefficient with kamaz.
    ''' </summary>
    Sub Mon12()

        ' 基本データーの設定
        syoki()
        miti(1) = 2
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"
        Dim ya1 As Integer
        Dim ya2 As Integer
        Dim ya3 As Integer
        Dim y2 As Integer
        Dim y As Integer

        Dim kama1 As String
        Dim kama2 As String
        Dim kama3 As String
        Dim kamax As String
        Dim kamay As String
        Dim kamaz As String
        Dim june1 As String

        Dim gyoutx As Integer
        'ランダムに数を選ぶ
        rnd = New Random
        For gyout = 1 To 10
            kama1 = ""
            kama2 = ""
            kamax = ""
            june1 = ""
            kamay = ""
            kamaz = ""
            kama3 = ""
            y = rnd.Next(0, 9)
            Select Case y
                Case 0 To 7
                    kamax = "x"
                    kamay = "y"
                    kamaz = "z"
                Case 8
                    kamax = "a"
                    kamay = "b"
                    kamaz = "c"
            End Select
            ' The bound counts ya1 twice, matching how the answer coefficient is computed.
            ' Example: ya1 = -3, ya2 = 2 and ya3 = -1 give 9 × 2 × -1 = -18, which is kept; ya1 =
            ' 9 alone already gives 81, so most other draws with it are redrawn.
            Do
                ya1 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya1 = -1 * ya1
                End If
                ya2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya2 = -1 * ya2
                End If
                ya3 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    ya3 = -1 * ya3
                End If
            Loop Until Math.Abs(ya1 * ya1 * ya2 * ya3) < 100
            ' Unlike the other factors, the first factor is wrapped in parentheses for every
            ' coefficient except 1, positive ones included, and the "^" marker is placed after the
            ' closing bracket.
            Select Case ya1
                Case Is < -1
                    kama1 = "(" + ya1.ToString + kamax + ")^"
                Case -1
                    kama1 = "(-" + kamax + ")^"
                Case 1
                    kama1 = kamax + "^"
                Case Is > 1
                    kama1 = "(" + ya1.ToString + kamax + ")^"
            End Select
            Select Case ya2
                Case Is < -1
                    kama2 = "(" + ya2.ToString + kamay + kamaz + ")"
                Case -1
                    kama2 = "(-" + kamay + kamaz + ")"
                Case 1
                    kama2 = kamay + kamaz
                Case Is > 1
                    kama2 = ya2.ToString + kamay + kamaz
            End Select
            Select Case ya3
                Case Is < -1
                    kama3 = "(" + ya3.ToString + kamaz + ")"
                Case -1
                    kama3 = "(-" + kamaz + ")"
                Case 1
                    kama3 = kamaz
                Case Is > 1
                    kama3 = ya3.ToString + kamaz
            End Select
            y = rnd.Next(0, 6)
            Select Case y
                Case 0
                    monst(gyout) = kama1 + "×" + kama2 + "×" + kama3
                Case 1
                    monst(gyout) = kama1 + "×" + kama3 + "×" + kama2
                Case 2
                    monst(gyout) = kama2 + "×" + kama1 + "×" + kama3
                Case 3
                    monst(gyout) = kama2 + "×" + kama3 + "×" + kama1
                Case 4
                    monst(gyout) = kama3 + "×" + kama2 + "×" + kama1
                Case 5
                    monst(gyout) = kama3 + "×" + kama1 + "×" + kama2
            End Select
            ' The product counts ya1 twice; with the example values above it is -18, so the answer
            ' begins with -18.
            y2 = ya1 * ya1 * ya2 * ya3
            Select Case y2
                Case Is < -1
                    june1 = y2.ToString
                Case -1
                    june1 = "-"
                Case 1
                    june1 = ""
                Case Is > 1
                    june1 = y2.ToString
            End Select
            ' 模範解答の設定
            mkota(gyout) = june1 + kamax + "^" + kamay + kamaz + "^"

            ' 途中式の設定
            kama1 = (ya1 * ya1).ToString + "×"
            ' ya1 * ya1 is never negative, so the first step coefficient needs no parentheses, and
            ' it is dropped when ya1 is 1 or -1.
            If ya1 * ya1 = 1 Then
                kama1 = ""
            End If
            If ya2 < 0 Then
                kama2 = "(" + ya2.ToString + ")×"
            Else
                kama2 = ya2.ToString + "×"
            End If
            If ya2 = 1 Then
                kama2 = ""
            End If
            If ya3 < 0 Then
                kama3 = "(" + ya3.ToString + ")×"
            Else
                kama3 = ya3.ToString + "×"
            End If
            If ya3 = 1 Then
                kama3 = ""
            End If

            ' The expanded letters are kamax twice from the first factor, kamay once, and kamaz
            ' twice from the second and third factors together.
            stkota(gyout) = kama1 + kama2 + kama3 + kamax + "×" + kamax + "×" + kamay + "×" + kamaz + "×" + kamaz
            gyoutx = gyout + 10
            stkota(gyoutx) = mkota(gyout)
            gyoutx = gyout + 20
            stkota(gyoutx) = ""

        Next

        Gyou2(0, 0, monst(0), 15)
        For gyout = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout) + "=" + mkota(gyout), 25)
            Else
                Gyou2(0, 55 * (gyout - 1) + 55, "(" + gyout.ToString + ") " + monst(gyout), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies slots 0 to 10 of monst, mkota and miti into mondai, monkotas and moniti, so the set
    ''' handed on is whatever the generator that ran last produced.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For y = 0 To 10
            mondai(y) = monst(y)
            monkotas(y) = mkota(y)
            moniti(y) = miti(y)
        Next

        ' Copying all 101 slots carries across every step slot, including the 1 to 30 range that
        ' the generators write.
        For y = 0 To 100
            monstkota(y) = stkota(y)
        Next

        ' Closing the default instance first means the next reference creates a new Form42, so
        ' Show opens a new form rather than reusing one that is already open.
        Form42.Close()
        Form42.Show()

    End Sub

    ''' <summary>
    ''' Performs the same copy as Button10_Click, then reopens Form43 the same way.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For y = 0 To 10
            mondai(y) = monst(y)
            monkotas(y) = mkota(y)
            moniti(y) = miti(y)
        Next

        For y = 0 To 100
            monstkota(y) = stkota(y)
        Next

        Form43.Close()
        Form43.Show()
    End Sub
End Class
