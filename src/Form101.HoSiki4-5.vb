' Generates random two-variable linear systems with integer answers and builds the display strings
' for the question, the answer and the worked steps. HoSiki4 draws a system in standard form and
' writes out its solution by elimination: it scales both equations with multipliers derived from
' Smallbai, then adds or subtracts them. HoSiki5 draws a system whose first equation is already
' solved for y and writes out its solution by substitution. Each method calls syoki, sets miti(1)
' and monst(0), and then fills monst0, mkota0 and stkota0 to stkota2 with segments separated by
' backslashes, drawing every random value from the shared rnd.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds an elimination exercise ax+by=e, dx+cy=f with the solution x=h, y=i. The values a, b,
    ''' c and d are nonzero and within -9..9 before reduction, and h and i are within -9..9.
    ''' </summary>
    Public Sub HoSiki4()

        syoki()
        miti(1) = 5
        ' The instruction text asks the learner to solve the following simultaneous equations.
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h, i As Integer
        Dim ns As Integer = 0

        Dim ato, atop, ato2, atop2, x, y As String
        x = ""
        y = ""
        atop = ""
        atop2 = ""
        ' The declarations comment marks k, l and m as the greatest common divisor variables;
        ' later the same k and l also hold Smallbai values and multipliers.
        Dim k, l, m As Integer '最大公約数
        Dim bun1, bun2, ans1, ans2, ns1, ns2, ns3, ns4 As String
        Dim x1, y1, y2, x2 As String
        x1 = ""
        y1 = ""
        y2 = ""
        x2 = ""
        bun1 = ""
        bun2 = ""
        ans1 = ""
        ans2 = ""
        ns1 = ""
        ns2 = ""
        ns3 = ""
        ns4 = ""
        ato = ""
        ato2 = ""
        ns = 0
        x1 = "x"
        y1 = "y"


        ' Coefficients and the answer are drawn first and the right-hand sides are derived from
        ' them, so the system always has the integer solution (h, i). The loop redraws everything
        ' until a*c differs from b*d (a nonzero determinant, so the solution is unique) and both
        ' reduced right-hand sides are below 30 in size.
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
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            ' rnd.Next(1, 20) yields 1..19, so subtracting 10 gives answers from -9 to 9,
            ' including zero.
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10

            ' ns3 and ns4 hold h and i ready for substitution, with negatives in parentheses, so a
            ' product reads 3×(-2) and not 3×-2.
            Select Case h
                Case Is < 0
                    ns3 = "(" & h.ToString & ")"
                Case 0
                    ns3 = "0"
                Case Is > 0
                    ns3 = h.ToString
            End Select
            Select Case i
                Case Is < 0
                    ns4 = "(" & i.ToString & ")"
                Case 0
                    ns4 = "0"
                Case Is > 0
                    ns4 = i.ToString
            End Select


            ' The right-hand sides come from the chosen answer; for example a=2, b=3, h=1, i=2
            ' gives e = 2 + 6 = 8.
            e = a * h + b * i
            f = d * h + c * i

            '最大公約数
            m = 1
            ' m keeps the last k from 1 to 10 that divides a, b and e, which is the largest common
            ' divisor found; because |a| and |b| are at most 9, no larger one can exist. Example:
            ' 2x+4y=6 gives m=2 and becomes x+2y=3. An e of 0 is divisible by every k, so it never
            ' blocks the reduction.
            For k = 1 To 10
                If a Mod k = 0 And b Mod k = 0 And e Mod k = 0 Then
                    m = k
                End If
            Next
            ' / produces a Double that is stored back into an Integer; m divides each value
            ' exactly, so nothing is rounded.
            a = a / m
            b = b / m
            e = e / m

            '最大公約数
            m = 1
            ' The same reduction is applied to the second equation dx+cy=f.
            For k = 1 To 10
                If d Mod k = 0 And c Mod k = 0 And f Mod k = 0 Then
                    m = k
                End If
            Next
            d = d / m
            c = c / m
            f = f / m
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30


        k = Smallbai(Math.Abs(a), Math.Abs(d))
        l = Smallbai(Math.Abs(b), Math.Abs(c))

        ' This is the term-formatting pattern used throughout: a leading term gets no plus sign, a
        ' following term gets one, and coefficients of 1 and -1 are written as a bare letter or a
        ' minus and the letter. No case matches 0.
        Select Case a
            Case Is < -1
                bun1 = a.ToString & x1
            Case -1
                bun1 = "-" & x1
            Case 1
                bun1 = x1
            Case Is > 1
                bun1 = a.ToString & x1
        End Select
        Select Case b
            Case Is < -1
                bun2 = b.ToString & y1
            Case -1
                bun2 = "-" & y1
            Case 1
                bun2 = "+" & y1
            Case Is > 1
                bun2 = "+" & b.ToString & y1
        End Select
        Select Case d
            Case Is < -1
                ans1 = d.ToString & x1
            Case -1
                ans1 = "-" & x1
            Case 1
                ans1 = x1
            Case Is > 1
                ans1 = d.ToString & x1
        End Select
        Select Case c
            Case Is < -1
                ans2 = c.ToString & y1
            Case -1
                ans2 = "-" & y1
            Case 1
                ans2 = "+" & y1
            Case Is > 1
                ans2 = "+" & c.ToString & y1
        End Select

        ns1 = e.ToString
        ns2 = f.ToString


        ' The question is the two equations joined by a backslash, and mkota0 joins x=h and y=i
        ' the same way.
        y2 = bun1 & bun2 & "=" & ns1
        atop2 = ans1 & ans2 & "=" & ns2
        monst0 = y2 & "\" & atop2

        atop = "x=" & h.ToString
        ato2 = "y=" & i.ToString

        mkota0 = atop & "\" & ato2

        '最小公倍数
        k = Smallbai(Math.Abs(a), Math.Abs(d))
        l = Smallbai(Math.Abs(b), Math.Abs(c))


        ' The comparison chooses the variable to eliminate: ns=1 removes x and ns=2 removes y,
        ' depending on which pair of coefficients has the smaller Smallbai value.
        If k < l Then
            ns = 1
        Else
            ns = 2
        End If


        ' Equal coefficient sizes cancel without needing different multipliers. The y test runs
        ' last, so when both |a|=|d| and |b|=|c| hold, y is eliminated. Example: a=2, d=-2, b=3,
        ' c=3 gives ns=2.
        If Math.Abs(a) = Math.Abs(d) Then
            ns = 1
        End If

        If Math.Abs(b) = Math.Abs(c) Then
            ns = 2
        End If


        Select Case ns
            Case 1
                '++
                If a * d > 0 Then
                    x = "-)"
                    ' k scales the first equation and l the second so that both x coefficients
                    ' reach the same size. For example, with a=2, d=3 and a Smallbai result of 6,
                    ' k=3 and l=2.
                    k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

                    Select Case a * k
                        Case Is < -1
                            bun1 = (a * k).ToString & x1
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a * k).ToString & x1
                    End Select

                    Select Case b * k
                        Case Is < -1
                            bun2 = (b * k).ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & (b * k).ToString & y1
                    End Select
                    ' Each right-hand side is scaled by the same multiplier as its own equation.
                    ns1 = (e * k).ToString

                    l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

                    Select Case d * l
                        Case Is < -1
                            ans1 = (d * l).ToString & x1
                        Case -1
                            ans1 = "-" & x1
                        Case 1
                            ans1 = x1
                        Case Is > 1
                            ans1 = (d * l).ToString & x1
                    End Select
                    Select Case c * l
                        Case Is < -1
                            ans2 = (c * l).ToString & y1
                        Case -1
                            ans2 = "-" & y1
                        Case 1
                            ans2 = "+" & y1
                        Case Is > 1
                            ans2 = "+" & (c * l).ToString & y1
                    End Select
                    ns2 = (f * l).ToString


                    ' PadLeft(4) gives every term a fixed width, so the two scaled equations line
                    ' up column by column in the step display.
                    bun1 = bun1.PadLeft(4)
                    bun2 = bun2.PadLeft(4)
                    ans1 = ans1.PadLeft(4)
                    ans2 = ans2.PadLeft(4)

                    ' This is the y coefficient left after subtraction. Example: 2x+3y=8 and
                    ' 3x-y=1 scaled to 6x+9y=24 and 6x-2y=2 give 9-(-2)=11 and a right side of
                    ' 24-2=22, so 11y=22. A coefficient of 1 is written without a plus because the
                    ' term now leads the line.
                    Select Case b * k - c * l
                        Case Is < -1
                            x2 = (b * k - c * l).ToString & y1
                        Case -1
                            x2 = "-" & y1
                        Case 1
                            x2 = y1
                        Case Is > 1
                            x2 = (b * k - c * l).ToString & y1
                    End Select

                    ' Padding to 8 moves the y term past the x column that was cancelled.
                    x2 = x2.PadLeft(8)

                    ' The step text is the scaled first equation, the operator, the scaled second
                    ' equation, the combined equation, and then y=i.
                    stkota0 = bun1 & bun2 & "=" & ns1 & "\" & x & "\" & ans1 & ans2 & "=" & ns2 & "\" & x2 & "=" & (e * k - f * l).ToString & "\" & ato2

                    ' The back-substitution step puts the found y into the first equation, as in
                    ' 2x+3×2=8. The next step, ax=a*h, follows because e was built as a*h+b*i.
                    Select Case b
                        Case Is < -1
                            bun2 = (b.ToString & "×") & ns4
                        Case -1
                            bun2 = "-1×" & ns4
                        Case 1
                            bun2 = "+1×" & ns4
                        Case Is > 1
                            bun2 = "+" & (b.ToString & "×") & ns4
                    End Select


                    Select Case a
                        Case Is < -1
                            bun1 = (a.ToString & x1)
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a.ToString & x1)
                    End Select

                    ns1 = e.ToString

                    stkota1 = bun1 & bun2 & "=" & ns1

                    stkota2 = bun1 & "=" & (a * h).ToString

                Else '-+
                    ' With opposite signs the work matches the branch above, but the scaled
                    ' equations are added, so the y coefficient is b*k+c*l and the right side is
                    ' e*k+f*l.
                    x = "+)"

                    k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

                    Select Case a * k
                        Case Is < -1
                            bun1 = (a * k).ToString & x1
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a * k).ToString & x1
                    End Select

                    Select Case b * k
                        Case Is < -1
                            bun2 = (b * k).ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & (b * k).ToString & y1
                    End Select
                    ns1 = (e * k).ToString

                    l = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

                    Select Case d * l
                        Case Is < -1
                            ans1 = (d * l).ToString & x1
                        Case -1
                            ans1 = "-" & x1
                        Case 1
                            ans1 = x1
                        Case Is > 1
                            ans1 = (d * l).ToString & x1
                    End Select
                    Select Case c * l
                        Case Is < -1
                            ans2 = (c * l).ToString & y1
                        Case -1
                            ans2 = "-" & y1
                        Case 1
                            ans2 = "+" & y1
                        Case Is > 1
                            ans2 = "+" & (c * l).ToString & y1
                    End Select
                    ns2 = (f * l).ToString

                    bun1 = bun1.PadLeft(4)
                    bun2 = bun2.PadLeft(4)
                    ans1 = ans1.PadLeft(4)
                    ans2 = ans2.PadLeft(4)
                    Select Case b * k + c * l
                        Case Is < -1
                            x2 = (b * k + c * l).ToString & y1
                        Case -1
                            x2 = "-" & y1
                        Case 1
                            x2 = y1
                        Case Is > 1
                            x2 = (b * k + c * l).ToString & y1
                    End Select
                    x2 = x2.PadLeft(8)

                    stkota0 = bun1 & bun2 & "=" & ns1 & "\" & x & "\" & ans1 & ans2 & "=" & ns2 & "\" & x2 & "=" & (e * k + f * l).ToString & "\" & ato2

                    Select Case b
                        Case Is < -1
                            bun2 = (b.ToString & "×") & ns4
                        Case -1
                            bun2 = "-1×" & ns4
                        Case 1
                            bun2 = "+1×" & ns4
                        Case Is > 1
                            bun2 = "+" & (b.ToString & "×") & ns4
                    End Select


                    Select Case a
                        Case Is < -1
                            bun1 = (a.ToString & x1)
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a.ToString & x1)
                    End Select

                    ns1 = e.ToString

                    stkota1 = bun1 & bun2 & "=" & ns1

                    stkota2 = bun1 & "=" & (a * h).ToString


                End If


            Case 2

                ' To eliminate y, equal signs of b and c mean subtraction. Here l scales the first
                ' equation and k the second, the reverse of the roles used when x is eliminated.
                If c * b > 0 Then

                    x = "-)"

                    l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

                    Select Case a * l
                        Case Is < -1
                            bun1 = (a * l).ToString & x1
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a * l).ToString & x1
                    End Select

                    Select Case b * l
                        Case Is < -1
                            bun2 = (b * l).ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & (b * l).ToString & y1
                    End Select
                    ns1 = (e * l).ToString

                    k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

                    Select Case d * k
                        Case Is < -1
                            ans1 = (d * k).ToString & x1
                        Case -1
                            ans1 = "-" & x1
                        Case 1
                            ans1 = x1
                        Case Is > 1
                            ans1 = (d * k).ToString & x1
                    End Select
                    Select Case c * k
                        Case Is < -1
                            ans2 = (c * k).ToString & y1
                        Case -1
                            ans2 = "-" & y1
                        Case 1
                            ans2 = "+" & y1
                        Case Is > 1
                            ans2 = "+" & (c * k).ToString & y1
                    End Select
                    ns2 = (f * k).ToString


                    bun1 = bun1.PadLeft(4)
                    bun2 = bun2.PadLeft(4)
                    ans1 = ans1.PadLeft(4)
                    ans2 = ans2.PadLeft(4)

                    ' This is the x coefficient left after subtraction. It is padded to 4 and
                    ' followed by four spaces, so it sits in the x column and leaves the cancelled
                    ' y column blank.
                    Select Case a * l - d * k
                        Case Is < -1
                            x2 = (a * l - d * k).ToString & x1
                        Case -1
                            x2 = "-" & x1
                        Case 1
                            x2 = x1
                        Case Is > 1
                            x2 = (a * l - d * k).ToString & x1
                    End Select

                    x2 = x2.PadLeft(4) & "    "

                    ' The steps end with x=h, because this branch finds x first.
                    stkota0 = bun1 & bun2 & "=" & ns1 & "\" & x & "\" & ans1 & ans2 & "=" & ns2 & "\" & x2 & "=" & (e * l - f * k).ToString & "\" & atop


                    ' Back-substitution now places h in the x term, for example 2×(-1)+3y=4. For
                    ' a=1 the term is written "1×" with no sign, because it leads the line.
                    Select Case a
                        Case Is < -1
                            bun1 = (a.ToString & "×") & ns3
                        Case -1
                            bun1 = "-1×" & ns3
                        Case 1
                            bun1 = "1×" & ns3
                        Case Is > 1
                            bun1 = (a.ToString & "×") & ns3
                    End Select

                    Select Case b
                        Case Is < -1
                            bun2 = b.ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & b.ToString & y1
                    End Select
                    ns1 = e.ToString

                    stkota1 = bun1 & bun2 & "=" & ns1

                    ' After the x term becomes a number, the y term leads the next line, so its
                    ' plus sign is dropped. The right side b*i equals e minus a*h.
                    bun2 = bun2.Replace("+", "")

                    stkota2 = bun2 & "=" & (b * i).ToString


                Else '-+

                    ' With opposite signs the scaled equations are added, which gives a*l+d*k on
                    ' the left and e*l+f*k on the right.
                    x = "+)"

                    l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

                    Select Case a * l
                        Case Is < -1
                            bun1 = (a * l).ToString & x1
                        Case -1
                            bun1 = "-" & x1
                        Case 1
                            bun1 = x1
                        Case Is > 1
                            bun1 = (a * l).ToString & x1
                    End Select

                    Select Case b * l
                        Case Is < -1
                            bun2 = (b * l).ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & (b * l).ToString & y1
                    End Select
                    ns1 = (e * l).ToString

                    k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

                    Select Case d * k
                        Case Is < -1
                            ans1 = (d * k).ToString & x1
                        Case -1
                            ans1 = "-" & x1
                        Case 1
                            ans1 = x1
                        Case Is > 1
                            ans1 = (d * k).ToString & x1
                    End Select
                    Select Case c * k
                        Case Is < -1
                            ans2 = (c * k).ToString & y1
                        Case -1
                            ans2 = "-" & y1
                        Case 1
                            ans2 = "+" & y1
                        Case Is > 1
                            ans2 = "+" & (c * k).ToString & y1
                    End Select
                    ns2 = (f * k).ToString


                    bun1 = bun1.PadLeft(4)
                    bun2 = bun2.PadLeft(4)
                    ans1 = ans1.PadLeft(4)
                    ans2 = ans2.PadLeft(4)

                    Select Case a * l + d * k
                        Case Is < -1
                            x2 = (a * l + d * k).ToString & x1
                        Case -1
                            x2 = "-" & x1
                        Case 1
                            x2 = x1
                        Case Is > 1
                            x2 = (a * l + d * k).ToString & x1
                    End Select

                    x2 = x2.PadLeft(4) & "    "

                    stkota0 = bun1 & bun2 & "=" & ns1 & "\" & x & "\" & ans1 & ans2 & "=" & ns2 & "\" & x2 & "=" & (e * l + f * k).ToString & "\" & atop


                    Select Case a
                        Case Is < -1
                            bun1 = (a.ToString & "×") & ns3
                        Case -1
                            bun1 = "-1×" & ns3
                        Case 1
                            bun1 = "1×" & ns3
                        Case Is > 1
                            bun1 = (a.ToString & "×") & ns3
                    End Select

                    Select Case b
                        Case Is < -1
                            bun2 = b.ToString & y1
                        Case -1
                            bun2 = "-" & y1
                        Case 1
                            bun2 = "+" & y1
                        Case Is > 1
                            bun2 = "+" & b.ToString & y1
                    End Select
                    ns1 = e.ToString

                    stkota1 = bun1 & bun2 & "=" & ns1

                    bun2 = bun2.Replace("+", "")

                    stkota2 = bun2 & "=" & (b * i).ToString

                End If

        End Select


    End Sub

    ''' <summary>
    ''' Builds a substitution exercise y=-ax+e, dx+cy=f with the solution x=h, y=i.
    ''' </summary>
    Public Sub HoSiki5()

        syoki()
        miti(1) = 6
        monst(0) = "次の連立方程式を解きなさい。"


        Dim a, b, c, d, e, f, h, i As Integer
        Dim ns As Integer = 0
        Dim mozi, mozi2, ba1, ba2, x, y, z As String
        x = ""
        y = ""
        z = ""
        mozi = ""
        mozi2 = ""
        ba1 = ""
        ba2 = ""
        Dim mozi3, mozi4, atop, atop2 As String
        Dim bun1, bun2, ans1, ans2, ns1, ns2, ns3 As String
        Dim x1, y1, y2 As String
        x1 = "x"
        y1 = ""
        y2 = ""
        bun1 = ""
        bun2 = ""
        ans1 = ""
        ans2 = ""
        ns1 = ""
        ns2 = ""
        ns3 = ""
        mozi3 = ""
        mozi4 = ""
        atop = ""
        atop2 = ""
        ' In this method y1 and y2 hold the letters x and y. y1 is later overwritten with the text
        ' of the first equation.
        y1 = "x"
        y2 = "y"


        ' No divisor reduction is needed because b is fixed. The loop rejects a*c = d, which with
        ' b=1 is a zero determinant, and right-hand sides of size 30 or more.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            ' With b fixed at 1, e = a*h + i rearranges to y = -a*x + e, so the first equation is
            ' shown already solved for y.
            b = 1
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10

            Select Case h
                Case Is < 0
                    ns3 = "(" & h.ToString & ")"
                Case 0
                    ns3 = "0"
                Case Is > 0
                    ns3 = h.ToString
            End Select

            Select Case i
                Case Is < 0
                    ns1 = "(" & i.ToString & ")"
                Case 0
                    ns1 = "0"
                Case Is > 0
                    ns1 = i.ToString
            End Select


            e = a * h + b * i
            f = d * h + c * i


        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30


        ' bun1 shows -a as the x coefficient in the expression for y: a=2 gives "-2x" and a=-1
        ' gives a bare "x". It leads the expression, so no plus sign is added.
        Select Case a
            Case Is < -1
                bun1 = (-1 * a).ToString & y1
            Case -1
                bun1 = y1
            Case 1
                bun1 = "-" & y1
            Case Is > 1
                bun1 = (-1 * a).ToString & y1
        End Select


        Select Case b
            Case Is < -1
                bun2 = b.ToString & y2
            Case -1
                bun2 = "-" & y2
            Case 1
                bun2 = y2
            Case Is > 1
                bun2 = "+" & b.ToString & y2
        End Select

        Select Case d
            Case Is < -1
                ans1 = d.ToString & y1
            Case -1
                ans1 = "-" & y1
            Case 1
                ans1 = y1
            Case Is > 1
                ans1 = d.ToString & y1
        End Select

        ' ba1 opens the substituted product c(...) with its sign; for example, c=3 gives "+3(" and
        ' c=-1 gives "-(".
        Select Case c
            Case Is < -1
                ans2 = c.ToString & y2
                ba1 = c.ToString & "("
            Case -1
                ans2 = "-" & y2
                ba1 = "-("
            Case 1
                ans2 = "+" & y2
                ba1 = "+("
            Case Is > 1
                ans2 = "+" & c.ToString & y2
                ba1 = "+" & c.ToString & "("
        End Select


        ' mozi is the constant of the y expression with its sign. When e is 0 it is left out, so
        ' the expression ends at the x term.
        Select Case e
            Case Is < 0
                mozi = e.ToString
            Case 0
                mozi = ""
            Case Is > 0
                mozi = "+" & e.ToString
        End Select

        ns1 = f.ToString

        ' Example with a=2, h=1, i=1: e=3, so the first line reads y=-2x+3. For d=1 and c=3, f=4
        ' and the second line reads x+3y=4.
        y1 = bun2 & "=" & bun1 & mozi
        atop2 = ans1 & ans2 & "=" & ns1
        monst0 = y1 & "\" & atop2

        atop = "x=" & h.ToString
        atop2 = "y=" & i.ToString

        mkota0 = atop & "\" & atop2

        ' mozi3 is the x term from expanding c(-ax+e), with coefficient -a*c. This is never 0
        ' because a and c are nonzero, so one branch always matches.
        If -1 * a * c < -1 Then
            mozi3 = (-1 * a * c).ToString & x1
        ElseIf -1 * a * c = -1 Then
            mozi3 = "-" & x1
        ElseIf -1 * a * c = 1 Then
            mozi3 = "+" & x1
        ElseIf -1 * a * c > 1 Then
            mozi3 = "+" & (-1 * a * c).ToString & x1
        End If

        ' mozi4 is the expanded constant c*e. It reads "+0" when e is 0, and the e=0 branch below
        ' replaces that step text.
        If c * e < 0 Then
            mozi4 = (c * e).ToString
        Else
            mozi4 = "+" & (c * e).ToString
        End If

        ' mozi2 is the collected x coefficient d-a*c. The loop condition keeps it from being 0, so
        ' one branch always applies. Example: d=1, a=2, c=3 gives "-5x".
        If d - 1 * a * c < -1 Then
            mozi2 = (d - 1 * a * c).ToString & x1
        ElseIf d - 1 * a * c = -1 Then
            mozi2 = "-" & x1
        ElseIf d - 1 * a * c = 1 Then
            mozi2 = x1
        ElseIf d - 1 * a * c > 1 Then
            mozi2 = (d - a * c).ToString & x1
        End If


        ' The steps are the substituted equation, the expanded equation, and the collected
        ' equation with right side f-e*c. The example gives x+3(-2x+3)=4, x-6x+9=4 and -5x=-5.
        stkota0 = ans1 & ba1 & _
           bun1 & mozi & ")" & "=" & ns1 & "\" & ans1 & mozi3 & mozi4 & "=" & ns1 & "\" & mozi2 & "=" & (f - e * c).ToString
        ' With e=0 there is no constant to carry, so the steps become dx-acx=f and then (d-ac)x
        ' equal to (d-ac)*h, followed by x=h. This is consistent because i equals -a*h here, which
        ' makes f equal (d-ac)*h.
        If e = 0 Then

            If -1 * a * c < -1 Then
                ba1 = (-1 * a * c).ToString & x1
            ElseIf -1 * a * c = -1 Then
                ba1 = "-" & x1
            ElseIf -1 * a * c = 1 Then
                ba1 = "+" & x1
            ElseIf -1 * a * c > 1 Then
                ba1 = "+" & (-1 * a * c).ToString & x1
            End If

            If d - 1 * a * c < -1 Then
                ans2 = (d - 1 * a * c).ToString & x1
            ElseIf d - 1 * a * c = -1 Then
                ans2 = "-" & x1
            ElseIf d - 1 * a * c = 1 Then
                ans2 = x1
            ElseIf d - 1 * a * c > 1 Then
                ans2 = (d - 1 * a * c).ToString & x1
            End If

            stkota0 = ans1 & ba1 & "=" & ns1 & "\" & ans2 & "=" & ((d - 1 * a * c) * h).ToString & "\" & atop

        End If

        ' y is found by putting h into the first equation, for example y=-2×1+3, with a negative h
        ' in parentheses. stkota2 then states y=i.
        stkota1 = bun2 & "=" & (-1 * a).ToString & "×" & ns3 & mozi


        stkota2 = atop2

    End Sub

End Class
