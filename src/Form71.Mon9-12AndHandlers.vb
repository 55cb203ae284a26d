' Builds ten-question algebra worksheets from random integer coefficients drawn from rnd and draws
' them onto the image shown in PictureBox1. Mon9 covers dividing monomials, and Mon10 to Mon12
' cover solving a linear equation for a named letter. Each generator fills the shared arrays per
' question i from 1 to 10: monst(i) holds the question, mkota(i) the reduced answer, and
' stkota(i), stkota(i + 10) and stkota(i + 20) up to three worked steps, with an empty string
' where no further step exists. monst(0) holds the instruction line. The Button10, Button20 and
' Button21 handlers copy these arrays into mondai, monkotas, moniti and monstkota before reopening
' another form, and Button12 redraws the current set with its answers.
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each question divides a first term built from a/d by two further terms built from e/f and
    ''' h/ff, in random order. Coefficients are redrawn until the answer's reduced numerator and
    ''' denominator are both below 100 in absolute value.
    ''' </summary>
    Sub Mon9()
        Dim i, j, k, a7, l, s, m, n, o, m2, n2, o2, s2, m3, n3, o3 As Integer
        Dim a, b, c, aa, m1, n1, o1, s1, a3 As Integer
        Dim d, e, f, h, ff, m7, n7, i7, s7, aaa As Integer
        Dim aa7 As String
        Dim flag As Boolean
        Dim str2, str3, str4, str22, str33, str44, str222, str333, str444 As String
        Dim str5 As String
        syoki()
        ' The miti entries set by each generator are copied into moniti by the Button10, Button20
        ' and Button21 handlers.
        miti(1) = 22
        ' Clears the 600×610 area before drawing, so rows from a previously drawn set do not
        ' remain visible under the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            str2 = ""
            str3 = ""
            str4 = ""
            str22 = ""
            str33 = ""
            str44 = ""
            str222 = ""
            str333 = ""
            str444 = ""
            str5 = ""
            ' rnd.Next(0, 9) returns 0 to 8, so the letters x, y, z are chosen eight times in nine
            ' and a, b, c once. Only str2 and str3 appear in the generated text.
            aa = rnd.Next(0, 9)
            Select Case aa
                Case 0, 1, 2, 3, 4, 5, 6, 7

                    str2 = "x"
                    str3 = "y"
                    str4 = "z"

                Case 8

                    str2 = "a"
                    str3 = "b"
                    str4 = "c"

            End Select
            ' a, e and h are 1 to 9 with a random sign; d, f and ff are 1 to 9 and positive. The
            ' answer coefficient is (a/d)³ ÷ (e/f) ÷ (h/ff) = a³·f·ff / (d³·e·h), which is what j
            ' and k hold.
            Do

                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                d = rnd.Next(1, 10)
                e = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
                f = rnd.Next(1, 10)
                h = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    h = -1 * h
                End If
                ff = rnd.Next(1, 10)

                j = a * a * a * ff * f
                k = d * d * d * h * e


                ' Each pass divides by the largest common divisor up to 100, and the second pass
                ' catches a gcd above 100. For j = 200, k = 400, the first pass gives 2 and 4 and
                ' the second gives 1 and 2. Since l divides both exactly, the "/" result converts
                ' back to Integer without loss.
                l = 1
                For a7 = 1 To 100
                    If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                        l = a7
                    End If
                Next a7
                j = j / l
                k = k / l
                l = 1
                For a7 = 1 To 100
                    If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                        l = a7
                    End If
                Next a7
                j = j / l
                k = k / l
            Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100
            ' Reduces a/d for display. Because |a| and d are at most 9, divisors up to 10 find
            ' their full gcd; for example, a = -6 and d = 4 become -3 and 2.
            j = a
            k = d
            l = 1
            For a7 = 1 To 10
                If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                    l = a7
                End If
            Next a7
            a = j / l
            d = k / l


            ' With an integer coefficient, str22 is the question's first term and str222 writes
            ' the coefficient out three times for the first worked step. A coefficient of -1 shows
            ' only its sign, and 1 shows nothing.
            If d = 1 Then
                Select Case a
                    Case Is < -1
                        str22 = "(" & a.ToString & str2 & str3 & ")~"
                        str222 = "(" & a.ToString & ")×(" & a.ToString & ")×(" & a.ToString & ")×" & str2 & "~" & str3 & "~"
                    Case -1
                        str22 = "(-" & str2 & str3 & ")~"
                        str222 = "(-1)×(-1)×(-1)×" & str2 & "~" & str3 & "~"
                    Case 1
                        str22 = "(" & str2 & str3 & ")~"
                        str222 = str2 & "~" & str3 & "~"
                    Case Is > 1
                        str22 = "(" & a.ToString & str2 & str3 & ")~"
                        str222 = a.ToString & "×" & a.ToString & "×" & a.ToString & "×" & str2 & "~" & str3 & "~"
                End Select
            Else
                ' For a fractional coefficient, the text between a pair of # holds
                ' numerator/denominator, and a negative sign is placed outside that pair.
                If a < 0 Then
                    str22 = "Í-#" + Math.Abs(a).ToString + "/" & d.ToString & "#" & str2 & str3 & "ÌÓ"
                    str222 = "#" & "(" + a.ToString + ")" & "×" & " (" + a.ToString + ")" & "×" & " (" + a.ToString + ")/" & d.ToString & "×" & " " & d.ToString & "×" & " " & d.ToString & "#" & "×" + str2 + "~" + str3 + "~"
                Else
                    str22 = "Í#" + Math.Abs(a).ToString + "/" & d.ToString + "#" & str2 & str3 & "ÌÓ"
                    str222 = "#" + a.ToString + "×" & " " & a.ToString + "×" & " " & a.ToString + "/" & d.ToString & "×" & " " & d.ToString & "×" & " " & d.ToString & "#" & "×" + str2 + "~" + str3 + "~"
                End If
            End If

            ' Reduces the second divisor's coefficient e/f in the same way before formatting it.
            j = e
            k = f
            l = 1
            For a7 = 1 To 10
                If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                    l = a7
                End If
            Next a7
            e = j / l
            f = k / l
            If f = 1 Then
                Select Case e
                    Case Is < -1
                        str33 = "(" & e.ToString & str2 & str3 & "^)"
                    Case -1
                        str33 = "(-" & str2 & str3 & "^)"
                    Case 1
                        str33 = str2 & str3 & "^"
                    Case Is > 1
                        str33 = e.ToString & str2 & str3 & "^"

                End Select
            Else
                If e < 0 Then
                    str33 = "Í-#" + Math.Abs(e).ToString + "/" & f.ToString & "#" & str2 & str3 & "^Ì"
                Else
                    str33 = "Í#" + Math.Abs(e).ToString + "/" & f.ToString & "#" & str2 & str3 & "^Ì"
                End If
            End If

            ' Reduces the third divisor's coefficient h/ff in the same way.
            j = h
            k = ff
            l = 1
            For a7 = 1 To 10
                If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                    l = a7
                End If
            Next a7
            h = j / l
            ff = k / l
            If ff = 1 Then
                Select Case h
                    Case Is < -1
                        str44 = "(" & h.ToString & str2 & str3 & ")"
                    Case -1
                        str44 = "(-" & str2 & str3 & ")"
                    Case 1
                        str44 = str2 & str3
                    Case Is > 1
                        str44 = h.ToString & str2 & str3

                End Select
            Else
                If h < 0 Then
                    str44 = "Í-#" + Math.Abs(h).ToString + "/" & ff.ToString & "#" & str2 & str3 & "Ì"
                Else
                    str44 = "#" + Math.Abs(h).ToString + "/" & ff.ToString & "#" & str2 & str3

                End If
            End If

            ' str333 is the reciprocal f/e of the second divisor, which the worked step multiplies
            ' by instead of dividing. When f is 1, the reciprocal's numerator is 1, and when |e|
            ' is 1, no number is written in the denominator. For e = -3 and f = 2, it reads minus
            ' 2 over 3 times the letters.
            If f = 1 Then
                Select Case e
                    Case Is < -1
                        str333 = "Í-#1/" & (-1 * e).ToString & str2 & str3 & "^#Ì"
                    Case -1
                        str333 = "Í-#1/" & str2 & str3 & "^#Ì"
                    Case 1
                        str333 = "#1/" & str2 & str3 & "^#"
                    Case Is > 1
                        str333 = "#1/" & e.ToString & str2 & str3 & "^#"

                End Select
            Else
                If e < 0 Then
                    str333 = "Í-#" & f.ToString & "/" & Math.Abs(e).ToString & str2 & str3 & "^#Ì"
                    If Math.Abs(e) = 1 Then
                        str333 = "Í-#" & f.ToString & "/" & str2 & str3 & "^#Ì"
                    End If
                Else
                    str333 = "#" & f.ToString & "/" & Math.Abs(e).ToString & str2 & str3 & "^#"
                    If Math.Abs(e) = 1 Then
                        str333 = "#" & f.ToString & "/" & str2 & str3 & "^#"
                    End If
                End If


            End If


            ' str444 is the reciprocal ff/h of the third divisor, built with the same cases as
            ' str333.
            If ff = 1 Then
                Select Case h
                    Case Is < -1
                        str444 = "Í-#1/" & (-1 * h).ToString & str2 & str3 & "#Ì"
                    Case -1
                        str444 = "Í-#1/" & str2 & str3 & "#Ì"
                    Case 1
                        str444 = "#1/" & str2 & str3 & "#"
                    Case Is > 1
                        str444 = "#1/" & h.ToString & str2 & str3 & "#"

                End Select
            Else
                If h < 0 Then
                    str444 = "Í-#" & ff.ToString & "/" & Math.Abs(h).ToString & str2 & str3 & "#Ì"
                    If Math.Abs(h) = 1 Then
                        str444 = "Í-#" & ff.ToString & "/" & str2 & str3 & "#Ì"
                    End If
                Else
                    str444 = "#" & ff.ToString & "/" & Math.Abs(h).ToString & str2 & str3 & "#"
                    If Math.Abs(h) = 1 Then
                        str444 = "#" & ff.ToString & "/" & str2 & str3 & "#"
                    End If
                End If


            End If


            ' A coin flip decides which divisor comes first, and the worked step stkota(i) uses
            ' the same order so that it matches the question.
            If rnd.Next(0, 2) < 1 Then
                monst(i) = str22 & "÷" & str33 & "÷" & str44
                stkota(i) = str222 & "×" & str333 & "×" & str444
            Else
                monst(i) = str22 & "÷" & str44 & "÷" & str33
                stkota(i) = str222 & "×" & str444 & "×" & str333
            End If
            ' Recomputes the answer from the reduced pairs; the value is unchanged because each
            ' pair was divided by a common factor. The sign moves to the numerator. Example: a =
            ' -3, d = 2, e = 4, f = 1, h = 2, ff = 3 gives -81 over 64.
            j = a * a * a * ff * f
            k = d * d * d * h * e
            If k < 0 Then
                j = -1 * j
                k = -1 * k
            End If
            ' Two reduction passes, as in the redraw loop, so that a gcd above 100 is also
            ' removed.
            l = 1
            For a7 = 1 To 100
                If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                    l = a7
                End If
            Next a7
            j = j / l
            k = k / l

            l = 1
            For a7 = 1 To 100
                If (j Mod a7 = 0) And (k Mod a7 = 0) Then
                    l = a7

                End If
            Next a7
            c = j / l
            o = k / l
            ' When the denominator is 1, a coefficient of -1 prints as "-" and 1 prints as nothing
            ' in front of the letter.
            If o = 1 Then
                Select Case c
                    Case Is < -1
                        str5 = c.ToString
                    Case -1
                        str5 = "-"
                    Case 1
                        str5 = ""
                    Case Is > 1
                        str5 = c.ToString


                End Select
            Else
                If c < 0 Then
                    str5 = "-#" + Math.Abs(c).ToString + "/" + o.ToString + "#"
                Else
                    str5 = "#" + Math.Abs(c).ToString + "/" + o.ToString + "#"
                End If
            End If

            ' The answer's letter part is the first letter str2 alone. The answer also becomes the
            ' second step, and no third step is stored.
            mkota(i) = str5 & str2
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""


        Next i
        ' Passes 15 for the instruction line where the other generators pass 25. The second
        ' argument steps by 55 per question, from 55 to 550.
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' With RadioButton5 checked, each answer is appended after "=" on its question's row;
            ' otherwise only the questions are drawn.
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next i


        ' Assigns the drawn image to the picture box so that the new worksheet is displayed.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Each question asks to solve a·p + b·q = c for p, with a, b and c drawn from ±1 to 9. Each of
    ''' the three letter pairs is chosen with equal chance.
    ''' </summary>
    Sub Mon10()
        Dim i, j, k, l, s, m, n, o, m2, n2, o2, s2, m3, n3, o3 As Integer
        Dim a, b, c, aa, m1, n1, o1, s1, a3 As Integer
        Dim d, e, f, h As Integer
        Dim flag As Boolean
        syoki()
        miti(1) = 3
        miti(2) = 2

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i = 1 To 10
            Dim str2, str3, str4, str22, str33, str44, str222, str333, str444 As String
            str2 = ""
            str3 = ""
            str4 = ""
            str22 = ""
            str33 = ""
            str44 = ""
            str222 = ""
            str333 = ""
            str444 = ""
            s = rnd.Next(0, 12)
            Select Case s
                Case 0, 1, 2, 3
                    str2 = "x"
                    str3 = "y"
                Case 4, 5, 6, 7
                    str2 = "m"
                    str3 = "n"

                Case 8, 9, 10, 11
                    str2 = "a"
                    str3 = "b"

            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' d keeps the left-hand coefficient for the unreduced second worked step.
            d = a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            Select Case a
                Case Is < -1
                    str22 = a.ToString & str2
                Case -1
                    str22 = "-" & str2
                Case 1
                    str22 = str2
                Case Is > 1
                    str22 = a.ToString & str2

            End Select
            ' str33 is the b-term as it appears in the question, and str222 is the same term
            ' negated after moving it to the right side. For b = -4, it reads -4q in the question
            ' and 4q in the step.
            Select Case b
                Case Is < -1
                    str33 = b.ToString & str3
                    str222 = (-1 * b).ToString & str3
                Case -1
                    str33 = "-" & str3
                    str222 = str3
                Case 1
                    str33 = "+" & str3
                    str222 = "-" & str3
                Case Is > 1
                    str33 = "+" & b.ToString & str3
                    str222 = "-" & b.ToString & str3

            End Select
            ' str44 prints c with a sign only when it is negative, because it starts the right
            ' side. str444 adds "+" when c is positive, because it follows another term.
            str44 = c.ToString
            str444 = str44
            If c > 0 Then
                str444 = "+" + c.ToString
            End If
            monst(i) = str22 & str33 & "=" & str44 & "   " & "[" & str2 & "]"
            ' The first step keeps the p-term alone on the left: a·p = -b·q + c.
            stkota(i) = str22 & "=" & str222 & str444
            ' The answer is p = (-b·q + c)/a. All signs are flipped when a is negative so that the
            ' denominator is positive, and then all three numbers are divided by their largest
            ' common divisor up to 10. Example: a = -2, b = 4, c = 6 gives 4, -6, 2, which reduces
            ' to 2, -3, 1, so the answer is p = 2q - 3.
            j = -1 * b
            k = c
            l = a
            If l < 0 Then
                j = -1 * j
                k = -1 * k
                l = -1 * l
            End If
            m = 1
            For n = 1 To 10
                If (j Mod n = 0) And (k Mod n = 0) And (l Mod n = 0) Then
                    m = n
                End If
            Next n
            j = j / m
            k = k / m
            l = l / m
            ' The constant is always printed with an explicit sign because it follows the q-term.
            ' j is never 0 because b is never 0.
            If k < 0 Then
                str44 = k.ToString
            Else
                str44 = "+" + k.ToString

            End If

            Select Case j
                Case Is < -1
                    str33 = j.ToString + str3

                Case -1
                    str33 = "-" + str3

                Case 1
                    str33 = str3

                Case Is > 1
                    str33 = j.ToString + str3

            End Select
            ' When the reduced denominator is 1, no fraction is drawn; otherwise the whole right
            ' side goes inside a # pair over l.
            If l = 1 Then
                mkota(i) = str2 & "=" & str33 & str44
            Else
                mkota(i) = str2 & "=" & "#" & str33 & str44 & "/" & l.ToString & "#"
            End If

            ' The second step divides the first step's right side by the original a without
            ' reducing it; when a is 1, it is just the first step with p alone.
            If d = 1 Then
                stkota(i + 10) = str2 & "=" & str222 & str444
            Else
                stkota(i + 10) = str2 & "=" & "#" & str222 & str444 & "/" & d.ToString & "#"
            End If
            ' A third step, the reduced answer, is stored only when the second step's text differs
            ' from it, so the same line is never repeated.
            If stkota(i + 10) = mkota(i) Then
                stkota(i + 20) = ""
            Else
                stkota(i + 20) = mkota(i)
            End If

        Next i
        Gyou2(0, 0, monst(0), 25)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                ' The answer is drawn on the same row as its question, with 400 as the first
                ' argument.
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next i


        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Each question asks to solve q = a·p + b for p, with a and b drawn from ±1 to 9. str22 is the
    ''' letter solved for and str33 is the other letter.
    ''' </summary>
    Sub Mon11()
        Dim i, j, k, l, s, m, n, o, m2, n2, o2, s2, m3, n3, o3 As Integer
        Dim a, b, c, aa, m1, n1, o1, s1, a3 As Integer
        Dim d, e, f, h As Integer
        Dim flag As Boolean
        syoki()
        miti(1) = 3
        miti(2) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i = 1 To 10
            Dim str2, str3, str4, str22, str33, str44, str222, str333, str444 As String
            str2 = ""
            str3 = ""
            str4 = ""
            str22 = ""
            str33 = ""
            str44 = ""
            str222 = ""
            str333 = ""
            str444 = ""
            s = rnd.Next(0, 12)
            Select Case s
                Case 0, 1, 2, 3
                    str22 = "x"
                    str33 = "y"
                Case 4, 5, 6, 7
                    str22 = "m"
                    str33 = "n"

                Case 8, 9, 10, 11
                    str22 = "a"
                    str33 = "b"

            End Select
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            ' str2 is the a-term in the question, and str444 is the same term negated for the
            ' first step. h = -a is the coefficient left beside p after the move.
            Select Case a
                Case Is < -1
                    str2 = a.ToString & str22
                    str444 = (-1 * a).ToString & str22
                Case -1
                    str2 = "-" & str22
                    str444 = str22
                Case 1
                    str2 = str22
                    str444 = "-" & str22
                Case Is > 1
                    str2 = a.ToString & str22
                    str444 = "-" & a.ToString & str22

            End Select
            h = -1 * a

            If b < 0 Then
                str3 = b.ToString
            Else
                str3 = "+" + b.ToString
            End If
            str222 = str3
            monst(i) = str33 & "=" & str2 & str3 & "    " & "[" & str22 & "]"
            ' The first step reads -a·p = -q + b, with b keeping its sign from str3.
            stkota(i) = str444 & "=" & "-" & str33 & str3
            ' c holds the sign of a and e its size, because q's coefficient in the answer is 1/a,
            ' written as ±q or ±1/|a| times q.
            c = 1
            e = a
            If e < 0 Then
                c = -1 * c
                e = -1 * e
            End If
            If e = 1 Then
                Select Case c
                    Case -1
                        str44 = "-" & str33
                    Case 1
                        str44 = str33
                End Select
            Else
                If c < 0 Then
                    str44 = "-#1/" & e.ToString & "#" & str33
                Else
                    str44 = "#1/" & e.ToString & "#" & str33
                End If
            End If
            ' The constant is -b/a, with the sign moved onto d so that e is positive, then
            ' reduced. Example: a = 2, b = -4 gives d = 4, e = 2, reduced to 2 and 1, so the
            ' answer is p = 1/2 q + 2.
            d = -1 * b
            e = a
            If e < 0 Then
                d = -1 * d
                e = -1 * e
            End If
            f = 1
            For n2 = 1 To 10
                If (d Mod n2 = 0) And (e Mod n2 = 0) Then
                    f = n2
                End If
            Next n2
            d = d / f
            e = e / f

            If e = 1 Then
                If d < 0 Then
                    str3 = d.ToString
                Else
                    str3 = "+" + d.ToString
                End If
            Else
                If d < 0 Then
                    str3 = "-#" + (-1 * d).ToString + "/" & e.ToString & "#"
                Else
                    str3 = "+#" + d.ToString + "/" & e.ToString & "#"
                End If
            End If

            mkota(i) = str22 & "=" & str44 & str3
            ' When h is 1 (a = -1), no division is shown: the second step is the answer unless it
            ' repeats the first step. Otherwise the second step is -q + b over h, unreduced.
            If h = 1 Then
                If stkota(i) = mkota(i) Then
                    stkota(i + 10) = ""
                    stkota(i + 20) = ""
                Else
                    stkota(i + 10) = mkota(i)
                    stkota(i + 20) = ""
                End If

            Else
                stkota(i + 10) = str22 & "=" & "#-" & str33 & str222 & "/" & h.ToString & "#"
            End If
            ' The third step is cleared when h is 1 or when the second step already equals the
            ' answer; otherwise it holds the answer.
            If h = 1 Or stkota(i + 10) = mkota(i) Then
                stkota(i + 20) = ""
            Else
                stkota(i + 20) = mkota(i)
            End If
        Next i
        Gyou2(0, 0, monst(0), 25)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next i


        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Each question asks to solve A = (a·p + b·q)/c for p, where A, p and q come from one of three
    ''' letter triples.
    ''' </summary>
    Sub Mon12()
        Dim i, j, k, l, s, m, n, o, m2, n2, o2, s2, m3, n3, o3 As Integer
        Dim a, b, c, aa, m1, n1, o1, s1, a3 As Integer
        Dim d, e, f, h As Integer
        Dim flag As Boolean
        syoki()
        miti(1) = 3
        miti(2) = 3

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i = 1 To 10
            Dim str2, str3, str4, str22, str33, str44, str222, str333, str444 As String

            Dim str5 As String
            str2 = ""
            str3 = ""
            str4 = ""
            str22 = ""
            str33 = ""
            str44 = ""
            str222 = ""
            str333 = ""
            str444 = ""
            str5 = ""
            s = rnd.Next(0, 12)
            Select Case s
                Case 0, 1, 2, 3
                    str2 = "x"
                    str3 = "y"
                    str4 = "a"
                Case 4, 5, 6, 7
                    str2 = "a"
                    str3 = "b"
                    str4 = "x"

                Case 8, 9, 10, 11
                    str2 = "b"
                    str3 = "c"
                    str4 = "a"

            End Select


            ' Draws a and b from ±1 to 9 and c from 1 to 9, divides all three by their largest
            ' common divisor up to 10, and repeats until the reduced c is not 1, so that the
            ' question keeps a fraction. For example, 4, 6, 2 reduces to 2, 3, 1 and is redrawn.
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
                k = a
                l = b
                m = c

                n = 1

                For n1 = 1 To 10
                    If (k Mod n1 = 0) And (l Mod n1 = 0) And (m Mod n1 = 0) Then
                        n = n1
                    End If
                Next n1
                k = k / n
                l = l / n
                m = m / n
            Loop Until m <> 1
            a = k
            b = l
            c = m

            ' str444 is the a-term negated for the first step, and d = -a is the coefficient left
            ' beside p after moving it.
            Select Case a
                Case Is < -1
                    str22 = a.ToString & str2
                    str444 = (-1 * a).ToString & str2
                Case -1
                    str22 = "-" & str2
                    str444 = str2
                Case 1
                    str22 = str2
                    str444 = "-" & str2
                Case Is > 1
                    str22 = a.ToString & str2
                    str444 = "-" & a.ToString & str2

            End Select
            d = -1 * a
            Select Case b
                Case Is < -1

                    str33 = b.ToString & str3

                Case -1
                    str33 = "-" & str3
                Case 1
                    str33 = "+" & str3
                Case Is > 1
                    str33 = "+" & b.ToString & str3

            End Select
            str44 = c.ToString
            monst(i) = str4 & "=" & "#" & str22 & str33 & "/" & str44 & "#" & "   " & "[" & str2 & "]"
            ' str5 is -c·A, the left side multiplied by c and moved across; when c is 1, only the
            ' letter is written.
            If c = 1 Then
                str5 = "-" + str4
            Else
                str5 = "-" & c.ToString & str4
            End If

            ' The first step reads -a·p = -c·A + b·q. str333 keeps this b-term text because str33
            ' is overwritten below.
            stkota(i) = str444 & "=" & str5 & str33
            str333 = str33
            ' A's coefficient in the answer is c/a, reduced with the sign on the numerator.
            ' Example: a = -3, b = 2, c = 5 gives -5/3, and the q coefficient below gives 2/3.
            k = c
            l = a
            If l < 0 Then
                k = -1 * k
                l = -1 * l
            End If
            m = 1
            For n1 = 1 To 10
                If (k Mod n1 = 0) And (l Mod n1 = 0) Then
                    m = n1
                End If
            Next n1
            k = k / m
            l = l / m
            If l = 1 Then
                Select Case k
                    Case Is < -1
                        str44 = k.ToString & str4
                    Case -1
                        str44 = "-" & str4
                    Case 1
                        str44 = str4
                    Case Is > 1
                        str44 = k.ToString & str4

                End Select
            Else
                If k < 0 Then
                    str44 = "-#" & (-1 * k).ToString & "/" & l.ToString & "#" & str4

                Else
                    str44 = "#" & k.ToString & "/" & l.ToString & "#" & str4
                End If
            End If
            ' q's coefficient in the answer is -b/a, reduced with the sign on the numerator and
            ' always printed with a leading sign because it follows the A-term.
            e = -1 * b
            l = a
            If l < 0 Then
                e = -1 * e
                l = -1 * l
            End If
            m = 1
            For n1 = 1 To 10
                If (e Mod n1 = 0) And (l Mod n1 = 0) Then
                    m = n1
                End If
            Next n1
            e = e / m
            l = l / m
            If l = 1 Then
                Select Case e
                    Case Is < -1
                        str33 = e.ToString & str3
                    Case -1
                        str33 = "-" & str3
                    Case 1
                        str33 = "+" & str3
                    Case Is > 1
                        str33 = "+" & e.ToString & str3

                End Select
            Else
                If e < 0 Then
                    str33 = "-#" & (-1 * e).ToString & "/" & l.ToString & "#" & str3
                Else
                    str33 = "+#" & e.ToString & "/" & l.ToString & "#" & str3
                End If
            End If
            mkota(i) = str2 & "=" & str44 & str33

            ' When d is 1, the second step is the answer itself; otherwise it is the first step's
            ' right side over d, unreduced.
            If d = 1 Then
                stkota(i + 10) = mkota(i)
            Else
                stkota(i + 10) = str2 & "=" & "#" & str5 & str333 & "/" & d.ToString & "#"
            End If
            ' Stores the answer as a third step only when the second step differs from it.
            If stkota(i + 10) = mkota(i) Then
                stkota(i + 20) = ""
            Else
                stkota(i + 20) = mkota(i)
            End If

        Next i
        Gyou2(0, 0, monst(0), 25)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
                Gyou2(400, 55 * (i - 1) + 55, mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If
        Next i


        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Copies indices 0 to 10 of monst, mkota and miti and indices 0 to 100 of stkota into the
    ''' shared arrays before the form is shown. Close followed by Show replaces any open Form72
    ''' window with a new default instance.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        Dim n As Integer
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n

        For n = 0 To 100
            monstkota(n) = stkota(n)
        Next n

        Form72.Close()
        Form72.Show()
    End Sub

    ''' <summary>
    ''' Copies the same arrays in the same way, then reopens Form73.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        Dim n As Integer
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n
        For n = 0 To 100
            monstkota(n) = stkota(n)
        Next n

        Form73.Close()
        Form73.Show()
    End Sub

    ''' <summary>
    ''' Copies the same arrays in the same way, then reopens Form74.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        Dim n As Integer
        For n = 0 To 10
            mondai(n) = monst(n)
            monkotas(n) = mkota(n)
            moniti(n) = miti(n)
        Next n
        For n = 0 To 100
            monstkota(n) = stkota(n)
        Next n

        Form74.Close()
        Form74.Show()
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the current image on the clipboard. The True argument keeps
    ''' the data on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim str As DialogResult
        str = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        If str = System.Windows.Forms.DialogResult.Yes Then

            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If

    End Sub

    ''' <summary>
    ''' Each button calls one generator; Button11 calls Mon10.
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

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Reopens Form75 without copying any arrays first.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form75.Close()
        Form75.Show()
    End Sub

    ''' <summary>
    ''' Copies only the worked steps into monstkota, then redraws every question with "=" and its
    ''' answer whatever RadioButton5 shows. It then hides itself and selects RadioButton5, so later
    ''' generators also draw answers.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim n As Integer
        For n = 0 To 100
            monstkota(n) = stkota(n)
        Next
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Gyou2(0, 0, monst(0), 25)
        For n = 1 To 10
            Gyou2(0, 55 * (n - 1) + 55, "(" & n.ToString & ") " & monst(n) & "=" & mkota(n), 25)
        Next n

        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub
End Class
