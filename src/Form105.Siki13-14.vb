' Builds random practice problems that add or subtract two algebraic fractions of the form
' (p·first letter + q·second letter)/denominator, and stores the problem text and its worked steps
' in shared fields of the form. Both routines call syoki(), set entries in miti and monst, draw
' coefficients from rnd, reduce each fraction by the largest common divisor found by trial
' division, and render strings in which a fraction is wrapped in '#' markers with '/' between
' numerator and denominator. Siki13 works over a common denominator: monst0 holds the problem,
' stkota0 and stkota1 the scaled and expanded numerators, and stkota2 the reduced answer. Siki14
' instead splits each fraction into one coefficient fraction per letter, so stkota0 lists the
' split terms, stkota1 groups like terms over shared denominators, and stkota2 holds the
' per-letter answer. Both use the value l from Smallbai as the shared denominator of a step and
' also leave the answer in mkota0.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    Sub Siki13()


        syoki()


        miti(1) = 1
        miti(10) = 4


        monst(0) = "次の計算をしなさい。"


        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim memo1, memo2, memo3, memo4, memo5 As String
        Dim s, t, sum1, sum2, sum3 As String

        memo1 = ""
        memo2 = ""
        memo3 = ""
        memo4 = ""
        memo5 = ""

        t = ""

        s = ""
        sum1 = ""
        sum2 = ""
        sum3 = ""


        ' Picks the letter pair: values 0 to 7 give x and y (eight chances in ten), 8 gives a and
        ' b, and 9 gives "x^" followed by x. Every later term places its coefficient directly in
        ' front of these strings.
        Select Case rnd.Next(0, 10)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                s = "x"
                sum1 = "y"
            Case 8
                s = "a"
                sum1 = "b"
            Case 9
                s = "x^"
                sum1 = "x"

        End Select


        ' Redraws the first fraction until its reduced denominator is not 1, so the problem always
        ' starts with a real fraction. a and b are 1 to 9 with a random sign, and c is 2 to 9.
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
            '約分

            h = a
            i = b
            j = c


            ' k ends as the largest n from 1 to 10 that divides all three values, which is their
            ' greatest common divisor because c is at most 9. For example, a = 4, b = -6, c = 8
            ' gives k = 2, and the fraction becomes 2, -3, 4. The division by k is exact, so
            ' storing back into Integer loses nothing.
            k = 1

            For n As Integer = 1 To 10
                If h Mod n = 0 And j Mod n = 0 And i Mod n = 0 Then
                    k = n

                End If

            Next

            h = h / k
            i = i / k
            j = j / k

        Loop Until j <> 1

        '約分おわり
        'かけられる式
        a = h
        b = i
        c = j
        ' memo1 is the leading term, so a positive coefficient gets no sign, and ±1 is shown as
        ' the bare letter, with "-" for -1.
        Select Case a
            Case Is < -1
                memo1 = a.ToString + s
            Case -1
                memo1 = "-" + s
            Case 1
                memo1 = s
            Case Is > 1
                memo1 = a.ToString + s

        End Select

        ' memo2 always follows memo1, so it always carries an explicit sign, with "+" added for
        ' positive values.
        Select Case b
            Case Is < -1
                memo2 = b.ToString + sum1
            Case -1
                memo2 = "-" + sum1
            Case 1
                memo2 = "+" + sum1
            Case Is > 1
                memo2 = "+" + b.ToString + sum1
        End Select
        memo3 = c.ToString

        '係数

        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If

        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If

        ' The second fraction takes d and e from ±1..9 and f from ±2..9, and the sign of f becomes
        ' the operator between the fractions. This fraction is not redrawn, so reduction can leave
        ' f at 1 or -1. For example, d = 2, e = 4, f = -2 reduces to 1, 2, -1, and those cases are
        ' rendered without a denominator.
        f = rnd.Next(2, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If


        h = d
        i = e
        j = f


        ' Same divisor search as for the first fraction. Negative values need no special care,
        ' because a negative value Mod n is zero exactly when n divides it.
        k = 1

        For na As Integer = 1 To 10
            If h Mod na = 0 And j Mod na = 0 And i Mod na = 0 Then
                k = na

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
                memo4 = d.ToString + s
            Case -1
                memo4 = "-" + s
            Case 1
                memo4 = s
            Case Is > 1
                memo4 = d.ToString + s

        End Select

        Select Case e
            Case Is < -1
                memo5 = e.ToString + sum1
            Case -1
                memo5 = "-" + sum1
            Case 1
                memo5 = "+" + sum1
            Case Is > 1
                memo5 = "+" + e.ToString + sum1

        End Select

        ' l becomes the denominator of the rewritten steps, and l / c and l / |f| are the factors
        ' that scale each numerator. These are floating divisions shown through ToString.
        l = Smallbai(c, Math.Abs(f))

        ' The branch on f picks both the operator and the layout. Below -1 or above 1, the second
        ' fraction keeps its denominator |f| and is subtracted or added. At -1 or 1, it appears as
        ' a bracketed whole expression.
        Select Case f

            Case Is < -1

                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "-" + "#" + memo4 + memo5 + "/" + Math.Abs(f).ToString + "#"

                ' stkota0 writes both numerators in brackets, each multiplied by its scaling
                ' factor, over l. The checks that follow drop any factor of 1, and when c equals
                ' |f| both factors are 1, so neither is shown.
                stkota0 = "#" + (l / c).ToString + "(" + memo1 + memo2 + ")" + "-" + (l / Math.Abs(f)).ToString + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                If (l / c) = 1 Then
                    stkota0 = "#" + "(" + memo1 + memo2 + ")" + "-" + (l / Math.Abs(f)).ToString + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If
                If (l / Math.Abs(f)) = 1 Then
                    stkota0 = "#" + (l / c).ToString + "(" + memo1 + memo2 + ")" + "-" + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If
                If c = Math.Abs(f) Then
                    stkota0 = "#" + "(" + memo1 + memo2 + ")" + "-" + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If

                ' Rebuilds memo1 and memo2 from the scaled coefficients for the expanded
                ' numerator, using the same sign rules as the first rendering.
                Select Case (l / c) * a
                    Case Is < -1
                        memo1 = ((l / c) * a).ToString + s
                    Case -1
                        memo1 = "-" + s
                    Case 1
                        memo1 = s
                    Case Is > 1
                        memo1 = ((l / c) * a).ToString + s
                End Select
                Select Case (l / c) * b
                    Case Is < -1
                        memo2 = ((l / c) * b).ToString + sum1
                    Case -1
                        memo2 = "-" + sum1
                    Case 1
                        memo2 = "+" + sum1
                    Case Is > 1
                        memo2 = "+" + ((l / c) * b).ToString + sum1
                End Select

                ' Because the second numerator is subtracted, each scaled coefficient has its sign
                ' reversed in the text: a negative product is written with "+" and its absolute
                ' value, a positive one with "-". For example, with letters x and y, l = 6 and f =
                ' -3 give a factor of 2, so d = 2 yields "-4x" and e = -1 yields "+2y".
                Select Case (l / Math.Abs(f)) * d
                    Case Is < -1
                        memo4 = "+" + Math.Abs(l / Math.Abs(f) * d).ToString + s

                    Case -1
                        memo4 = "+" + s
                    Case 1
                        memo4 = "-" + s
                    Case Is > 1
                        memo4 = "-" + Math.Abs(l / Math.Abs(f) * d).ToString + s
                End Select

                Select Case (l / Math.Abs(f)) * e
                    Case Is < -1
                        memo5 = "+" + Math.Abs(l / Math.Abs(f) * e).ToString + sum1

                    Case -1
                        memo5 = "+" + sum1
                    Case 1
                        memo5 = "-" + sum1
                    Case Is > 1
                        memo5 = "-" + Math.Abs(l / Math.Abs(f) * e).ToString + sum1
                End Select


                stkota1 = "#" + memo1 + memo2 + memo4 + memo5 + "/" + l.ToString + "#"

            Case -1

                ' With f = -1, the second part is written as "-( … )", and the step multiplies it
                ' by c so that both parts share the denominator c held in memo3.
                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "-" + "(" + memo4 + memo5 + ")"

                stkota0 = "#" + memo1 + memo2 + "-" + memo3 + "(" + memo4 + memo5 + ")" + "/" + memo3 + "#"

                ' The products c·d and c·e are distributed with their signs reversed for the
                ' subtraction, so c = 3 and d = 2 yield "-6x".
                Select Case c * d
                    Case Is < -1
                        memo4 = "+" + Math.Abs(c * d).ToString + s
                    Case -1
                        memo4 = "+" + s
                    Case 1
                        memo4 = "-" + s
                    Case Is > 1
                        memo4 = "-" + Math.Abs(c * d).ToString + s

                End Select

                Select Case c * e
                    Case Is < -1
                        memo5 = "+" + Math.Abs(c * e).ToString + sum1
                    Case -1
                        memo5 = "+" + sum1
                    Case 1
                        memo5 = "-" + sum1
                    Case Is > 1
                        memo5 = "-" + Math.Abs(c * e).ToString + sum1
                End Select

                stkota1 = "#" + memo1 + memo2 + memo4 + memo5 + "/" + memo3 + "#"

            ' Same layout as f = -1 but added, so the products keep their sign and always show
            ' one, because they follow memo2.
            Case 1
                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "+" + "(" + memo4 + memo5 + ")"

                stkota0 = "#" + memo1 + memo2 + "+" + memo3 + "(" + memo4 + memo5 + ")" + "/" + memo3 + "#"

                Select Case c * d
                    Case Is < -1
                        memo4 = "-" + Math.Abs(c * d).ToString + s
                    Case -1
                        memo4 = "-" + s
                    Case 1
                        memo4 = "+" + s
                    Case Is > 1
                        memo4 = "+" + Math.Abs(c * d).ToString + s

                End Select

                Select Case c * e
                    Case Is < -1
                        memo5 = "-" + Math.Abs(c * e).ToString + sum1
                    Case -1
                        memo5 = "-" + sum1
                    Case 1
                        memo5 = "+" + sum1
                    Case Is > 1
                        memo5 = "+" + Math.Abs(c * e).ToString + sum1
                End Select

                stkota1 = "#" + memo1 + memo2 + memo4 + memo5 + "/" + memo3 + "#"
            ' Addition counterpart of the f < -1 branch: the scaled coefficients of the second
            ' numerator keep their sign and always carry an explicit "+" or "-".
            Case Is > 1

                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "+" + "#" + memo4 + memo5 + "/" + Math.Abs(f).ToString + "#"

                stkota0 = "#" + (l / c).ToString + "(" + memo1 + memo2 + ")" + "+" + (l / Math.Abs(f)).ToString + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                If (l / c) = 1 Then
                    stkota0 = "#" + "(" + memo1 + memo2 + ")" + "+" + (l / Math.Abs(f)).ToString + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If
                If (l / Math.Abs(f)) = 1 Then
                    stkota0 = "#" + (l / c).ToString + "(" + memo1 + memo2 + ")" + "+" + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If
                If c = Math.Abs(f) Then
                    stkota0 = "#" + "(" + memo1 + memo2 + ")" + "+" + "(" + memo4 + memo5 + ")" + "/" + l.ToString + "#"
                End If

                Select Case (l / c) * a
                    Case Is < -1
                        memo1 = ((l / c) * a).ToString + s
                    Case -1
                        memo1 = "-" + s
                    Case 1
                        memo1 = s
                    Case Is > 1
                        memo1 = ((l / c) * a).ToString + s
                End Select
                Select Case (l / c) * b
                    Case Is < -1
                        memo2 = ((l / c) * b).ToString + sum1
                    Case -1
                        memo2 = "-" + sum1
                    Case 1
                        memo2 = "+" + sum1
                    Case Is > 1
                        memo2 = "+" + ((l / c) * b).ToString + sum1
                End Select

                Select Case (l / Math.Abs(f)) * d
                    Case Is < -1
                        memo4 = "-" + Math.Abs(l / Math.Abs(f) * d).ToString + s

                    Case -1
                        memo4 = "-" + s
                    Case 1
                        memo4 = "+" + s
                    Case Is > 1
                        memo4 = "+" + Math.Abs(l / Math.Abs(f) * d).ToString + s
                End Select

                Select Case (l / Math.Abs(f)) * e
                    Case Is < -1
                        memo5 = "-" + Math.Abs(l / Math.Abs(f) * e).ToString + sum1

                    Case -1
                        memo5 = "-" + sum1
                    Case 1
                        memo5 = "+" + sum1
                    Case Is > 1
                        memo5 = "+" + Math.Abs(l / Math.Abs(f) * e).ToString + sum1
                End Select


                stkota1 = "#" + memo1 + memo2 + memo4 + memo5 + "/" + l.ToString + "#"


        End Select

        '約分

        h = (a * f) + (d * c)
        ' The answer is a/c + d/f for the first letter and b/c + e/f for the second, both over
        ' c·f. Using the signed f makes a negative f give the subtraction shown in the problem.
        ' For example, a = 1, b = 2, c = 2, d = 1, e = -1, f = 3 gives h = 5, i = 4, j = 6.
        i = (b * f) + (e * c)
        j = c * f

        ' Moves a negative sign from the denominator into both numerators, so j is positive before
        ' reduction and display.
        If j < 0 Then
            h = -1 * h
            i = -1 * i
            j = -1 * j
        End If


        k = 1

        ' The loop runs to 100 because j can reach 81 here, and k becomes the greatest common
        ' divisor of the three values. If h and i are both 0, every divisor of j qualifies, so j
        ' reduces to 1. In the example, 5, 4, 6 give k = 1 and stay unchanged.
        For nb As Integer = 1 To 100
            If h Mod nb = 0 And j Mod nb = 0 And i Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        i = i / k
        j = j / k

        '約分おわり

        Select Case h
            ' t is the first-letter term and is left empty when h is 0, so the second term can
            ' decide whether it needs a leading sign.
            Case Is < -1
                t = h.ToString + s
            Case -1
                t = "-" + s
            Case 0
                t = ""
            Case 1
                t = s
            Case Is > 1
                t = h.ToString + s

        End Select

        ' Joins t with the second-letter term. A positive i gets "+" only when t is not empty, and
        ' when both are zero the text is "0". The example gives "5x+4y".
        Select Case i
            Case Is < -1
                mkota0 = t + i.ToString + sum1
            Case -1
                mkota0 = t + "-" + sum1
            Case 0
                If t = "" Then
                    mkota0 = "0"
                Else
                    mkota0 = t

                End If

            Case 1
                If t = "" Then
                    mkota0 = sum1
                Else
                    mkota0 = t + "+" + sum1
                End If
            Case Is > 1
                If t = "" Then
                    mkota0 = i.ToString + sum1
                Else
                    mkota0 = t + "+" + i.ToString + sum1
                End If
        End Select


        ' With j = 1, the joined text is the answer as it stands. Otherwise it is wrapped as one
        ' fraction, giving "#5x+4y/6#" in the example, unless it is "0".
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

            ' When only one letter remains, the answer is rewritten as a signed coefficient
            ' fraction in front of that letter, instead of a fraction over the whole numerator.
            ' For example, h = 0, i = -3, j = 4 gives "-#3/4#y".
            If h = 0 Then
                Select Case i

                    Case Is < 0
                        mkota0 = "-" + "#" + Math.Abs(i).ToString + "/" + j.ToString + "#" + sum1
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" + Math.Abs(i).ToString + "/" + j.ToString + "#" + sum1

                End Select
            End If
            If i = 0 Then
                Select Case h

                    Case Is < 0
                        mkota0 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s
                    Case 0
                        mkota0 = "0"
                    Case Is > 0
                        mkota0 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s

                End Select
            End If
        End If

        ' stkota2 holds the final answer next to the two step strings.
        stkota2 = mkota0


    End Sub

    Sub Siki14()

        ' Holds the first-letter part of the answer while the second-letter part is computed and
        ' appended into mkota0.
        Dim mkota00 As String

        syoki()

        miti(1) = 1

        ' Fills the area from 0,0, 600 wide and 610 high, with white before the new problem is
        ' set.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t As Integer
        Dim memo1, memo2, memo21, memo22, memo3, s1, sum1 As String
        memo1 = ""
        memo2 = ""
        memo21 = ""
        memo22 = ""
        memo3 = ""
        s1 = ""
        sum1 = ""

        ' Same letter-pair choice as Siki13: x and y eight times in ten, otherwise a and b or "x^"
        ' and x.
        Select Case rnd.Next(0, 10)
            Case 0, 1, 2, 3, 4, 5, 6, 7
                s1 = "x"
                sum1 = "y"
            Case 8
                s1 = "a"
                sum1 = "b"
            Case 9
                s1 = "x^"
                sum1 = "x"
        End Select

        ' Same draw and reduction as Siki13, repeating until the first fraction's reduced
        ' denominator is not 1.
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
            '約分

            h = a
            i = b
            j = c


            k = 1

            For nn As Integer = 1 To 10
                If h Mod nn = 0 And j Mod nn = 0 And i Mod nn = 0 Then
                    k = nn

                End If

            Next

            h = h / k
            i = i / k
            j = j / k

        Loop Until j <> 1

        '約分おわり
        'かけられる式
        a = h
        b = i
        c = j
        Select Case a
            Case Is < -1
                memo1 = a.ToString + s1
            Case -1
                memo1 = "-" + s1
            Case 1
                memo1 = s1
            Case Is > 1
                memo1 = a.ToString + s1

        End Select

        Select Case b
            Case Is < -1
                memo2 = b.ToString + sum1
            Case -1
                memo2 = "-" + sum1
            Case 1
                memo2 = "+" + sum1
            Case Is > 1
                memo2 = "+" + b.ToString + sum1
        End Select
        memo3 = c.ToString

        '係数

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

        ' Reduces the second fraction by the common divisor of d, e and f, which can leave f at 1
        ' or -1.
        For na As Integer = 1 To 10
            If h Mod na = 0 And j Mod na = 0 And i Mod na = 0 Then
                k = na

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
                memo21 = d.ToString + s1
            Case -1
                memo21 = "-" + s1
            Case 1
                memo21 = s1
            Case Is > 1
                memo21 = d.ToString + s1

        End Select

        Select Case e
            Case Is < -1
                memo22 = e.ToString + sum1
            Case -1
                memo22 = "-" + sum1
            Case 1
                memo22 = "+" + sum1
            Case Is > 1
                memo22 = "+" + e.ToString + sum1

        End Select
        ' Only the problem text is built here. The operator comes from the sign of f, and the
        ' denominator |f| is dropped when it is 1.
        Select Case f

            Case Is < -1

                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "-" + "#" + memo21 + memo22 + "/" + Math.Abs(f).ToString + "#"

            Case -1

                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "-" + "(" + memo21 + memo22 + ")"

            Case 1
                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "+" + "(" + memo21 + memo22 + ")"

            Case Is > 1

                monst0 = "#" + memo1 + memo2 + "/" + memo3 + "#" + "+" + "#" + memo21 + memo22 + "/" + Math.Abs(f).ToString + "#"


        End Select

        ' Both strings are cleared so that the later checks against "" see only this call's
        ' values.
        mkota0 = ""
        mkota00 = ""

        ' First-letter part of the answer: a/c + d/f over c·f with the signed f, then made
        ' positive and reduced by the common divisor of h and j. For example, a = 1, c = 2, d = 1,
        ' f = 3 gives 5/6, written "#5/6#x".
        h = (a * f) + (d * c)
        j = c * f

        If j < 0 Then
            h = -1 * h
            j = -1 * j
        End If

        k = 1

        ' When h is 0, every divisor of j also divides it, so j reduces to 1 and a zero part goes
        ' through the j = 1 branch as an empty string.
        For nb As Integer = 1 To 100
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k

        ' With j = 1, the part is a whole coefficient, shown as the bare letter for ±1. Otherwise
        ' it is a fraction in '#' markers with its sign placed in front.
        If j = 1 Then
            Select Case h
                Case Is < -1
                    mkota00 = h.ToString + s1
                Case -1
                    mkota00 = "-" + s1
                Case 0
                    mkota00 = ""
                Case 1
                    mkota00 = s1
                Case Is > 1
                    mkota00 = h.ToString + s1
            End Select

        Else
            Select Case h

                Case Is < 0
                    mkota00 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1

                Case 0
                    mkota00 = ""

                Case Is > 0
                    mkota00 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1

            End Select
        End If


        ' The second-letter part uses b and e the same way and is appended to mkota00, with "+"
        ' only when something comes before it. For example, b = 2, e = -1, c = 2, f = 3 gives 4/6,
        ' reduced to 2/3, so mkota0 becomes "#5/6#x+#2/3#y".
        h = (b * f) + (e * c)
        j = c * f

        If j < 0 Then
            h = -1 * h
            j = -1 * j
        End If

        k = 1

        For nb As Integer = 1 To 100
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k

        If j = 1 Then

            Select Case h
                Case Is < -1
                    mkota0 = mkota00 + h.ToString + sum1
                Case -1
                    mkota0 = mkota00 + "-" + sum1
                Case 0
                    If mkota00 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota00
                    End If
                Case 1
                    If mkota00 = "" Then
                        mkota0 = sum1
                    Else
                        mkota0 = mkota00 + "+" + sum1
                    End If
                Case Is > 1
                    If mkota00 = "" Then
                        mkota0 = h.ToString + sum1
                    Else
                        mkota0 = mkota00 + "+" + h.ToString + sum1
                    End If
            End Select
        Else
            Select Case h

                Case Is < 0
                    mkota0 = mkota00 + "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                    Else
                        mkota0 = mkota00
                    End If

                Case Is > 0
                    If mkota00 = "" Then
                        mkota0 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
                    Else
                        mkota0 = mkota00 + "+" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
                    End If

            End Select
        End If


        ' From here, each of the four coefficients is reduced as its own fraction for the first
        ' step. This one is a over c, kept in m and n for the common-denominator step. A loop to
        ' 20 covers these values, which are at most 9.
        h = a
        j = c
        k = 1


        For nb As Integer = 1 To 20
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k

        '分子

        m = h
        n = j

        ' A whole coefficient is shown as a leading term, and a fractional one keeps its sign
        ' outside the '#' markers.
        If j = 1 Then
            Select Case h
                Case Is < -1
                    memo1 = h.ToString + s1
                Case -1
                    memo1 = "-" + s1
                Case 1
                    memo1 = s1
                Case Is > 1
                    memo1 = h.ToString + s1
            End Select

        Else
            If h < 0 Then
                memo1 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1
            Else
                memo1 = "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1
            End If
        End If

        ' b over c, kept in o and p. Because it follows memo1, memo2 carries an explicit "+" when
        ' positive.
        h = b
        j = c
        k = 1

        For nb As Integer = 1 To 20
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k

        '分子

        o = h
        p = j
        If j = 1 Then
            Select Case h
                Case Is < -1
                    memo2 = h.ToString + sum1
                Case -1
                    memo2 = "-" + sum1
                Case 1
                    memo2 = "+" + sum1
                Case Is > 1
                    memo2 = "+" + h.ToString + sum1
            End Select

        Else
            If h < 0 Then
                memo2 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
            Else
                memo2 = "+" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
            End If
        End If

        ' For the second fraction, the sign of f is folded into the numerator, since d/f equals
        ' -d/|f|. This gives the signed coefficient that each split term shows.
        If f < 0 Then

            h = -1 * d
            j = Math.Abs(f)
        Else
            h = d
            j = Math.Abs(f)
        End If
        k = 1


        For nb As Integer = 1 To 20
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k

        ' q and r keep the reduced signed d and |f|, as memo21 shows them.
        q = h
        r = j

        If j = 1 Then
            Select Case h
                Case Is < -1
                    memo21 = h.ToString + s1
                Case -1
                    memo21 = "-" + s1
                Case 1
                    memo21 = "+" + s1
                Case Is > 1
                    memo21 = "+" + h.ToString + s1
            End Select

        Else
            If h < 0 Then
                memo21 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1
            Else
                memo21 = "+" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + s1
            End If
        End If

        ' e over |f| with the same sign folding, kept in s and t.
        If f < 0 Then

            h = -1 * e
            j = Math.Abs(f)
        Else
            h = e
            j = Math.Abs(f)
        End If

        k = 1

        For nb As Integer = 1 To 20
            If h Mod nb = 0 And j Mod nb = 0 Then
                k = nb

            End If

        Next

        h = h / k
        j = j / k


        s = h
        t = j

        If j = 1 Then
            Select Case h
                Case Is < -1
                    memo22 = h.ToString + sum1
                Case -1
                    memo22 = "-" + sum1
                Case 1
                    memo22 = "+" + sum1
                Case Is > 1
                    memo22 = "+" + h.ToString + sum1
            End Select

        Else
            If h < 0 Then
                memo22 = "-" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
            Else
                memo22 = "+" + "#" + Math.Abs(h).ToString + "/" + j.ToString + "#" + sum1
            End If
        End If
        ' stkota0 lists the split terms in the order first numerator then second numerator: first
        ' letter, second letter, first letter, second letter.
        stkota0 = memo1 + memo2 + memo21 + memo22

        '約分

        l = Smallbai(n, r)
        ' l, from Smallbai on the first-letter denominators n and r, is their shared denominator.
        ' Each numerator is scaled by l divided by its own denominator, and the sign is placed
        ' outside the fraction. Here even a denominator of 1 is written in fraction form.
        If (l / n) * m < 0 Then
            memo1 = "-" + "#" + Math.Abs((l / n) * m).ToString + "/" + l.ToString + "#" + s1
        Else
            memo1 = "#" + Math.Abs((l / n) * m).ToString + "/" + l.ToString + "#" + s1
        End If

        If (l / r) * q < 0 Then
            memo21 = "-" + "#" + Math.Abs((l / r) * q).ToString + "/" + l.ToString + "#" + s1
        Else
            memo21 = "+" + "#" + Math.Abs((l / r) * q).ToString + "/" + l.ToString + "#" + s1
        End If

        ' Same regrouping for the second-letter terms, with denominators p and t.
        l = Smallbai(p, t)
        If (l / p) * o < 0 Then
            memo2 = "-" + "#" + Math.Abs((l / p) * o).ToString + "/" + l.ToString + "#" + sum1
        Else
            memo2 = "+" + "#" + Math.Abs((l / p) * o).ToString + "/" + l.ToString + "#" + sum1
        End If

        If (l / t) * s < 0 Then
            memo22 = "-" + "#" + Math.Abs((l / t) * s).ToString + "/" + l.ToString + "#" + sum1
        Else
            memo22 = "+" + "#" + Math.Abs((l / t) * s).ToString + "/" + l.ToString + "#" + sum1
        End If

        ' stkota1 orders the terms by letter, so like terms stand next to each other over a shared
        ' denominator. stkota2 then takes the answer built earlier in mkota0.
        stkota1 = memo1 + memo21 + memo2 + memo22

        stkota2 = mkota0

    End Sub


End Class
