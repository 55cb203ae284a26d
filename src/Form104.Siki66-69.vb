' Generates random practice problems that combine three single-letter or two-letter monomial terms
' with one division and one multiplication, and fills the form's shared fields with the question,
' a rewritten form and the answer. Each of the four methods follows the same path: call syoki,
' pick a letter set, redraw three signed coefficients until the simplified overall coefficient has
' numerator and denominator below 100 in absolute value, then reduce each coefficient on its own.
' Next it renders each term, and the divisor's reciprocal, as markup strings and picks one of four
' term orders. Last it computes and renders the answer coefficient. In these strings #n/d# marks a
' fraction, Í…Ì encloses a negative fractional term, and the ^ and ~ markers are copied through as
' they stand. The methods differ only in which letters each term carries and which term is the
' divisor, and each overwrites the same form members (monst, monst0, stkota0 to stkota2, mkota0,
' miti).
Partial Public Class Form104
    Inherits Form

    '指数法則(x=()+-#a/b#m^n~)
    Public Sub Siki66()
        ' syoki runs before any field is written, so every assignment below takes effect after it
        ' rather than being undone by it.
        syoki()

        ' miti(1) and the prompt in monst(0) are set identically in all four methods; the prompt
        ' asks the learner to carry out the calculation.
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '要素の設定
        Dim asx, bsx, csx, dsx, asy, bsy, csy, dsy, ksx, ksy, gcd As Integer
        Dim tdm0 As String = ""
        Dim tdm1 As String = ""
        Dim sdm1 As String = ""
        Dim sdm2, sdm3 As String
        Dim kdm0 As String = ""
        sdm2 = ""
        sdm3 = ""
        Dim tdm2 As String = ""
        Dim skt0 As String = ""
        Dim skt1 As String = ""
        Dim kdm1 As String = ""
        Dim skt2 As String = ""
        Dim kdm2 As String = ""
        Dim skt3 As String = ""

        ' Next(0, 10) returns 0 to 9, so the x, y, z set and the a, b, c set are each chosen half
        ' the time.
        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sdm1 = "x"
                sdm2 = "y"
                sdm3 = "z"
            Case 5 To 9
                sdm1 = "a"
                sdm2 = "b"
                sdm3 = "c"
        End Select

        'a=((-1)^r)*s
        'e=s
        'b=((-1)^r)*s
        'f=s
        'c=((-1)^r)*s
        'h=s

        Do
            ' Each coefficient is a numerator from 1 to 9, negated half the time, over a positive
            ' denominator from 1 to 9; all three are redrawn together whenever the check at the
            ' loop end fails.
            asx = rnd.Next(1, 10)

            ' Next(0, 2) is 0 or 1, so the sign flip happens with even odds.
            If rnd.Next(0, 2) < 1 Then
                asx = (-1) * asx
            End If
            asy = rnd.Next(1, 10)


            bsx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                bsx = (-1) * bsx
            End If
            bsy = rnd.Next(1, 10)


            csx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                csx = (-1) * csx
            End If
            csy = rnd.Next(1, 10)

            ' For a ÷ b × c the coefficient is (asx/asy) × (bsy/bsx) × (csx/csy), so b's numerator
            ' and denominator swap sides; the answer below uses the same product.
            ksx = asx * csx * bsy
            ksy = asy * csy * bsx

            gcd = 1
            ' Trial division keeps the largest cnt dividing both parts; Mod is still 0 for a
            ' divisor of a negative value, and each product is at most 9×9×9 = 729 in size, so
            ' 1000 covers every common factor.
            For cnt As Integer = 1 To 1000
                If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                    gcd = cnt
                End If
            Next
            ' Example: asx=-4, asy=6, bsx=2, bsy=3, csx=9, csy=2 give -108 and 24, gcd 12, so -9
            ' and 2, which passes; asx=9, csx=8, bsy=7 over 1×1×1 gives 504 and forces a redraw.
            ksx = ksx / gcd
            ksy = ksy / gcd

        Loop Until Math.Abs(ksx) < 100 And Math.Abs(ksy) < 100

        ' Each term is reduced on its own; 1 to 10 suffices because both parts are at most 9. In
        ' the example -4/6 becomes -2/3, and since reducing keeps the value the loop's bound still
        ' holds for the answer.
        ksx = asx
        ksy = asy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        ' The / operator yields a Double that is converted back to Integer on assignment; the
        ' quotient is exact because gcd divides both parts.
        asx = ksx / gcd
        asy = ksy / gcd

        ' A whole coefficient is written bare, with 1 omitted and -1 shown as a lone minus;
        ' negative whole coefficients go in parentheses so a sign never sits directly after ÷ or
        ' ×.
        If asy = 1 Then
            Select Case asx
                Case Is < -1
                    tdm0 = "(" & asx.ToString & sdm1 & sdm2 & "^" & ")"
                Case -1
                    tdm0 = "(-" & sdm1 & sdm2 & "^" & ")"
                Case 1
                    tdm0 = sdm1 & sdm2 & "^"
                Case Is > 1
                    tdm0 = asx.ToString & sdm1 & sdm2 & "^"
            End Select
        Else
            ' A fraction keeps its sign outside #|n|/d#, and the negative form is enclosed in Í…Ì.
            ' Example: -2/3 with x and y gives Í-#2/3#xy^Ì.
            If asx < 0 Then
                tdm0 = "Í" & "-" & "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2 & "^" & "Ì"
            Else
                tdm0 = "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2 & "^"
            End If
        End If

        ' b is reduced and rendered by the same rules as a, with only sdm1 as its letter part.
        ksx = bsx
        ksy = bsy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        bsx = ksx / gcd
        bsy = ksy / gcd

        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    tdm1 = "(" & bsx.ToString & sdm1 & ")"
                Case -1
                    tdm1 = "(-" & sdm1 & ")"
                Case 1
                    tdm1 = sdm1
                Case Is > 1
                    tdm1 = bsx.ToString & sdm1
            End Select
        Else
            If bsx < 0 Then
                tdm1 = "Í" & "-" & "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1 & "Ì"
            Else
                tdm1 = "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1
            End If
        End If

        ' kdm1 is 1 ÷ b, used in stkota0 where the division becomes a multiplication: the letter
        ' moves below the bar, and a fraction's parts swap. Example: b = -3x gives Í-#1/3x#Ì; b =
        ' 2/5 x gives #5/2x#.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    kdm1 = "Í-#1/" & ((-1) * bsx).ToString & sdm1 & "#Ì"
                Case -1
                    kdm1 = "Í-#1/" & sdm1 & "#Ì"
                Case 1
                    kdm1 = "#1/" & sdm1 & "#"
                Case Is > 1
                    kdm1 = "#1/" & bsx.ToString & sdm1 & "#"
            End Select
        Else
            ' A numerator of ±1 would otherwise print as #d/1x#, so the 1 is dropped: b = -1/4 x
            ' becomes Í-#4/x#Ì.
            If bsx < 0 Then
                kdm1 = "Í" & "-" & "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & "#Ì"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "Í-#" & bsy.ToString & "/" & sdm1 & "#Ì"
                End If
            Else
                kdm1 = "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & "#"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "#" & bsy.ToString & "/" & sdm1 & "#"
                End If
            End If
        End If

        ' c is reduced and rendered like a, but carries only sdm2 and no marker.
        ksx = csx
        ksy = csy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        csx = ksx / gcd
        csy = ksy / gcd

        If csy = 1 Then
            Select Case csx
                Case Is < -1
                    tdm2 = "(" & csx.ToString & sdm2 & ")"
                Case -1
                    tdm2 = "(-" & sdm2 & ")"
                Case 1
                    tdm2 = sdm2
                Case Is > 1
                    tdm2 = csx.ToString & sdm2
            End Select
        Else
            If csx < 0 Then
                tdm2 = "Í" & "-" & "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm2 & "Ì"
            Else
                tdm2 = "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm2
            End If
        End If

        ' In all four orders b is the only divisor, so the value is the same whichever is picked
        ' and the answer is computed once; monst0 holds the question and stkota0 the same order
        ' with ÷ b replaced by × kdm1.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = tdm0 & "÷" & tdm1 & "×" & tdm2
                stkota0 = tdm0 & "×" & kdm1 & "×" & tdm2
            Case 1
                monst0 = tdm0 & "×" & tdm2 & "÷" & tdm1
                stkota0 = tdm0 & "×" & tdm2 & "×" & kdm1
            Case 2
                monst0 = tdm2 & "÷" & tdm1 & "×" & tdm0
                stkota0 = tdm2 & "×" & kdm1 & "×" & tdm0
            Case 3
                monst0 = tdm2 & "×" & tdm0 & "÷" & tdm1
                stkota0 = tdm2 & "×" & tdm0 & "×" & kdm1
        End Select


        ' The answer coefficient is built from the reduced terms; with the example, -2/3 ÷ 2/3 ×
        ' 9/2 gives -2×9×3 = -54 over 3×2×2 = 12.
        ksx = asx * csx * bsy
        ksy = asy * csy * bsx

        ' A negative bsx makes ksy negative; moving the sign to the numerator keeps the
        ' denominator positive, so the formatting below checks only dsx for a sign and dsy = 1
        ' means a whole number.
        If ksy < 0 Then
            ksx = (-1) * ksx
            ksy = (-1) * ksy
        End If

        ' The example reduces -54/12 by 6 to -9/2.
        gcd = 1
        For cnt As Integer = 1 To 1000
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        dsx = ksx / gcd
        dsy = ksy / gcd

        ' Unlike the terms, the answer coefficient is never enclosed because it stands alone: -9/2
        ' becomes -#9/2#, -1 becomes a lone minus and 1 disappears, leaving only the letters.
        If dsy = 1 Then
            Select Case dsx
                Case Is < -1
                    kdm0 = dsx.ToString
                Case -1
                    kdm0 = "-"
                Case 1
                    kdm0 = ""
                Case Is > 1
                    kdm0 = dsx.ToString
            End Select
        Else
            If dsx < 0 Then
                kdm0 = "-#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            Else
                kdm0 = "#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            End If
        End If

        ' The answer's letter part is fixed for this method, sdm2 followed by ~, whatever
        ' coefficients and order were drawn.
        mkota0 = kdm0 & sdm2 & "~"

        ' stkota1 repeats the answer and stkota2 is emptied, so all three answer fields are left
        ' filled the same way in every method.
        stkota1 = mkota0

        stkota2 = ""

    End Sub

    '指数法則(x=()+-#a/b#xy^n~)
    Public Sub Siki67()
        ' Same pipeline as Siki66; only the letter parts of the terms and the answer differ.
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '要素の設定
        Dim asx, bsx, csx, dsx, asy, bsy, csy, dsy, ksx, ksy, gcd As Integer
        Dim tdm0 As String = ""
        Dim tdm1 As String = ""
        Dim sdm1 As String = ""
        Dim sdm2, sdm3 As String
        Dim kdm0 As String = ""
        sdm2 = ""
        sdm3 = ""
        Dim tdm2 As String = ""
        Dim skt0 As String = ""
        Dim skt1 As String = ""
        Dim kdm1 As String = ""
        Dim skt2 As String = ""
        Dim kdm2 As String = ""
        Dim skt3 As String = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sdm1 = "x"
                sdm2 = "y"
                sdm3 = "z"
            Case 5 To 9
                sdm1 = "a"
                sdm2 = "b"
                sdm3 = "c"
        End Select

        'a=((-1)^r)*s
        'e=s
        'b=((-1)^r)*s
        'f=s
        'c=((-1)^r)*s
        'h=s

        Do
            asx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                asx = (-1) * asx
            End If
            asy = rnd.Next(1, 10)


            bsx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                bsx = (-1) * bsx
            End If
            bsy = rnd.Next(1, 10)


            csx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                csx = (-1) * csx
            End If
            csy = rnd.Next(1, 10)

            ' b is again the divisor, so the product is the same as in Siki66: asx×csx×bsy over
            ' asy×csy×bsx.
            ksx = asx * csx * bsy
            ksy = asy * csy * bsx

            gcd = 1
            For cnt As Integer = 1 To 1000
                If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                    gcd = cnt
                End If
            Next
            ksx = ksx / gcd
            ksy = ksy / gcd

        Loop Until Math.Abs(ksx) < 100 And Math.Abs(ksy) < 100

        ksx = asx
        ksy = asy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        asx = ksx / gcd
        asy = ksy / gcd

        ' Here a carries sdm1 sdm2 followed by ~ instead of ^, inside any parentheses or Í…Ì.
        If asy = 1 Then
            Select Case asx
                Case Is < -1
                    tdm0 = "(" & asx.ToString & sdm1 & sdm2 & "~" & ")"
                Case -1
                    tdm0 = "(-" & sdm1 & sdm2 & "~" & ")"
                Case 1
                    tdm0 = sdm1 & sdm2 & "~"
                Case Is > 1
                    tdm0 = asx.ToString & sdm1 & sdm2 & "~"
            End Select
        Else
            If asx < 0 Then
                tdm0 = "Í" & "-" & "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2 & "~" & "Ì"
            Else
                tdm0 = "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2 & "~"
            End If
        End If

        ksx = bsx
        ksy = bsy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        bsx = ksx / gcd
        bsy = ksy / gcd

        ' The divisor b carries both letters, sdm1 sdm2, with no marker.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    tdm1 = "(" & bsx.ToString & sdm1 & sdm2 & ")"
                Case -1
                    tdm1 = "(-" & sdm1 & sdm2 & ")"
                Case 1
                    tdm1 = sdm1 & sdm2
                Case Is > 1
                    tdm1 = bsx.ToString & sdm1 & sdm2
            End Select
        Else
            If bsx < 0 Then
                tdm1 = "Í" & "-" & "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1 & sdm2 & "Ì"
            Else
                tdm1 = "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1 & sdm2
            End If
        End If

        ' The reciprocal puts both letters below the bar: b = 3xy gives #1/3xy#, and b = -2/7 xy
        ' gives Í-#7/2xy#Ì.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    kdm1 = "Í-#1/" & ((-1) * bsx).ToString & sdm1 & sdm2 & "#Ì"
                Case -1
                    kdm1 = "Í-#1/" & sdm1 & sdm2 & "#Ì"
                Case 1
                    kdm1 = "#1/" & sdm1 & sdm2 & "#"
                Case Is > 1
                    kdm1 = "#1/" & bsx.ToString & sdm1 & sdm2 & "#"
            End Select
        Else
            If bsx < 0 Then
                kdm1 = "Í" & "-" & "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & sdm2 & "#Ì"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "Í-#" & bsy.ToString & "/" & sdm1 & sdm2 & "#Ì"
                End If
            Else
                kdm1 = "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & sdm2 & "#"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "#" & bsy.ToString & "/" & sdm1 & sdm2 & "#"
                End If
            End If
        End If

        ksx = csx
        ksy = csy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        csx = ksx / gcd
        csy = ksy / gcd

        ' c carries only sdm1.
        If csy = 1 Then
            Select Case csx
                Case Is < -1
                    tdm2 = "(" & csx.ToString & sdm1 & ")"
                Case -1
                    tdm2 = "(-" & sdm1 & ")"
                Case 1
                    tdm2 = sdm1
                Case Is > 1
                    tdm2 = csx.ToString & sdm1
            End Select
        Else
            If csx < 0 Then
                tdm2 = "Í" & "-" & "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm1 & "Ì"
            Else
                tdm2 = "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm1
            End If
        End If

        ' The four orders match Siki66, with b as the divisor each time.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = tdm0 & "÷" & tdm1 & "×" & tdm2
                stkota0 = tdm0 & "×" & kdm1 & "×" & tdm2
            Case 1
                monst0 = tdm0 & "×" & tdm2 & "÷" & tdm1
                stkota0 = tdm0 & "×" & tdm2 & "×" & kdm1
            Case 2
                monst0 = tdm2 & "÷" & tdm1 & "×" & tdm0
                stkota0 = tdm2 & "×" & kdm1 & "×" & tdm0
            Case 3
                monst0 = tdm2 & "×" & tdm0 & "÷" & tdm1
                stkota0 = tdm2 & "×" & tdm0 & "×" & kdm1
        End Select


        ' Example: a = 3, b = -6, c = 4 give 3×4×1 = 12 over 1×1×(-6) = -6; the sign flip makes it
        ' -12/6, reduced by 6 to -2 with dsy = 1.
        ksx = asx * csx * bsy
        ksy = asy * csy * bsx

        If ksy < 0 Then
            ksx = (-1) * ksx
            ksy = (-1) * ksy
        End If

        gcd = 1
        For cnt As Integer = 1 To 1000
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        dsx = ksx / gcd
        dsy = ksy / gcd

        If dsy = 1 Then
            Select Case dsx
                Case Is < -1
                    kdm0 = dsx.ToString
                Case -1
                    kdm0 = "-"
                Case 1
                    kdm0 = ""
                Case Is > 1
                    kdm0 = dsx.ToString
            End Select
        Else
            If dsx < 0 Then
                kdm0 = "-#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            Else
                kdm0 = "#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            End If
        End If

        ' The answer's letters are sdm1 sdm2 followed by ^, so the example reads -2xy^ with the x,
        ' y set.
        mkota0 = kdm0 & sdm1 & sdm2 & "^"

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    '指数法則(x=()+-#a/b#y^nx^m~)
    Public Sub Siki68()
        ' Differs from Siki66 and Siki67 in that c, not b, is the divisor, so the coefficient
        ' algebra and the reciprocal move to c.
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '要素の設定
        Dim asx, bsx, csx, dsx, asy, bsy, csy, dsy, ksx, ksy, gcd As Integer
        Dim tdm0 As String = ""
        Dim tdm1 As String = ""
        Dim sdm1 As String = ""
        Dim sdm2, sdm3 As String
        Dim kdm0 As String = ""
        sdm2 = ""
        sdm3 = ""
        Dim tdm2 As String = ""
        Dim skt0 As String = ""
        Dim skt1 As String = ""
        Dim kdm1 As String = ""
        Dim skt2 As String = ""
        Dim kdm2 As String = ""
        Dim skt3 As String = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sdm1 = "x"
                sdm2 = "y"
                sdm3 = "z"
            Case 5 To 9
                sdm1 = "a"
                sdm2 = "b"
                sdm3 = "c"
        End Select

        'a=((-1)^r)*s
        'e=s
        'b=((-1)^r)*s
        'f=s
        'c=((-1)^r)*s
        'h=s

        Do
            asx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                asx = (-1) * asx
            End If
            asy = rnd.Next(1, 10)


            bsx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                bsx = (-1) * bsx
            End If
            bsy = rnd.Next(1, 10)


            csx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                csx = (-1) * csx
            End If
            csy = rnd.Next(1, 10)

            ' With c as divisor the value is (asx/asy)(bsx/bsy)(csy/csx); this bound check mirrors
            ' the final computation below.
            ksx = asx * bsx * csy
            ksy = asy * bsy * csx

            gcd = 1
            For cnt As Integer = 1 To 1000
                If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                    gcd = cnt
                End If
            Next
            ksx = ksx / gcd
            ksy = ksy / gcd

        Loop Until Math.Abs(ksx) < 100 And Math.Abs(ksy) < 100

        ksx = asx
        ksy = asy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        asx = ksx / gcd
        asy = ksy / gcd

        ' a's letter part places the ^ marker between sdm1 and sdm2.
        If asy = 1 Then
            Select Case asx
                Case Is < -1
                    tdm0 = "(" & asx.ToString & sdm1 & "^" & sdm2 & ")"
                Case -1
                    tdm0 = "(-" & sdm1 & "^" & sdm2 & ")"
                Case 1
                    tdm0 = sdm1 & "^" & sdm2
                Case Is > 1
                    tdm0 = asx.ToString & sdm1 & "^" & sdm2
            End Select
        Else
            If asx < 0 Then
                tdm0 = "Í" & "-" & "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & "^" & sdm2 & "Ì"
            Else
                tdm0 = "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & "^" & sdm2
            End If
        End If

        ksx = bsx
        ksy = bsy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        bsx = ksx / gcd
        bsy = ksy / gcd

        ' b is a plain factor here, carrying sdm2, and needs no reciprocal.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    tdm1 = "(" & bsx.ToString & sdm2 & ")"
                Case -1
                    tdm1 = "(-" & sdm2 & ")"
                Case 1
                    tdm1 = sdm2
                Case Is > 1
                    tdm1 = bsx.ToString & sdm2
            End Select
        Else
            If bsx < 0 Then
                tdm1 = "Í" & "-" & "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm2 & "Ì"
            Else
                tdm1 = "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm2
            End If
        End If

        ksx = csx
        ksy = csy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        csx = ksx / gcd
        csy = ksy / gcd

        ' c, the divisor, carries sdm1 sdm2.
        If csy = 1 Then
            Select Case csx
                Case Is < -1
                    tdm2 = "(" & csx.ToString & sdm1 & sdm2 & ")"
                Case -1
                    tdm2 = "(-" & sdm1 & sdm2 & ")"
                Case 1
                    tdm2 = sdm1 & sdm2
                Case Is > 1
                    tdm2 = csx.ToString & sdm1 & sdm2
            End Select
        Else
            If csx < 0 Then
                tdm2 = "Í" & "-" & "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm1 & sdm2 & "Ì"
            Else
                tdm2 = "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm1 & sdm2
            End If
        End If

        ' kdm2 is 1 ÷ c, built by the same rules as kdm1 in the other methods: c = -5xy gives
        ' Í-#1/5xy#Ì; c = 1/3 xy, with csx = 1, gives #3/xy#.
        If csy = 1 Then
            Select Case csx
                Case Is < -1
                    kdm2 = "Í-#1/" & ((-1) * csx).ToString & sdm1 & sdm2 & "#Ì"
                Case -1
                    kdm2 = "Í-#1/" & sdm1 & sdm2 & "#Ì"
                Case 1
                    kdm2 = "#1/" & sdm1 & sdm2 & "#"
                Case Is > 1
                    kdm2 = "#1/" & csx.ToString & sdm1 & sdm2 & "#"
            End Select
        Else
            If csx < 0 Then
                kdm2 = "Í" & "-" & "#" & csy.ToString & "/" & Math.Abs(csx).ToString & sdm1 & sdm2 & "#Ì"
                If Math.Abs(csx) = 1 Then
                    kdm2 = "Í-#" & csy.ToString & "/" & sdm1 & sdm2 & "#Ì"
                End If
            Else
                kdm2 = "#" & csy.ToString & "/" & Math.Abs(csx).ToString & sdm1 & sdm2 & "#"
                If Math.Abs(csx) = 1 Then
                    kdm2 = "#" & csy.ToString & "/" & sdm1 & sdm2 & "#"
                End If
            End If
        End If

        ' Each order divides by c once, so tdm2 and kdm2 fill the divisor's slot while tdm1 is a
        ' multiplier.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = tdm0 & "÷" & tdm2 & "×" & tdm1
                stkota0 = tdm0 & "×" & kdm2 & "×" & tdm1
            Case 1
                monst0 = tdm0 & "×" & tdm1 & "÷" & tdm2
                stkota0 = tdm0 & "×" & tdm1 & "×" & kdm2
            Case 2
                monst0 = tdm1 & "÷" & tdm2 & "×" & tdm0
                stkota0 = tdm1 & "×" & kdm2 & "×" & tdm0
            Case 3
                monst0 = tdm1 & "×" & tdm0 & "÷" & tdm2
                stkota0 = tdm1 & "×" & tdm0 & "×" & kdm2
        End Select


        ' Example: a = 2, b = -3/4, c = 3/2 give 2×(-3)×2 = -12 over 1×4×3 = 12, reduced by 12 to
        ' -1, which renders as a lone minus.
        ksx = asx * bsx * csy
        ksy = asy * bsy * csx

        If ksy < 0 Then
            ksx = (-1) * ksx
            ksy = (-1) * ksy
        End If

        gcd = 1
        For cnt As Integer = 1 To 1000
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        dsx = ksx / gcd
        dsy = ksy / gcd

        If dsy = 1 Then
            Select Case dsx
                Case Is < -1
                    kdm0 = dsx.ToString
                Case -1
                    kdm0 = "-"
                Case 1
                    kdm0 = ""
                Case Is > 1
                    kdm0 = dsx.ToString
            End Select
        Else
            If dsx < 0 Then
                kdm0 = "-#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            Else
                kdm0 = "#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            End If
        End If

        ' No marker is appended here; the example gives -xy with the x, y set.
        mkota0 = kdm0 & sdm1 & sdm2

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    '指数法則(x=()+-#a/b#xy^n~)
    Public Sub Siki69()
        ' Same structure and coefficient algebra as Siki66 with b as divisor; only the letters and
        ' markers differ.
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        '要素の設定
        Dim asx, bsx, csx, dsx, asy, bsy, csy, dsy, ksx, ksy, gcd As Integer
        Dim tdm0 As String = ""
        Dim tdm1 As String = ""
        Dim sdm1 As String = ""
        Dim sdm2, sdm3 As String
        Dim kdm0 As String = ""
        sdm2 = ""
        sdm3 = ""
        Dim tdm2 As String = ""
        Dim skt0 As String = ""
        Dim skt1 As String = ""
        Dim kdm1 As String = ""
        Dim skt2 As String = ""
        Dim kdm2 As String = ""
        Dim skt3 As String = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                sdm1 = "x"
                sdm2 = "y"
                sdm3 = "z"
            Case 5 To 9
                sdm1 = "a"
                sdm2 = "b"
                sdm3 = "c"
        End Select

        'a=((-1)^r)*s
        'e=s
        'b=((-1)^r)*s
        'f=s
        'c=((-1)^r)*s
        'h=s

        Do
            asx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                asx = (-1) * asx
            End If
            asy = rnd.Next(1, 10)


            bsx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                bsx = (-1) * bsx
            End If
            bsy = rnd.Next(1, 10)


            csx = rnd.Next(1, 10)

            If rnd.Next(0, 2) < 1 Then
                csx = (-1) * csx
            End If
            csy = rnd.Next(1, 10)

            ksx = asx * csx * bsy
            ksy = asy * csy * bsx

            gcd = 1
            For cnt As Integer = 1 To 1000
                If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                    gcd = cnt
                End If
            Next
            ksx = ksx / gcd
            ksy = ksy / gcd

        Loop Until Math.Abs(ksx) < 100 And Math.Abs(ksy) < 100

        ksx = asx
        ksy = asy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        asx = ksx / gcd
        asy = ksy / gcd

        ' a has no marker here, and neither do b and c, so the answer carries the only marker in
        ' this problem.
        If asy = 1 Then
            Select Case asx
                Case Is < -1
                    tdm0 = "(" & asx.ToString & sdm1 & sdm2 & ")"
                Case -1
                    tdm0 = "(-" & sdm1 & sdm2 & ")"
                Case 1
                    tdm0 = sdm1 & sdm2
                Case Is > 1
                    tdm0 = asx.ToString & sdm1 & sdm2
            End Select
        Else
            If asx < 0 Then
                tdm0 = "Í" & "-" & "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2 & "Ì"
            Else
                tdm0 = "#" & Math.Abs(asx).ToString & "/" & asy.ToString & "#" & sdm1 & sdm2
            End If
        End If

        ksx = bsx
        ksy = bsy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        bsx = ksx / gcd
        bsy = ksy / gcd

        ' b, the divisor, carries sdm1.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    tdm1 = "(" & bsx.ToString & sdm1 & ")"
                Case -1
                    tdm1 = "(-" & sdm1 & ")"
                Case 1
                    tdm1 = sdm1
                Case Is > 1
                    tdm1 = bsx.ToString & sdm1
            End Select
        Else
            If bsx < 0 Then
                tdm1 = "Í" & "-" & "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1 & "Ì"
            Else
                tdm1 = "#" & Math.Abs(bsx).ToString & "/" & bsy.ToString & "#" & sdm1
            End If
        End If

        ' As in Siki66, only a negative reciprocal is wrapped in Í…Ì.
        If bsy = 1 Then
            Select Case bsx
                Case Is < -1
                    kdm1 = "Í-#1/" & ((-1) * bsx).ToString & sdm1 & "#Ì"
                Case -1
                    kdm1 = "Í-#1/" & sdm1 & "#Ì"
                Case 1
                    kdm1 = "#1/" & sdm1 & "#"
                Case Is > 1
                    kdm1 = "#1/" & bsx.ToString & sdm1 & "#"
            End Select
        Else
            If bsx < 0 Then
                kdm1 = "Í" & "-" & "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & "#Ì"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "Í-#" & bsy.ToString & "/" & sdm1 & "#Ì"
                End If
            Else
                kdm1 = "#" & bsy.ToString & "/" & Math.Abs(bsx).ToString & sdm1 & "#"
                If Math.Abs(bsx) = 1 Then
                    kdm1 = "#" & bsy.ToString & "/" & sdm1 & "#"
                End If
            End If
        End If

        ksx = csx
        ksy = csy
        gcd = 1
        For cnt As Integer = 1 To 10
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        csx = ksx / gcd
        csy = ksy / gcd

        ' c carries sdm2.
        If csy = 1 Then
            Select Case csx
                Case Is < -1
                    tdm2 = "(" & csx.ToString & sdm2 & ")"
                Case -1
                    tdm2 = "(-" & sdm2 & ")"
                Case 1
                    tdm2 = sdm2
                Case Is > 1
                    tdm2 = csx.ToString & sdm2
            End Select
        Else
            If csx < 0 Then
                tdm2 = "Í" & "-" & "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm2 & "Ì"
            Else
                tdm2 = "#" & Math.Abs(csx).ToString & "/" & csy.ToString & "#" & sdm2
            End If
        End If

        ' Order choice as in Siki66; stkota0 swaps in × kdm1 for the division.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = tdm0 & "÷" & tdm1 & "×" & tdm2
                stkota0 = tdm0 & "×" & kdm1 & "×" & tdm2
            Case 1
                monst0 = tdm0 & "×" & tdm2 & "÷" & tdm1
                stkota0 = tdm0 & "×" & tdm2 & "×" & kdm1
            Case 2
                monst0 = tdm2 & "÷" & tdm1 & "×" & tdm0
                stkota0 = tdm2 & "×" & kdm1 & "×" & tdm0
            Case 3
                monst0 = tdm2 & "×" & tdm0 & "÷" & tdm1
                stkota0 = tdm2 & "×" & tdm0 & "×" & kdm1
        End Select


        ' Example: a = 4/9, b = -2/3, c = 3 give 4×3×3 = 36 over 9×1×(-2) = -18; after the sign
        ' flip -36/18 reduces by 18 to -2.
        ksx = asx * csx * bsy
        ksy = asy * csy * bsx

        If ksy < 0 Then
            ksx = (-1) * ksx
            ksy = (-1) * ksy
        End If

        gcd = 1
        For cnt As Integer = 1 To 1000
            If ksx Mod cnt = 0 And ksy Mod cnt = 0 Then
                gcd = cnt
            End If
        Next
        dsx = ksx / gcd
        dsy = ksy / gcd

        If dsy = 1 Then
            Select Case dsx
                Case Is < -1
                    kdm0 = dsx.ToString
                Case -1
                    kdm0 = "-"
                Case 1
                    kdm0 = ""
                Case Is > 1
                    kdm0 = dsx.ToString
            End Select
        Else
            If dsx < 0 Then
                kdm0 = "-#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            Else
                kdm0 = "#" & Math.Abs(dsx).ToString & "/" & dsy.ToString & "#"
            End If
        End If

        ' The answer's letter part is sdm2 followed by ^, so the example reads -2y^ or -2b^
        ' depending on the letter set.
        mkota0 = kdm0 & sdm2 & "^"

        stkota1 = mkota0

        ' stkota2 is cleared as in the other methods, after stkota1 copies the answer.
        stkota2 = ""
    End Sub


End Class
