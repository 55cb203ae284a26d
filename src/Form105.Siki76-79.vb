' Generates four kinds of randomized exercises in which one monomial is divided by two others,
' with one method per kind. Each method calls syoki first, sets miti(1) and the instruction text
' in monst(0), and picks a letter set. It then draws coefficients in a Do loop until the values it
' checks fall below 100 in absolute value, and formats every term through sign and fraction cases.
' The division expression goes to monst0, the same expression rewritten as multiplication by
' reciprocals goes to stkota0, and the simplified result goes to mkota0. That result is copied to
' stkota1 and stkota2 is cleared; apart from these form fields and rnd, the methods share nothing.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an integer-only exercise in which the first term's coefficient a is cubed, as Str1
    ''' and a*a*a show, and is divided by terms with coefficients b and c, so the result coefficient
    ''' is a³/(b·c).
    ''' </summary>
    Sub Siki76()
        ' syoki is called before any field is written, so nothing it sets can undo the assignments
        ' that follow.
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d As Integer
        Dim Mond1, Mond2, Moji1, Moji2, Moji3, mkota, Mond3, Str1, Str2, Skota2, Str3, Skota3, Skota1 As String
        Mond1 = ""
        Mond2 = ""
        Moji1 = ""
        Moji2 = ""
        Moji3 = ""
        mkota = ""
        Mond3 = ""
        Str1 = ""
        Str2 = ""
        Skota2 = ""
        Str3 = ""
        Skota3 = ""
        Skota1 = ""
        ' Values 0 to 7 choose the letters x, y, z and 8 chooses a, b, c; the same letters are
        ' used in every string built below.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Moji1 = "x" : Moji2 = "y" : Moji3 = "z"
            Case 8
                Moji1 = "a" : Moji2 = "b" : Moji3 = "c"
        End Select

        ' Each coefficient is negated when the coin draw rnd.Next(0, 2) is below 1, and none can
        ' be zero because every draw starts at 1. The loop repeats until b·c divides a³ and the
        ' quotient is under 100 in size; for example, a = -4, b = 8, c = -2 gives -64 Mod -16 = 0
        ' and -64/8/-2 = 4.
        Do
            a = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
        Loop Until (a * a * a Mod (b * c)) = 0 And Math.Abs(a * a * a / b / c) < 100
        ' Coefficient cases used throughout: below -1 the signed number goes inside parentheses,
        ' -1 becomes a bare minus, 1 is left out, and above 1 the number is written plainly. Str1
        ' spells a out three times for the working line.
        Select Case a
            Case Is < -1
                Mond1 = "(" & a.ToString & Moji1 & Moji2 & ")~"
                Str1 = "(" & a.ToString & ")×(" & a.ToString & ")×(" & a.ToString & ")×" & Moji1 & "~" & Moji2 & "~"
            Case -1
                Mond1 = "(-" & Moji1 & Moji2 & ")~"
                Str1 = "(-1)×(-1)×(-1)×" & Moji1 & "~" & Moji2 & "~"
            Case 1
                Mond1 = "(" & Moji1 & Moji2 & ")~"
                Str1 = Moji1 & "~" & Moji2 & "~"
            Case Is > 1
                Mond1 = "(" & a.ToString & Moji1 & Moji2 & ")~"
                Str1 = a.ToString & "×" & a.ToString & "×" & a.ToString & "×" & Moji1 & "~" & Moji2 & "~"
        End Select
        ' b and c follow the same four sign cases as a; their terms differ only in the trailing
        ' marker characters.
        Select Case b
            Case Is < -1
                Mond2 = "(" & b.ToString & Moji1 & Moji2 & "^)"
            Case -1
                Mond2 = "(-" & Moji1 & Moji2 & "^)"
            Case 1
                Mond2 = Moji1 & Moji2 & "^"
            Case Is > 1
                Mond2 = b.ToString & Moji1 & Moji2 & "^"
        End Select
        Select Case c
            Case Is < -1
                Mond3 = "(" & c.ToString & Moji1 & Moji2 & ")"
            Case -1
                Mond3 = "(-" & Moji1 & Moji2 & ")"
            Case 1
                Mond3 = Moji1 & Moji2
            Case Is > 1
                Mond3 = c.ToString & Moji1 & Moji2
        End Select

        ' The reciprocal puts the coefficient under a 1 and makes it positive with (-1 * b), while
        ' a negative value gets one leading minus inside the Í…Ì markers. When |b| = 1 the number
        ' is dropped and only the letters stay under the bar.
        Select Case b
            Case Is < -1
                Skota2 = "Í-#1/" & (-1 * b).ToString & Moji1 & Moji2 & "^#Ì"
            Case -1
                Skota2 = "Í-#1/" & Moji1 & Moji2 & "^#Ì"
            Case 1
                Skota2 = "#1/" & Moji1 & Moji2 & "^#"
            Case Is > 1
                Skota2 = "#1/" & b.ToString & Moji1 & Moji2 & "^#"
        End Select
        Select Case c
            Case Is < -1
                Skota3 = "Í-#1/" & (-1 * c).ToString & Moji1 & Moji2 & "#Ì"
            Case -1
                Skota3 = "Í-#1/" & Moji1 & Moji2 & "#Ì"
            Case 1
                Skota3 = "#1/" & Moji1 & Moji2 & "#"
            Case Is > 1
                Skota3 = "#1/" & c.ToString & Moji1 & Moji2 & "#"
        End Select
        ' A coin flip sets the order of the two divisors. The reciprocals in stkota0 are swapped
        ' the same way so the working line matches the question, and the result is unchanged
        ' because dividing by both gives the same quotient in either order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = Mond1 & "÷" & Mond2 & "÷" & Mond3
            stkota0 = Str1 & "×" & Skota2 & "×" & Skota3
        Else
            monst0 = Mond1 & "÷" & Mond3 & "÷" & Mond2
            stkota0 = Str1 & "×" & Skota3 & "×" & Skota2
        End If

        ' The loop guarantees that b·c divides a³, so this floating division lands on a whole
        ' number and the Integer conversion loses nothing; the example above gives d = 4.
        d = a * a * a / b / c
        ' A letter is appended after the coefficient, so 1 is left out and -1 becomes a lone
        ' minus; d = 4 with x gives "4x".
        Select Case d
            Case Is < -1
                mkota = d.ToString
            Case -1
                mkota = "-"
            Case 1
                mkota = ""
            Case Is > 1
                mkota = d.ToString
        End Select
        mkota0 = mkota & Moji1
        stkota1 = mkota0
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Builds an exercise with fractional coefficients a/e, b/f and c/h. The result is the pure
    ''' number (a·h·f)/(e·c·b) in lowest terms, and it carries no letters.
    ''' </summary>
    Sub Siki77()
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim Mond1, Mond2, Moji1, Moji2, Moji3, mkota, Mond3, Str1, Str2, Skota2, Str3, Skota3, Skota1 As String
        Mond1 = ""
        Mond2 = ""
        Moji1 = ""
        Moji2 = ""
        Moji3 = ""
        mkota = ""
        Mond3 = ""
        Str1 = ""
        Str2 = ""
        Skota2 = ""
        Str3 = ""
        Skota3 = ""
        Skota1 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Moji1 = "x" : Moji2 = "y" : Moji3 = "z"
            Case 8
                Moji1 = "a" : Moji2 = "b" : Moji3 = "c"
        End Select
        ' Numerators a, b and c may be negated, but denominators e, f and h never are. A draw is
        ' accepted only when the cancelled result fraction has both parts under 100.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            h = rnd.Next(1, 10)
            j = a * h * f
            k = e * c * b
            l = 1
            ' Keeps the largest i up to 100 that divides both j and k. VB Mod keeps the dividend's
            ' sign, so a negative j still gives 0 on exact division. A second pass follows because
            ' the first divisor can fall short of the full common factor: j = k = 729 gives 81
            ' first, leaving 9/9, which the second pass reduces to 1/1.
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            ' l divides both numbers, so these floating divisions are exact before they are stored
            ' as Integer.
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            j = j / l
            k = k / l
        Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100
        ' Reduces a/e. Both are at most 9 in size, so trying divisors up to 10 finds their
        ' greatest common divisor.
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        a = j / l
        e = k / l
        ' A denominator of 1 uses the integer cases. Otherwise |a| over e is written between #
        ' markers, and a negative value gets its minus inside the Í…Ì markers.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    Mond1 = "(" & a.ToString & Moji1 & Moji2 & ")"
                Case -1
                    Mond1 = "(-" & Moji1 & Moji2 & ")"
                Case 1
                    Mond1 = Moji1 & Moji2
                Case Is > 1
                    Mond1 = a.ToString & Moji1 & Moji2
            End Select
        Else
            If a < 0 Then
                Mond1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & Moji2 & "Ì"
            Else
                Mond1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & Moji2
            End If
        End If
        ' b/f and c/h are reduced the same way. Mond2 carries only Moji2 and Mond3 only Moji1, so
        ' dividing the first term's Moji1·Moji2 by them cancels every letter, which is why the
        ' result is a bare number.
        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        b = j / l
        f = k / l
        If f = 1 Then
            Select Case b
                Case Is < -1
                    Mond2 = "(" & b.ToString & Moji2 & ")"
                Case -1
                    Mond2 = "(-" & Moji2 & ")"
                Case 1
                    Mond2 = Moji2
                Case Is > 1
                    Mond2 = b.ToString & Moji2
            End Select
        Else
            If b < 0 Then
                Mond2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji2 & "Ì"
            Else
                Mond2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji2
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Mond3 = "(" & c.ToString & Moji1 & ")"
                Case -1
                    Mond3 = "(-" & Moji1 & ")"
                Case 1
                    Mond3 = Moji1
                Case Is > 1
                    Mond3 = c.ToString & Moji1
            End Select
        Else
            If c < 0 Then
                Mond3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji1 & "Ì"
            Else
                Mond3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji1
            End If
        End If
        ' The reciprocal of b/f is f/|b| with the sign in front. When f = 1 the numerator is 1,
        ' and when |b| = 1 only the letter stays under the bar; for example, b = -3, f = 2 gives
        ' "Í-#2/3y#Ì" when Moji2 is y.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    Skota2 = "Í-#1/" & (-1 * b).ToString & Moji2 & "#Ì"
                Case -1
                    Skota2 = "Í-#1/" & Moji2 & "#Ì"
                Case 1
                    Skota2 = "#1/" & Moji2 & "#"
                Case Is > 1
                    Skota2 = "#1/" & b.ToString & Moji2 & "#"
            End Select
        Else
            If b < 0 Then
                Skota2 = "Í-#" & f.ToString & "/" & Math.Abs(b).ToString & Moji2 & "#Ì"
                If Math.Abs(b) = 1 Then Skota2 = "Í-#" & f.ToString & "/" & Moji2 & "#Ì"
            Else
                Skota2 = "#" & f.ToString & "/" & Math.Abs(b).ToString & Moji2 & "#"
                If Math.Abs(b) = 1 Then Skota2 = "#" & f.ToString & "/" & Moji2 & "#"
            End If
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Skota3 = "Í-#1/" & (-1 * c).ToString & Moji1 & "#Ì"
                Case -1
                    Skota3 = "Í-#1/" & Moji1 & "#Ì"
                Case 1
                    Skota3 = "#1/" & Moji1 & "#"
                Case Is > 1
                    Skota3 = "#1/" & c.ToString & Moji1 & "#"
            End Select
        Else
            If c < 0 Then
                Skota3 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & Moji1 & "#Ì"
                If Math.Abs(c) = 1 Then Skota3 = "Í-#" & h.ToString & "/" & Moji1 & "#Ì"
            Else
                Skota3 = "#" & h.ToString & "/" & Math.Abs(c).ToString & Moji1 & "#"
                If Math.Abs(c) = 1 Then Skota3 = "#" & h.ToString & "/" & Moji1 & "#"
            End If
        End If
        ' This uses the same divisor swap as Siki76, and Mond1 is reused unchanged as the first
        ' factor of stkota0.
        If rnd.Next(0, 2) < 1 Then
            monst0 = Mond1 & "÷" & Mond2 & "÷" & Mond3
            stkota0 = Mond1 & "×" & Skota2 & "×" & Skota3
        Else
            monst0 = Mond1 & "÷" & Mond3 & "÷" & Mond2
            stkota0 = Mond1 & "×" & Skota3 & "×" & Skota2
        End If
        ' The fraction is recomputed from the reduced parts. If k is negative, both parts are
        ' negated so the sign sits only in the numerator, which the formatting below relies on.
        ' For example, 1/2 ÷ -3/2 ÷ 2 gives j = 2 and k = -12, which becomes -2/12 and then
        ' cancels to -1/6.
        j = a * h * f
        k = e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        ' This is the same two-pass cancellation as in the loop. The second result goes into d and
        ' i, and i is reused as the denominator once the For loop has finished with it.
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        j = j / l
        k = k / l

        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        d = j / l
        i = k / l

        ' No letter follows, so ±1 are written out as "-1" and "1". A fraction gets a plain
        ' leading minus outside the # markers, so -1/6 becomes "-#1/6#".
        If i = 1 Then
            Select Case d
                Case Is < -1
                    mkota = d.ToString
                Case -1
                    mkota = "-1"
                Case 1
                    mkota = "1"
                Case Is > 1
                    mkota = d.ToString
            End Select
        Else
            If d < 0 Then
                mkota = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                mkota = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If

        mkota0 = mkota
        stkota1 = mkota0
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' Uses the same coefficient arithmetic as Siki77, but the first term carries Moji1 with a
    ''' marker and Moji2, the second term both letters, and the third Moji1; the result appends
    ''' Moji1.
    ''' </summary>
    Sub Siki78()
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim Mond1, Mond2, Moji1, Moji2, Moji3, mkota, Mond3, Str1, Str2, Skota2, Str3, Skota3, Skota1 As String
        Mond1 = ""
        Mond2 = ""
        Moji1 = ""
        Moji2 = ""
        Moji3 = ""
        mkota = ""
        Mond3 = ""
        Str1 = ""
        Str2 = ""
        Skota2 = ""
        Str3 = ""
        Skota3 = ""
        Skota1 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Moji1 = "x" : Moji2 = "y" : Moji3 = "z"
            Case 8
                Moji1 = "a" : Moji2 = "b" : Moji3 = "c"
        End Select
        ' The acceptance rule matches Siki77: the cancelled result coefficient must have numerator
        ' and denominator under 100.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            h = rnd.Next(1, 10)
            j = a * h * f
            k = e * c * b
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            j = j / l
            k = k / l
        Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        a = j / l
        e = k / l
        If e = 1 Then
            Select Case a
                Case Is < -1
                    Mond1 = "(" & a.ToString & Moji1 & "~" & Moji2 & ")"
                Case -1
                    Mond1 = "(-" & Moji1 & "~" & Moji2 & ")"
                Case 1
                    Mond1 = Moji1 & "~" & Moji2
                Case Is > 1
                    Mond1 = a.ToString & Moji1 & "~" & Moji2
            End Select
        Else
            If a < 0 Then
                Mond1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & "~" & Moji2 & "Ì"
            Else
                Mond1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & "~" & Moji2
            End If
        End If
        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        b = j / l
        f = k / l
        If f = 1 Then
            Select Case b
                Case Is < -1
                    Mond2 = "(" & b.ToString & Moji1 & Moji2 & ")"
                Case -1
                    Mond2 = "(-" & Moji1 & Moji2 & ")"
                Case 1
                    Mond2 = Moji1 & Moji2
                Case Is > 1
                    Mond2 = b.ToString & Moji1 & Moji2
            End Select
        Else
            If b < 0 Then
                Mond2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji1 & Moji2 & "Ì"
            Else
                Mond2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji1 & Moji2
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Mond3 = "(" & c.ToString & Moji1 & ")"
                Case -1
                    Mond3 = "(-" & Moji1 & ")"
                Case 1
                    Mond3 = Moji1
                Case Is > 1
                    Mond3 = c.ToString & Moji1
            End Select
        Else
            If c < 0 Then
                Mond3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji1 & "Ì"
            Else
                Mond3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji1
            End If
        End If
        ' Skota2 holds both letters because Mond2 does, so the reciprocal mirrors its term.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    Skota2 = "Í-#1/" & (-1 * b).ToString & Moji1 & Moji2 & "#Ì"
                Case -1
                    Skota2 = "Í-#1/" & Moji1 & Moji2 & "#Ì"
                Case 1
                    Skota2 = "#1/" & Moji1 & Moji2 & "#"
                Case Is > 1
                    Skota2 = "#1/" & b.ToString & Moji1 & Moji2 & "#"
            End Select
        Else
            If b < 0 Then
                Skota2 = "Í-#" & f.ToString & "/" & Math.Abs(b).ToString & Moji1 & Moji2 & "#Ì"
                If Math.Abs(b) = 1 Then Skota2 = "Í-#" & f.ToString & "/" & Moji1 & Moji2 & "#Ì"
            Else
                Skota2 = "#" & f.ToString & "/" & Math.Abs(b).ToString & Moji1 & Moji2 & "#"
                If Math.Abs(b) = 1 Then Skota2 = "#" & f.ToString & "/" & Moji1 & Moji2 & "#"
            End If
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Skota3 = "Í-#1/" & (-1 * c).ToString & Moji1 & "#Ì"
                Case -1
                    Skota3 = "Í-#1/" & Moji1 & "#Ì"
                Case 1
                    Skota3 = "#1/" & Moji1 & "#"
                Case Is > 1
                    Skota3 = "#1/" & c.ToString & Moji1 & "#"
            End Select
        Else
            If c < 0 Then
                Skota3 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & Moji1 & "#Ì"
                If Math.Abs(c) = 1 Then Skota3 = "Í-#" & h.ToString & "/" & Moji1 & "#Ì"
            Else
                Skota3 = "#" & h.ToString & "/" & Math.Abs(c).ToString & Moji1 & "#"
                If Math.Abs(c) = 1 Then Skota3 = "#" & h.ToString & "/" & Moji1 & "#"
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = Mond1 & "÷" & Mond2 & "÷" & Mond3
            stkota0 = Mond1 & "×" & Skota2 & "×" & Skota3
        Else
            monst0 = Mond1 & "÷" & Mond3 & "÷" & Mond2
            stkota0 = Mond1 & "×" & Skota3 & "×" & Skota2
        End If
        j = a * h * f
        k = e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        j = j / l
        k = k / l

        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        d = j / l
        i = k / l

        ' Unlike Siki77, ±1 become "-" and "" because Moji1 is appended afterwards; d = -1 with i
        ' = 1 gives "-x".
        If i = 1 Then
            Select Case d
                Case Is < -1
                    mkota = d.ToString
                Case -1
                    mkota = "-"
                Case 1
                    mkota = ""
                Case Is > 1
                    mkota = d.ToString
            End Select
        Else
            If d < 0 Then
                mkota = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                mkota = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If

        mkota0 = mkota & Moji1
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds an exercise in which the second divisor's coefficient b/f enters squared, as b*b and
    ''' f*f show below. The first coefficient is constructed so that the result coefficient is a
    ''' whole number.
    ''' </summary>
    Sub Siki79()
        syoki()

        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim Mond1, Mond2, Moji1, Moji2, Moji3, mkota, Mond3, Str1, Str2, Skota2, Str3, Skota3, Skota1 As String
        Mond1 = ""
        Mond2 = ""
        Moji1 = ""
        Moji2 = ""
        Moji3 = ""
        mkota = ""
        Mond3 = ""
        Str1 = ""
        Str2 = ""
        Skota2 = ""
        Str3 = ""
        Skota3 = ""
        Skota1 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Moji1 = "x" : Moji2 = "y" : Moji3 = "z"
            Case 8
                Moji1 = "a" : Moji2 = "b" : Moji3 = "c"
        End Select
        ' b/f and c/h are reduced inside the loop so they can be used to build a/e. Since their
        ' values are at most 9 in size, divisors up to 10 reduce them completely.
        Do
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            f = rnd.Next(1, 10)
            j = b
            k = f
            l = 1
            For i = 1 To 10
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            b = j / l
            f = k / l
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            h = rnd.Next(1, 10)
            j = c
            k = h
            l = 1
            For i = 1 To 10
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            c = j / l
            h = k / l
            ' a/e is built as b·c·b·m over f·f·h, where m comes from rnd.Next(1, 6). Dividing by
            ' b/f squared and by c/h therefore leaves exactly m. For example, b = -2, f = 3, c =
            ' 3, h = 2, m = 2 gives a = 24 and e = 18, which cancel to 4/3.
            a = b * c * b * rnd.Next(1, 6)
            e = f * f * h
            j = a
            k = e
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then l = i
            Next
            a = j / l
            e = k / l

        Loop Until Math.Abs(a) < 100 And Math.Abs(e) < 100
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        a = j / l
        e = k / l
        If e = 1 Then
            Select Case a
                Case Is < -1
                    Mond1 = "(" & a.ToString & Moji1 & "~" & Moji2 & "^)"
                Case -1
                    Mond1 = "(-" & Moji1 & "~" & Moji2 & "^)"
                Case 1
                    Mond1 = Moji1 & "~" & Moji2 & "^"
                Case Is > 1
                    Mond1 = a.ToString & Moji1 & "~" & Moji2 & "^"
            End Select
        Else
            If a < 0 Then
                Mond1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & "~" & Moji2 & "^Ì"
            Else
                Mond1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & Moji1 & "~" & Moji2 & "^"
            End If
        End If
        ' b/f were already fully reduced in the loop, so this pass finds l = 1 and leaves them
        ' unchanged.
        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        b = j / l
        f = k / l
        ' Unlike the other terms, a positive b above 1 is also parenthesized here. The fraction
        ' case is wrapped in Í…Ì even when it is positive and is followed by Ò.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    Mond2 = "(" & b.ToString & Moji1 & ")^"
                Case -1
                    Mond2 = "(-" & Moji1 & ")^"
                Case 1
                    Mond2 = Moji1 & "^"
                Case Is > 1
                    Mond2 = "(" & b.ToString & Moji1 & ")^"
            End Select
        Else
            If b < 0 Then
                Mond2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji1 & "ÌÒ"
            Else
                Mond2 = "Í#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & Moji1 & "ÌÒ"
            End If
        End If
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        c = j / l
        h = k / l
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Mond3 = "(" & c.ToString & Moji2 & ")"
                Case -1
                    Mond3 = "(-" & Moji2 & ")"
                Case 1
                    Mond3 = Moji2
                Case Is > 1
                    Mond3 = c.ToString & Moji2
            End Select
        Else
            If c < 0 Then
                Mond3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji2 & "Ì"
            Else
                Mond3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & Moji2
            End If
        End If

        ' Skota2 uses b*b and f*f, which are positive, so it needs no sign wrapper, and |b| = 1
        ' drops the number under the bar. For example, b = -2, f = 3 gives "#9/4x^#" when Moji1 is
        ' x.
        If f = 1 Then
            Skota2 = "#1/" & (b * b).ToString & Moji1 & "^#"
            If Math.Abs(b) = 1 Then Skota2 = "#1/" & Moji1 & "^#"
        Else
            Skota2 = "#" & (f * f).ToString & "/" & (b * b).ToString & Moji1 & "^#"
            If Math.Abs(b) = 1 Then Skota2 = "#" & (f * f).ToString & "/" & Moji1 & "^#"
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    Skota3 = "Í-#1/" & (-1 * c).ToString & Moji2 & "#Ì"
                Case -1
                    Skota3 = "Í-#1/" & Moji2 & "#Ì"
                Case 1
                    Skota3 = "#1/" & Moji2 & "#"
                Case Is > 1
                    Skota3 = "#1/" & c.ToString & Moji2 & "#"
            End Select
        Else
            If c < 0 Then
                Skota3 = "Í-#" & h.ToString & "/" & Math.Abs(c).ToString & Moji2 & "#Ì"
                If Math.Abs(c) = 1 Then Skota3 = "Í-#" & h.ToString & "/" & Moji2 & "#Ì"
            Else
                Skota3 = "#" & h.ToString & "/" & Math.Abs(c).ToString & Moji2 & "#"
                If Math.Abs(c) = 1 Then Skota3 = "#" & h.ToString & "/" & Moji2 & "#"
            End If
        End If
        If rnd.Next(0, 2) < 1 Then
            monst0 = Mond1 & "÷" & Mond2 & "÷" & Mond3
            stkota0 = Mond1 & "×" & Skota2 & "×" & Skota3
        Else
            monst0 = Mond1 & "÷" & Mond3 & "÷" & Mond2
            stkota0 = Mond1 & "×" & Skota3 & "×" & Skota2
        End If
        ' f and b appear squared here to match Skota2. With the example, j = 4·2·9 = 72 and k =
        ' 3·3·4 = 36, which cancel to d = 2 and i = 1, the value of m.
        j = a * h * f * f
        k = e * c * b * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        ' This pass tries every i up to k, which is positive after the sign swap, so it reaches
        ' the full common factor in one pass.
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        j = j / l
        k = k / l

        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then l = i
        Next
        d = j / l
        i = k / l

        If i = 1 Then
            Select Case d
                Case Is < -1
                    mkota = d.ToString
                Case -1
                    mkota = "-"
                Case 1
                    mkota = ""
                Case Is > 1
                    mkota = d.ToString
            End Select
        Else
            If d < 0 Then
                mkota = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                mkota = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If

        ' Both letters follow the coefficient, so, as in Siki78, the ±1 cases above are written as
        ' "-" and "".
        mkota0 = mkota & Moji1 & Moji2
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
