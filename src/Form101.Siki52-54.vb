' Builds three randomly generated exercises in which the learner multiplies three monomials with
' integer or fractional coefficients. Each Sub writes the form's shared state: the prompt in
' monst(0), the question in monst0, the answer in mkota0 and stkota1, a worked intermediate in
' stkota0, and an empty stkota2. Each Sub calls syoki and sets miti(1), picks the letters, draws
' coefficients until the reduced product is small enough, reduces and formats each term, shuffles
' the three terms, and then reduces and formats the product. Coefficients use an inline markup:
' "#p/q#" is a fraction, negative fraction terms are wrapped in "Í" and "Ì", and "^" or "~" after
' a letter marks it as squared or cubed, as the letter counts in each answer show. The Subs differ
' only in which letters each term carries and, in Siki54, in squaring the first term.
Partial Public Class Form101

    Inherits System.Windows.Forms.Form


    '*** Siki52
    Sub Siki52()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer

        Dim monst01 As String = ""
        Dim monst02 As String = ""
        Dim monst03 As String = ""
        Dim monst04 As String
        Dim monst05 As String

        Dim x0 As String = ""
        monst04 = ""
        monst05 = ""
        Dim x01 As String = ""
        Dim x03 As String = ""
        Dim x04 As String = ""
        Dim x05 As String = ""
        Dim x06 As String = ""
        Dim x07 As String = ""
        Dim x08 As String = ""


        Dim i As Integer, p As Integer

        Dim k0 As Integer
        ' rnd.Next(0, 9) returns 0 through 8, so x, y, z are used for eight of the nine outcomes
        ' and a, b, c for the remaining one. monst03, monst04 and monst05 hold the letters of the
        ' first, second and third term.
        k0 = rnd.Next(0, 9)
        If k0 >= 0 And k0 <= 7 Then
            monst03 = "x"
            monst04 = "y"
            monst05 = "z"
        ElseIf k0 = 8 Then
            monst03 = "a"
            monst04 = "b"
            monst05 = "c"
        End If


        ' Each term gets a numerator in ±1..9, negated when rnd.Next(0, 2) returns 0 (half the
        ' time), and a positive denominator in 1..9. The draw repeats until the reduced product of
        ' all three has a numerator under 100 in absolute value and a denominator under 100.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then a = -1 * a
            d = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then b = -1 * b
            e = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then c = -1 * c
            f = rnd.Next(1, 10)



            k = a * b * c
            l = d * e * f
            m = 1
            ' Keeps as m the largest p that divides both values; since |a·b·c| and d·e·f are at
            ' most 729 here, the range up to 1000 always reaches their greatest common divisor.
            ' VB's Mod keeps the dividend's sign, so a negative k still gives 0 when p divides it:
            ' k = -12, l = 18 gives m = 6, then -2 and 3.
            For p = 1 To 1000
                If k Mod p = 0 And l Mod p = 0 Then
                    m = p
                End If
            Next
            ' Assigning the "/" result back to an Integer is exact because m divides both values.
            k = k / m : l = l / m
        Loop Until Math.Abs(k) < 100 And l < 100

        ' Reduces the first term on its own; both values are at most 9, so p up to 10 covers every
        ' common divisor. For a = -6, d = 4, m is 2 and the term becomes -3/4.
        k = a : l = d
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        a = k / m : d = l / m
        ' A whole coefficient goes before the letter, with 1 and -1 shown as just the letter or
        ' "(-x)", and other negatives put in parentheses. A fractional one uses "#p/q#", and a
        ' negative fraction is wrapped as "Í-#3/4#xÌ" for a = -3, d = 4. a is never 0, so the a >=
        ' 0 test only separates signs.
        Select Case d
            Case 1
                Select Case a
                    Case < -1
                        monst01 = "(" + a.ToString + monst03 + ")"
                    Case = -1
                        monst01 = "(-" + monst03 + ")"
                    Case = 1  '負なし
                        monst01 = monst03
                    Case > 1  '負なし
                        monst01 = a.ToString + monst03
                End Select
            Case Else
                If a >= 0 Then
                    monst01 = "#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03  '負なし
                Else
                    monst01 = "Í-#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03 + "Ì"
                End If
        End Select

        ' The second term gets the same reduction and formatting, using the letter in monst04.
        k = b : l = e
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        b = k / m : e = l / m
        Select Case e
            Case = 1
                Select Case b
                    Case < -1
                        monst02 = "(" + b.ToString + monst04 + ")"
                    Case = -1
                        monst02 = "(-" + monst04 + ")"
                    Case = 1  '負なし
                        monst02 = monst04
                    Case > 1  '負なし
                        monst02 = b.ToString + monst04
                End Select
            Case Else
                If b >= 0 Then  '負なし
                    monst02 = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04
                Else
                    monst02 = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04 + "Ì"
                End If
        End Select

        ' The third term, with the letter in monst05, is stored in x01 rather than a monst
        ' variable.
        k = c : l = f
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        c = k / m : f = l / m
        Select Case f
            Case = 1
                Select Case c
                    Case < -1
                        x01 = "(" + c.ToString + monst05 + ")"
                    Case = -1
                        x01 = "(-" + monst05 + ")"
                    Case = 1  '負なし
                        x01 = monst05
                    Case > 1  '負なし
                        x01 = c.ToString + monst05
                End Select
            Case Else
                If c >= 0 Then  '負なし
                    x01 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst05
                Else
                    x01 = "Í-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst05 + "Ì"
                End If
        End Select

        '元の順番
        Select Case rnd.Next(0, 5 + 1)
            ' rnd.Next(0, 6) picks one of the six orderings of the three terms joined by "×", so
            ' the terms' positions in the question vary while the product is unchanged.
            Case 0 : monst0 = monst01 + "×" + monst02 + "×" + x01
            Case 1 : monst0 = monst01 + "×" + x01 + "×" + monst02
            Case 2 : monst0 = monst02 + "×" + monst01 + "×" + x01
            Case 3 : monst0 = monst02 + "×" + x01 + "×" + monst01
            Case 4 : monst0 = x01 + "×" + monst02 + "×" + monst01
            Case 5 : monst0 = x01 + "×" + monst01 + "×" + monst02
        End Select

        ' The answer coefficient is the product of the already reduced terms, reduced again, so
        ' n/i is in lowest terms with i positive. Example: -3/4 · 2 · 1/3 gives k = -6, l = 12, m
        ' = 6 and n/i = -1/2.
        k = a * b * c
        l = d * e * f
        m = 1
        For p = 1 To 1000
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        n = k / m : i = l / m

        ' An integer coefficient of 1 is dropped and -1 becomes "-". A fraction such as n = -1, i
        ' = 2 becomes "-#1/2#", so the answer reads "-#1/2#xyz".
        If i = 1 Then
            Select Case n
                Case < -1
                    x0 = n.ToString
                Case = -1
                    x0 = "-"
                Case = 1  '負なし
                    x0 = ""
                Case > 1  '負なし
                    x0 = n.ToString
            End Select
        Else
            If n >= 0 Then  '負なし
                x0 = "#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            Else
                x0 = "-#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            End If
        End If




        ' Each letter occurs in exactly one term here, so each is written once in the answer.
        mkota0 = x0 + monst03 + monst04 + monst05

        ' The worked form lists a, b, c multiplied over d, e, f. x03, x05 and x07 are numerator
        ' pieces; x04, x06 and x08 are denominator pieces. Each numerator piece ends in "× "
        ' because the letters follow, while f's piece ends the denominator bare. A numerator of 1
        ' with a denominator other than 1 is left out.
        If (d = 1) Then
            Select Case a
                Case < -1  '符号
                    x03 = "(" + a.ToString + ")× "
                Case = -1  '符号
                    x03 = "(-1)× "
                Case = 1  '符号
                    x03 = ""
                Case > 1  '符号
                    x03 = a.ToString + "× "
            End Select
            x04 = ""
        Else
            If a < 0 Then
                x03 = "(" + a.ToString + ")× "
            Else
                x03 = a.ToString + "× "
                If a = 1 Then x03 = ""
            End If

            x04 = d.ToString + "× "
        End If

        If (e = 1) Then  '符号
            Select Case b
                Case < -1  '符号
                    x05 = "(" + b.ToString + ")× "
                Case = -1  '符号
                    x05 = "(-1)× "
                Case = 1  '符号
                    x05 = ""
                Case > 1  '符号
                    x05 = b.ToString + "× "
            End Select
            x06 = ""
        Else
            If b < 0 Then
                x05 = "(" + b.ToString + ")× "
            Else
                x05 = b.ToString + "× "
            End If
            If b = 1 Then x05 = ""
            x06 = e.ToString + "× "
        End If

        If (f = 1) Then  '符号
            Select Case c
                Case < -1  '符号
                    x07 = "(" + c.ToString + ")× "
                Case = -1  '符号
                    x07 = "(-1)× "
                Case = 1  '符号
                    x07 = ""
                Case > 1  '符号
                    x07 = c.ToString + "× "
            End Select
            x08 = ""
        Else
            If c < 0 Then
                x07 = "(" + c.ToString + ")× "
            Else
                x07 = c.ToString + "× "
                If c = 1 Then x07 = ""
            End If
            x08 = f.ToString
        End If


        ' When f is 1, e's piece becomes the denominator's last and is rewritten without its "× ".
        ' When c is 1 (x07 empty), b's piece sits directly before the letters and is rewritten
        ' without its "× ", keeping parentheses for a negative b.
        If x08 = "" Then x06 = e.ToString
        If x07 = "" Then
            If b < 0 Then
                x05 = "(" + b.ToString + ")"
            Else
                x05 = b.ToString
            End If
            If b = 1 Then x05 = ""
        End If
        If x08 = "" And x06 = "" Then x04 = d.ToString

        ' Example: a/d = 1/2, b = -3, c/f = 2/5 gives x03 "", x05 "(-3)× ", x07 "2× ", x04 "2× ",
        ' x06 "", x08 "5", so stkota0 is "#(-3)× 2× xyz/2× 5#".
        stkota0 = "#" + x03 + x05 + x07 + monst03 + monst04 + monst05 + "/" + x04 + x06 + x08 + "#"

        ' When every denominator is 1, the fraction form is replaced by the numerators, then "×",
        ' then the letters. The last numerator piece present is rebuilt without "× ", so a = 2, b
        ' = -3, c = 1 gives "2× (-3)×xyz". When b and c are both 1, a is written bare, so a = 2
        ' gives "2×xyz".
        If (d = 1) And (e = 1) And (f = 1) Then
            If c < 0 Then
                x07 = "(" + c.ToString + ")"
            Else
                x07 = c.ToString
            End If
            If c = 1 Then
                x07 = ""
                If b < 0 Then
                    x05 = "(" + b.ToString + ")"
                Else
                    x05 = b.ToString
                End If
                If b = 1 Then
                    x05 = ""
                    x03 = a.ToString
                End If
            End If
            stkota0 = x03 + x05 + x07 + "×" + monst03 + monst04 + monst05
        End If


        ' On every call stkota1 repeats the answer and stkota2 is cleared.
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    '*** Siki53
    Sub Siki53()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer

        Dim monst01 As String = ""
        Dim monst02 As String = ""
        Dim monst03 As String = ""
        Dim monst04 As String
        Dim monst05 As String

        Dim x0 As String = ""
        monst04 = ""
        monst05 = ""
        Dim x01 As String = ""
        Dim x03 As String = ""
        Dim x04 As String = ""
        Dim x05 As String = ""
        Dim x06 As String = ""
        Dim x07 As String = ""
        Dim x08 As String = ""


        Dim i As Integer, p As Integer

        Dim k0 As Integer
        k0 = rnd.Next(0, 9)
        If k0 >= 0 And k0 <= 7 Then
            monst03 = "x"
            monst04 = "y"
            monst05 = "z"
        ElseIf k0 = 8 Then
            monst03 = "a"
            monst04 = "b"
            monst05 = "c"
        End If

        ' Same draw as Siki52: each numerator in ±1..9 and each denominator in 1..9, repeated
        ' until the reduced product has both parts under 100.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then a = -1 * a
            d = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then b = -1 * b
            e = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then c = -1 * c
            f = rnd.Next(1, 10)


            k = a * b * c
            l = d * e * f
            m = 1
            For p = 1 To 1000
                If k Mod p = 0 And l Mod p = 0 Then
                    m = p
                End If
            Next
            k = k / m : l = l / m
        Loop Until Math.Abs(k) < 100 And l < 100

        k = a : l = d
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        a = k / m : d = l / m
        ' The first term carries monst03 and monst04 (xy), the second monst04 (y) and the third
        ' monst03 and monst05 (xz). So x and y each occur twice in the product and z once.
        Select Case d
            Case 1
                Select Case a
                    Case < -1
                        monst01 = "(" + a.ToString + monst03 + monst04 + ")"
                    Case = -1
                        monst01 = "(-" + monst03 + monst04 + ")"
                    Case = 1  '負なし
                        monst01 = monst03 + monst04
                    Case > 1  '負なし
                        monst01 = a.ToString + monst03 + monst04
                End Select
            Case Else
                If a >= 0 Then
                    monst01 = "#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03 + monst04   '負なし
                Else
                    monst01 = "Í-#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03 + monst04 + "Ì"
                End If
        End Select

        k = b : l = e
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        b = k / m : e = l / m
        Select Case e
            Case = 1
                Select Case b
                    Case < -1
                        monst02 = "(" + b.ToString + monst04 + ")"
                    Case = -1
                        monst02 = "(-" + monst04 + ")"
                    Case = 1  '負なし
                        monst02 = monst04
                    Case > 1  '負なし
                        monst02 = b.ToString + monst04
                End Select
            Case Else
                If b >= 0 Then  '負なし
                    monst02 = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04
                Else
                    monst02 = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04 + "Ì"
                End If
        End Select

        k = c : l = f
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        c = k / m : f = l / m
        Select Case f
            Case = 1
                Select Case c
                    Case < -1
                        x01 = "(" + c.ToString + monst03 + monst05 + ")"
                    Case = -1
                        x01 = "(-" + monst03 + monst05 + ")"
                    Case = 1  '負なし
                        x01 = monst03 + monst05
                    Case > 1  '負なし
                        x01 = c.ToString + monst03 + monst05
                End Select
            Case Else
                If c >= 0 Then  '負なし
                    x01 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst03 + monst05
                Else
                    x01 = "Í-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst03 + monst05 + "Ì"
                End If
        End Select

        '元の順番
        Select Case rnd.Next(0, 5 + 1)
            Case 0 : monst0 = monst01 + "×" + monst02 + "×" + x01
            Case 1 : monst0 = monst01 + "×" + x01 + "×" + monst02
            Case 2 : monst0 = monst02 + "×" + monst01 + "×" + x01
            Case 3 : monst0 = monst02 + "×" + x01 + "×" + monst01
            Case 4 : monst0 = x01 + "×" + monst02 + "×" + monst01
            Case 5 : monst0 = x01 + "×" + monst01 + "×" + monst02
        End Select

        k = a * b * c
        l = d * e * f
        m = 1
        ' |a·b·c| and d·e·f stay at most 729 here, so p up to 1000 reaches the greatest common
        ' divisor.
        For p = 1 To 1000
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        n = k / m : i = l / m

        ' Example: terms 2xy, (-y) and #1/3#xz give k = -2, l = 3, so n/i = -2/3, x0 is "-#2/3#"
        ' and the answer is "-#2/3#x^y^z".
        If i = 1 Then
            Select Case n
                Case < -1
                    x0 = n.ToString
                Case = -1
                    x0 = "-"
                Case = 1  '負なし
                    x0 = ""
                Case > 1  '負なし
                    x0 = n.ToString
            End Select
        Else
            If n >= 0 Then  '負なし
                x0 = "#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            Else
                x0 = "-#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            End If
        End If




        ' x and y carry "^" because each comes from two terms; z, from one term, has no mark.
        mkota0 = x0 + monst03 + "^" + monst04 + "^" + monst05

        If (d = 1) Then
            Select Case a
                Case < -1  '符号
                    x03 = "(" + a.ToString + ")× "
                Case = -1  '符号
                    x03 = "(-1)× "
                Case = 1  '符号
                    x03 = ""
                Case > 1  '符号
                    x03 = a.ToString + "× "
            End Select
            x04 = ""
        Else
            If a < 0 Then
                x03 = "(" + a.ToString + ")× "
            Else
                x03 = a.ToString + "× "
                If a = 1 Then x03 = ""
            End If

            x04 = d.ToString + "× "
        End If

        If (e = 1) Then  '符号
            Select Case b
                Case < -1  '符号
                    x05 = "(" + b.ToString + ")× "
                Case = -1  '符号
                    x05 = "(-1)× "
                Case = 1  '符号
                    x05 = ""
                Case > 1  '符号
                    x05 = b.ToString + "× "
            End Select
            x06 = ""
        Else
            If b < 0 Then
                x05 = "(" + b.ToString + ")× "
            Else
                x05 = b.ToString + "× "
            End If
            If b = 1 Then x05 = ""
            x06 = e.ToString + "× "
        End If

        If (f = 1) Then  '符号
            Select Case c
                Case < -1  '符号
                    x07 = "(" + c.ToString + ")× "
                Case = -1  '符号
                    x07 = "(-1)× "
                Case = 1  '符号
                    x07 = ""
                Case > 1  '符号
                    x07 = c.ToString + "× "
            End Select
            x08 = ""
        Else
            If c < 0 Then
                x07 = "(" + c.ToString + ")× "
            Else
                x07 = c.ToString + "× "
                If c = 1 Then x07 = ""
            End If
            x08 = f.ToString
        End If


        If x08 = "" Then x06 = e.ToString
        If x07 = "" Then
            If b < 0 Then
                x05 = "(" + b.ToString + ")"
            Else
                x05 = b.ToString
            End If
            If b = 1 Then x05 = ""
        End If
        If x08 = "" And x06 = "" Then x04 = d.ToString

        ' Built from the same pieces and rewrites as Siki52's worked form; only the letter part
        ' inside the numerator gains the same "^" marks as the answer.
        stkota0 = "#" + x03 + x05 + x07 + monst03 + "^" + monst04 + "^" + monst05 + "/" + x04 + x06 + x08 + "#"

        ' Same all-integer rewrite as Siki52: numerators, "×", then the marked letters.
        If (d = 1) And (e = 1) And (f = 1) Then
            If c < 0 Then
                x07 = "(" + c.ToString + ")"
            Else
                x07 = c.ToString
            End If
            If c = 1 Then
                x07 = ""
                If b < 0 Then
                    x05 = "(" + b.ToString + ")"
                Else
                    x05 = b.ToString
                End If
                If b = 1 Then
                    x05 = ""
                    x03 = a.ToString
                End If
            End If
            stkota0 = x03 + x05 + x07 + "×" + monst03 + "^" + monst04 + "^" + monst05
        End If


        stkota1 = mkota0
        stkota2 = ""

    End Sub

    '*** Siki54
    Sub Siki54()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim k As Integer
        Dim l As Integer
        Dim m As Integer
        Dim n As Integer

        Dim monst01 As String = ""
        Dim monst02 As String = ""
        Dim monst03 As String = ""
        Dim monst04 As String
        Dim monst05 As String

        Dim x0 As String = ""
        monst04 = ""
        monst05 = ""
        Dim x01 As String = ""
        Dim x03 As String = ""
        Dim x04 As String = ""
        Dim x05 As String = ""
        Dim x06 As String = ""
        Dim x07 As String = ""
        Dim x08 As String = ""


        Dim i As Integer, p As Integer

        Dim k0 As Integer
        k0 = rnd.Next(0, 9)
        If k0 >= 0 And k0 <= 7 Then
            monst03 = "x"
            monst04 = "y"
            monst05 = "z"
        ElseIf k0 = 8 Then
            monst03 = "a"
            monst04 = "b"
            monst05 = "c"
        End If

        ' Same draw as Siki52, but the loop's product counts a and d twice because the first term
        ' is squared in the question.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then a = -1 * a
            d = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then b = -1 * b
            e = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 1 + 1) < 1 Then c = -1 * c
            f = rnd.Next(1, 10)


            k = a * a * b * c
            l = d * d * e * f
            m = 1
            ' Here |a²bc| and d²ef can reach 6561. The loop keeps the largest common divisor it
            ' finds up to 1000, and the loop condition tests the result.
            For p = 1 To 1000
                If k Mod p = 0 And l Mod p = 0 Then
                    m = p
                End If
            Next
            k = k / m : l = l / m
        Loop Until Math.Abs(k) < 100 And l < 100

        k = a : l = d
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        a = k / m : d = l / m
        ' The first term is written squared: "^" follows a closing parenthesis, so a = 3, d = 1
        ' gives "(3x)^", with the square covering the coefficient. Only a = 1 appears as "x^"
        ' without parentheses. Fraction forms here are always wrapped in "Í…Ì" and followed by
        ' "Ò", even when positive, unlike the other two terms.
        Select Case d
            Case 1
                Select Case a
                    Case < -1
                        monst01 = "(" + a.ToString + monst03 + ")^"
                    Case = -1
                        monst01 = "(-" + monst03 + ")^"
                    Case = 1  '負なし
                        monst01 = monst03 + "^"
                    Case > 1  '負なし
                        monst01 = "(" + a.ToString + monst03 + ")^"
                End Select
            Case Else
                If a >= 0 Then
                    monst01 = "Í#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03 + "ÌÒ"   '負なし
                Else
                    monst01 = "Í-#" + Math.Abs(a).ToString + "/" + d.ToString + "#" + monst03 + "ÌÒ"
                End If
        End Select

        k = b : l = e
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        b = k / m : e = l / m
        ' The second term carries monst04 and monst05 (yz); the third, below, carries monst03 and
        ' monst05 (xz).
        Select Case e
            Case = 1
                Select Case b
                    Case < -1
                        monst02 = "(" + b.ToString + monst04 + monst05 + ")"
                    Case = -1
                        monst02 = "(-" + monst04 + monst05 + ")"
                    Case = 1  '負なし
                        monst02 = monst04 + monst05
                    Case > 1  '負なし
                        monst02 = b.ToString + monst04 + monst05
                End Select
            Case Else
                If b >= 0 Then  '負なし
                    monst02 = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04 + monst05
                Else
                    monst02 = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + monst04 + monst05 + "Ì"
                End If
        End Select

        k = c : l = f
        m = 1
        For p = 1 To 10
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        c = k / m : f = l / m
        Select Case f
            Case = 1
                Select Case c
                    Case < -1
                        x01 = "(" + c.ToString + monst03 + monst05 + ")"
                    Case = -1
                        x01 = "(-" + monst03 + monst05 + ")"
                    Case = 1  '負なし
                        x01 = monst03 + monst05
                    Case > 1  '負なし
                        x01 = c.ToString + monst03 + monst05
                End Select
            Case Else
                If c >= 0 Then  '負なし
                    x01 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst03 + monst05
                Else
                    x01 = "Í-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + monst03 + monst05 + "Ì"
                End If
        End Select

        '元の順番
        Select Case rnd.Next(0, 5 + 1)
            Case 0 : monst0 = monst01 + "×" + monst02 + "×" + x01
            Case 1 : monst0 = monst01 + "×" + x01 + "×" + monst02
            Case 2 : monst0 = monst02 + "×" + monst01 + "×" + x01
            Case 3 : monst0 = monst02 + "×" + x01 + "×" + monst01
            Case 4 : monst0 = x01 + "×" + monst02 + "×" + monst01
            Case 5 : monst0 = x01 + "×" + monst01 + "×" + monst02
        End Select

        k = a * a * b * c
        l = d * d * e * f
        m = 1
        ' The loop runs up to l, the denominator product, so it reaches the greatest common
        ' divisor whatever its size. Example: a/d = -1/2, b = 3, c/f = 1/3 gives k = 3, l = 12, m
        ' = 3 and n/i = 1/4.
        For p = 1 To l
            If k Mod p = 0 And l Mod p = 0 Then
                m = p
            End If
        Next
        n = k / m : i = l / m

        If i = 1 Then
            Select Case n
                Case < -1
                    x0 = n.ToString
                Case = -1
                    x0 = "-"
                Case = 1  '負なし
                    x0 = ""
                Case > 1  '負なし
                    x0 = n.ToString
            End Select
        Else
            If n >= 0 Then  '負なし
                x0 = "#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            Else
                x0 = "-#" + Math.Abs(n).ToString + "/" + i.ToString + "#"
            End If
        End If




        ' x comes from the squared first term and from the third term, giving a cube marked "~". z
        ' comes from the second and third terms, marked "^". y occurs once. The example above
        ' gives "#1/4#x~yz^".
        mkota0 = x0 + monst03 + "~" + monst04 + monst05 + "^"

        ' a's and d's pieces carry "^" because that term is squared. Unlike Siki52, c's piece
        ' below gets no "× ", because the letters are placed outside the fraction.
        If (d = 1) Then
            Select Case a
                Case < -1  '符号
                    x03 = "(" + a.ToString + ")^× "
                Case = -1  '符号
                    x03 = "(-1)^× "
                Case = 1  '符号
                    x03 = ""
                Case > 1  '符号
                    x03 = a.ToString + "^× "
            End Select
            x04 = ""
        Else
            If a < 0 Then
                x03 = "(" + a.ToString + ")^× "
            Else
                x03 = a.ToString + "^× "
                If a = 1 Then x03 = ""
            End If

            x04 = d.ToString + "^× "
        End If

        If (e = 1) Then  '符号
            Select Case b
                Case < -1  '符号
                    x05 = "(" + b.ToString + ")× "
                Case = -1  '符号
                    x05 = "(-1)× "
                Case = 1  '符号
                    x05 = ""
                Case > 1  '符号
                    x05 = b.ToString + "× "
            End Select
            x06 = ""
        Else
            If b < 0 Then
                x05 = "(" + b.ToString + ")× "
            Else
                x05 = b.ToString + "× "
            End If
            If b = 1 Then x05 = ""
            x06 = e.ToString + "× "
        End If

        If (f = 1) Then  '符号
            Select Case c
                Case < -1  '符号
                    x07 = "(" + c.ToString + ")"
                Case = -1  '符号
                    x07 = "(-1)"
                Case = 1  '符号
                    x07 = ""
                Case > 1  '符号
                    x07 = c.ToString
            End Select
            x08 = ""
        Else
            If c < 0 Then
                x07 = "(" + c.ToString + ")"
            Else
                x07 = c.ToString
                If c = 1 Then x07 = ""
            End If
            x08 = f.ToString
        End If


        ' When f is 1, e's piece becomes the denominator's last, without "× ", and is dropped if e
        ' is 1. When c is 1, b's piece is likewise rewritten without "× ".
        If x08 = "" Then
            x06 = e.ToString
            If e = 1 Then x06 = ""

        End If
        If x07 = "" Then
            If b < 0 Then
                x05 = "(" + b.ToString + ")"
            Else
                x05 = b.ToString
            End If
            If b = 1 Then x05 = ""
        End If
        ' When b and c are both 1, a's piece ends the numerator, so it loses its "× "; an a of 1
        ' is written as "1" so that the numerator is never empty.
        If x07 = "" And x05 = "" Then
            x03 = x03.Replace("× ", "")
            If a = 1 Then x03 = "1"
        End If
        ' If only d remains in the denominator, its piece keeps its "^" and loses the "× "; a
        ' remaining d of 1 is written "1".
        If x08 = "" And x06 = "" Then
            x04 = d.ToString + "^"
            If d = 1 Then x04 = "1"
        End If

        ' Example: a/d = -1/2, b = 3, c/f = 1/3 gives x03 "(-1)^× ", x05 "3", x07 "", x04 "2^× ",
        ' x06 "", x08 "3". So stkota0 is "#(-1)^× 3/2^× 3#×x~yz^".
        stkota0 = "#" + x03 + x05 + x07 + "/" + x04 + x06 + x08 + "#" + "×" + monst03 + "~" + monst04 + monst05 + "^"

        ' When all denominators are 1, the fraction is replaced by the numerator pieces alone. a =
        ' -2, b = 3, c = 1 gives "(-2)^× 3×x~yz^".
        If (d = 1) And (e = 1) And (f = 1) Then
            stkota0 = x03 + x05 + x07 + "×" + monst03 + "~" + monst04 + monst05 + "^"
        End If


        ' As in the other Subs, stkota1 repeats the answer and stkota2 is cleared.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
