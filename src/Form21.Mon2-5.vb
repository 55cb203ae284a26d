' Builds ten-item algebra worksheets and draws them. Mon2 adds or subtracts two fractional linear
' expressions, Mon3 and mon4 multiply an integer into a sum of two fractional terms from either
' side, and Mon5 multiplies an integer into a three-term sum. Each routine calls syoki, sets
' entries of miti, clears a 600×610 area on g and puts the instruction in monst(0). For each
' problem x from 1 to 10 it stores the question in monst(x), the simplified answer in mkota(x),
' and worked steps in stkota(x), stkota(x+10) and stkota(x+20). Fractions are written into this
' text as '#numerator/denominator#'. Gyou2 then draws the heading and the ten lines, and img is
' assigned to PictureBox1.Image.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each problem is (a·mozi2 + b·mozi3)/c plus or minus (d·mozi2 + e·mozi3)/|f|. The answer puts
    ''' each variable's two coefficients over c·f. The steps first split every fraction term by
    ''' term, then bring each variable's pair over the value that Smallbai returns.
    ''' </summary>
    Public Sub Mon2() '2次式の加法と減法

        ' In every reduction, h, i and j are reused as the values being reduced and k as the
        ' divisor found. m through t keep reduced pieces for the common-denominator step.
        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t As Integer

        Dim su1, su2, su3, su4, su5, su6, kao1, kao2, kao3, mozi1, mozi2, mozi3 As String

        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For x As Integer = 1 To 10

            su1 = ""
            su2 = ""
            su3 = ""


            mozi2 = ""
            mozi1 = ""
            su4 = ""
            mozi3 = ""


            kao1 = ""
            kao2 = ""
            kao3 = ""


            '係数の形

            Dim bb As Integer
            ' Values 0–7 of bb give x and y, 8 gives a and b, and 9 gives "x^" and "x". One pair
            ' serves the question, the answer and the steps of this problem.
            bb = rnd.Next(0, 10)

            If bb >= 0 And bb <= 7 Then

                mozi2 = "x"
                mozi3 = "y"
            ElseIf bb = 8 Then
                mozi2 = "a"
                mozi3 = "b"
            ElseIf bb = 9 Then

                mozi2 = "x^"
                mozi3 = "x"
            End If

            ' The loop re-rolls the first fraction until its reduced denominator isn't 1. For
            ' example, 3x+6y over 3 would reduce to a whole expression and is rejected.
            Do

                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a *= -1
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b *= -1
                End If
                ' c is drawn without a sign, so the first fraction's sign always sits in its
                ' numerator.
                c = rnd.Next(2, 10)

                '約分
                h = a
                i = b
                j = c


                ' k ends as the largest y up to 10 that divides a, b and c together. For example,
                ' 4x−6y over 8 gives k=2 and (2x−3y)/4. Mod returns 0 for negative multiples too,
                ' so a negative numerator doesn't affect the test.
                k = 1
                For y As Integer = 1 To 10
                    If h Mod y = 0 And j Mod y = 0 And i Mod y = 0 Then
                        k = y
                    End If
                Next

                ' With Integer operands, /= divides in floating point and converts back. k divides
                ' each value exactly, so nothing is rounded.
                h /= k
                i /= k
                j /= k

            Loop Until j <> 1

            a = h
            b = i
            c = j

            ' Numerator text: a coefficient of ±1 becomes the bare variable or '-', and the second
            ' term always carries an explicit sign.
            If a < -1 Then
                su1 = a.ToString & mozi2
            ElseIf a = -1 Then
                su1 = "-" & mozi2
            ElseIf a = 1 Then
                su1 = mozi2
            ElseIf a > 1 Then
                su1 = a.ToString & mozi2
            End If

            If b < -1 Then
                su2 = b.ToString & mozi3
            ElseIf b = -1 Then
                su2 = "-" & mozi3
            ElseIf b = 1 Then
                su2 = "+" & mozi3
            ElseIf b > 1 Then
                su2 = "+" & b.ToString & mozi3
            End If

            su3 = c.ToString

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d *= -1
            End If
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e *= -1
            End If
            ' The sign of f decides whether the second fraction is added or subtracted. Unlike c,
            ' f can reduce to ±1; for example, 3x+6y over −3 becomes x+2y over −1. That case is
            ' shown in parentheses instead of as a fraction.
            f = rnd.Next(2, 10)
            If rnd.Next(0, 2) < 1 Then
                f *= -1
            End If

            '約分
            h = d
            i = e
            j = f


            k = 1
            For y As Integer = 1 To 10
                If h Mod y = 0 And j Mod y = 0 And i Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            i /= k
            j /= k

            d = h
            e = i
            f = j

            If d < -1 Then
                kao1 = d.ToString & mozi2
            ElseIf d = -1 Then
                kao1 = "-" & mozi2
            ElseIf d = 1 Then
                kao1 = mozi2
            ElseIf d > 1 Then
                kao1 = d.ToString & mozi2
            End If

            If e < -1 Then
                kao2 = e.ToString & mozi3
            ElseIf e = -1 Then
                kao2 = "-" & mozi3
            ElseIf e = 1 Then
                kao2 = "+" & mozi3
            ElseIf e > 1 Then
                kao2 = "+" & e.ToString & mozi3
            End If

            ' A negative f is written as a minus sign before |f| rather than as a negative
            ' denominator, so every displayed denominator is positive.
            If f < -1 Then
                monst(x) = "#" & su1 & su2 & "/" & su3 & "#-#" & kao1 & kao2 & "/" & Math.Abs(f).ToString & "#"
            ElseIf f = -1 Then
                monst(x) = "#" & su1 & su2 & "/" & su3 & "#-(" & kao1 & kao2 & ")"
            ElseIf f = 1 Then
                monst(x) = "#" & su1 & su2 & "/" & su3 & "#+(" & kao1 & kao2 & ")"
            ElseIf f > 1 Then
                monst(x) = "#" & su1 & su2 & "/" & su3 & "#+#" & kao1 & kao2 & "/" & Math.Abs(f).ToString & "#"
            End If

            ' From here mozi1 is reused to hold the x part of the answer.
            mkota(x) = ""
            mozi1 = ""

            ' The x coefficient of the sum is a/c + d/f = (a·f + d·c)/(c·f). For example, a=1,
            ' c=2, d=1, f=3 gives 5/6. A negative c·f has both signs flipped so the denominator is
            ' positive.
            h = a * f + d * c
            j = c * f
            If j < 0 Then
                h *= -1
                j *= -1
            End If

            ' Reduces by the largest common divisor up to 100. A zero numerator reduces the
            ' denominator to 1, so that case reaches the whole-number branch and the x term is
            ' dropped.
            k = 1
            For y As Integer = 1 To 100
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            ' A denominator of 1 gives a whole coefficient, written like the question's
            ' coefficients. Otherwise the coefficient is written as a signed '#|h|/j#' fraction
            ' followed by the variable.
            If j = 1 Then
                If h < -1 Then
                    mozi1 = h.ToString & mozi2
                ElseIf h = -1 Then
                    mozi1 = "-" & mozi2
                ElseIf h = 0 Then
                    mozi1 = ""
                ElseIf h = 1 Then
                    mozi1 = mozi2
                ElseIf h > 1 Then
                    mozi1 = h.ToString & mozi2
                End If
            Else
                If h < 0 Then
                    mozi1 = "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
                ElseIf h = 0 Then
                    mozi1 = ""
                ElseIf h > 0 Then
                    mozi1 = "#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
                End If
            End If

            ' The y coefficient is computed the same way as the x coefficient: (b·f + e·c)/(c·f),
            ' sign-normalised and reduced.
            h = b * f + e * c
            j = c * f
            If j < 0 Then
                h *= -1
                j *= -1
            End If

            k = 1
            For y As Integer = 1 To 100
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            If j = 1 Then
                If h < -1 Then
                    mkota(x) = mozi1 & h.ToString & mozi3
                ElseIf h = -1 Then
                    mkota(x) = mozi1 & "-" & mozi3
                ElseIf h = 0 Then
                    ' If both coefficients are zero the answer is '0'; if only the y part is zero,
                    ' the x part alone remains.
                    If mozi1 = "" Then
                        mkota(x) = "0"
                    Else
                        mkota(x) = mozi1
                    End If
                ElseIf h = 1 Then
                    ' A leading '+' goes before the y term only when an x part precedes it.
                    If mozi1 = "" Then
                        mkota(x) = mozi3
                    Else
                        mkota(x) = mozi1 & "+" & mozi3
                    End If
                ElseIf h > 1 Then
                    If mozi1 = "" Then
                        mkota(x) = h.ToString & mozi3
                    Else
                        mkota(x) = mozi1 & "+" & h.ToString & mozi3
                    End If
                End If
            Else
                If h < 0 Then
                    mkota(x) = mozi1 & "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                ElseIf h = 0 Then
                    If mkota(x) = "" Then
                        mkota(x) = "0"
                    Else
                        mkota(x) = mozi1
                    End If
                ElseIf h > 0 Then
                    ' The same rule applies to a fractional y coefficient: a plain '#' when the x
                    ' part is empty and '+#' otherwise.
                    mkota(x) = mozi1 & If(mozi1 = "", "#", "+#") & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                End If
            End If

            ' The working begins by splitting the first fraction into a/c and b/c, each reduced by
            ' the largest common divisor up to 20. The reduced a/c is kept in m/n for the
            ' regrouping step.
            h = a
            j = c
            k = 1
            For y As Integer = 1 To 20
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            m = h
            n = j

            If j = 1 Then
                If h < -1 Then
                    su1 = h.ToString & mozi2
                ElseIf h = -1 Then
                    su1 = "-" & mozi2
                ElseIf h = 1 Then
                    su1 = mozi2
                ElseIf h > 1 Then
                    su1 = h.ToString & mozi2
                End If
            Else
                If h < 0 Then
                    su1 = "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
                Else
                    su1 = "#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
                End If
            End If

            ' b/c is split the same way and kept in o/p. Because this term follows the x term, it
            ' always shows its sign.
            h = b
            j = c
            k = 1
            For y As Integer = 1 To 20
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            o = h
            p = j

            If j = 1 Then
                If h < -1 Then
                    su2 = h.ToString & mozi3
                ElseIf h = -1 Then
                    su2 = "-" & mozi3
                ElseIf h = 1 Then
                    su2 = "+" & mozi3
                ElseIf h > 1 Then
                    su2 = "+" & h.ToString & mozi3
                End If
            Else
                If h < 0 Then
                    su2 = "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                Else
                    su2 = "+#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                End If
            End If

            ' The second fraction's terms take f's sign into their numerators, so a subtraction
            ' shows as a minus on each term. q and r keep the d term before reduction, while s and
            ' t below keep the reduced e term.
            If f < 0 Then
                h = -1 * d
                j = Math.Abs(f)
            Else
                h = d
                j = Math.Abs(f)
            End If

            q = h
            r = j

            k = 1
            For y As Integer = 1 To 20
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            ' These terms follow the first fraction's terms, so positive ones get a leading '+'.
            If j = 1 Then
                If h < -1 Then
                    kao1 = h.ToString & mozi2
                ElseIf h = -1 Then
                    kao1 = "-" & mozi2
                ElseIf h = 1 Then
                    kao1 = "+" & mozi2
                ElseIf h > 1 Then
                    kao1 = "+" & h.ToString & mozi2
                End If
            Else
                If h < 0 Then
                    kao1 = "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
                Else
                    kao1 = "+#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi2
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
            For y As Integer = 1 To 20
                If h Mod y = 0 And j Mod y = 0 Then
                    k = y
                End If
            Next

            h /= k
            j /= k

            s = h
            t = j

            If j = 1 Then
                If h < -1 Then
                    kao2 = h.ToString & mozi3
                ElseIf h = -1 Then
                    kao2 = "-" & mozi3
                ElseIf h = 1 Then
                    kao2 = "+" & mozi3
                ElseIf h > 1 Then
                    kao2 = "+" & h.ToString & mozi3
                End If
            Else
                If h < 0 Then
                    kao2 = "-#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                Else
                    kao2 = "+#" & Math.Abs(h).ToString & "/" & j.ToString & "#" & mozi3
                End If
            End If

            ' stkota(x) lists the four split terms in order: first-fraction x, first-fraction y,
            ' second-fraction x, second-fraction y.
            stkota(x) = su1 & su2 & kao1 & kao2

            ' l, from Smallbai(n, r), becomes the written denominator of both x terms, and each
            ' numerator is scaled by l over its own denominator. For example, with m/n = 1/2, q/r
            ' = 1/3 and l = 6, the terms become '#3/6#x' and '+#2/6#x'.
            l = Smallbai(n, r)

            If l / n * m < 0 Then
                su1 = "-#" & Math.Abs(l / n * m).ToString & "/" & l.ToString & "#" & mozi2
            Else
                su1 = "#" & Math.Abs(l / n * m).ToString & "/" & l.ToString & "#" & mozi2
            End If

            If l / r * q < 0 Then
                kao1 = "-#" & Math.Abs(l / r * q).ToString & "/" & l.ToString & "#" & mozi2
            Else
                kao1 = "+#" & Math.Abs(l / r * q).ToString & "/" & l.ToString & "#" & mozi2
            End If

            ' The two y terms are rewritten the same way over Smallbai(p, t).
            l = Smallbai(p, t)

            If l / p * o < 0 Then
                su2 = "-#" & Math.Abs(l / p * o).ToString & "/" & l.ToString & "#" & mozi3
            Else
                su2 = "+#" & Math.Abs(l / p * o).ToString & "/" & l.ToString & "#" & mozi3
            End If

            If l / t * s < 0 Then
                kao2 = "-#" & Math.Abs(l / t * s).ToString & "/" & l.ToString & "#" & mozi3
            Else
                kao2 = "+#" & Math.Abs(l / t * s).ToString & "/" & l.ToString & "#" & mozi3
            End If

            ' stkota(x+10) has both x terms first and then both y terms over their shared
            ' denominators, and stkota(x+20) is the final answer.
            stkota(x + 10) = su1 & kao1 & su2 & kao2
            stkota(x + 20) = mkota(x)

        Next

        ' The heading is drawn at the top. Gyou2's second argument then steps by 55 per problem,
        ' from 55 for (1) up to 550 for (10).
        Gyou2(0, 0, monst(0), 15)

        For x As Integer = 1 To 10

            ' When RadioButton5 is checked, '=' and the answer are appended to each drawn line.
            ' The stored question and steps are the same either way.
            If RadioButton5.Checked = True Then


                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 30)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 30)

            End If
        Next
        PictureBox1.Image = img


    End Sub

    ''' <summary>
    ''' Each problem is an integer e times (a/b)·mozi2 + (c/d)·mozi3. e is built so that both
    ''' products come out whole, and the working shows e multiplied into each term.
    ''' </summary>
    Public Sub Mon3()

        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t As Integer

        Dim su1, su2, su3, su4, su5, su6, kao1, kao2, kao3, mozi1, mozi2, mozi3 As String

        syoki()
        miti(1) = 1
        miti(10) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For x As Integer = 1 To 10

            su1 = ""
            su2 = ""
            su3 = ""


            mozi2 = ""
            mozi1 = ""
            mozi3 = ""


            kao1 = ""
            kao2 = ""
            kao3 = ""


            '係数の形

            Dim bb As Integer
            bb = rnd.Next(0, 10)

            If bb >= 0 And bb <= 7 Then

                mozi2 = "x"
                mozi3 = "y"
            ElseIf bb = 8 Then
                mozi2 = "a"
                mozi3 = "b"
            ElseIf bb = 9 Then

                mozi2 = "x^"
                mozi3 = "x"
            End If


            ' The outer loop re-rolls both fractions until their denominators differ.
            Do


                ' a/b is reduced and re-rolled until b isn't 1, so the term stays a true fraction.
                ' a takes a random sign, while b stays positive.
                Do
                    'a=A/B

                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        a *= -1
                    End If


                    b = rnd.Next(1, 10)

                    '約分
                    f = a
                    h = b


                    i = 1
                    For y As Integer = 1 To 10
                        If f Mod y = 0 And h Mod y = 0 Then
                            i = y
                        End If
                    Next

                    f /= i
                    h /= i

                Loop Until h <> 1

                a = f
                b = h

                Do

                    'c=C/D

                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        c *= -1
                    End If
                    d = rnd.Next(1, 10)

                    '約分
                    f = c
                    h = d


                    i = 1
                    For y As Integer = 1 To 10
                        If f Mod y = 0 And h Mod y = 0 Then
                            i = y
                        End If
                    Next

                    f /= i
                    h /= i

                Loop Until h <> 1

                c = f
                d = h

            Loop Until b <> d


            '分数の約分
            f = b
            h = d


            i = 1
            For y As Integer = 1 To 10
                If f Mod y = 0 And h Mod y = 0 Then
                    i = y
                End If
            Next

            f /= i
            h /= i


            ' f and h are b/i and d/i, where i is the largest common divisor up to 10 of b and d.
            ' This makes f·h·i equal to b·d/i, a multiple of both b and d. For example, b=4 and
            ' d=6 give i=2, f=2, h=3 and e=12.
            e = f * h * i

            ' e gets a random sign and then a random multiplier whose range depends on |e|. An |e|
            ' of exactly 4 or above 30 matches no branch and keeps its value. Any multiplier keeps
            ' e divisible by b and d.
            If rnd.Next(0, 2) < 1 Then e *= -1

            Dim aa As Integer
            aa = Math.Abs(e)

            If aa < 4 Then
                e *= rnd.Next(1, 20)

            ElseIf aa >= 5 And aa <= 9 Then
                e *= rnd.Next(1, 9)

            ElseIf aa >= 10 And aa <= 20 Then
                e *= rnd.Next(1, 5)
            ElseIf aa >= 21 And aa <= 30 Then
                e *= rnd.Next(1, 4)

            End If
            su1 = e.ToString

            ' A negative e is parenthesised in mozi1 because it appears as the second factor in
            ' the working.
            If e < 0 Then
                mozi1 = "(" & e.ToString & ")"

            Else
                mozi1 = su1
            End If


            ' Coefficient text is '#|a|/b#' followed by the variable. When |a| = 1 the variable
            ' itself goes in the numerator, as in '-#x/3#'. The first term has no leading '+',
            ' while kao2 always carries its sign.
            If a < 0 Then
                kao1 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & mozi2

                If a = -1 Then
                    kao1 = "-#" & mozi2 & "/" & b.ToString & "#"
                End If
            Else

                kao1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & mozi2

                If a = 1 Then
                    kao1 = "#" & mozi2 & "/" & b.ToString & "#"
                End If
            End If

            If c < 0 Then
                kao2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mozi3

                If c = -1 Then
                    kao2 = "-#" & mozi3 & "/" & d.ToString & "#"
                End If
            Else
                kao2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mozi3

                If c = 1 Then
                    kao2 = "+#" & mozi3 & "/" & d.ToString & "#"
                End If
            End If

            ' For the working, negative terms are wrapped in the same two marker characters used
            ' in monst. A positive second term drops its leading '+' through Substring(1) because
            ' it stands alone as a factor.
            If a < 0 Then
                su2 = "Í" & kao1 & "Ì"
            Else
                su2 = kao1
            End If

            If c < 0 Then
                su3 = "Í" & kao2 & "Ì"
            Else
                su3 = kao2.Substring(1)
            End If

            ' The question is e followed by kao1 and kao2 between the two marker characters.
            monst(x) = su1 & "Í" & kao1 & kao2 & "Ì"


            ' a·e/b and c·e/d are whole because e is a multiple of b and d, so the floating-point
            ' division converts back to Integer exactly. Neither result is 0 because a, c and e
            ' are nonzero.
            f = a * e / b
            If f < -1 Then
                mkota(x) = f.ToString & mozi2
            ElseIf f = -1 Then
                mkota(x) = "-" & mozi2
            ElseIf f = 1 Then
                mkota(x) = mozi2
            ElseIf f > 1 Then
                mkota(x) = f.ToString & mozi2
            End If

            f = c * e / d
            If f < -1 Then
                mkota(x) = mkota(x) & f.ToString & mozi3
            ElseIf f = -1 Then
                mkota(x) = mkota(x) & "-" & mozi3
            ElseIf f = 1 Then
                mkota(x) = mkota(x) & "+" & mozi3
            ElseIf f > 1 Then
                mkota(x) = mkota(x) & "+" & f.ToString & mozi3


            End If

            ' stkota(x) shows e multiplied into each term and stkota(x+10) the answer;
            ' stkota(x+20) is left empty.
            stkota(x) = su1 & "×" & su2 & "+" & mozi1 & "×" & su3
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

        Next

        Gyou2(0, 0, monst(0), 15)

        For x As Integer = 1 To 10

            If RadioButton5.Checked = True Then


                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)

            End If
        Next
        PictureBox1.Image = img


    End Sub

    ''' <summary>
    ''' This is the same drill as Mon3 with the integer written after the sum. The fractions, the
    ''' choice of e and the answer are produced exactly as there.
    ''' </summary>
    Public Sub mon4()

        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t As Integer

        Dim su1, su2, su3, su4, su5, su6, kao1, kao2, kao3, mozi1, mozi2, mozi3 As String

        syoki()
        miti(1) = 1
        miti(10) = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For x As Integer = 1 To 10

            su1 = ""
            su2 = ""
            su3 = ""


            mozi2 = ""
            mozi1 = ""
            mozi3 = ""


            kao1 = ""
            kao3 = ""


            '係数の形

            Dim bb As Integer
            bb = rnd.Next(0, 10)

            If bb >= 0 And bb <= 7 Then

                mozi2 = "x"
                mozi3 = "y"
            ElseIf bb = 8 Then
                mozi2 = "a"
                mozi3 = "b"
            ElseIf bb = 9 Then

                mozi2 = "x^"
                mozi3 = "x"
            End If


            Do


                Do
                    'a=A/B

                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        a *= -1
                    End If


                    b = rnd.Next(1, 10)

                    '約分
                    f = a
                    h = b


                    i = 1
                    For y As Integer = 1 To 10
                        If f Mod y = 0 And h Mod y = 0 Then
                            i = y
                        End If
                    Next

                    f /= i
                    h /= i

                Loop Until h <> 1

                a = f
                b = h

                Do

                    'c=C/D

                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        c *= -1
                    End If
                    d = rnd.Next(1, 10)

                    '約分
                    f = c
                    h = d


                    i = 1
                    For y As Integer = 1 To 10
                        If f Mod y = 0 And h Mod y = 0 Then
                            i = y
                        End If
                    Next

                    f /= i
                    h /= i

                Loop Until h <> 1

                c = f
                d = h

            Loop Until b <> d


            '分数の約分
            f = b
            h = d


            i = 1
            For y As Integer = 1 To 10
                If f Mod y = 0 And h Mod y = 0 Then
                    i = y
                End If
            Next

            f /= i
            h /= i


            ' As in Mon3, e is b·d divided by their common divisor i, which keeps both answer
            ' coefficients whole.
            e = f * h * i

            If rnd.Next(0, 2) < 1 Then e *= -1

            Dim aa As Integer
            aa = Math.Abs(e)

            If aa < 4 Then
                e *= rnd.Next(1, 20)

            ElseIf aa >= 5 And aa <= 9 Then
                e *= rnd.Next(1, 9)

            ElseIf aa >= 10 And aa <= 20 Then
                e *= rnd.Next(1, 5)
            ElseIf aa >= 21 And aa <= 30 Then
                e *= rnd.Next(1, 4)

            End If


            If e < 0 Then
                mozi1 = "(" & e.ToString & ")"
            Else
                mozi1 = e.ToString
            End If


            If a < 0 Then
                kao1 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & mozi2

                If a = -1 Then
                    kao1 = "-#" & mozi2 & "/" & b.ToString & "#"
                End If
            Else

                kao1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & mozi2

                If a = 1 Then
                    kao1 = "#" & mozi2 & "/" & b.ToString & "#"
                End If
            End If

            If c < 0 Then
                kao2 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mozi3

                If c = -1 Then
                    kao2 = "-#" & mozi3 & "/" & d.ToString & "#"
                End If
            Else
                kao2 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mozi3

                If c = 1 Then
                    kao2 = "+#" & mozi3 & "/" & d.ToString & "#"
                End If
            End If
            ' The sum comes first, followed by '×' and mozi1, so a negative e is shown in
            ' parentheses.
            monst(x) = "Í" & kao1 & kao2 & "Ì×" & mozi1

            ' The working multiplies each term by mozi1. kao2 already carries its own sign, so no
            ' '+' is inserted between the products.
            stkota(x) = kao1 & "×" & mozi1 & kao2 & "×" & mozi1


            f = a * e / b
            If f < -1 Then
                mkota(x) = f.ToString & mozi2
            ElseIf f = -1 Then
                mkota(x) = "-" & mozi2
            ElseIf f = 1 Then
                mkota(x) = mozi2
            ElseIf f > 1 Then
                mkota(x) = f.ToString & mozi2
            End If

            f = c * e / d
            If f < -1 Then
                mkota(x) = mkota(x) & f.ToString & mozi3
            ElseIf f = -1 Then
                mkota(x) = mkota(x) & "-" & mozi3
            ElseIf f = 1 Then
                mkota(x) = mkota(x) & "+" & mozi3
            ElseIf f > 1 Then
                mkota(x) = mkota(x) & "+" & f.ToString & mozi3


            End If

            ' Only the answer is stored as a later step; stkota(x+20) stays empty.
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

        Next

        Gyou2(0, 0, monst(0), 15)

        For x As Integer = 1 To 10

            If RadioButton5.Checked = True Then


                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)

            End If
        Next
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Each problem is c(a·mozi2 + b·mozi3 + d) with integer coefficients. The answer multiplies c
    ''' through, and the working shows each of the three products.
    ''' </summary>
    Public Sub Mon5()

        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p, q, r, s, t As Integer

        Dim su1, su2, su3, su4, su5, su6, kao1, kao2, kao3, mozi1, mozi2, mozi3 As String

        syoki()
        miti(1) = 1
        miti(10) = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        For x As Integer = 1 To 10

            su1 = ""
            su2 = ""
            su3 = ""


            mozi2 = ""
            mozi1 = ""
            mozi3 = ""


            kao1 = ""
            kao2 = ""


            '係数の形

            Dim bb As Integer
            bb = rnd.Next(0, 10)

            If bb >= 0 And bb <= 7 Then

                mozi2 = "x"
                mozi3 = "y"
            ElseIf bb = 8 Then
                mozi2 = "a"
                mozi3 = "b"
            ElseIf bb = 9 Then

                mozi2 = "x^"
                mozi3 = "x"
            End If

            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a *= -1
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b *= -1
            End If

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c *= -1
            End If

            ' A 1 becomes −1, so the factor in front of the parentheses is never 1 and always
            ' shows.
            If c = 1 Then
                c = -1
            End If

            If a < -1 Then
                su1 = a.ToString & mozi2
            ElseIf a = -1 Then
                su1 = "-" & mozi2
            ElseIf a = 1 Then
                su1 = mozi2
            ElseIf a > 1 Then
                su1 = a.ToString & mozi2
            End If

            If b < -1 Then
                su2 = b.ToString & mozi3
            ElseIf b = -1 Then
                su2 = "-" & mozi3
            ElseIf b = 1 Then
                su2 = "+" & mozi3
            ElseIf b > 1 Then
                su2 = "+" & b.ToString & mozi3


            End If

            ' su3 is the factor text placed before the parentheses, with −1 written as a lone '-'.
            If c < -1 Then
                su3 = c.ToString
            ElseIf c = -1 Then
                su3 = "-"
            ElseIf c = 1 Then
                su3 = ""
            ElseIf c > 1 Then
                su3 = c.ToString


            End If

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d *= -1
            End If

            If d < 0 Then
                kao1 = d.ToString
            Else

                kao1 = "+" & d.ToString
            End If

            monst(x) = su3 & "(" & su1 & su2 & kao1 & ")"

            ' The answer coefficients are c·a, c·b and c·d. For example, a=2, b=−3, c=−2, d=5 give
            ' the question '-2(2x-3y+5)' and the answer '-4x+6y-10'. All three are nonzero because
            ' their factors are.
            e = a * c
            If e < -1 Then
                mozi1 = e.ToString & mozi2
            ElseIf e = -1 Then
                mozi1 = "-" & mozi2
            ElseIf e = 0 Then
                mozi1 = ""
            ElseIf e = 1 Then
                mozi1 = mozi2
            ElseIf e > 1 Then
                mozi1 = e.ToString & mozi2


            End If

            f = c * b
            If f < -1 Then
                mkota(x) = mozi1 & f.ToString & mozi3
            ElseIf f = -1 Then
                mkota(x) = mozi1 & "-" & mozi3
            ElseIf f = 0 Then
                mkota(x) = mozi1
            ElseIf f = 1 Then
                mkota(x) = mozi1 & "+" & mozi3
            ElseIf f > 0 Then
                mkota(x) = mozi1 & "+" & f.ToString & mozi3


            End If

            ' The constant is always appended with its sign, including a '+' when it is positive.
            h = c * d
            If h < 0 Then
                mkota(x) = mkota(x) & h.ToString
            Else
                mkota(x) = mkota(x) & "+" & h.ToString
            End If

            ' For the working, negative factors go in parentheses and positive ones lose any '+',
            ' so each can follow '×'.
            If a < 0 Then
                su1 = "(" & su1 & ")"
            Else
                su1 = su1.Replace("+", "")
            End If

            If b < 0 Then
                su2 = "(" & su2 & ")"
            Else
                su2 = su2.Replace("+", "")
            End If
            If c < 0 Then
                kao2 = "(" & su3 & ")"
            Else
                kao2 = su3
            End If

            ' A factor of −1 was written as '-' in the question. Here it is spelled out as -1 and
            ' (-1) so every product shows a number.
            If c = -1 Then
                su3 = "-1"
                kao2 = "(-1)"
            End If

            If d < 0 Then
                kao1 = "(" & kao1 & ")"
            Else
                kao1 = kao1.Replace("+", "")

            End If
            ' The first product uses the bare su3 and the later ones use the parenthesised kao2.
            ' With the example above this gives '-2×2x+(-2)×(-3y)+(-2)×5'.
            stkota(x) = su3 & "×" & su1 & "+" & kao2 & "×" & su2 & "+" & kao2 & "×" & kao1
            stkota(x + 10) = mkota(x)
            stkota(x + 20) = ""

        Next

        Gyou2(0, 0, monst(0), 15)

        For x As Integer = 1 To 10

            If RadioButton5.Checked = True Then


                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x) & "=" & mkota(x), 25)
            Else
                Gyou2(0, 55 * (x - 1) + 55, "(" & x.ToString & ") " & monst(x), 25)

            End If
        Next
        PictureBox1.Image = img

    End Sub


End Class
