' Generates random two-variable linear systems with an integer solution, and builds the problem
' text, the answer and worked solution steps as strings in shared fields of Form111. HoSiki4 first
' chooses a solution (h, i), builds a x + b y = e and d x + c y = f from it, and reduces each
' equation. It then writes an elimination solution that scales both equations so that x or y
' cancels. HoSiki5 fixes b at 1, shows the first equation solved for y, and writes a substitution
' solution. Both subs first call syoki, then set miti(1), monst(0), monst0, mkota0 and stkota0 to
' stkota2, joining display lines with a backslash.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Builds an elimination-method problem. The solution x = h, y = i is chosen first and the
    ''' constants e and f are computed from it, so the system always has that integer solution.
    ''' </summary>
    Public Sub HoSiki4()

        Call syoki()

        Dim a, b, c, d, e, f, h, i As Integer
        ' Each generator writes its own number into miti(1): 5 here and 6 in HoSiki5.
        miti(1) = 5
        ' Instruction text shown with the problem, asking the student to solve the following
        ' simultaneous equations.
        monst(0) = "次の連立方程式を解きなさい。"

        Dim mkota4 As Integer = 0

        Dim monst401 As String = ""
        Dim monst402 As String = ""
        Dim monst403 As String
        Dim monst404 As String = ""
        Dim monst405 As String = ""
        Dim monst406 As String
        Dim monst407 As String = ""
        Dim monst408 As String = ""

        Dim monst4a1, monst4a2, monst481, monst482 As String

        Dim monst4en As String = ""
        Dim monst4b5 As String = ""
        Dim monst48A As String = ""
        Dim monst48B As String = ""
        Dim monst48C As String = ""

        monst4a1 = "" : monst4a2 = "" : monst481 = "" : monst482 = ""

        ' Variable letters appended after each coefficient. All x-term text uses monst405 and all
        ' y-term text uses monst407.
        monst405 = "x" : monst407 = "y"

        ' keisu holds the value being formatted and 东 holds the result of each comparison. In
        ' every chain the cases are tested in order. A value that matches none of them, such as 0
        ' in the four-way coefficient chains, leaves the target string unchanged.
        Dim keisu As Integer
        Dim 东 As Boolean

        ' Repeats until a*c differs from b*d and both reduced constants lie strictly between -30
        ' and 30. The first test means the two equations are not proportional, so the solution is
        ' unique.
        Do
            ' Each coefficient is drawn from 1 to 9 and negated with even odds, so it is never
            ' zero. The formatting chains below rely on that, because they produce nothing for 0.
            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then b = -1 * b

            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d

            ' rnd.Next(1, 20) returns 1 to 19, so h and i, the intended solution, range from -9 to
            ' 9 and may be 0.
            h = rnd.Next(1, 20) - 10 : i = rnd.Next(1, 20) - 10

            ' monst48A and monst48B hold h and i as they appear after a × sign in the substitution
            ' step. Negatives are wrapped in parentheses, for example -3 becomes (-3), while 0 and
            ' positive values stay plain.
            keisu = h
            东 = keisu < 0
            If 东 Then
                monst48A = "(" + h.ToString + ")"
            Else
                东 = keisu = 0
                If 东 Then
                    monst48A = "0"
                Else
                    东 = keisu > 0
                    If 东 Then
                        monst48A = h.ToString
                    End If
                End If
            End If

            keisu = i
            东 = keisu < 0
            If 东 Then
                monst48B = "(" + i.ToString + ")"
            Else
                东 = keisu = 0
                If 东 Then
                    monst48B = "0"
                Else
                    东 = keisu > 0
                    If 东 Then
                        monst48B = i.ToString
                    End If
                End If
            End If

            ' The constants are computed from the chosen solution, so (h, i) satisfies both
            ' equations before any reduction.
            e = a * h + b * i
            f = d * h + c * i

            Dim mk, kt As Integer

            ' mk ends as the largest kt from 1 to 10 that divides a, b and e together, and
            ' dividing all three keeps (h, i) a solution. Example: a = 2, b = 4, h = 1, i = -2
            ' gives e = -6 and mk = 2, so the equation becomes x + 2y = -3. When e is 0 it divides
            ' evenly by every kt, so only a and b limit mk.
            mk = 1
            For kt = 1 To 10
                If a Mod kt = 0 And b Mod kt = 0 And e Mod kt = 0 Then mk = kt
            Next
            ' The quotients are exact because mk divides each value, so storing them back into
            ' Integer variables loses nothing.
            a = a / mk
            b = b / mk
            e = e / mk

            ' Same reduction for the second equation, d x + c y = f.
            mk = 1
            For kt = 1 To 10
                If d Mod kt = 0 And c Mod kt = 0 And f Mod kt = 0 Then mk = kt
            Next
            d = d / mk
            c = c / mk
            f = f / mk
        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30

        Dim k As Integer
        Dim m As Integer

        k = Smallbai(Math.Abs(a), Math.Abs(d))
        m = Smallbai(Math.Abs(b), Math.Abs(c))


        ' Text for the a x term. Values below -1 or above 1 print as a number before x, -1 prints
        ' as -x and 1 as a bare x. No + is added because this term starts the line.
        keisu = a
        东 = keisu < -1
        If 东 Then
            monst403 = a.ToString() & monst405
        Else
            东 = keisu = -1
            If 东 Then
                monst403 = "-" & monst405
            Else
                东 = keisu = 1
                If 东 Then
                    monst403 = monst405
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst403 = a.ToString() & monst405
                    End If
                End If
            End If
        End If

        ' The b y term follows another term, so positive values get a leading +. For example, b =
        ' 1 gives +y and b = -3 gives -3y.
        keisu = b
        东 = keisu < -1
        If 东 Then
            monst404 = b.ToString() & monst407
        Else
            东 = keisu = -1
            If 东 Then
                monst404 = "-" & monst407
            Else
                东 = keisu = 1
                If 东 Then
                    monst404 = "+" & monst407
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst404 = "+" & b.ToString() & monst407
                    End If
                End If
            End If
        End If

        ' The d x term leads the second equation and is formatted the same way as a x.
        keisu = d
        东 = keisu < -1
        If 东 Then
            monst406 = d.ToString() & monst405
        Else
            东 = keisu = -1
            If 东 Then
                monst406 = "-" & monst405
            Else
                东 = keisu = 1
                If 东 Then
                    monst406 = monst405
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst406 = d.ToString() & monst405
                    End If
                End If
            End If
        End If

        ' The c y term is formatted like b y, with a leading + when positive.
        keisu = c
        东 = keisu < -1
        If 东 Then
            monst408 = c.ToString() & monst407
        Else
            东 = keisu = -1
            If 东 Then
                monst408 = "-" & monst407
            Else
                东 = keisu = 1
                If 东 Then
                    monst408 = "+" & monst407
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst408 = "+" & c.ToString() & monst407
                    End If
                End If
            End If
        End If

        ' Constants are written as plain numbers, since they stand alone after the equals sign.
        monst401 = e.ToString()
        monst402 = f.ToString()

        ' Each equation is coefficient text, then =, then the constant. monst0 joins the two
        ' equations with a backslash, and mkota0 below joins the answer lines x=h and y=i the same
        ' way.
        monst4a1 = monst403 & monst404 & "=" & monst401

        monst4a2 = monst406 & monst408 & "=" & monst402

        monst0 = monst4a1 & "\" & monst4a2

        ' These answer lines are reused as the last line of stkota0: y=i when x is eliminated, and
        ' x=h when y is eliminated.
        monst481 = "x=" & h.ToString()

        monst482 = "y=" & i.ToString()

        mkota0 = monst481 & "\" & monst482

        ' k and m decide which variable to eliminate. mkota4 = 1 eliminates x when the Smallbai
        ' result for the x coefficients is smaller; otherwise mkota4 = 2 eliminates y, and a tie
        ' also chooses y.
        k = Smallbai(Math.Abs(a), Math.Abs(d))
        m = Smallbai(Math.Abs(b), Math.Abs(c))

        If k < m Then
            mkota4 = 1
        Else
            mkota4 = 2
        End If

        ' Equal magnitudes override that comparison. Because the y test runs second, |b| = |c|
        ' wins when both pairs match; for example, a = 2, d = -2, b = 3, c = 3 eliminates y.
        If Math.Abs(a) = Math.Abs(d) Then mkota4 = 1
        If Math.Abs(b) = Math.Abs(c) Then mkota4 = 2

        If mkota4 = 1 Then
            ' Eliminating x. When a and d share a sign, the scaled equations are subtracted, shown
            ' with the -) marker; otherwise they are added and shown with +).
            If a * d > 0 Then
                monst4en = "-)"

                Dim monst4b1, monst4b2, monst4b3, monst4b4 As String

                ' Equation 1 is multiplied by k and equation 2 by m, where k and m are
                ' Smallbai(|a|, |d|) divided by |a| and by |d|. When that result is a multiple of
                ' both, |a|*k equals |d|*m and the x terms cancel.
                k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

                ' The scaled copies of both equations are formatted with the same coefficient
                ' rules as the problem text.
                keisu = a * k
                东 = keisu < -1
                If 东 Then
                    monst403 = (a * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = (a * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = b * k
                东 = keisu < -1
                If 东 Then
                    monst404 = (b * k).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & (b * k).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                ' Right side of equation 1 multiplied by k.
                monst401 = (e * k).ToString()

                ' m is the multiplier for equation 2, taken from the same Smallbai result divided
                ' by |d|.
                m = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                keisu = d * m
                东 = keisu < -1
                If 东 Then
                    monst406 = (d * m).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst406 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst406 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst406 = (d * m).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = c * m
                东 = keisu < -1
                If 东 Then
                    monst408 = (c * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst408 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst408 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst408 = "+" & (c * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst402 = (f * m).ToString()

                ' Each scaled term is right-aligned to 4 characters so the two equations line up
                ' in columns: the x column ends at character 4 and the y column at character 8.
                monst4b1 = monst403.PadLeft(4) : monst4b2 = monst404.PadLeft(4)
                monst4b3 = monst406.PadLeft(4) : monst4b4 = monst408.PadLeft(4)

                ' Remaining y coefficient after subtracting. When the x terms cancel it is
                ' nonzero, because a*c differs from b*d. It starts its line, so a positive 1
                ' prints as a plain y.
                keisu = b * k - c * m
                东 = keisu < -1
                If 东 Then
                    monst4b5 = (b * k - c * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b5 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b5 = monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b5 = (b * k - c * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                ' PadLeft(8) right-aligns the y term under the y column of the scaled equations.
                monst48C = monst4b5.PadLeft(8)

                ' Elimination steps, joined by backslashes: scaled equation 1, the -) marker,
                ' scaled equation 2, the resulting y equation with constant e*k - f*m, and finally
                ' y=i.
                stkota0 = monst4b1 & monst4b2 & "=" & monst401 & "\" & monst4en & "\" & monst4b3 & monst4b4 & "=" & monst402 & "\" & monst48C & "=" & (e * k - f * m).ToString() & "\" & monst482

                ' Substitution step showing b times i, with i taken from monst48B so that a
                ' negative appears in parentheses; for example, b = -3 and i = -2 give -3×(-2). A
                ' coefficient of ±1 keeps its 1 so the product stays visible.
                keisu = b
                东 = keisu < -1
                If 东 Then
                    monst4b2 = b.ToString() & "×" & monst48B
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b2 = "-1×" & monst48B
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b2 = "+1×" & monst48B
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b2 = "+" & b.ToString() & "×" & monst48B
                            End If
                        End If
                    End If
                End If
                ' The a x term is rebuilt from the unscaled a, because the substitution uses the
                ' original equation 1.
                keisu = a
                东 = keisu < -1
                If 东 Then
                    monst403 = a.ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = a.ToString() & monst405
                            End If
                        End If
                    End If
                End If

                monst401 = e.ToString()
                ' stkota1 is equation 1 with y replaced by its value.
                stkota1 = monst403 & monst4b2 & "=" & monst401

                ' a*h is the value of a x at the solution, left after moving b*i across; for
                ' example, a = -2 and h = 3 give -2x=-6.
                stkota2 = monst403 & "=" & (a * h).ToString()

            Else
                ' Here a and d have opposite signs, so the scaled equations are added. This branch
                ' mirrors the subtraction branch with + in place of -.
                monst4en = "+)"

                Dim monst4b1, monst4b2, monst4b3, monst4b4 As String

                k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

                keisu = a * k
                东 = keisu < -1
                If 东 Then
                    monst403 = (a * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = (a * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = b * k
                东 = keisu < -1
                If 东 Then
                    monst404 = (b * k).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & (b * k).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst401 = (e * k).ToString()

                m = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
                keisu = d * m
                东 = keisu < -1
                If 东 Then
                    monst406 = (d * m).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst406 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst406 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst406 = (d * m).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = c * m
                东 = keisu < -1
                If 东 Then
                    monst408 = (c * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst408 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst408 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst408 = "+" & (c * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst402 = (f * m).ToString()

                monst4b1 = monst403.PadLeft(4) : monst4b2 = monst404.PadLeft(4)
                monst4b3 = monst406.PadLeft(4) : monst4b4 = monst408.PadLeft(4)

                ' Remaining y coefficient after adding the scaled equations, formatted as in the
                ' subtraction branch.
                keisu = b * k + c * m
                东 = keisu < -1
                If 东 Then
                    monst4b5 = (b * k + c * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b5 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b5 = monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b5 = (b * k + c * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst48C = monst4b5.PadLeft(8)

                ' The constant after adding is e*k + f*m.
                stkota0 = monst4b1 & monst4b2 & "=" & monst401 & "\" & monst4en & "\" & monst4b3 & monst4b4 & "=" & monst402 & "\" & monst48C & "=" & (e * k + f * m).ToString() & "\" & monst482

                keisu = b
                东 = keisu < -1
                If 东 Then
                    monst4b2 = b.ToString() & "×" & monst48B
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b2 = "-1×" & monst48B
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b2 = "+1×" & monst48B
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b2 = "+" & b.ToString() & "×" & monst48B
                            End If
                        End If
                    End If
                End If
                keisu = a
                东 = keisu < -1
                If 东 Then
                    monst403 = a.ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = a.ToString() & monst405
                            End If
                        End If
                    End If
                End If

                monst401 = e.ToString()
                stkota1 = monst403 & monst4b2 & "=" & monst401

                stkota2 = monst403 & "=" & (a * h).ToString()
            End If

        Else

            ' Eliminating y. When b and c share a sign, the equations are subtracted.
            If c * b > 0 Then

                monst4en = "-)"

                Dim monst4b1, monst4b2, monst4b3, monst4b4 As String

                ' Equation 1 is scaled by m = Smallbai(|b|, |c|) / |b| and equation 2 by k =
                ' Smallbai(|b|, |c|) / |c|. The letters are swapped compared with the x case.
                m = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

                keisu = a * m
                东 = keisu < -1
                If 东 Then
                    monst403 = (a * m).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = (a * m).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = b * m
                东 = keisu < -1
                If 东 Then
                    monst404 = (b * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & (b * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst401 = (e * m).ToString()

                k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                keisu = d * k
                东 = keisu < -1
                If 东 Then
                    monst406 = (d * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst406 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst406 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst406 = (d * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = c * k
                东 = keisu < -1
                If 东 Then
                    monst408 = (c * k).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst408 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst408 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst408 = "+" & (c * k).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst402 = (f * k).ToString()

                monst4b1 = monst403.PadLeft(4) : monst4b2 = monst404.PadLeft(4)
                monst4b3 = monst406.PadLeft(4) : monst4b4 = monst408.PadLeft(4)

                ' Remaining x coefficient. It begins its line, so a positive 1 prints as a plain x
                ' with no +.
                keisu = a * m - d * k
                东 = keisu < -1
                If 东 Then
                    monst4b5 = (a * m - d * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b5 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b5 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b5 = (a * m - d * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                ' The x term is right-aligned to 4 characters and followed by four spaces. This
                ' keeps it under the x column and gives the same 8-character width before = as the
                ' y case.
                monst48C = monst4b5.PadLeft(4) & "    "

                ' The elimination steps end with x=h here, since x is the variable that remains.
                stkota0 = monst4b1 & monst4b2 & "=" & monst401 & "\" & monst4en & "\" & monst4b3 & monst4b4 & "=" & monst402 & "\" & monst48C & "=" & (e * m - f * k).ToString() & "\" & monst481

                ' Substitution into equation 1 showing a times h, with h in parentheses when
                ' negative. As the leading term it gets no +, so a = 1 prints as 1×h.
                keisu = a
                东 = keisu < -1
                If 东 Then
                    monst4b1 = a.ToString() & "×" & monst48A
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b1 = "-1×" & monst48A
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b1 = "1×" & monst48A
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b1 = a.ToString() & "×" & monst48A
                            End If
                        End If
                    End If
                End If
                ' b y is reformatted from the unscaled b for the original equation 1.
                keisu = b
                东 = keisu < -1
                If 东 Then
                    monst404 = b.ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & b.ToString() & monst407
                            End If
                        End If
                    End If
                End If

                monst401 = e.ToString()
                ' Equation 1 with x replaced by its value.
                stkota1 = monst4b1 & monst404 & "=" & monst401

                ' Removing + turns the b y text into the left side of b y = b*i; for example, +3y
                ' becomes 3y, while a negative term keeps its minus sign.
                monst404 = monst404.Replace("+", "") : stkota2 = monst404 & "=" & (b * i).ToString()

            Else

                ' Here b and c have opposite signs, so the scaled equations are added. Otherwise
                ' this branch mirrors the subtraction branch.
                monst4en = "+)"

                Dim monst4b1, monst4b2, monst4b3, monst4b4 As String

                m = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

                keisu = a * m
                东 = keisu < -1
                If 东 Then
                    monst403 = (a * m).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst403 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst403 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst403 = (a * m).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = b * m
                东 = keisu < -1
                If 东 Then
                    monst404 = (b * m).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & (b * m).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst401 = (e * m).ToString()

                k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
                keisu = d * k
                东 = keisu < -1
                If 东 Then
                    monst406 = (d * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst406 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst406 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst406 = (d * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                keisu = c * k
                东 = keisu < -1
                If 东 Then
                    monst408 = (c * k).ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst408 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst408 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst408 = "+" & (c * k).ToString() & monst407
                            End If
                        End If
                    End If
                End If
                monst402 = (f * k).ToString()

                monst4b1 = monst403.PadLeft(4) : monst4b2 = monst404.PadLeft(4)
                monst4b3 = monst406.PadLeft(4) : monst4b4 = monst408.PadLeft(4)

                keisu = a * m + d * k
                东 = keisu < -1
                If 东 Then
                    monst4b5 = (a * m + d * k).ToString() & monst405
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b5 = "-" & monst405
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b5 = monst405
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b5 = (a * m + d * k).ToString() & monst405
                            End If
                        End If
                    End If
                End If
                monst48C = monst4b5.PadLeft(4) & "    "

                ' The constant after adding is e*m + f*k.
                stkota0 = monst4b1 & monst4b2 & "=" & monst401 & "\" & monst4en & "\" & monst4b3 & monst4b4 & "=" & monst402 & "\" & monst48C & "=" & (e * m + f * k).ToString() & "\" & monst481

                keisu = a
                东 = keisu < -1
                If 东 Then
                    monst4b1 = a.ToString() & "×" & monst48A
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst4b1 = "-1×" & monst48A
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst4b1 = "1×" & monst48A
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst4b1 = a.ToString() & "×" & monst48A
                            End If
                        End If
                    End If
                End If
                keisu = b
                东 = keisu < -1
                If 东 Then
                    monst404 = b.ToString() & monst407
                Else
                    东 = keisu = -1
                    If 东 Then
                        monst404 = "-" & monst407
                    Else
                        东 = keisu = 1
                        If 东 Then
                            monst404 = "+" & monst407
                        Else
                            东 = keisu > 1
                            If 东 Then
                                monst404 = "+" & b.ToString() & monst407
                            End If
                        End If
                    End If
                End If

                monst401 = e.ToString()
                stkota1 = monst4b1 & monst404 & "=" & monst401

                monst404 = monst404.Replace("+", "") : stkota2 = monst404 & "=" & (b * i).ToString()
            End If
        End If


    End Sub

    ''' <summary>
    ''' Builds a substitution-method problem whose first equation is already solved for y. As in
    ''' HoSiki4, the solution (h, i) is chosen first.
    ''' </summary>
    Public Sub HoSiki5()

        Call syoki()

        Dim a, b, c, d, e, f, h, i As Integer
        miti(1) = 6
        monst(0) = "次の連立方程式を解きなさい。"

        Dim mkota5 As Integer = 0

        Dim monst501 As String = ""
        Dim monst502 As String = ""
        Dim monst503, monst50K As String
        Dim monst504 As String = ""
        Dim monst505 As String = ""
        Dim monst506 As String
        Dim monst507 As String = ""
        Dim monst508 As String = ""

        Dim monst51, monst52, monst581, monst582 As String

        Dim monst583 As String = ""
        Dim monst584 As String = ""
        Dim monst585 As String = ""
        Dim monst58A As String = ""
        Dim monst58B As String = ""

        monst51 = "" : monst52 = "" : monst581 = "" : monst582 = ""

        monst505 = "x" : monst507 = "y"

        Dim keisu As Integer
        Dim 东 As Boolean

        ' With b = 1, the loop test a*c <> b*d becomes a*c <> d, so d - a*c, the x coefficient
        ' after substitution, is never 0. The constants also stay within -29 to 29.
        Do

            a = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then a = -1 * a
            ' b is fixed at 1 so that a x + y = e can be shown as y = -a x + e.
            b = 1
            c = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c = -1 * c

            d = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d = -1 * d

            h = rnd.Next(1, 20) - 10 : i = rnd.Next(1, 20) - 10

            ' h and i are formatted for the substitution step as in HoSiki4, with negatives in
            ' parentheses.
            keisu = h
            东 = keisu < 0
            If 东 Then
                monst58A = "(" + h.ToString + ")"
            Else
                东 = keisu = 0
                If 东 Then
                    monst58A = "0"
                Else
                    东 = keisu > 0
                    If 东 Then
                        monst58A = h.ToString
                    End If
                End If
            End If

            keisu = i
            东 = keisu < 0
            If 东 Then
                monst58B = "(" + i.ToString + ")"
            Else
                东 = keisu = 0
                If 东 Then
                    monst58B = "0"
                Else
                    东 = keisu > 0
                    If 东 Then
                        monst58B = i.ToString
                    End If
                End If
            End If

            ' Since b is 1, e = a*h + i, so i = e - a*h; this is the form later shown as y = -a x
            ' + e.
            e = a * h + b * i
            f = d * h + c * i

        Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30

        ' Formats -a x, the x term on the right of y =. For example, a = 3 gives -3x, a = -1 gives
        ' x and a = 1 gives -x. As the first term on that side it never gets a +.
        keisu = a
        东 = keisu < -1
        If 东 Then
            monst503 = (-1 * a).ToString() & monst505
        Else
            东 = keisu = -1
            If 东 Then
                monst503 = monst505
            Else
                东 = keisu = 1
                If 东 Then
                    monst503 = "-" & monst505
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst503 = (-1 * a).ToString() & monst505
                    End If
                End If
            End If
        End If

        ' b is always 1 here, so only the branch giving a bare y runs.
        keisu = b
        东 = keisu < -1
        If 东 Then
            monst504 = b.ToString() & monst507
        Else
            东 = keisu = -1
            If 东 Then
                monst504 = "-" & monst507
            Else
                东 = keisu = 1
                If 东 Then
                    monst504 = monst507
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst504 = "+" & b.ToString() & monst507
                    End If
                End If
            End If
        End If

        ' The d x term leads equation 2 and follows the usual leading-term rules.
        keisu = d
        东 = keisu < -1
        If 东 Then
            monst506 = d.ToString() & monst505
        Else
            东 = keisu = -1
            If 东 Then
                monst506 = "-" & monst505
            Else
                东 = keisu = 1
                If 东 Then
                    monst506 = monst505
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst506 = d.ToString() & monst505
                    End If
                End If
            End If
        End If

        ' Builds the c y term, plus monst50K, which is c followed by an opening parenthesis for
        ' the substitution line. For example, c = 3 gives +3y and +3(, and c = -1 gives -y and -(.
        keisu = c
        东 = keisu < -1
        If 东 Then
            monst501 = c.ToString() & monst507
            monst50K = c.ToString() & "("
        Else
            东 = keisu = -1
            If 东 Then
                monst501 = "-" & monst507
                monst50K = "-("
            Else
                东 = keisu = 1
                If 东 Then
                    monst501 = "+" & monst507
                    monst50K = "+("
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst501 = "+" & c.ToString() & monst507
                        monst50K = "+" & c.ToString() & "("
                    End If
                End If
            End If
        End If

        ' Constant e on the right of y = -a x + e. Negatives keep their own minus, positives get
        ' +, and 0 is left out so the line ends at the x term.
        keisu = e
        东 = keisu < 0
        If 东 Then
            monst508 = (e).ToString()
        Else
            东 = keisu = 0
            If 东 Then
                monst508 = ""
            Else
                东 = keisu > 0
                If 东 Then
                    monst508 = "+" & e.ToString()
                End If
            End If
        End If

        monst502 = f.ToString()

        ' Equation 1 is printed as y = -a x + e and equation 2 as d x + c y = f.
        monst51 = monst504 & "=" & monst503 & monst508
        monst52 = monst506 & monst501 & "=" & monst502

        monst0 = monst51 & "\" & monst52

        ' The answer lines are reused in the worked steps: x=h closes the e = 0 version of
        ' stkota0, and y=i becomes stkota2.
        monst581 = "x=" & h.ToString()
        monst582 = "y=" & i.ToString()

        mkota0 = monst581 & "\" & monst582

        ' Expanding c(-a x + e) gives -a*c x + c*e. monst583 is the -a*c x term, written with a
        ' sign because it follows d x.
        keisu = -1 * a * c
        东 = keisu < -1
        If 东 Then
            monst583 = (-1 * a * c).ToString() & monst505
        Else
            东 = keisu = -1
            If 东 Then
                monst583 = "-" & monst505
            Else
                东 = keisu = 1
                If 东 Then
                    monst583 = "+" & monst505
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst583 = "+" & (-1 * a * c).ToString() & monst505
                    End If
                End If
            End If
        End If
        ' monst504 is reused for the c*e constant, always with an explicit sign. The case e = 0 is
        ' rebuilt separately below.
        If c * e < 0 Then
            monst504 = (c * e).ToString()
        Else
            monst504 = "+" & (c * e).ToString()
        End If
        ' Collected x coefficient d - a*c. It is nonzero because the loop required a*c <> d, and
        ' it begins its line, so a positive 1 prints as x.
        keisu = d - 1 * a * c
        东 = keisu < -1
        If 东 Then
            ' & binds more loosely than - and *, so the number is computed before x is appended.
            monst584 = d - 1 * a * c & monst505
        Else
            东 = keisu = -1
            If 东 Then
                monst584 = "-" & monst505
            Else
                东 = keisu = 1
                If 东 Then
                    monst584 = monst505
                Else
                    东 = keisu > 1
                    If 东 Then
                        monst584 = (d - a * c).ToString() & monst505
                    End If
                End If
            End If
        End If
        ' Substitution steps: d x + c(-a x + e) = f, then the expanded form, then (d - a*c) x = f
        ' - e*c. Example: a = 2, c = 3, d = 1, h = 1, i = 2 gives e = 4 and f = 7, producing
        ' x+3(-2x+4)=7, then x-6x+12=7, then -5x=-5.
        stkota0 = monst506 & monst50K & monst503 & monst508 & ")" & "=" & monst502 & "\" & monst506 & monst583 & monst504 &
                "=" & monst502 & "\" & monst584 & "=" & (f - e * c).ToString()

        ' When e is 0 there is no constant to expand, so stkota0 is rebuilt as d x - a*c x = f,
        ' then (d - a*c) x = (d - a*c)*h, then x=h.
        If e = 0 Then
            ' monst50K is reused here to hold the -a*c x term.
            keisu = -1 * a * c
            东 = keisu < -1
            If 东 Then
                monst50K = (-1 * a * c).ToString() & monst505
            Else
                东 = keisu = -1
                If 东 Then
                    monst50K = "-" & monst505
                Else
                    东 = keisu = 1
                    If 东 Then
                        monst50K = "+" & monst505
                    Else
                        东 = keisu > 1
                        If 东 Then
                            monst50K = "+" & (-1 * a * c).ToString() & monst505
                        End If
                    End If
                End If
            End If
            keisu = d - 1 * a * c
            东 = keisu < -1
            If 东 Then
                monst585 = (d - 1 * a * c).ToString() & monst505
            Else
                东 = keisu = -1
                If 东 Then
                    monst585 = "-" & monst505
                Else
                    东 = keisu = 1
                    If 东 Then
                        monst585 = monst505
                    Else
                        东 = keisu > 1
                        If 东 Then
                            monst585 = (d - 1 * a * c).ToString() & monst505
                        End If
                    End If
                End If
            End If
            ' The middle line uses (d - a*c)*h as its right side. This equals f when e is 0,
            ' because then i = -a*h and f = d*h + c*i.
            stkota0 = monst506 & monst50K & "=" & monst502 & "\" & monst585 & "=" & ((d - 1 * a * c) * h).ToString() & "\" &
                     monst581


        End If

        ' stkota1 puts h back into y = -a x + e, with h in parentheses when negative; the example
        ' above gives y=-2×1+4.
        stkota1 = monst507 & "=" & (-1 * a).ToString() & "×" & monst58A & monst508

        ' The last step is the answer line y=i itself.
        stkota2 = monst582

    End Sub


End Class
