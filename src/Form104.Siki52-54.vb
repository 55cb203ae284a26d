' Generates three randomized exercises in which three monomials with signed whole or fractional
' coefficients are multiplied, and writes the results into form-level strings: the problem into
' monst0, the simplified product into mkota0 and stkota1, and a single-fraction working step into
' stkota0. Each routine calls syoki() first. It then redraws coefficients until the reduced
' product has a numerator under 100 in absolute value and a denominator under 100. Next it reduces
' each factor by a brute-force common-divisor search, formats the factors in a shuffled order, and
' finally formats the product and the working step. Fractions are written as
' #numerator/denominator#, and letters that repeat in the product are followed by "^" or "~".
Imports System.Math

Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    Sub Siki52()
        ' syoki() runs before any field below is written, so whatever it resets cannot overwrite
        ' the values this routine sets.
        syoki()
        miti(1) = 1

        ' The prompt text goes to monst(0); the expression itself goes to monst0 further down.
        monst(0) = "次の計算をしなさい。"


        ' i is reused: first as a loop counter, and after the final reduction as the reduced
        ' denominator of the answer.
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim s1, s2, s3, s4, knm1, knm2 As String
        knm1 = ""
        knm2 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Dim S7, S8, S9 As String
        S7 = ""
        S8 = ""
        S9 = ""
        ' rnd.Next(0, 9) yields 0 to 8, so the letters are x, y, z in eight draws out of nine and
        ' a, b, c otherwise.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                s1 = "x"
                s2 = "y"
                s3 = "z"
            Case 8
                s1 = "a"
                s2 = "b"
                s3 = "c"
        End Select
        ' Numerators a, b, c come from ±1..9 and denominators e, f, h from 1..9. The raw product
        ' is therefore at most 729 in absolute value. For example, a=-9, b=9, c=7 over 1, 1, 1
        ' reduces to -567 and is redrawn.
        Do
            a = rnd.Next(1, 10)
            ' Each numerator is negated with probability one half, while the denominators stay
            ' positive, so the sign is carried only by a, b and c.
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            h = rnd.Next(1, 10)

            j = a * b * c
            k = e * f * h
            l = 1
            ' The last i that divides both values is kept, so l ends as their greatest common
            ' divisor. VB Mod takes the sign of the dividend, so a negative j still gives 0 for
            ' each of its divisors.
            For i = 1 To 1000 Step 1
                If (j Mod i = 0) And (k Mod i = 0) Then
                    l = i
                End If
            Next
            ' The / operator yields a Double, but l divides both values exactly, so the conversion
            ' back to Integer loses nothing.
            j = j / l
            k = k / l
        Loop Until (Abs(j) < 100) And (k < 100)

        ' Each factor's coefficient is reduced on its own. Because every value is at most 9,
        ' searching divisors 1 to 10 is enough. For example, a=-6, e=4 ends with l=2, giving a=-3
        ' and e=2.
        j = a
        k = e
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        ' A whole coefficient is written before its letter. A coefficient of 1 gives the bare
        ' letter, -1 gives (-x), and other negatives are put in parentheses.
        If (e = 1) Then
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + s1 + ")"
                Case -1
                    knm1 = "(-" + s1 + ")"
                Case 1
                    knm1 = s1
                Case Is > 1
                    knm1 = "" + a.ToString + s1
            End Select
        Else
            ' A fractional coefficient uses the #n/d# form followed by the letter. A negative one
            ' puts the minus before the first # and wraps the term in the Í…Ì pair, which stands
            ' where the integer branch uses parentheses.
            If (a < 0) Then
                knm1 = "Í-#" + Abs(a).ToString + "/" + e.ToString + "#" + s1 + "Ì"
            Else
                knm1 = "#" + Abs(a).ToString + "/" + e.ToString + "#" + s1
            End If
        End If

        ' Same reduction and formatting for the second factor, using b over f and the letter s2.
        j = b
        k = f
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + s2 + ")"
                Case -1
                    knm2 = "(-" + s2 + ")"
                Case 1
                    knm2 = s2
                Case Is > 1
                    knm2 = "" + b.ToString + s2
            End Select
        Else
            If (b < 0) Then
                knm2 = "Í-#" + Abs(b).ToString + "/" + f.ToString + "#" + s2 + "Ì"
            Else
                knm2 = "#" + Abs(b).ToString + "/" + f.ToString + "#" + s2
            End If
        End If

        ' The third factor is built into s4 rather than a knm variable; s4 is rebuilt later for
        ' the working step.
        j = c
        k = h
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If (h = 1) Then
            Select Case c
                Case Is < -1
                    s4 = "(" + c.ToString + s3 + ")"
                Case -1
                    s4 = "(-" + s3 + ")"
                Case 1
                    s4 = s3
                Case Is > 1
                    s4 = "" + c.ToString + s3
            End Select
        Else
            If (c < 0) Then
                s4 = "Í-#" + Abs(c).ToString + "/" + h.ToString + "#" + s3 + "Ì"
            Else
                s4 = "#" + Abs(c).ToString + "/" + h.ToString + "#" + s3
            End If
        End If

        ' Any of the six orders of the three factors can be chosen, so the problem does not always
        ' list them in draw order; the product is the same either way.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = knm1 + "×" + knm2 + "×" + s4
            Case 1
                monst0 = knm1 + "×" + s4 + "×" + knm2
            Case 2
                monst0 = knm2 + "×" + knm1 + "×" + s4
            Case 3
                monst0 = knm2 + "×" + s4 + "×" + knm1
            Case 4
                monst0 = s4 + "×" + knm2 + "×" + knm1
            Case 5
                monst0 = s4 + "×" + knm1 + "×" + knm2
        End Select

        ' The answer is taken from the already reduced factors and reduced again as a whole, which
        ' gives the same lowest-terms fraction that the retry loop tested.
        j = a * b * c
        k = e * f * h
        l = 1
        For i = 1 To 1000 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        d = j / l
        i = k / l
        ' An integer answer drops a coefficient of 1 and writes -1 as a bare minus, so -1 gives
        ' -xyz. A fraction puts its sign outside the # form.
        If (i = 1) Then
            Select Case d
                Case Is < -1
                    knm1 = "" + d.ToString
                Case -1
                    knm1 = "-"
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + d.ToString
            End Select
        Else
            If (d < 0) Then
                knm1 = "-#" + Abs(d).ToString + "/" + i.ToString + "#"
            Else
                knm1 = "#" + Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If

        ' For example, a=-3, e=2, b=5, f=1, c=1, h=4 give -15 over 8, with no common divisor above
        ' 1, so mkota0 is -#15/8#xyz.
        mkota0 = knm1 + s1 + s2 + s3

        '4分割法
        If (e = 1) Then
            ' The working step rebuilds the factors as one fraction. Numerators a, b, c, each
            ' followed by "× ", go above, and denominators e, f, h go below; values that add
            ' nothing are left empty.
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + ")× "
                Case -1
                    knm1 = "(-1)× "
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + a.ToString + "× "
            End Select
            S7 = ""
        Else
            If (a < 0) Then
                knm1 = "(" + a.ToString + ")× "
            Else
                knm1 = "" + a.ToString + "× "
                If (a = 1) Then
                    knm1 = ""
                End If
            End If
            ' e becomes a denominator factor with a trailing "× " because f or h may follow it.
            S7 = e.ToString + "× "
        End If

        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + ")× "
                Case -1
                    knm2 = "(-1)× "
                Case 1
                    knm2 = ""
                Case Is > 1
                    knm2 = "" + b.ToString + "× "
            End Select
            S8 = ""
        Else
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")× "
            Else
                knm2 = "" + b.ToString + "× "
            End If
            If (b = 1) Then
                knm2 = ""
            End If
            S8 = f.ToString + "× "
        End If

        If (h = 1) Then
            Select Case c
                Case Is < -1
                    s4 = "(" + c.ToString + ")× "
                Case -1
                    s4 = "(-1)× "
                Case 1
                    s4 = ""
                Case Is > 1
                    s4 = "" + c.ToString + "× "
            End Select
            S9 = ""
        Else
            If (c < 0) Then
                s4 = "(" + c.ToString + ")× "
            Else
                s4 = "" + c.ToString + "× "
                If (c = 1) Then
                    s4 = ""
                End If
            End If
            ' h is the last denominator factor, so it gets no trailing "× ".
            S9 = h.ToString
        End If

        ' When h contributes nothing, f becomes the last denominator factor and loses its "× ".
        ' This also happens when f is 1, which leaves "1" there.
        If S9 = "" Then
            S8 = f.ToString
        End If

        ' When c adds nothing to the numerator, b is rewritten without its trailing "× ".
        If s4 = "" Then
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")"
            Else
                knm2 = "" + b.ToString
            End If
            If (b = 1) Then
                knm2 = ""
            End If
        End If

        If S9 = "" And S8 = "" Then
            S7 = e.ToString
        End If
        ' For example, a=1, e=2, b=-3, f=1, c=5, h=4 give knm1 "", S7 "2× ", knm2 "(-3)× ", S8 "",
        ' s4 "5× " and S9 "4", so stkota0 is #(-3)× 5× xyz/2× 4#.
        stkota0 = "#" + knm1 + knm2 + s4 + s1 + s2 + s3 + "/" + S7 + S8 + S9 + "#"

        ' When every denominator is 1, the fraction form is replaced by a plain product of the
        ' numerators followed by × and the letters. Here c is written without "× " because it is
        ' the last number.
        If (e = 1) And (f = 1) And (h = 1) Then
            If (c < 0) Then
                s4 = "(" + c.ToString + ")"
            Else
                s4 = "" + c.ToString
            End If

            If (c = 1) Then
                s4 = ""
                If (b < 0) Then
                    knm2 = "(" + b.ToString + ")"
                Else
                    knm2 = "" + b.ToString
                End If

                ' If b and c are both 1, a is written alone, so a coefficient of 1 still shows as
                ' "1" rather than nothing.
                If (b = 1) Then
                    knm2 = ""
                    knm1 = "" + a.ToString
                End If
            End If
            stkota0 = knm1 + knm2 + s4 + "×" + s1 + s2 + s3
        End If

        ' These fields live on the form, so each call overwrites whatever the previous exercise
        ' left in them.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same pipeline as Siki52, but the factors carry s1s2, s2 and s1s3, for example xy, y
    ''' and xz.
    ''' </summary>
    Sub Siki53()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"


        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim s1, s2, s3, s4, knm1, knm2 As String
        knm1 = ""
        knm2 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Dim S7, S8, S9 As String
        S7 = ""
        S8 = ""
        S9 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                s1 = "x"
                s2 = "y"
                s3 = "z"
            Case 8
                s1 = "a"
                s2 = "b"
                s3 = "c"
        End Select
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            h = rnd.Next(1, 10)

            j = a * b * c
            k = e * f * h
            l = 1
            For i = 1 To 1000 Step 1
                If (j Mod i = 0) And (k Mod i = 0) Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop Until (Abs(j) < 100) And (k < 100)

        j = a
        k = e
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        If (e = 1) Then
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + s1 + s2 + ")"
                Case -1
                    knm1 = "(-" + s1 + s2 + ")"
                Case 1
                    knm1 = s1 + s2
                Case Is > 1
                    knm1 = "" + a.ToString + s1 + s2
            End Select
        Else
            If (a < 0) Then
                knm1 = "Í-#" + Abs(a).ToString + "/" + e.ToString + "#" + s1 + s2 + "Ì"
            Else
                knm1 = "#" + Abs(a).ToString + "/" + e.ToString + "#" + s1 + s2
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + s2 + ")"
                Case -1
                    knm2 = "(-" + s2 + ")"
                Case 1
                    knm2 = s2
                Case Is > 1
                    knm2 = "" + b.ToString + s2
            End Select
        Else
            If (b < 0) Then
                knm2 = "Í-#" + Abs(b).ToString + "/" + f.ToString + "#" + s2 + "Ì"
            Else
                knm2 = "#" + Abs(b).ToString + "/" + f.ToString + "#" + s2
            End If
        End If

        j = c
        k = h
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If (h = 1) Then
            Select Case c
                Case Is < -1
                    ' The third factor carries s1 and s3, so x occurs in the first and third
                    ' factors and y in the first and second.
                    s4 = "(" + c.ToString + s1 + s3 + ")"
                Case -1
                    s4 = "(-" + s1 + s3 + ")"
                Case 1
                    s4 = s1 + s3
                Case Is > 1
                    s4 = "" + c.ToString + s1 + s3
            End Select
        Else
            If (c < 0) Then
                s4 = "Í-#" + Abs(c).ToString + "/" + h.ToString + "#" + s1 + s3 + "Ì"
            Else
                s4 = "#" + Abs(c).ToString + "/" + h.ToString + "#" + s1 + s3
            End If
        End If

        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = knm1 + "×" + knm2 + "×" + s4
            Case 1
                monst0 = knm1 + "×" + s4 + "×" + knm2
            Case 2
                monst0 = knm2 + "×" + knm1 + "×" + s4
            Case 3
                monst0 = knm2 + "×" + s4 + "×" + knm1
            Case 4
                monst0 = s4 + "×" + knm2 + "×" + knm1
            Case 5
                monst0 = s4 + "×" + knm1 + "×" + knm2
        End Select

        j = a * b * c
        k = e * f * h
        l = 1
        For i = 1 To 1000 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        d = j / l
        i = k / l
        If (i = 1) Then
            Select Case d
                Case Is < -1
                    knm1 = "" + d.ToString
                Case -1
                    knm1 = "-"
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + d.ToString
            End Select
        Else
            If (d < 0) Then
                knm1 = "-#" + Abs(d).ToString + "/" + i.ToString + "#"
            Else
                knm1 = "#" + Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If

        ' x and y each occur twice in the product and z once, and the answer puts "^" after x and
        ' after y; a coefficient of 6 gives 6x^y^z.
        mkota0 = knm1 + s1 + "^" + s2 + "^" + s3

        If (e = 1) Then
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + ")× "
                Case -1
                    knm1 = "(-1)× "
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + a.ToString + "× "
            End Select
            S7 = ""
        Else
            If (a < 0) Then
                knm1 = "(" + a.ToString + ")× "
            Else
                knm1 = "" + a.ToString + "× "
                If (a = 1) Then
                    knm1 = ""
                End If
            End If
            S7 = e.ToString + "× "
        End If

        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + ")× "
                Case -1
                    knm2 = "(-1)× "
                Case 1
                    knm2 = ""
                Case Is > 1
                    knm2 = "" + b.ToString + "× "
            End Select
            S8 = ""
        Else
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")× "
            Else
                knm2 = "" + b.ToString + "× "
            End If
            If (b = 1) Then
                knm2 = ""
            End If
            S8 = f.ToString + "× "
        End If

        If (h = 1) Then
            Select Case c
                Case Is < -1
                    s4 = "(" + c.ToString + ")× "
                Case -1
                    s4 = "(-1)× "
                Case 1
                    s4 = ""
                Case Is > 1
                    s4 = "" + c.ToString + "× "
            End Select
            S9 = ""
        Else
            If (c < 0) Then
                s4 = "(" + c.ToString + ")× "
            Else
                s4 = "" + c.ToString + "× "
                If (c = 1) Then
                    s4 = ""
                End If
            End If
            S9 = h.ToString
        End If

        If S9 = "" Then
            S8 = f.ToString
        End If

        If s4 = "" Then
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")"
            Else
                knm2 = "" + b.ToString
            End If
            If (b = 1) Then
                knm2 = ""
            End If
        End If

        If S9 = "" And S8 = "" Then
            S7 = e.ToString
        End If


        ' The fraction layout matches Siki52, with the letter part x^y^z written after the
        ' numerator factors.
        stkota0 = "#" + knm1 + knm2 + s4 + s1 + "^" + s2 + "^" + s3 + "/" + S7 + S8 + S9 + "#"

        ' When all denominators are 1, the plain product form is used, with the same rules for
        ' omitting c, b and a as in Siki52.
        If (e = 1) And (f = 1) And (h = 1) Then
            If (e = 1) And (f = 1) And (h = 1) Then

                If (c < 0) Then
                    s4 = "(" + c.ToString + ")"
                Else
                    s4 = "" + c.ToString
                End If

                If (c = 1) Then
                    s4 = ""
                    If (b < 0) Then
                        knm2 = "(" + b.ToString + ")"
                    Else
                        knm2 = "" + b.ToString
                    End If

                    If (b = 1) Then
                        knm2 = ""
                        knm1 = "" + a.ToString
                    End If
                End If

                stkota0 = knm1 + knm2 + s4 + "×" + s1 + "^" + s2 + "^" + s3
            End If
        End If

        stkota1 = mkota0
        stkota2 = ""
    End Sub


    ''' <summary>
    ''' The first factor is squared, and the factors are s1 (squared), s2s3 and s1s3. Both the retry
    ''' loop and the answer therefore use a*a*b*c over e*e*f*h.
    ''' </summary>
    Sub Siki54()
        syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"


        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim s1, s2, s3, s4, knm1, knm2 As String
        knm1 = ""
        knm2 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        Dim S7, S8, S9 As String
        S7 = ""
        S8 = ""
        S9 = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                s1 = "x"
                s2 = "y"
                s3 = "z"
            Case 8
                s1 = "a"
                s2 = "b"
                s3 = "c"
        End Select
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If

            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            h = rnd.Next(1, 10)

            j = a * a * b * c
            k = e * e * f * h
            l = 1
            For i = 1 To 1000 Step 1
                If (j Mod i = 0) And (k Mod i = 0) Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop Until (Abs(j) < 100) And (k < 100)

        j = a
        k = e
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        a = j / l
        e = k / l
        ' The squared factor is always in parentheses, for example (3x)^, so the ^ after it covers
        ' both the coefficient and the letter; a coefficient of 1 gives x^. In the fraction branch
        ' the closing Ì is followed by Ò, in the place where the integer branch puts ^.
        If (e = 1) Then
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + s1 + ")^"
                Case -1
                    knm1 = "(-" + s1 + ")^"
                Case 1
                    knm1 = s1 + "^"
                Case Is > 1
                    knm1 = "(" + a.ToString + s1 + ")^"
            End Select
        Else
            If (a < 0) Then
                knm1 = "Í-#" + Abs(a).ToString + "/" + e.ToString + "#" + s1 + "ÌÒ"
            Else
                knm1 = "Í#" + Abs(a).ToString + "/" + e.ToString + "#" + s1 + "ÌÒ"
            End If
        End If

        j = b
        k = f
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' The second factor carries two letters, s2 and s3.
        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + s2 + s3 + ")"
                Case -1
                    knm2 = "(-" + s2 + s3 + ")"
                Case 1
                    knm2 = s2 + s3
                Case Is > 1
                    knm2 = "" + b.ToString + s2 + s3
            End Select
        Else
            If (b < 0) Then
                knm2 = "Í-#" + Abs(b).ToString + "/" + f.ToString + "#" + s2 + s3 + "Ì"
            Else
                knm2 = "#" + Abs(b).ToString + "/" + f.ToString + "#" + s2 + s3
            End If
        End If

        j = c
        k = h
        l = 1
        For i = 1 To 10 Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        If (h = 1) Then
            Select Case c
                Case Is < -1
                    s4 = "(" + c.ToString + s1 + s3 + ")"
                Case -1
                    s4 = "(-" + s1 + s3 + ")"
                Case 1
                    s4 = s1 + s3
                Case Is > 1
                    s4 = "" + c.ToString + s1 + s3
            End Select
        Else
            If (c < 0) Then
                s4 = "Í-#" + Abs(c).ToString + "/" + h.ToString + "#" + s1 + s3 + "Ì"
            Else
                s4 = "#" + Abs(c).ToString + "/" + h.ToString + "#" + s1 + s3
            End If
        End If

        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = knm1 + "×" + knm2 + "×" + s4
            Case 1
                monst0 = knm1 + "×" + s4 + "×" + knm2
            Case 2
                monst0 = knm2 + "×" + knm1 + "×" + s4
            Case 3
                monst0 = knm2 + "×" + s4 + "×" + knm1
            Case 4
                monst0 = s4 + "×" + knm2 + "×" + knm1
            Case 5
                monst0 = s4 + "×" + knm1 + "×" + knm2
        End Select

        j = a * a * b * c
        k = e * e * f * h
        l = 1
        ' The search bound here is k, which covers every common divisor of the squared product. k
        ' is at least 1, so the loop always runs and l ends as the greatest common divisor.
        For i = 1 To k Step 1
            If (j Mod i = 0) And (k Mod i = 0) Then
                l = i
            End If
        Next
        d = j / l
        i = k / l
        If (i = 1) Then
            Select Case d
                Case Is < -1
                    knm1 = "" + d.ToString
                Case -1
                    knm1 = "-"
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + d.ToString
            End Select
        Else
            If (d < 0) Then
                knm1 = "-#" + Abs(d).ToString + "/" + i.ToString + "#"
            Else
                knm1 = "#" + Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If


        ' x occurs three times (twice from the squared factor and once from the third), y once and
        ' z twice. The answer marks x with "~" and z with "^", for example 6x~yz^.
        mkota0 = knm1 + s1 + "~" + s2 + s3 + "^"

        ' In the working step a's coefficient carries "^" because it is squared, and so does e in
        ' the denominator.
        If (e = 1) Then
            Select Case a
                Case Is < -1
                    knm1 = "(" + a.ToString + ")^× "
                Case -1
                    knm1 = "(-1)^× "
                Case 1
                    knm1 = ""
                Case Is > 1
                    knm1 = "" + a.ToString + "^× "
            End Select
            S7 = ""
        Else
            If (a < 0) Then
                knm1 = "(" + a.ToString + ")^× "
            Else
                knm1 = "" + a.ToString + "^× "
                If (a = 1) Then
                    knm1 = ""
                End If
            End If
            S7 = e.ToString + "^× "
        End If

        If (f = 1) Then
            Select Case b
                Case Is < -1
                    knm2 = "(" + b.ToString + ")× "
                Case -1
                    knm2 = "(-1)× "
                Case 1
                    knm2 = ""
                Case Is > 1
                    knm2 = "" + b.ToString + "× "
            End Select
            S8 = ""
        Else
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")× "
            Else
                knm2 = "" + b.ToString + "× "
            End If
            If (b = 1) Then
                knm2 = ""
            End If
            S8 = f.ToString + "× "
        End If

        ' The letters now sit outside the fraction, so c is the last numerator factor and gets no
        ' "× ".
        If (h = 1) Then
            Select Case c
                Case Is < -1
                    s4 = "(" + c.ToString + ")"
                Case -1
                    s4 = "(-1)"
                Case 1
                    s4 = ""
                Case Is > 1
                    s4 = "" + c.ToString
            End Select
            S9 = ""
        Else
            If (c < 0) Then
                s4 = "(" + c.ToString + ")"
            Else
                s4 = "" + c.ToString
                If (c = 1) Then
                    s4 = ""
                End If
            End If
            S9 = h.ToString
        End If

        ' When h adds nothing, f becomes the last denominator factor; unlike in Siki52, an f of 1
        ' is dropped entirely here.
        If S9 = "" Then
            S8 = f.ToString
            If (f = 1) Then
                S8 = ""
            End If
        End If

        If s4 = "" Then
            If (b < 0) Then
                knm2 = "(" + b.ToString + ")"
            Else
                knm2 = "" + b.ToString
            End If
            If (b = 1) Then
                knm2 = ""
            End If
        End If
        ' When b and c are both 1, knm1 ends the numerator, so it loses its "× "; an a of 1 is
        ' written as "1" so that the numerator is never empty.
        If s4 = "" And knm2 = "" Then
            knm1 = knm1.Replace("× ", "")
            If (a = 1) Then
                knm1 = "1"
            End If
        End If

        ' If only e is left in the denominator, it loses its "× " but keeps its "^", and an e of 1
        ' becomes "1".
        If S9 = "" And S8 = "" Then
            S7 = e.ToString + "^"
            If (e = 1) Then
                S7 = "1"
            End If
        End If


        ' For example, a=-2, e=1, b=3, f=2, c=1, h=1 give stkota0 #(-2)^× 3/2#×x~yz^, while mkota0
        ' is 6x~yz^ (4×3×1 over 2).
        stkota0 = "#" + knm1 + knm2 + s4 + "/" + S7 + S8 + S9 + "#" + "×" + s1 + "~" + s2 + s3 + "^"

        ' When all denominators are 1, the # wrapper and the denominator are dropped, and only the
        ' numerator product precedes × and the letters.
        If (e = 1) And (f = 1) And (h = 1) Then
            stkota0 = knm1 + knm2 + s4 + "×" + s1 + "~" + s2 + s3 + "^"
        End If

        ' As in the other two routines, stkota1 repeats the answer and stkota2 is cleared.
        stkota1 = mkota0
        stkota2 = ""
    End Sub


End Class
