' Builds a random pair of linear equations in x and y that have small integer solutions, and
' writes out the problem, its answers and two worked elimination layouts. HoSiki16 first draws
' coefficients in a retry loop and solves the system by Cramer's rule. It then reduces each
' equation by common divisors and divides it by a random denominator, so the problem shows
' fractional coefficients. Finally it lays out the elimination steps from the reduced integer
' coefficients. Output goes into the form's fields monst(0), monst0, mkota0, stkota0, stkota1 and
' stkota2, with "\" separating display lines and "#n/d#" marking a fraction.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Uses no arguments and reads the form's rnd generator. The system it works with is a x + b y
    ''' = e together with z x + y(w x + x y) = f. Local string and counter variables are reused from
    ''' one stage to the next, so the order in which the strings are assembled matters.
    ''' </summary>
    Sub HoSiki16()
        syoki()
        miti(1) = 8
        ' Sets the prompt that asks the student to solve the simultaneous equations.
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h As Integer
        Dim i, j, k, l As Integer
        Dim z, y, w, x As Integer
        Dim sum As Integer = 0
        Dim sum2, sum3, sum4 As Integer
        Dim etmp, etmp1, etmp2, etmp3, etmp4, etmp5 As Integer
        Dim term1x As String = ""
        Dim term1y As String = ""
        Dim term2x As String = ""
        Dim term2y As String = ""
        Dim rhs1 As String = ""
        Dim rhs2 As String = ""
        Dim varX, varY As String
        varX = "x"
        varY = "y"
        Dim kt1, kt2 As String
        kt1 = ""
        kt2 = ""
        Dim line1, line2 As String
        line1 = ""
        line2 = ""
        Dim hayami1, ltsub11, ltsub21, ltsub22 As String
        hayami1 = ""
        ltsub11 = ""
        ltsub21 = ""
        ltsub22 = ""
        Dim opMark As String = ""
        Dim pad1x As String = ""
        Dim pad1y As String = ""
        Dim pad2x As String = ""
        Dim pad2y As String = ""
        Dim padRhs1 As String = ""
        Dim padRhs2 As String = ""
        Dim diffTerm As String = ""

        ' Redraws the whole system until four things hold: the determinant a*c - b*d is nonzero;
        ' both solutions are nonzero integers below 10 in magnitude; and the factor y in front of
        ' the parentheses is not 1 or -1.
        Do
            ' Each of a, b, e, f, z, y, w and x is drawn from 1..9 and then given a sign by a coin
            ' flip, so none of them is zero.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            ' Redraws the second equation's parameters until d and c are nonzero. For example,
            ' z=2, y=-1 and w=2 give d=0 and force another draw.
            Do
                z = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    z = -1 * z
                End If
                y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    y = -1 * y
                End If
                w = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    w = -1 * w
                End If
                x = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    x = -1 * x
                End If
                ' Expanding z x + y(w x + x y) = f gives d x + c y = f, so d and c are the x and y
                ' coefficients of the second equation.
                d = z + y * w
                c = y * x
            Loop Until d <> 0 And c <> 0
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                e = -1 * e
            End If
            f = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                f = -1 * f
            End If

            ' Cramer's rule for x: the numerator is e*c - b*f and the denominator is a*c - b*d.
            ' With a=2, b=3, d=3, c=-2, e=7 and f=4 this gives -26 over -13.
            etmp1 = e * c - b * f
            etmp2 = a * c - b * d
            ' Keeps the denominator positive so that any minus sign sits on the numerator. The
            ' example becomes 26 over 13.
            If etmp2 < 0 Then
                etmp2 = -1 * etmp2
                etmp1 = -1 * etmp1
            End If
            sum = 1
            ' Keeps the largest h up to 2000 that divides both values. The magnitudes can reach at
            ' most 810 and 1539, so this finds the full common divisor. In the example sum is 13,
            ' leaving 2 over 1. A numerator of 0 reduces to 0 over 1.
            For h = 1 To 2000
                If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                    sum = h
                End If
            Next
            ' sum divides both values exactly, so storing the quotient back in an Integer loses
            ' nothing.
            etmp1 = etmp1 / sum
            etmp2 = etmp2 / sum

            ' A whole answer is printed plainly. Any other answer uses the #numerator/denominator#
            ' markup, with the minus sign placed before the first #.
            If etmp2 = 1 Then
                kt1 = "x=" & etmp1.ToString
            Else

                If etmp1 < 0 Then
                    kt1 = "x=-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
                Else
                    kt1 = "x=#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
                End If
            End If

            ' The same steps for y, using e*d - a*f over b*d - a*c. In the example this is 13 over
            ' 13, so y=1.
            etmp3 = e * d - a * f
            etmp4 = b * d - a * c
            If etmp4 < 0 Then
                etmp4 = -1 * etmp4
                etmp3 = -1 * etmp3
            End If
            sum = 1
            For h = 1 To 2000
                If etmp3 Mod h = 0 And etmp4 Mod h = 0 Then
                    sum = h
                End If
            Next
            etmp3 = etmp3 / sum
            etmp4 = etmp4 / sum

            If etmp4 = 1 Then
                kt2 = "y=" & etmp3.ToString
            Else

                If etmp3 < 0 Then
                    kt2 = "y=-#" & Math.Abs(etmp3).ToString & "/" & etmp4.ToString & "#"
                Else
                    kt2 = "y=#" & Math.Abs(etmp3).ToString & "/" & etmp4.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And Math.Abs(etmp1) < 10 And Math.Abs(etmp3) < 10 And etmp2 = 1 And etmp4 = 1 And Math.Abs(y) <> 1 And kt1 <> "x=0" And kt2 <> "y=0"

        ' Divides a, b and e by their largest common divisor up to 10. Because |a| is at most 9,
        ' that is their full common divisor, and the solutions do not change.
        etmp1 = a
        etmp3 = b
        etmp2 = e
        sum = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp3 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        a = etmp1 / sum
        b = etmp3 / sum
        e = etmp2 / sum
        ' Divides z, y and f by a common divisor but skips h equal to |y|, so y never becomes 1 or
        ' -1. Dividing all three together keeps z x + y(w x + x y) = f equivalent.
        etmp1 = z
        etmp3 = y
        etmp2 = f
        sum = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp3 Mod h = 0 And etmp2 Mod h = 0 And Math.Abs(etmp3) <> h Then
                sum = h
            End If
        Next
        z = etmp1 / sum
        y = etmp3 / sum
        f = etmp2 / sum
        ' Next divides z, w, x and f together. This scales both the bracket and the term outside
        ' it while leaving y as it is.
        etmp1 = z
        etmp3 = w
        etmp2 = x
        etmp4 = f
        sum = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp3 Mod h = 0 And etmp2 Mod h = 0 And etmp4 Mod h = 0 Then
                sum = h
            End If
        Next
        z = etmp1 / sum
        w = etmp3 / sum
        x = etmp2 / sum
        f = etmp4 / sum

        ' Splits a, b and e into several factors: a factor common to all three (sum), pairwise
        ' factors sum2 for a and b, sum3 for b and e, sum4 for a and e, and the leftover parts
        ' etmp1, etmp5 and etmp3. For a=2, b=4, e=3 this gives sum2=2, leftovers 1, 2 and 3, and
        ' every other factor equal to 1.
        etmp1 = a
        etmp5 = b
        etmp3 = e
        sum = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp5 Mod h = 0 And etmp3 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp5 = etmp5 / sum
        etmp3 = etmp3 / sum
        sum2 = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp5 Mod h = 0 Then
                sum2 = h
            End If
        Next
        etmp1 = etmp1 / sum2
        etmp5 = etmp5 / sum2
        sum3 = 1
        For h = 1 To 10
            If etmp5 Mod h = 0 And etmp3 Mod h = 0 Then
                sum3 = h
            End If
        Next
        etmp5 = etmp5 / sum3
        etmp3 = etmp3 / sum3
        sum4 = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp3 Mod h = 0 Then
                sum4 = h
            End If
        Next
        etmp1 = etmp1 / sum4
        etmp3 = etmp3 / sum4
        ' Picks one of seven products of those factors as the display denominator etmp, and the
        ' first equation is shown divided through by it. In the example, case 0 gives 12 and case
        ' 4 gives 1*2*2 = 4.
        Select Case rnd.Next(0, 7)
            Case 0
                etmp = etmp1 * etmp5 * etmp3 * sum * sum2 * sum3 * sum4
            Case 1
                etmp = etmp1 * sum * sum2 * sum3 * sum4
            Case 2
                etmp = etmp5 * sum * sum2 * sum3 * sum4
            Case 3
                etmp = etmp3 * sum * sum2 * sum3 * sum4
            Case 4
                etmp = etmp1 * etmp5 * sum * sum2 * sum3 * sum4
            Case 5
                etmp = etmp1 * etmp3 * sum * sum2 * sum3 * sum4
            Case 6
                etmp = etmp5 * etmp3 * sum * sum2 * sum3 * sum4
        End Select
        ' Each of a, b and e is divided by etmp and reduced, with etmp's sign moved onto the
        ' numerator. With etmp=4 the line reads #1/2#x+y=#3/4#.
        etmp1 = a
        etmp2 = etmp
        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum
        ' The leading x term gets no plus sign, and a whole coefficient of 1 or -1 shows only its
        ' sign.
        If etmp2 = 1 Then
            Select Case etmp1
                Case < -1
                    term1x = etmp1.ToString & varX
                Case -1
                    term1x = "-" & varX
                Case 1
                    term1x = "" & varX
                Case > 1
                    term1x = etmp1.ToString & varX
            End Select
        Else

            If etmp1 < 0 Then
                term1x = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varX
            Else
                term1x = "#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varX
            End If
        End If
        etmp1 = b
        etmp2 = etmp
        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum

        ' The y term comes after another term, so a positive value gets an explicit plus sign.
        If etmp2 = 1 Then
            Select Case etmp1
                Case < -1
                    term1y = etmp1.ToString & varY
                Case -1
                    term1y = "-" & varY
                Case 1
                    term1y = "+" & varY
                Case > 1
                    term1y = "+" & etmp1.ToString & varY
            End Select
        Else

            If etmp1 < 0 Then
                term1y = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varY
            Else
                term1y = "+#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varY
            End If
        End If
        etmp1 = e
        etmp2 = etmp

        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum

        ' Reduces e over etmp the same way to give the right-hand side of the first displayed
        ' equation.
        If etmp2 = 1 Then
            Select Case etmp1
                Case < 0
                    rhs1 = etmp1.ToString
                Case 0
                    rhs1 = "0"
                Case > 0
                    rhs1 = etmp1.ToString
            End Select
        Else

            If etmp1 = 0 Then
                rhs1 = "0"
            Else
                If etmp1 < 0 Then
                    rhs1 = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
                Else
                    rhs1 = "#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
                End If
            End If
        End If
        ' Repeats the same factoring and random denominator for z, y and f of the second equation.
        ' w and x stay inside the parentheses and are not scaled.
        etmp1 = z
        etmp5 = y
        etmp3 = f
        sum = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp5 Mod h = 0 And etmp3 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp5 = etmp5 / sum
        etmp3 = etmp3 / sum
        sum2 = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp5 Mod h = 0 Then
                sum2 = h
            End If
        Next
        etmp1 = etmp1 / sum2
        etmp5 = etmp5 / sum2
        sum3 = 1
        For h = 1 To 10
            If etmp5 Mod h = 0 And etmp3 Mod h = 0 Then
                sum3 = h
            End If
        Next
        etmp5 = etmp5 / sum3
        etmp3 = etmp3 / sum3
        sum4 = 1
        For h = 1 To 10
            If etmp1 Mod h = 0 And etmp3 Mod h = 0 Then
                sum4 = h
            End If
        Next
        etmp1 = etmp1 / sum4
        etmp3 = etmp3 / sum4
        Select Case rnd.Next(0, 7)
            Case 0
                etmp = etmp1 * etmp5 * etmp3 * sum * sum2 * sum3 * sum4
            Case 1
                etmp = etmp1 * sum * sum2 * sum3 * sum4
            Case 2
                etmp = etmp5 * sum * sum2 * sum3 * sum4
            Case 3
                etmp = etmp3 * sum * sum2 * sum3 * sum4
            Case 4
                etmp = etmp1 * etmp5 * sum * sum2 * sum3 * sum4
            Case 5
                etmp = etmp1 * etmp3 * sum * sum2 * sum3 * sum4
            Case 6
                etmp = etmp5 * etmp3 * sum * sum2 * sum3 * sum4
        End Select
        ' Builds the leading x term of the second equation from z over etmp.
        etmp1 = z
        etmp2 = etmp

        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum

        If etmp2 = 1 Then
            Select Case etmp1
                Case < -1
                    hayami1 = etmp1.ToString & varX
                Case -1
                    hayami1 = "-" & varX
                Case 1
                    hayami1 = "" & varX
                Case > 1
                    hayami1 = etmp1.ToString & varX
            End Select
        Else

            If etmp1 < 0 Then
                hayami1 = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varX
            Else
                hayami1 = "#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#" & varX
            End If
        End If
        ' ltsub11 is the factor in front of the opening parenthesis, so it holds only a sign and a
        ' value, giving forms such as "+(", "-(" or "-#1/2#(".
        etmp1 = y
        etmp2 = etmp

        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum
        If etmp2 = 1 Then
            Select Case etmp1
                Case < -1
                    ltsub11 = etmp1.ToString
                Case -1
                    ltsub11 = "-"
                Case 1
                    ltsub11 = "+"
                Case > 1
                    ltsub11 = "+" & etmp1.ToString
            End Select
        Else

            If etmp1 < 0 Then
                ltsub11 = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
            Else
                ltsub11 = "+#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
            End If
        End If
        ' The bracket terms use the reduced w and x directly. w x comes first, and x y gets a plus
        ' sign when positive.
        Select Case w
            Case < -1
                ltsub21 = w.ToString & varX
            Case -1
                ltsub21 = "-" & varX
            Case 1
                ltsub21 = "" & varX
            Case > 1
                ltsub21 = w.ToString & varX
        End Select
        Select Case x
            Case < -1
                ltsub22 = x.ToString & varY
            Case -1
                ltsub22 = "-" & varY
            Case 1
                ltsub22 = "+" & varY
            Case > 1
                ltsub22 = "+" & x.ToString & varY
        End Select
        etmp1 = f
        etmp2 = etmp

        If etmp2 < 0 Then
            etmp1 = -1 * etmp1
            etmp2 = -1 * etmp2
        End If
        sum = 1
        For h = 1 To 1000
            If etmp1 Mod h = 0 And etmp2 Mod h = 0 Then
                sum = h
            End If
        Next
        etmp1 = etmp1 / sum
        etmp2 = etmp2 / sum
        ' Builds the right-hand side of the second equation from f over etmp.
        If etmp2 = 1 Then
            Select Case etmp1
                Case < 0
                    rhs2 = etmp1.ToString
                Case > 0
                    rhs2 = etmp1.ToString
            End Select
        Else
            If etmp1 < 0 Then
                rhs2 = "-#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
            Else
                rhs2 = "#" & Math.Abs(etmp1).ToString & "/" & etmp2.ToString & "#"
            End If
        End If

        ' Built before rhs1 and the term strings are reused below for the worked steps, so this
        ' assembly must stay ahead of that reuse.
        line1 = term1x & term1y & "=" & rhs1
        line2 = hayami1 & ltsub11 & "(" & ltsub21 & ltsub22 & ")=" & rhs2
        ' A backslash separates display lines. monst0 holds both equations and mkota0 holds both
        ' answers.
        monst0 = line1 & "\" & line2
        mkota0 = kt1 & "\" & kt2

        ' Recomputed because z, y, w and x were divided above. The values from the draw loop would
        ' no longer match the displayed equation.
        d = z + y * w
        c = y * x
        ' i and k are the factors for the first and second equations. Both come from the same
        ' Smallbai result, divided by |a| and by |d|. The combined line below shows only a y term,
        ' so this layout eliminates x.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case < -1
                pad1x = (a * i).ToString & varX
            Case -1
                pad1x = "-" & varX
            Case 1
                pad1x = "" & varX
            Case > 1
                pad1x = (a * i).ToString & varX
        End Select
        Select Case b * i
            Case < -1
                pad1y = (b * i).ToString & varY
            Case -1
                pad1y = "-" & varY
            Case 1
                pad1y = "+" & varY
            Case > 1
                pad1y = "+" & (b * i).ToString & varY
        End Select
        padRhs1 = (e * i).ToString
        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case < -1
                pad2x = (d * k).ToString & varX
            Case -1
                pad2x = "-" & varX
            Case 1
                pad2x = "" & varX
            Case > 1
                pad2x = (d * k).ToString & varX
        End Select
        Select Case c * k
            Case < -1
                pad2y = (c * k).ToString & varY
            Case -1
                pad2y = "-" & varY
            Case 1
                pad2y = "+" & varY
            Case > 1
                pad2y = "+" & (c * k).ToString & varY
        End Select
        padRhs2 = (f * k).ToString
        ' If a and d have the same sign, the scaled equations are subtracted and marked "-)".
        ' Otherwise they are added and marked "+)". The y coefficient and the right side are
        ' combined the same way.
        If a * d > 0 Then
            opMark = "-)"
            Select Case i * b - k * c
                Case < -1
                    diffTerm = (i * b - k * c).ToString & varY
                Case -1
                    diffTerm = "-" & varY
                Case 1
                    diffTerm = varY
                Case > 1
                    diffTerm = (i * b - k * c).ToString & varY
            End Select
            ' rhs1 now holds the combined right side. Overwriting it is fine here because line1
            ' has already been built.
            rhs1 = (e * i - f * k).ToString
        Else
            opMark = "+)"
            Select Case i * b + k * c
                Case < -1
                    diffTerm = (i * b + k * c).ToString & varY
                Case -1
                    diffTerm = "-" & varY
                Case 1
                    diffTerm = varY
                Case > 1
                    diffTerm = (i * b + k * c).ToString & varY
            End Select
            rhs1 = (e * i + f * k).ToString
        End If
        ' Padding every term to width 5 keeps the columns aligned in the stacked layout. For
        ' example, "+3y" becomes "  +3y".
        pad1x = pad1x.PadLeft(5)
        pad1y = pad1y.PadLeft(5)
        pad2x = pad2x.PadLeft(5)
        pad2y = pad2y.PadLeft(5)
        ' Five leading spaces place the lone y term under the y column.
        diffTerm = "     " & diffTerm.PadLeft(5)
        ' stkota0 lists, in order: scaled equation 1, scaled equation 2, the operation mark, the
        ' combined y line, and the y answer.
        stkota0 = pad1x & pad1y & "=" & padRhs1 & "\" & pad2x & pad2y & "=" & padRhs2 & "\" & opMark & "\" & diffTerm & "=" & rhs1 & "\" & kt2

        ' The same layout, this time eliminating y. j and l come from Smallbai applied to |b| and
        ' |c|, and the combined line carries only x.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case < -1
                pad1x = (a * j).ToString & varX
            Case -1
                pad1x = "-" & varX
            Case 1
                pad1x = "" & varX
            Case > 1
                pad1x = (a * j).ToString & varX
        End Select
        Select Case b * j
            Case < -1
                pad1y = (b * j).ToString & varY
            Case -1
                pad1y = "-" & varY
            Case 1
                pad1y = "+" & varY
            Case > 1
                pad1y = "+" & (b * j).ToString & varY
        End Select
        padRhs1 = (e * j).ToString
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case < -1
                pad2x = (d * l).ToString & varX
            Case -1
                pad2x = "-" & varX
            Case 1
                pad2x = "" & varX
            Case > 1
                pad2x = (d * l).ToString & varX
        End Select
        Select Case c * l
            Case < -1
                pad2y = (c * l).ToString & varY
            Case -1
                pad2y = "-" & varY
            Case 1
                pad2y = "+" & varY
            Case > 1
                pad2y = "+" & (c * l).ToString & varY
        End Select
        padRhs2 = (f * l).ToString
        ' The same sign rule, applied to b and c, chooses between subtraction and addition.
        If b * c > 0 Then
            opMark = "-)"
            Select Case j * a - l * d
                Case < -1
                    diffTerm = (j * a - l * d).ToString & varX
                Case -1
                    diffTerm = "-" & varX
                Case 1
                    diffTerm = varX
                Case > 1
                    diffTerm = (j * a - l * d).ToString & varX
            End Select
            rhs1 = (e * j - f * l).ToString

        Else
            opMark = "+)"
            Select Case j * a + l * d
                Case < -1
                    diffTerm = (j * a + l * d).ToString & varX
                Case -1
                    diffTerm = "-" & varX
                Case 1
                    diffTerm = varX
                Case > 1
                    diffTerm = (j * a + l * d).ToString & varX
            End Select
            rhs1 = (e * j + f * l).ToString
        End If
        pad1x = pad1x.PadLeft(5)
        pad1y = pad1y.PadLeft(5)
        pad2x = pad2x.PadLeft(5)
        pad2y = pad2y.PadLeft(5)
        ' Here the x term comes first, and five trailing spaces fill the y column.
        diffTerm = diffTerm.PadLeft(5) & "     "

        ' stkota1 follows the same order as stkota0 but ends with the x answer.
        stkota1 = pad1x & pad1y & "=" & padRhs1 & "\" & pad2x & pad2y & "=" & padRhs2 & "\" & opMark & "\" & diffTerm & "=" & rhs1 & "\" & kt1

        ' stkota2 shows the system without fractions or parentheses: a x + b y = e and d x + c y =
        ' f, using the reduced integer coefficients.
        Select Case a
            Case < -1
                term1x = a.ToString & varX
            Case -1
                term1x = "-" & varX
            Case 1
                term1x = "" & varX
            Case > 1
                term1x = a.ToString & varX
        End Select
        Select Case b
            Case < -1
                term1y = b.ToString & varY
            Case -1
                term1y = "-" & varY
            Case 1
                term1y = "+" & varY
            Case > 1
                term1y = "+" & b.ToString & varY
        End Select

        rhs1 = e.ToString

        Select Case d
            Case < -1
                term2x = d.ToString & varX
            Case -1
                term2x = "-" & varX
            Case 1
                term2x = "" & varX
            Case > 1
                term2x = d.ToString & varX
        End Select
        Select Case c
            Case < -1
                term2y = c.ToString & varY
            Case -1
                term2y = "-" & varY
            Case 1
                term2y = "+" & varY
            Case > 1
                term2y = "+" & c.ToString & varY
        End Select
        rhs2 = f.ToString
        stkota2 = term1x & term1y & "=" & rhs1 & "\" & term2x & term2y & "=" & rhs2

    End Sub
End Class
