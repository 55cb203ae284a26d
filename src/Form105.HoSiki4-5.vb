' Builds random exercises on simultaneous linear equations in two unknowns, each with an integer
' solution, and writes the problem, the answer and the worked steps as backslash-separated lines
' into shared fields of the form. Both methods pick the solution x=k1, y=k2 first. They then draw
' nonzero coefficients and compute the right-hand sides from them, drawing again until the system
' has a nonzero determinant and small constants. HoSiki4 works an elimination: it picks which
' unknown to cancel, scales both equations by factors taken from Smallbai, subtracts or adds them,
' then substitutes back. HoSiki5 fixes the first equation's y coefficient at 1, shows that
' equation solved for y, and works a substitution into the second equation. Each calls syoki
' before setting miti(1), monst, monst0, mkota0 and stkota0 through stkota2.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Elimination exercise. monst0 holds the two equations and mkota0 the answer. stkota0 holds
    ''' the aligned elimination ending in the solved unknown, and stkota1/stkota2 hold the
    ''' back-substitution for the other unknown.
    ''' </summary>
    Public Sub HoSiki4()
        syoki()
        ' HoSiki5 stores 6 here instead, so this value tells the two exercise kinds apart.
        miti(1) = 5
        ' The instruction line asks the student to solve the following simultaneous equations.
        monst(0) = "次の連立方程式を解きなさい。"
        Dim r1, r2, r3, r4, k1, k2, k3, k4, syoukyou, beki1, beki2, yousu0 As Integer
        Dim yousu As Integer = 0
        Dim k, l, m, s As String
        k = ""
        l = ""
        Dim t As String = ""
        Dim u As String = ""
        Dim n, n2 As String
        n2 = ""
        n = ""
        Dim o As String = ""
        Dim p, q, x1, x2 As String
        Dim y1 As String = ""
        Dim y2 As String = ""
        Dim y3 As String = ""
        Dim y4 As String = ""
        Dim y5 As String = ""
        Dim y6 As String = ""
        Dim y7 As String = ""
        Dim y8 As String = ""
        Dim y9 As String = ""
        Dim y10 As String = ""
        p = ""
        x1 = ""
        q = ""
        x2 = ""

        ' s and t are the variable letters appended to every coefficient string built below.
        s = "x"
        t = "y"

        ' The condition is tested after the common-factor reduction, so it checks the coefficients
        ' that are displayed. r1*r3 <> r2*r4 means a nonzero determinant, giving exactly one
        ' solution. The bound keeps both constants between -29 and 29.
        Do

            ' Each coefficient is 1 to 9 in magnitude with a coin-flip sign, so none is zero. The
            ' formatting Select Cases below depend on this because they have no Case 0.
            r1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r1 = -1 * r1

            r2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r2 = -1 * r2

            r3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r3 = -1 * r3

            r4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r4 = -1 * r4

            ' The solution values run from -9 to 9, and zero is allowed. y8/y9 wrap negatives in
            ' parentheses for use after "×", e.g. -4 becomes "(-4)".
            k1 = rnd.Next(1, 20) - 10
            k2 = rnd.Next(1, 20) - 10
            Select Case k1
                Case Is < 0
                    y8 = "(" + k1.ToString + ")"
                Case 0
                    y8 = "0"
                Case Is > 0
                    y8 = k1.ToString
            End Select
            Select Case k2
                Case Is < 0
                    y9 = "(" + k2.ToString + ")"
                Case 0
                    y9 = "0"
                Case Is > 0
                    y9 = k2.ToString
            End Select
            ' The constants come from the chosen solution, so x=k1, y=k2 solves the system
            ' exactly. Equation 1 is r1·x + r2·y = k3 and equation 2 is r4·x + r3·y = k4, so r4,
            ' not r3, is the second x coefficient.
            k3 = r1 * k1 + r2 * k2
            k4 = r4 * k1 + r3 * k2

            ' Later matches overwrite earlier ones, so syoukyou ends as the largest i from 1 to 10
            ' dividing r1, r2 and k3. For 4x-6y=10, i=2 is the last divisor of all three, giving
            ' 2x-3y=5. The "/" yields a Double that is assigned back to Integer, and it is exact
            ' because syoukyou divides each value.
            syoukyou = 1
            For i As Integer = 1 To 10
                If (r1 Mod i = 0 And r2 Mod i = 0 And k3 Mod i = 0) Then
                    syoukyou = i
                End If
            Next
            r1 = r1 / syoukyou
            r2 = r2 / syoukyou
            k3 = k3 / syoukyou

            ' Same reduction for the second equation. Dividing by a positive factor keeps the
            ' solution and the sign pattern.
            syoukyou = 1
            For i As Integer = 1 To 10
                If (r4 Mod i = 0 And r3 Mod i = 0 And k4 Mod i = 0) Then
                    syoukyou = i
                End If
            Next
            r4 = r4 / syoukyou
            r3 = r3 / syoukyou
            k4 = k4 / syoukyou

        Loop Until (r1 * r3 <> r2 * r4 And Math.Abs(k3) < 30 And Math.Abs(k4) < 30)

        beki1 = Smallbai(Math.Abs(r1), Math.Abs(r4))
        beki2 = Smallbai(Math.Abs(r2), Math.Abs(r3))

        ' Display convention: the leading term shows no "+" and drops a coefficient of 1, while
        ' later terms always carry a sign. For r2: 1 gives "+y", -1 gives "-y", 5 gives "+5y", -5
        ' gives "-5y".
        Select Case r1
            Case Is < -1
                k = r1.ToString + s
            Case -1
                k = "-" + s
            Case 1
                k = s

            Case Is > 1
                k = r1.ToString + s
        End Select

        Select Case r2
            Case Is < -1
                l = r2.ToString + t
            Case -1
                l = "-" + t
            Case 1
                l = "+" + t
            Case Is > 1
                l = "+" + r2.ToString + t
        End Select

        Select Case r4
            Case Is < -1
                n = r4.ToString + s
            Case -1
                n = "-" + s
            Case 1
                n = s
            Case Is > 1
                n = r4.ToString + s
        End Select

        Select Case r3
            Case Is < -1
                n2 = r3.ToString + t
            Case -1
                n2 = "-" + t
            Case 1
                n2 = "+" + t
            Case Is > 1
                n2 = "+" + r3.ToString + t
        End Select
        o = k3.ToString
        x1 = k4.ToString

        ' Each equation is one line, e.g. r1=2, r2=-3, k3=5 gives "2x-3y=5". The "\" separates
        ' lines inside the string.
        p = k + l + "=" + o
        q = n + n2 + "=" + x1
        monst0 = p + "\" + q
        ' u ("x=k1") and x2 ("y=k2") are kept because they become the last line of stkota0 in the
        ' matching branch.
        u = "x=" + k1.ToString
        x2 = "y=" + k2.ToString
        mkota0 = u + "\" + x2
        beki1 = Smallbai((Math.Abs(r1)), (Math.Abs(r4)))

        beki2 = Smallbai((Math.Abs(r2)), (Math.Abs(r3)))
        ' yousu 1 cancels x and yousu 2 cancels y. The smaller Smallbai result decides, but equal
        ' magnitudes override it. |r2|=|r3| is tested last, so it wins when both pairs match.
        If beki1 < beki2 Then
            yousu = 1
        Else
            yousu = 2
        End If
        If Math.Abs(r1) = Math.Abs(r4) Then
            yousu = 1
        End If
        If Math.Abs(r2) = Math.Abs(r3) Then
            yousu = 2
        End If

        If yousu = 1 Then
            ' If the x coefficients have the same sign, the scaled equations are subtracted ("-)"
            ' operator line); otherwise they are added ("+)").
            If r1 * r4 > 0 Then
                y1 = "-)"
                ' beki1 scales equation 1 and beki2 scales equation 2. Each is the Smallbai result
                ' for |r1|,|r4| divided by that equation's own x coefficient magnitude. All terms
                ' and the constant o or x1 are rebuilt with the same display rules.
                beki1 = Smallbai(Math.Abs(r1), Math.Abs(r4)) / Math.Abs(r1)
                Select Case r1 * beki1
                    Case Is < -1
                        k = (r1 * beki1).ToString + s
                    Case -1
                        k = "-" + s
                    Case 1
                        k = s

                    Case Is > 1
                        k = (r1 * beki1).ToString + s
                End Select
                Select Case r2 * beki1
                    Case Is < -1
                        l = (r2 * beki1).ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + (r2 * beki1).ToString + t
                End Select

                o = (k3 * beki1).ToString

                beki2 = Smallbai(Math.Abs(r1), Math.Abs(r4)) / Math.Abs(r4)

                Select Case r4 * beki2
                    Case Is < -1
                        n = (r4 * beki2).ToString + s
                    Case -1
                        n = "-" + s
                    Case 1
                        n = s
                    Case Is > 1
                        n = (r4 * beki2).ToString + s
                End Select

                Select Case r3 * beki2
                    Case Is < -1
                        n2 = (r3 * beki2).ToString + t
                    Case -1
                        n2 = "-" + t
                    Case 1
                        n2 = "+" + t
                    Case Is > 1
                        n2 = "+" + (r3 * beki2).ToString + t
                End Select


                x1 = (k4 * beki2).ToString


                ' PadLeft(4) right-aligns each term in a four-character column so the scaled
                ' equations stack under each other.
                y2 = k.PadLeft(4) : y3 = l.PadLeft(4) : y4 = n.PadLeft(4) : y5 = n2.PadLeft(4)

                ' The result line keeps only the y term: its coefficient is the difference of the
                ' scaled y coefficients, and its constant is k3*beki1 - k4*beki2. Padding to 8
                ' places it under the y column and leaves the x column blank.
                Select Case r2 * beki1 - r3 * beki2
                    Case Is < -1
                        y6 = (r2 * beki1 - r3 * beki2).ToString + t
                    Case -1
                        y6 = "-" + t
                    Case 1
                        y6 = t
                    Case Is > 1
                        y6 = (r2 * beki1 - r3 * beki2).ToString + t
                End Select

                y10 = y6.PadLeft(8)


                ' Lines of stkota0: scaled equation 1, operator, scaled equation 2, the eliminated
                ' result, then "y=k2".
                stkota0 = y2 + y3 + "=" + o + "\" + y1 + "\" + y4 + y5 + "=" + x1 + "\" + y10 + "=" + (k3 * beki1 - k4 * beki2).ToString + "\" + x2
                ' Back-substitution into the unscaled first equation, with y replaced by "r2×k2".
                ' y9 supplies parentheses, e.g. r2=3, k2=-2 gives "+3×(-2)". Here ±1 is written
                ' out as "+1"/"-1" instead of being dropped.
                Select Case r2
                    Case Is < -1
                        y3 = r2.ToString + "×" + y9
                    Case -1
                        y3 = "-1" + "×" + y9
                    Case 1
                        y3 = "+1" + "×" + y9
                    Case Is > 1
                        y3 = "+" + r2.ToString + "×" + y9
                End Select
                Select Case r1
                    Case Is < -1
                        k = r1.ToString + s
                    Case -1
                        k = "-" + s
                    Case 1
                        k = s

                    Case Is > 1
                        k = r1.ToString + s
                End Select
                o = k3.ToString

                stkota1 = k + y3 + "=" + o
                ' The right side r1*k1 equals k3 - r2*k2, so this line follows from stkota1 by
                ' moving the y product across.
                stkota2 = k + "=" + (r1 * k1).ToString
            Else
                ' Opposite-signed x coefficients: same construction as above, but the scaled
                ' equations are added.
                y1 = "+)"
                beki1 = Smallbai(Math.Abs(r1), Math.Abs(r4)) / Math.Abs(r1)
                Select Case r1 * beki1
                    Case Is < -1
                        k = (r1 * beki1).ToString + s
                    Case -1
                        k = "-" + s
                    Case 1
                        k = s

                    Case Is > 1
                        k = (r1 * beki1).ToString + s
                End Select
                Select Case r2 * beki1
                    Case Is < -1
                        l = (r2 * beki1).ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + (r2 * beki1).ToString + t
                End Select

                o = (k3 * beki1).ToString

                beki2 = Smallbai(Math.Abs(r1), Math.Abs(r4)) / Math.Abs(r4)

                Select Case r4 * beki2
                    Case Is < -1
                        n = (r4 * beki2).ToString + s
                    Case -1
                        n = "-" + s
                    Case 1
                        n = s
                    Case Is > 1
                        n = (r4 * beki2).ToString + s
                End Select

                Select Case r3 * beki2
                    Case Is < -1
                        n2 = (r3 * beki2).ToString + t
                    Case -1
                        n2 = "-" + t
                    Case 1
                        n2 = "+" + t
                    Case Is > 1
                        n2 = "+" + (r3 * beki2).ToString + t
                End Select


                x1 = (k4 * beki2).ToString


                y2 = k.PadLeft(4) : y3 = l.PadLeft(4) : y4 = n.PadLeft(4) : y5 = n2.PadLeft(4)

                ' The y coefficients and the constants are summed because the x terms cancel on
                ' addition.
                Select Case r2 * beki1 + r3 * beki2
                    Case Is < -1
                        y6 = (r2 * beki1 + r3 * beki2).ToString + t
                    Case -1
                        y6 = "-" + t
                    Case 1
                        y6 = t
                    Case Is > 1
                        y6 = (r2 * beki1 + r3 * beki2).ToString + t
                End Select

                y10 = y6.PadLeft(8)


                stkota0 = y2 + y3 + "=" + o + "\" + y1 + "\" + y4 + y5 + "=" + x1 + "\" + y10 + "=" + (k3 * beki1 + k4 * beki2).ToString + "\" + x2
                Select Case r2
                    Case Is < -1
                        y3 = r2.ToString + "×" + y9
                    Case -1
                        y3 = "-1" + "×" + y9
                    Case 1
                        y3 = "+1" + "×" + y9
                    Case Is > 1
                        y3 = "+" + r2.ToString + "×" + y9
                End Select
                Select Case r1
                    Case Is < -1
                        k = r1.ToString + s
                    Case -1
                        k = "-" + s
                    Case 1
                        k = s

                    Case Is > 1
                        k = r1.ToString + s
                End Select
                o = k3.ToString

                stkota1 = k + y3 + "=" + o
                stkota2 = k + "=" + (r1 * k1).ToString

            End If

        Else
            ' Eliminating y: the scaled equations are subtracted when the y coefficients share a
            ' sign. Here beki2 scales equation 1 and beki1 scales equation 2, the reverse of the x
            ' branch.
            If r3 * r2 > 0 Then
                y1 = "-)"
                beki2 = Smallbai(Math.Abs(r2), Math.Abs(r3)) / Math.Abs(r2)

                Select Case r1 * beki2
                    Case Is < -1
                        n = (r1 * beki2).ToString + s
                    Case -1
                        n = "-" + s
                    Case 1
                        n = s
                    Case Is > 1
                        n = (r1 * beki2).ToString + s
                End Select

                Select Case r2 * beki2
                    Case Is < -1
                        l = (r2 * beki2).ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + (r2 * beki2).ToString + t
                End Select


                o = (k3 * beki2).ToString
                beki1 = Smallbai(Math.Abs(r2), Math.Abs(r3)) / Math.Abs(r3)

                Select Case r4 * beki1
                    Case Is < -1
                        q = (r4 * beki1).ToString + s
                    Case -1
                        q = "-" + s
                    Case 1
                        q = s
                    Case Is > 1
                        q = (r4 * beki1).ToString + s
                End Select

                Select Case r3 * beki1
                    Case Is < -1
                        p = (r3 * beki1).ToString + t
                    Case -1
                        p = "-" + t
                    Case 1
                        p = "+" + t
                    Case Is > 1
                        p = "+" + (r3 * beki1).ToString + t
                End Select


                x1 = (k4 * beki1).ToString

                y2 = n.PadLeft(4)
                y3 = l.PadLeft(4)
                y4 = q.PadLeft(4)
                y5 = p.PadLeft(4)

                ' The result keeps the x term. y6 is padded to 4 and then four spaces are
                ' appended, so the y column stays empty. The section ends with u ("x=k1").
                Select Case r1 * beki2 - r4 * beki1
                    Case Is < -1
                        y6 = (r1 * beki2 - r4 * beki1).ToString + s
                    Case -1
                        y6 = "-" + s
                    Case 1
                        y6 = s
                    Case Is > 1
                        y6 = (r1 * beki2 - r4 * beki1).ToString + s
                End Select

                y10 = y6.PadLeft(4) + "    "


                stkota0 = y2 + y3 + "=" + o + "\" + y1 + "\" + y4 + y5 + "=" + x1 + "\" + y10 + "=" + (k3 * beki2 - k4 * beki1).ToString + "\" + u
                ' Back-substitution puts k1 into the first equation as "r1×k1", with y8 adding
                ' parentheses for negatives. r1=1 is shown as "1×" and -1 as "-1×".
                Select Case r1
                    Case Is < -1
                        y2 = r1.ToString + "×" + y8
                    Case -1
                        y2 = "-1" + "×" + y8
                    Case 1
                        y2 = "1" + "×" + y8

                    Case Is > 1
                        y2 = r1.ToString + "×" + y8
                End Select

                Select Case r2
                    Case Is < -1
                        l = r2.ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + r2.ToString + t
                End Select
                o = k3.ToString
                stkota1 = y2 + l + "=" + o

                ' Only one "+" can occur in l, its leading sign, so removing it lets the y term
                ' start the line. "+3y" becomes "3y", and stkota2 reads "3y=" followed by r2*k2.
                l = l.Replace("+", "")
                stkota2 = l + "=" + (r2 * k2).ToString
            Else
                ' Opposite-signed y coefficients: the scaled equations are added.
                y1 = "+)"
                beki2 = Smallbai(Math.Abs(r2), Math.Abs(r3)) / Math.Abs(r2)

                Select Case r1 * beki2
                    Case Is < -1
                        n = (r1 * beki2).ToString + s
                    Case -1
                        n = "-" + s
                    Case 1
                        n = s
                    Case Is > 1
                        n = (r1 * beki2).ToString + s
                End Select

                Select Case r2 * beki2
                    Case Is < -1
                        l = (r2 * beki2).ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + (r2 * beki2).ToString + t
                End Select


                o = (k3 * beki2).ToString
                beki1 = Smallbai(Math.Abs(r2), Math.Abs(r3)) / Math.Abs(r3)

                Select Case r4 * beki1
                    Case Is < -1
                        q = (r4 * beki1).ToString + s
                    Case -1
                        q = "-" + s
                    Case 1
                        q = s
                    Case Is > 1
                        q = (r4 * beki1).ToString + s
                End Select

                Select Case r3 * beki1
                    Case Is < -1
                        p = (r3 * beki1).ToString + t
                    Case -1
                        p = "-" + t
                    Case 1
                        p = "+" + t
                    Case Is > 1
                        p = "+" + (r3 * beki1).ToString + t
                End Select


                x1 = (k4 * beki1).ToString

                y2 = n.PadLeft(4)
                y3 = l.PadLeft(4)
                y4 = q.PadLeft(4)
                y5 = p.PadLeft(4)

                ' The x coefficients and the constants are summed because the y terms cancel on
                ' addition.
                Select Case r1 * beki2 + r4 * beki1
                    Case Is < -1
                        y6 = (r1 * beki2 + r4 * beki1).ToString + s
                    Case -1
                        y6 = "-" + s
                    Case 1
                        y6 = s
                    Case Is > 1
                        y6 = (r1 * beki2 + r4 * beki1).ToString + s
                End Select

                y10 = y6.PadLeft(4) + "    "


                stkota0 = y2 + y3 + "=" + o + "\" + y1 + "\" + y4 + y5 + "=" + x1 + "\" + y10 + "=" + (k3 * beki2 + k4 * beki1).ToString + "\" + u
                Select Case r1
                    Case Is < -1
                        y2 = r1.ToString + "×" + y8
                    Case -1
                        y2 = "-1" + "×" + y8
                    Case 1
                        y2 = "1" + "×" + y8

                    Case Is > 1
                        y2 = r1.ToString + "×" + y8
                End Select

                Select Case r2
                    Case Is < -1
                        l = r2.ToString + t
                    Case -1
                        l = "-" + t
                    Case 1
                        l = "+" + t
                    Case Is > 1
                        l = "+" + r2.ToString + t
                End Select
                o = k3.ToString
                stkota1 = y2 + l + "=" + o

                l = l.Replace("+", "")
                stkota2 = l + "=" + (r2 * k2).ToString
            End If
        End If

    End Sub
    ''' <summary>
    ''' Substitution exercise. Equation 1 has y coefficient 1 and is displayed as y = -r1·x + k3,
    ''' and equation 2 is r4·x + r3·y = k4.
    ''' </summary>
    Public Sub HoSiki5()
        syoki()
        miti(1) = 6
        monst(0) = "次の連立方程式を解きなさい。"
        Dim r1, r2, r3, r4, k1, k2, k3, k4, syoukyou, beki1, beki2, yousu0 As Integer
        Dim yousu As Integer = 0
        Dim k, l, n, s, t As String
        k = ""
        l = ""
        Dim u As String = ""
        Dim n2 As String
        n2 = ""
        n = ""
        Dim o As String = ""
        Dim p, q As String
        p = ""
        Dim y1 As String = ""
        Dim y2 As String = ""
        Dim y3 As String = ""
        Dim y4 As String = ""
        Dim y5 As String = ""
        Dim y6 As String = ""
        Dim y7 As String = ""
        Dim y8 As String = ""
        Dim y9 As String = ""
        Dim y10 As String = ""
        q = ""

        s = "x"
        t = "y"

        Do

            r1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r1 = -1 * r1

            ' With r2 fixed at 1, the loop's determinant test reduces to r1*r3 <> r4. No
            ' common-factor reduction is applied in this method.
            r2 = 1

            r3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r3 = -1 * r3

            r4 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then r4 = -1 * r4

            k1 = rnd.Next(1, 20) - 10
            k2 = rnd.Next(1, 20) - 10
            Select Case k1
                Case Is < 0
                    y8 = "(" + k1.ToString + ")"
                Case 0
                    y8 = "0"
                Case Is > 0
                    y8 = k1.ToString
            End Select
            Select Case k2
                Case Is < 0
                    y9 = "(" + k2.ToString + ")"
                Case 0
                    y9 = "0"
                Case Is > 0
                    y9 = k2.ToString
            End Select
            ' k3 = r1*k1 + k2 is the constant of y = -r1·x + k3, which is the same equation as
            ' r1·x + y = k3.
            k3 = r1 * k1 + k2
            k4 = r4 * k1 + r3 * k2

        Loop Until (r1 * r3 <> r2 * r4 And Math.Abs(k3) < 30 And Math.Abs(k4) < 30)

        ' The x term moves to the right side, so its sign flips: r1=1 gives "-x", -1 gives "x", 2
        ' gives "-2x", -3 gives "3x".
        Select Case r1
            Case Is < -1
                k = (-1 * r1).ToString + s
            Case -1
                k = s
            Case 1
                k = "-" + s
            Case Is > 1
                k = (-1 * r1).ToString + s
        End Select
        ' r2 is always 1 in this method, so l is "y" and the other cases are never reached.
        Select Case r2
            Case Is < -1
                l = r2.ToString + t
            Case -1
                l = "-" + t
            Case 1
                l = t
            Case Is > 1
                l = "+" + r2.ToString + t
        End Select
        Select Case r4
            Case Is < -1
                n = r4.ToString + s
            Case -1
                n = "-" + s
            Case 1
                n = s
            Case Is > 1
                n = r4.ToString + s
        End Select
        ' y3 opens the bracket for the substituted expression with the sign of r3: 3 gives "+3(",
        ' -1 gives "-(".
        Select Case r3
            Case Is < -1
                n2 = r3.ToString + t
                y3 = r3.ToString + "("

            Case -1
                n2 = "-" + t
                y3 = "-("
            Case 1
                n2 = "+" + t
                y3 = "+("
            Case Is > 1
                n2 = "+" + r3.ToString + t
                y3 = "+" + r3.ToString + "("

        End Select
        ' o is the constant that follows the x term. It is empty when k3 is 0, so the equation
        ' reads "y=-2x" with no trailing "+0".
        Select Case k3
            Case Is < 0
                o = k3.ToString
            Case 0
                o = ""
            Case Is > 0
                o = "+" + k3.ToString
        End Select

        p = k4.ToString

        ' Example: r1=2, k1=3, k2=-1 gives k3=5 and "y=-2x+5". r4=4, r3=3 gives k4=9 and
        ' "4x+3y=9".
        u = l + "=" + k + o
        q = n + n2 + "=" + p
        monst0 = u + "\" + q
        y1 = "x=" + k1.ToString
        y2 = "y=" + k2.ToString
        mkota0 = y1 + "\" + y2

        ' Expanding r3(-r1·x + k3): y6 is the x term -r1·r3·x with an explicit sign, because it
        ' follows r4·x on the line.
        Select Case (-1 * r1) * r3
            Case Is < -1
                y6 = (-1 * r1 * r3).ToString + s
            Case -1
                y6 = "-" + s
            Case 1
                y6 = "+" + s
            Case Is > 1
                y6 = "+" + (-1 * r1 * r3).ToString + s
        End Select

        ' y10 is the expanded constant r3*k3 with its sign. A zero would show as "+0", but the k3
        ' = 0 case rebuilds stkota0 below without it.
        If r3 * k3 < 0 Then
            y10 = (r3 * k3).ToString
        Else
            y10 = "+" + (r3 * k3).ToString
        End If

        ' "r4 - 1 * r1 * r3" evaluates as r4 - (r1*r3) because multiplication binds tighter. This
        ' is the combined x coefficient, and the loop guarantees it is nonzero.
        Select Case r4 - 1 * r1 * r3
            Case Is < -1
                y7 = (r4 - 1 * r1 * r3).ToString + s
            Case -1
                y7 = "-" + s
            Case 1
                y7 = s
            Case Is > 1
                y7 = (r4 - r1 * r3).ToString + s
        End Select


        ' Continuing the example: "4x+3(-2x+5)=9", then "4x-6x+15=9", then "-2x=-6", whose
        ' constant is k4 - r3*k3 = 9 - 15.
        stkota0 = n + y3 + k +
             o + ")" + "=" + k4.ToString + "\" + n + y6 + y10 + "=" + k4.ToString + "\" + y7 + "=" + (k4 - r3 * k3).ToString

        ' With no constant, the bracket step is skipped. The expanded line is followed by the
        ' combined one. Its right side (r4 - r1·r3)·k1 equals k4 here because k2 = -r1·k1. The
        ' steps end with "x=k1".
        If k3 = 0 Then
            Select Case (-1 * r1) * r3
                Case Is < -1
                    y3 = (-1 * r1 * r3).ToString + s
                Case -1
                    y3 = "-" + s
                Case 1
                    y3 = "+" + s
                Case Is > 1
                    y3 = "+" + (-1 * r1 * r3).ToString + s
            End Select


            Select Case r4 - 1 * r1 * r3
                Case Is < -1
                    y9 = (r4 - 1 * r1 * r3).ToString + s
                Case -1
                    y9 = "-" + s
                Case 1
                    y9 = s
                Case Is > 1
                    y9 = (r4 - 1 * r1 * r3).ToString + s
            End Select

            stkota0 = n + y3 + "=" + p + "\" + y9 + "=" + ((r4 - 1 * r1 * r3) * k1).ToString + "\" + y1

        End If
        ' Back-substitution into y = -r1·x + k3, e.g. "y=-2×3+5". o is empty when k3 is 0.
        stkota1 = t + "=" + (-1 * r1).ToString + "×" + y8 + o
        ' The final step is the answer for y, "y=k2".
        stkota2 = y2
        Return

    End Sub
End Class
