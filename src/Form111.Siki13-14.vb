' Generates random practice problems that add or subtract two fractions whose numerators are
' linear in two letters, and stores the problem text, worked steps and answer in the form's string
' fields monst0, stkota0, stkota1, stkota2 and mkota0. Both routines call syoki, set miti(1) to 1
' and the instruction in monst(0), pick a letter pair, then draw (ax+by)/c and (dx+ey)/f with
' small random coefficients, each fraction reduced by its largest common divisor. Siki13 works the
' sum as one fraction over the common denominator l from Smallbai, while Siki14 splits it into one
' coefficient per term and answers with a separate fraction per letter. In every string a fraction
' is marked as #numerator/denominator#.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds one problem (ax+by)/c ± (dx+ey)/|f| and its working; the sign shown between the
    ''' fractions comes from the sign of f, and every result field is overwritten on each call.
    ''' </summary>
    Public Sub Siki13()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim h, i, j, k As Integer
        Dim l As Integer

        ' a0 and b0 hold the text of the first numerator's two terms, c0 its denominator, a1 and
        ' b1 the second numerator's terms; they are rebuilt later for the step strings.
        Dim a0, b0, c0 As String
        a0 = ""
        b0 = ""
        c0 = ""
        Dim a1, b1, c1, d1 As String
        Dim x As String = ""
        d1 = ""
        Dim y, z As String
        y = ""
        z = ""
        a1 = ""
        b1 = ""
        c1 = ""

        ' lm chooses the letters: 0 to 7 (eight chances in ten) give x and y, 8 gives a and b, 9
        ' gives the pair "x^" and "x"; the first letter goes into x and the second into z.
        Dim lm As Integer = rnd.Next(0, 10)
        If lm >= 0 AndAlso lm <= 7 Then
            x = "x"
            z = "y"
        ElseIf lm = 8 Then
            x = "a"
            z = "b"
        ElseIf lm = 9 Then
            x = "x^"
            z = "x"
        End If

        ' Redraws the first fraction until its denominator stays above 1 after reduction; a and b
        ' come from ±1..±9 and c from 2..9, so none of them is ever zero.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(2, 10)

            h = a
            i = b
            j = c
            k = 1

            ' Keeps the largest cnt up to 10 that divides all three values; since each magnitude
            ' is at most 9 this is their full common divisor, and Mod of a negative exact multiple
            ' is still 0. Example: a=4, b=-6, c=2 gives k=2 and 2,-3,1, so the loop draws again;
            ' a=3, b=6, c=9 gives 1,2,3.
            For cnt As Integer = 1 To 10
                If (h Mod cnt = 0) And (j Mod cnt = 0) And (i Mod cnt = 0) Then
                    k = cnt
                End If
            Next

            ' k divides each value exactly, so storing the Double quotient back into an Integer
            ' loses nothing.
            h = h / k
            i = i / k
            j = j / k
        Loop Until j <> 1


        a = h
        b = i
        c = j

        ' The first term carries no leading plus, and a coefficient of ±1 is written as just the
        ' sign and letter; no zero case is needed because a stays nonzero.
        Select Case a
            Case Is < -1
                a0 = a.ToString + x
            Case -1
                a0 = "-" + x
            Case 1
                a0 = x
            Case Is > 1
                a0 = a.ToString + x
        End Select


        ' b follows the first term, so a positive value needs an explicit "+".
        Select Case b
            Case Is < -1
                b0 = b.ToString + z
            Case -1
                b0 = "-" + z
            Case 1
                b0 = "+" + z
            Case Is > 1
                b0 = "+" + b.ToString + z
        End Select


        c0 = c.ToString

        ' The second fraction is never redrawn, so after reduction f can become ±1 (d=2, e=4, f=-2
        ' gives 1,2,-1); the four f branches below cover each case.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If

        h = d
        i = e
        j = f
        k = 1

        For cnt As Integer = 1 To 10
            If (h Mod cnt = 0) And (j Mod cnt = 0) And (i Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        i = i / k
        j = j / k

        ' k is always positive, so f keeps its sign, and that sign later decides whether the
        ' problem shows + or -.
        d = h
        e = i
        f = j

        Select Case d
            Case Is < -1
                a1 = d.ToString + x
            Case -1
                a1 = "-" + x
            Case 1
                a1 = x
            Case Is > 1
                a1 = d.ToString + x
        End Select

        Select Case e
            Case Is < -1
                b1 = e.ToString + z
            Case -1
                b1 = "-" + z
            Case 1
                b1 = "+" + z
            Case Is > 1
                b1 = "+" + e.ToString + z
        End Select

        ' l is used as the common denominator in the step strings; l/c and l/|f| are the factors
        ' by which each numerator is scaled.
        l = Smallbai(c, Math.Abs(f))

        ' Negative f is shown as subtracting (dx+ey)/|f|. stkota0 writes each bracket with its
        ' scaling factor, and the Ifs below drop a factor of 1; when c equals |f| both factors are
        ' 1 and the last If decides the text.
        If f < -1 Then
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "-" + "#" + a1 + b1 + "/" + Math.Abs(f).ToString + "#"

            stkota0 = "#" + (l / c).ToString + "(" + a0 + b0 + ")" + "-" + (l / Math.Abs(f)).ToString + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"

            If (l / c) = 1 Then
                stkota0 = "#" + "(" + a0 + b0 + ")" + "-" + (l / Math.Abs(f)).ToString + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If

            If (l / Math.Abs(f)) = 1 Then
                stkota0 = "#" + (l / c).ToString + "(" + a0 + b0 + ")" + "-" + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If

            If c = Math.Abs(f) Then
                stkota0 = "#" + "(" + a0 + b0 + ")" + "-" + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If


            ' Rebuilds the first numerator's terms with coefficients multiplied by l/c; Select
            ' Case compares the Double product, and a whole-valued Double prints without a decimal
            ' point.
            Select Case (l / c) * a
                Case Is < -1
                    a0 = ((l / c) * a).ToString + x
                Case -1
                    a0 = "-" + x
                Case 1
                    a0 = x
                Case Is > 1
                    a0 = ((l / c) * a).ToString + x
            End Select
            Select Case (l / c) * b
                Case Is < -1
                    b0 = ((l / c) * b).ToString + z
                Case -1
                    b0 = "-" + z
                Case 1
                    b0 = "+" + z
                Case Is > 1
                    b0 = "+" + ((l / c) * b).ToString + z

            End Select

            ' Distributing the minus flips each sign of the second numerator: a scaled coefficient
            ' of -6 becomes "+6x" and one of 1 becomes "-x"; both terms always carry a sign
            ' because they follow the first numerator.
            Select Case (l / Math.Abs(f)) * d
                Case Is < -1
                    a1 = "+" + (Math.Abs((l / Math.Abs(f)) * d)).ToString + x
                Case -1
                    a1 = "+" + x
                Case 1
                    a1 = "-" + x
                Case Is > 1
                    a1 = "-" + (Math.Abs((l / Math.Abs(f)) * d)).ToString + x
            End Select
            Select Case (l / Math.Abs(f)) * e
                Case Is < -1
                    b1 = "+" + (Math.Abs((l / Math.Abs(f)) * e)).ToString + z
                Case -1
                    b1 = "+" + z
                Case 1
                    b1 = "-" + z
                Case Is > 1
                    b1 = "-" + (Math.Abs((l / Math.Abs(f)) * e)).ToString + z
            End Select

            ' stkota1 is the single expanded numerator over l, before like terms are combined.
            stkota1 = "#" + a0 + b0 + a1 + b1 + "/" + l.ToString + "#"

        ElseIf f = -1 Then
            ' With f = -1 the second part has no denominator, so it appears in brackets, and
            ' stkota0 puts everything over c with the bracket multiplied by c.
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "-" + "(" + a1 + b1 + ")"
            stkota0 = "#" + a0 + b0 + "-" + c0 + "(" + a1 + b1 + ")" + "/" + c0 + "#"


            ' The bracket times c, with the subtraction's sign folded in: c=3 and d=2 give c*d=6
            ' and the text "-6x".
            Select Case c * d
                Case Is < -1
                    a1 = "+" & Math.Abs(c * d).ToString + x
                Case -1
                    a1 = "+" + x
                Case 1
                    a1 = "-" + x
                Case Is > 1
                    a1 = "-" & Math.Abs(c * d).ToString + x
            End Select
            Select Case c * e
                Case Is < -1
                    b1 = "+" & Math.Abs(c * e).ToString + z
                Case -1
                    b1 = "+" + z
                Case 1
                    b1 = "-" + z
                Case Is > 1
                    b1 = "-" & Math.Abs(c * e).ToString + z
            End Select
            stkota1 = "#" + a0 + b0 + a1 + b1 + "/" + c0 + "#"
        ElseIf f = 1 Then
            ' Same layout as the f = -1 case, but the bracket's signs are kept: c=3 and d=2 give
            ' "+6x".
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "+" + "(" + a1 + b1 + ")"
            stkota0 = "#" + a0 + b0 + "+" + c0 + "(" + a1 + b1 + ")" + "/" + c0 + "#"


            Select Case c * d
                Case Is < -1
                    a1 = "-" & Math.Abs(c * d).ToString + x
                Case -1
                    a1 = "-" + x
                Case 1
                    a1 = "+" + x
                Case Is > 1
                    a1 = "+" & Math.Abs(c * d).ToString + x
            End Select
            Select Case c * e
                Case Is < -1
                    b1 = "-" & Math.Abs(c * e).ToString + z
                Case -1
                    b1 = "-" + z
                Case 1
                    b1 = "+" + z
                Case Is > 1
                    b1 = "+" & Math.Abs(c * e).ToString + z
            End Select

            stkota1 = "#" + a0 + b0 + a1 + b1 + "/" + c0 + "#"

        ElseIf f > 1 Then
            ' Mirrors the f < -1 branch for addition, so the second numerator's scaled terms keep
            ' their own signs.
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "+" + "#" + a1 + b1 + "/" + Math.Abs(f).ToString + "#"

            stkota0 = "#" + (l / c).ToString + "(" + a0 + b0 + ")" + "+" + (l / Math.Abs(f)).ToString + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"

            If (l / c) = 1 Then
                stkota0 = "#" + "(" + a0 + b0 + ")" + "+" + (l / Math.Abs(f)).ToString + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If

            If (l / Math.Abs(f)) = 1 Then
                stkota0 = "#" + (l / c).ToString + "(" + a0 + b0 + ")" + "+" + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If

            If c = Math.Abs(f) Then
                stkota0 = "#" + "(" + a0 + b0 + ")" + "+" + "(" + a1 + b1 + ")" + "/" + l.ToString + "#"
            End If



            Select Case (l / c) * a
                Case Is < -1
                    a0 = ((l / c) * a).ToString + x
                Case -1
                    a0 = "-" + x
                Case 1
                    a0 = x
                Case Is > 1
                    a0 = ((l / c) * a).ToString + x
            End Select
            Select Case (l / c) * b
                Case Is < -1
                    b0 = ((l / c) * b).ToString + z
                Case -1
                    b0 = "-" + z
                Case 1
                    b0 = "+" + z
                Case Is > 1
                    b0 = "+" + ((l / c) * b).ToString + z

            End Select

            Select Case (l / Math.Abs(f)) * d
                Case Is < -1
                    a1 = "-" + (Math.Abs((l / Math.Abs(f)) * d)).ToString + x
                Case -1
                    a1 = "-" + x
                Case 1
                    a1 = "+" + x
                Case Is > 1
                    a1 = "+" + (Math.Abs((l / Math.Abs(f)) * d)).ToString + x
            End Select
            Select Case (l / Math.Abs(f)) * e
                Case Is < -1
                    b1 = "-" + (Math.Abs((l / Math.Abs(f)) * e)).ToString + z
                Case -1
                    b1 = "-" + z
                Case 1
                    b1 = "+" + z
                Case Is > 1
                    b1 = "+" + (Math.Abs((l / Math.Abs(f)) * e)).ToString + z
            End Select

            stkota1 = "#" + a0 + b0 + a1 + b1 + "/" + l.ToString + "#"

        End If

        ' Cross-multiplies the original fractions: x coefficient a*f + d*c and y coefficient b*f +
        ' e*c over c*f; because f carries its sign this also covers subtraction. Example: (x+2y)/3
        ' + (x-y)/2 gives h=5, i=1, j=6.
        h = a * f + d * c
        i = b * f + e * c
        j = c * f

        ' Moves the sign into the numerator so the displayed denominator is positive.
        If j < 0 Then
            h = -1 * h
            i = -1 * i
            j = -1 * j
        End If

        k = 1

        ' The limit 100 covers |c*f|, which is at most 81. When h and i are both 0 every cnt
        ' divides them, so k ends as j itself and j becomes 1.
        For cnt As Integer = 1 To 100
            If (h Mod cnt = 0) And (j Mod cnt = 0) And (i Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        i = i / k
        j = j / k


        ' d1 is the text of the first letter's term; a zero coefficient leaves it empty so the
        ' next step can tell whether the second term leads.
        Select Case h
            Case Is < -1
                d1 = h.ToString + x
            Case -1
                d1 = "-" + x
            Case 0
                d1 = ""
            Case 1
                d1 = x
            Case Is > 1
                d1 = h.ToString + x
        End Select

        ' The second term gets a "+" only when a first term precedes it, and if both coefficients
        ' are zero the answer is "0"; the example above gives "5x+y".
        Select Case i
            Case Is < -1
                mkota0 = d1 + i.ToString + z
            Case -1
                mkota0 = d1 + "-" + z
            Case 0
                If d1 = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = d1
                End If
            Case 1
                If d1 = "" Then
                    mkota0 = z
                Else
                    mkota0 = d1 + "+" + z
                End If
            Case Is > 1
                If d1 = "" Then
                    mkota0 = i.ToString + z
                Else
                    mkota0 = d1 + "+" + i.ToString + z
                End If
        End Select

        ' An integer denominator leaves the answer as it is; otherwise the whole numerator is
        ' wrapped over j, e.g. "#5x+y/6#".
        If j = 1 Then
            If mkota0 = "" Then
                mkota0 = "0"
            Else
                mkota0 = mkota0
            End If
        Else
            If mkota0 = "0" Then
                mkota0 = "0"
            Else
                If mkota0 = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = "#" + mkota0 + "/" + j.ToString + "#"
                End If
            End If

            ' When one letter cancels out, the single remaining term is rewritten as a fraction
            ' coefficient times its letter: h=0, i=-2, j=3 gives "-#2/3#y".
            If h = 0 Then
                Select Case i
                    Case Is < 0
                        mkota0 = "-#" + Math.Abs(i).ToString + "/" + j.ToString + "#" + z
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" + Math.Abs(i).ToString + "/" + j.ToString + "#" + z
                End Select
            End If

            If i = 0 Then
                Select Case h
                    Case Is < 0
                        mkota0 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
                End Select
            End If
        End If

        ' stkota2 holds the same final answer as mkota0.
        stkota2 = mkota0


    End Sub

    ''' <summary>
    ''' Builds the same kind of problem as Siki13 but works it term by term: stkota0 splits each
    ''' fraction into one signed fraction coefficient per term, stkota1 puts like terms over shared
    ''' denominators, and the answer gives each letter its own reduced coefficient.
    ''' </summary>
    Public Sub Siki14()
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f As Integer
        Dim h, i, j, k As Integer
        Dim l, m, n, o, p, q, r As Integer

        Dim s, t, u As Integer

        Dim a0, b0, c0 As String
        a0 = ""
        b0 = ""
        c0 = ""
        Dim a1, b1, c1, d1 As String
        Dim x As String = ""
        d1 = ""
        Dim y, z As String
        y = ""
        z = ""
        a1 = ""
        b1 = ""
        c1 = ""

        Dim lm As Integer = rnd.Next(0, 10)
        If lm >= 0 AndAlso lm <= 7 Then
            x = "x"
            z = "y"
        ElseIf lm = 8 Then
            x = "a"
            z = "b"
        ElseIf lm = 9 Then
            x = "x^"
            z = "x"
        End If

        ' Same draw and joint reduction as in Siki13, again repeated until the first denominator
        ' is above 1.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            c = rnd.Next(2, 10)

            h = a
            i = b
            j = c
            k = 1

            For cnt As Integer = 1 To 10
                If (h Mod cnt = 0) And (j Mod cnt = 0) And (i Mod cnt = 0) Then
                    k = cnt
                End If
            Next

            h = h / k
            i = i / k
            j = j / k
        Loop Until j <> 1


        a = h
        b = i
        c = j

        Select Case a
            Case Is < -1
                a0 = a.ToString + x
            Case -1
                a0 = "-" + x
            Case 1
                a0 = x
            Case Is > 1
                a0 = a.ToString + x
        End Select


        Select Case b
            Case Is < -1
                b0 = b.ToString + z
            Case -1
                b0 = "-" + z
            Case 1
                b0 = "+" + z
            Case Is > 1
                b0 = "+" + b.ToString + z
        End Select

        c0 = c.ToString

        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If

        h = d
        i = e
        j = f
        k = 1

        For cnt As Integer = 1 To 10
            If (h Mod cnt = 0) And (j Mod cnt = 0) And (i Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        i = i / k
        j = j / k

        d = h
        e = i
        f = j

        Select Case d
            Case Is < -1
                a1 = d.ToString + x
            Case -1
                a1 = "-" + x
            Case 1
                a1 = x
            Case Is > 1
                a1 = d.ToString + x
        End Select

        Select Case e
            Case Is < -1
                b1 = e.ToString + z
            Case -1
                b1 = "-" + z
            Case 1
                b1 = "+" + z
            Case Is > 1
                b1 = "+" + e.ToString + z
        End Select

        ' Only the problem text branches on f here; the working below handles f's sign
        ' arithmetically.
        If f < -1 Then
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "-" + "#" + a1 + b1 + "/" + Math.Abs(f).ToString + "#"
        ElseIf f = -1 Then
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "-" + "(" + a1 + b1 + ")"
        ElseIf f = 1 Then
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "+" + "(" + a1 + b1 + ")"

        ElseIf f > 1 Then
            monst0 = "#" + a0 + b0 + "/" + c0 + "#" + "+" + "#" + a1 + b1 + "/" + Math.Abs(f).ToString + "#"
        End If

        ' The answer is assembled from mkota0 and d1 piece by piece, so both start empty.
        mkota0 = ""
        d1 = ""

        ' The first letter's coefficient of the sum, (a*f + d*c)/(c*f), reduced on its own,
        ' independently of the other coefficient. For (x+2y)/3 + (x-y)/2 this gives h=5, j=6 and
        ' the text "#5/6#x".
        h = a * f + d * c
        j = c * f

        If j < 0 Then
            h = -1 * h
            j = -1 * j
        End If

        k = 1

        For cnt As Integer = 1 To 100
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k

        ' A zero numerator is divisible by every cnt, so k becomes j (at most 81) and j ends at 1;
        ' zero is therefore handled in this branch and leaves d1 empty.
        If j = 1 Then
            Select Case h
                Case Is < -1
                    d1 = h.ToString + x
                Case -1
                    d1 = "-" + x
                Case 0
                    d1 = ""
                Case 1
                    d1 = x
                Case Is > 1
                    d1 = h.ToString + x
            End Select
        Else
            Select Case h
                Case Is < 0
                    d1 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
                Case 0
                    d1 = ""
                Case Is > 0
                    d1 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
            End Select

        End If

        ' The second letter's coefficient (b*f + e*c)/(c*f), reduced the same way and appended to
        ' d1; for the example h=1 and j=6, so the answer becomes "#5/6#x+#1/6#y".
        h = b * f + e * c
        j = c * f

        If j < 0 Then
            h = -1 * h
            j = -1 * j
        End If

        k = 1

        For cnt As Integer = 1 To 100
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k

        If j = 1 Then
            Select Case h
                Case Is < -1
                    mkota0 = d1 + h.ToString + z
                Case -1
                    mkota0 = d1 + "-" + z
                Case 0
                    If d1 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = d1
                    End If
                Case 1
                    If d1 = "" Then
                        mkota0 = z
                    Else
                        mkota0 = d1 + "+" + z
                    End If
                Case Is > 1
                    If d1 = "" Then
                        mkota0 = h.ToString + z
                    Else
                        mkota0 = d1 + "+" + h.ToString + z
                    End If
            End Select
        Else
            Select Case h
                Case Is < 0
                    mkota0 = d1 + "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = d1
                    End If
                Case Is > 0
                    ' A positive fraction gets a "+" only when a first-letter term precedes it.
                    mkota0 = d1 + If(d1 = "", "#", "+#") + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
            End Select
        End If


        ' Reduces a/c alone, which can cancel further than the joint reduction: a=2, b=3, c=4
        ' share no divisor, yet a/c becomes 1/2. t and m keep this numerator and denominator for
        ' stkota1, as n and o do for b/c below; the limit 20 exceeds any value here.
        h = a
        j = c
        k = 1
        For cnt As Integer = 1 To 20
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k
        t = h
        m = j
        If j = 1 Then
            Select Case h
                Case Is < -1
                    a0 = h.ToString + x
                Case -1
                    a0 = "-" + x
                Case 1
                    a0 = x
                Case Is > 1
                    a0 = h.ToString + x
            End Select
        Else
            ' The sign sits outside the fraction, and as the first term it gets no "+".
            If h < 0 Then
                a0 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
            Else
                a0 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
            End If
        End If

        h = b
        j = c
        k = 1
        For cnt As Integer = 1 To 20
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k
        n = h
        o = j
        If j = 1 Then
            Select Case h
                Case Is < -1
                    b0 = h.ToString + z
                Case -1
                    b0 = "-" + z
                Case 1
                    b0 = "+" + z
                Case Is > 1
                    b0 = "+" + h.ToString + z
            End Select
        Else
            If h < 0 Then
                b0 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
            Else
                b0 = "+#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
            End If
        End If

        ' The sign of f is moved into the numerator so each second-fraction denominator is |f|:
        ' f=-2 and d=1 give h=-1, j=2, shown as "-#1/2#x".
        If f < 0 Then
            h = -1 * d
            j = Math.Abs(f)
        Else
            h = d
            j = Math.Abs(f)
        End If

        k = 1
        For cnt As Integer = 1 To 20
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k

        ' p and q keep the second x coefficient after cancelling, as r and s below keep the y
        ' coefficient.
        p = h
        q = j

        ' Terms of the second fraction always follow earlier terms, so every form written here
        ' carries a sign.
        If j = 1 Then
            Select Case h
                Case Is < -1
                    a1 = h.ToString + x
                Case -1
                    a1 = "-" + x
                Case 1
                    a1 = "+" + x
                Case Is > 1
                    a1 = "+" + h.ToString + x
            End Select
        Else
            If h < 0 Then
                a1 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
            Else
                a1 = "+#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + x
            End If
        End If

        If f < 0 Then
            h = -1 * e
            j = Math.Abs(f)
        Else
            h = e
            j = Math.Abs(f)
        End If

        k = 1
        For cnt As Integer = 1 To 20
            If (h Mod cnt = 0) And (j Mod cnt = 0) Then
                k = cnt
            End If
        Next

        h = h / k
        j = j / k

        r = h
        s = j

        If j = 1 Then
            Select Case h
                Case Is < -1
                    b1 = h.ToString + z
                Case -1
                    b1 = "-" + z
                Case 1
                    b1 = "+" + z
                Case Is > 1
                    b1 = "+" + h.ToString + z
            End Select
        Else
            If h < 0 Then
                b1 = "-#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
            Else
                b1 = "+#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + z
            End If
        End If


        ' stkota0 lists the four terms in their original order; for the example it is
        ' "#1/3#x+#2/3#y+#1/2#x-#1/2#y".
        stkota0 = a0 + b0 + a1 + b1

        ' l is the shared denominator for the two first-letter terms; each numerator is scaled by
        ' l over its own denominator and always written in fraction form, even when a denominator
        ' is 1.
        l = Smallbai(m, q)

        If (l / m) * t < 0 Then
            a0 = "-#" + Math.Abs((l / m) * t).ToString + "/" + l.ToString + "#" + x
        Else
            a0 = "#" + Math.Abs((l / m) * t).ToString + "/" + l.ToString + "#" + x
        End If
        If (l / q) * p < 0 Then
            a1 = "-#" + Math.Abs((l / q) * p).ToString + "/" + l.ToString + "#" + x
        Else
            a1 = "+#" + Math.Abs((l / q) * p).ToString + "/" + l.ToString + "#" + x
        End If


        ' Same for the second letter's terms over denominators o and s; b0 now gets a leading sign
        ' because it follows the first-letter terms.
        l = Smallbai(o, s)

        If (l / o) * n < 0 Then
            b0 = "-#" + Math.Abs((l / o) * n).ToString + "/" + l.ToString + "#" + z
        Else
            b0 = "+#" + Math.Abs((l / o) * n).ToString + "/" + l.ToString + "#" + z
        End If
        If (l / s) * r < 0 Then
            b1 = "-#" + Math.Abs((l / s) * r).ToString + "/" + l.ToString + "#" + z
        Else
            b1 = "+#" + Math.Abs((l / s) * r).ToString + "/" + l.ToString + "#" + z
        End If

        ' stkota1 groups the first letter's terms before the second's, e.g.
        ' "#2/6#x+#3/6#x+#4/6#y-#3/6#y" when l is 6.
        stkota1 = a0 + a1 + b0 + b1

        ' stkota2 takes the answer built earlier from the per-letter coefficients.
        stkota2 = mkota0

    End Sub

End Class
