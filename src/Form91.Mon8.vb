' Generates ten random simultaneous linear equations in x and y, each written with parentheses to
' expand, and draws the first three with optional answers. Coefficients are redrawn until the
' expanded system has a unique solution with small reduced fractions, found by Cramer's rule. Each
' equation is then divided through by common factors, and the expanded coefficients are recomputed
' so the printed form and the working agree. Results go into shared arrays: monst holds the
' instruction and problem texts, mkota the answers, and stkota three kinds of working at offsets
' 0, 10 and 20 from the problem number, each record joining its lines with a backslash. Drawing
' through Gyou2 and Gkakko starts only after all records are built, and img is handed to
' PictureBox1 last.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    Sub Mon8()
        Dim i As Integer
        Dim mon As Integer
        Dim num As Integer
        Dim pos As Integer
        Dim gcd As Integer

        Dim p1 As Integer
        Dim q1 As Integer
        Dim m1 As Integer
        Dim r1 As Integer
        Dim m2 As Integer
        Dim p2 As Integer
        Dim q2 As Integer
        Dim m3 As Integer
        Dim p3 As Integer
        Dim q3 As Integer

        Dim ax1 As Integer
        Dim by1 As Integer
        Dim ax2 As Integer
        Dim by2 As Integer
        Dim c1 As Integer
        Dim c2 As Integer

        Dim xn As Integer
        Dim xd As Integer
        Dim yn As Integer
        Dim yd As Integer
        Dim wk1 As Integer
        Dim wk2 As Integer

        Dim kx1 As Integer
        Dim kx2 As Integer
        Dim ky1 As Integer
        Dim ky2 As Integer

        Dim sx11 As String
        Dim sy11 As String
        Dim se11 As String
        Dim sx12 As String
        Dim sy12 As String
        Dim se12 As String
        Dim sx21 As String
        Dim sx31 As String
        Dim sy31 As String
        Dim sx32 As String
        Dim sy32 As String
        Dim sc1 As String
        Dim sc2 As String
        Dim sx As String
        Dim sy As String
        Dim se As String
        Dim ansx As String
        Dim ansy As String
        Dim n1 As String
        Dim n2 As String
        Dim st As String

        Dim t11 As String
        Dim t12 As String
        Dim t13 As String
        Dim t14 As String
        Dim t21 As String
        Dim t22 As String
        Dim t23 As String
        Dim t24 As String
        Dim t25 As String
        Dim t26 As String

        syoki()
        miti(1) = 8

        ' Clears a 600 by 610 area to white through g before the header and problems are drawn, so
        ' nothing from an earlier set shows through.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Entry 0 holds the instruction line (Solve the following simultaneous equations), drawn
        ' at the top after the loop; entries 1 to 10 hold the problems.
        monst(0) = "次の連立方程式を解きなさい。"

        For mon = 1 To 10
            ' Every formatting string is reset for each problem; the Select Case blocks below have
            ' no branch for zero, so a string that matched no case would otherwise keep the text
            ' of the previous problem.
            sx31 = ""
            sy31 = ""
            sx32 = ""
            sc1 = ""
            sy32 = ""
            sc2 = ""
            se = ""
            sx11 = ""
            sy11 = ""
            sx12 = ""
            sy12 = ""
            se12 = ""
            se11 = ""
            sx21 = ""
            t25 = ""
            t26 = ""
            ansx = ""
            n1 = ""
            ansy = ""
            n2 = ""
            t11 = ""
            t12 = ""
            t13 = ""
            t14 = ""
            t21 = ""
            t24 = ""
            t23 = ""
            t22 = ""
            sx = "x"
            sy = "y"

            ' Repeats whole draws until the system has a unique solution whose reduced fractions
            ' have denominators below 11 and numerators of magnitude below 10; a draw failing
            ' these bounds starts over from new coefficients.
            Do
                Do
                    Do
                        ' The first equation has the form p1 x + q1 y = m1(x + r1 y) + c1, so
                        ' moving the right side over gives ax1 = p1 - m1 and by1 = q1 - r1*m1.
                        ' Each value is 1 to 9 with a random sign, and draws where either expanded
                        ' coefficient is zero, such as p1 = m1, are rejected.
                        p1 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then p1 = -1 * p1
                        q1 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then q1 = -1 * q1
                        m1 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then m1 = -1 * m1
                        r1 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then r1 = -1 * r1
                        ax1 = p1 - m1
                        by1 = q1 - r1 * m1
                    Loop Until ax1 <> 0 And by1 <> 0

                    ' The second equation has the form m2(p2 x + q2 y) = m3(p3 x + q3 y) + c2,
                    ' which expands to ax2 = m2*p2 - m3*p3 and by2 = m2*q2 - m3*q3; both must be
                    ' nonzero.
                    Do
                        m2 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then m2 = -1 * m2
                        p2 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then p2 = -1 * p2
                        q2 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then q2 = -1 * q2
                        m3 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then m3 = -1 * m3
                        p3 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then p3 = -1 * p3
                        q3 = rnd.Next(1, 10)
                        If rnd.Next(0, 2) < 1 Then q3 = -1 * q3
                        ax2 = m2 * p2 - m3 * p3
                        by2 = m2 * q2 - m3 * q3
                    Loop Until ax2 <> 0 And by2 <> 0
                Loop Until ax1 * by2 <> ax2 * by1

                ' At this point the rows are not proportional (ax1*by2 <> ax2*by1), so exactly one
                ' solution exists. Constants come from -30 to 29, with zero excluded.
                Do
                    c1 = rnd.Next(0, 60) - 30
                    c2 = rnd.Next(0, 60) - 30
                Loop Until c1 <> 0 And c2 <> 0
                ' Cramer's rule: x = (c1*by2 - by1*c2) / (ax1*by2 - by1*ax2). For ax1=1, by1=2,
                ' ax2=3, by2=-1, c1=5, c2=1 this gives -7/-7, which the sign flip and reduction
                ' turn into x=1.
                xn = c1 * by2 - by1 * c2
                xd = ax1 * by2 - by1 * ax2
                ' The denominator is made positive so the sign of the answer sits only in the
                ' numerator, which the minus-sign test in the formatting below relies on.
                If xd < 0 Then
                    xd = -1 * xd
                    xn = -1 * xn
                End If

                ' Divisors up to xd are tried, so the fraction is in lowest terms (0/3 with a
                ' denominator over 2000 was left by divisors only up to 2000). When xn is 0, gcd
                ' becomes xd, giving x=0.
                gcd = 1
                For i = 1 To xd
                    If xn Mod i = 0 And xd Mod i = 0 Then gcd = i
                Next
                ' gcd divides both values exactly, so nothing is lost. Example: -3/6 has gcd 3 and
                ' becomes -1/2, stored as x=-#1/2#.
                xn = xn / gcd
                xd = xd / gcd
                ' A whole-number result is written plainly; otherwise the magnitude goes between #
                ' markers, with any minus sign placed before the first marker.
                If xd = 1 Then
                    ansx = "x=" & xn.ToString
                Else
                    If xn < 0 Then
                        ansx = "x=-#" & Math.Abs(xn).ToString & "/" & xd.ToString & "#"
                    Else
                        ansx = "x=#" & Math.Abs(xn).ToString & "/" & xd.ToString & "#"
                    End If
                End If

                ' Same rule for y: y = (c1*ax2 - ax1*c2) / (by1*ax2 - ax1*by2). With the example
                ' above this gives 14/7, so y=2; checking, 1*1 + 2*2 = 5 and 3*1 - 1*2 = 1.
                yn = c1 * ax2 - ax1 * c2
                yd = by1 * ax2 - ax1 * by2
                ' As for x, the sign moves onto the numerator and the fraction is reduced by the
                ' largest common divisor found by trial up to yd, so a yn of 0 yields y=0.
                If yd < 0 Then
                    yd = -1 * yd
                    yn = -1 * yn
                End If

                gcd = 1
                For i = 1 To yd
                    If yn Mod i = 0 And yd Mod i = 0 Then gcd = i
                Next
                yn = yn / gcd
                yd = yd / gcd
                If yd = 1 Then
                    ansy = "y=" & yn.ToString
                Else
                    If yn < 0 Then
                        ansy = "y=-#" & Math.Abs(yn).ToString & "/" & yd.ToString & "#"
                    Else
                        ansy = "y=#" & Math.Abs(yn).ToString & "/" & yd.ToString & "#"
                    End If
                End If

            Loop Until ax1 * by2 <> by1 * ax2 And xd < 11 And yd < 11 And Math.Abs(xn) < 10 And Math.Abs(yn) < 10

            ' The chosen equations are now simplified for display without changing their solution:
            ' m2, m3 and c2 share a divisor that scales both sides of the second equation equally.
            ' Trying divisors up to 20 covers every case because |m2| is at most 9.
            xn = m2
            wk1 = m3
            xd = c2
            gcd = 1
            For i = 1 To 20
                If xn Mod i = 0 And wk1 Mod i = 0 And xd Mod i = 0 Then gcd = i
            Next
            m2 = xn / gcd
            m3 = wk1 / gcd
            c2 = xd / gcd

            ' Next p2, q2, p3, q3 and the already reduced c2 are divided by their common divisor,
            ' which again divides the whole second equation through.
            xn = p2
            yn = q2
            wk1 = p3
            xd = q3
            yd = c2
            gcd = 1
            For i = 1 To 20
                If xn Mod i = 0 And xn Mod i = 0 And yn Mod i = 0 And wk1 Mod i = 0 And xd Mod i = 0 And yd Mod i = 0 Then gcd = i
            Next
            p2 = xn / gcd
            q2 = yn / gcd
            p3 = wk1 / gcd
            q3 = xd / gcd
            c2 = yd / gcd

            ' For the first equation p1, q1, m1 and c1 are divided together; r1 stays as is
            ' because it sits inside the parentheses and its term is scaled through m1. Example:
            ' 4x+2y=2(x+3y)+6 becomes 2x+y=(x+3y)+3.
            xn = p1
            wk2 = q1
            yn = m1
            yd = c1
            gcd = 1
            For i = 1 To 20
                If xn Mod i = 0 And yn Mod i = 0 And wk2 Mod i = 0 And yd Mod i = 0 Then gcd = i
            Next
            p1 = xn / gcd
            q1 = wk2 / gcd
            m1 = yn / gcd
            c1 = yd / gcd

            ' Terms follow textbook style: a coefficient of 1 or -1 shows only its sign, the
            ' leading term has no plus, and a following term gets an explicit plus. None of these
            ' values can be zero, so no zero branch is needed.
            Select Case p1
                Case < -1
                    t11 = p1.ToString & sx
                Case -1
                    t11 = "-" & sx
                Case 1
                    t11 = sx
                Case Is > 1
                    t11 = p1.ToString & sx
            End Select

            Select Case q1
                Case < -1
                    t12 = q1.ToString & sy
                Case -1
                    t12 = "-" & sy
                Case 1
                    t12 = "+" & sy
                Case Is > 1
                    t12 = "+" & q1.ToString & sy
            End Select

            ' m1 multiplies the parentheses, so 1 becomes an empty string and -1 a bare minus,
            ' giving (x+3y) or -(x+3y).
            Select Case m1
                Case < -1
                    t13 = m1.ToString
                Case -1
                    t13 = "-"
                Case 1
                    t13 = ""
                Case Is > 1
                    t13 = m1.ToString
            End Select

            Select Case r1
                Case < -1
                    t14 = r1.ToString & sy
                Case -1
                    t14 = "-" & sy
                Case 1
                    t14 = "+" & sy
                Case Is > 1
                    t14 = "+" & r1.ToString & sy
            End Select

            ' m2 and m3 are formatted like m1, as multipliers written directly before an opening
            ' parenthesis.
            Select Case m2
                Case < -1
                    t21 = m2.ToString
                Case -1
                    t21 = "-"
                Case 1
                    t21 = ""
                Case Is > 1
                    t21 = m2.ToString
            End Select

            Select Case p2
                Case < -1
                    t22 = p2.ToString & sx
                Case -1
                    t22 = "-" & sx
                Case 1
                    t22 = sx
                Case Is > 1
                    t22 = p2.ToString & sx
            End Select

            Select Case q2
                Case < -1
                    t23 = q2.ToString & sy
                Case -1
                    t23 = "-" & sy
                Case 1
                    t23 = "+" & sy
                Case Is > 1
                    t23 = "+" & q2.ToString & sy
            End Select

            Select Case m3
                Case < -1
                    t24 = m3.ToString
                Case -1
                    t24 = "-"
                Case 1
                    t24 = ""
                Case Is > 1
                    t24 = m3.ToString
            End Select

            Select Case p3
                Case < -1
                    t25 = p3.ToString & sx
                Case -1
                    t25 = "-" & sx
                Case 1
                    t25 = sx
                Case Is > 1
                    t25 = p3.ToString & sx
            End Select

            Select Case q3
                Case < -1
                    t26 = q3.ToString & sy
                Case -1
                    t26 = "-" & sy
                Case 1
                    t26 = "+" & sy
                Case Is > 1
                    t26 = "+" & q3.ToString & sy
            End Select

            ' c1 and c2 were drawn nonzero and only divided since, so in practice only the signed
            ' branches are taken.
            If c1 < 0 Then
                sc1 = c1.ToString
            ElseIf c1 = 0 Then
                sc1 = ""
            ElseIf c1 > 0 Then
                sc1 = "+" & c1.ToString
            End If

            If c2 < 0 Then
                sc2 = c2.ToString
            ElseIf c2 = 0 Then
                sc2 = ""
            ElseIf c2 > 0 Then
                sc2 = "+" & c2.ToString
            End If

            ' With the earlier example this yields 2x+y=(x+3y)+3; the x inside the parentheses
            ' always has coefficient 1, matching how ax1 = p1 - m1 is expanded.
            n1 = t11 & t12 & "=" & t13 & "(x" & t14 & ")" & sc1
            ' Produces text such as 2(3x-y)=-(x+4y)+5 for m2=2, p2=3, q2=-1, m3=-1, p3=1, q3=4,
            ' c2=5.
            n2 = t21 & "(" & t22 & t23 & ")=" & t24 & "(" & t25 & t26 & ")" & sc2

            ' Both equations go into one record separated by a backslash, and the two answers
            ' likewise; the drawing loop splits each record at its first backslash.
            monst(mon) = n1 & "\" & n2
            mkota(mon) = ansx & "\" & ansy

            ' The expanded coefficients are recomputed because the reductions above changed the p,
            ' q, m and c values, and the working must match the simplified equations as displayed.
            ax1 = p1 - m1
            by1 = q1 - r1 * m1
            ax2 = m2 * p2 - m3 * p3
            by2 = m2 * q2 - m3 * q3

            ' Working for eliminating x: each expanded equation is multiplied by Smallbai of the
            ' two absolute x coefficients divided by its own |ax|, and the scaled rows use the
            ' same sign rules as the problem text.
            kx1 = Smallbai(Math.Abs(ax1), Math.Abs(ax2)) / Math.Abs(ax1)
            Select Case ax1 * kx1
                Case < -1
                    sx11 = (ax1 * kx1).ToString & sx
                Case -1
                    sx11 = "-" & sx
                Case 1
                    sx11 = sx
                Case Is > 1
                    sx11 = (ax1 * kx1).ToString & sx
            End Select

            Select Case by1 * kx1
                Case < -1
                    sy11 = (by1 * kx1).ToString & sy
                Case -1
                    sy11 = "-" & sy
                Case 1
                    sy11 = "+" & sy
                Case Is > 1
                    sy11 = "+" & (by1 * kx1).ToString & sy
            End Select

            se11 = (c1 * kx1).ToString

            kx2 = Smallbai(Math.Abs(ax1), Math.Abs(ax2)) / Math.Abs(ax2)
            Select Case ax2 * kx2
                Case < -1
                    sx12 = (ax2 * kx2).ToString & sx
                Case -1
                    sx12 = "-" & sx
                Case 1
                    sx12 = sx
                Case Is > 1
                    sx12 = (ax2 * kx2).ToString & sx
            End Select

            Select Case by2 * kx2
                Case < -1
                    sy12 = (by2 * kx2).ToString & sy
                Case -1
                    sy12 = "-" & sy
                Case 1
                    sy12 = "+" & sy
                Case Is > 1
                    sy12 = "+" & (by2 * kx2).ToString & sy
            End Select

            se12 = (c2 * kx2).ToString

            ' When ax1 and ax2 have the same sign, the scaled rows are subtracted (marked -));
            ' otherwise they are added (marked +)). The combined line shows only a y term and the
            ' combined constant.
            If ax1 * ax2 > 0 Then
                se = "-)"
                Select Case kx1 * by1 - kx2 * by2
                    Case < -1
                        sx21 = (kx1 * by1 - kx2 * by2).ToString & sy
                    Case -1
                        sx21 = "-" & sy
                    Case 1
                        sx21 = sy
                    Case Is > 1
                        sx21 = (kx1 * by1 - kx2 * by2).ToString & sy
                End Select
                sc1 = (c1 * kx1 - c2 * kx2).ToString
            Else
                se = "+)"
                Select Case kx1 * by1 + kx2 * by2
                    Case < -1
                        sx21 = (kx1 * by1 + kx2 * by2).ToString & sy
                    Case -1
                        sx21 = "-" & sy
                    Case 1
                        sx21 = sy
                    Case Is > 1
                        sx21 = (kx1 * by1 + kx2 * by2).ToString & sy
                End Select
                sc1 = (c1 * kx1 + c2 * kx2).ToString
            End If
            ' Each term is right-aligned to five characters so the x and y columns of the two rows
            ' line up.
            sx11 = sx11.PadLeft(5)
            sy11 = sy11.PadLeft(5)
            sx12 = sx12.PadLeft(5)
            sy12 = sy12.PadLeft(5)
            ' The combined line has no x term, so five spaces fill the x column and the y term
            ' lands under the y column above.
            sx21 = "     " & sx21.PadLeft(5)
            ' The record holds the first scaled row, the second scaled row, the operation marker,
            ' the combined line and the y answer, separated by backslashes.
            stkota(mon) = sx11 & sy11 & "=" & se11 & "\" & sx12 & sy12 & "=" & se12 & "\" & se & "\" & sx21 & "=" & sc1 & "\" & ansy

            ' The same working for eliminating y uses Smallbai of the absolute y coefficients;
            ' rows are subtracted when by1 and by2 share a sign and added otherwise.
            ky1 = Smallbai(Math.Abs(by1), Math.Abs(by2)) / Math.Abs(by1)
            Select Case ax1 * ky1
                Case < -1
                    sx11 = (ax1 * ky1).ToString & sx
                Case -1
                    sx11 = "-" & sx
                Case 1
                    sx11 = sx
                Case Is > 1
                    sx11 = (ax1 * ky1).ToString & sx
            End Select

            Select Case by1 * ky1
                Case < -1
                    sy11 = (by1 * ky1).ToString & sy
                Case -1
                    sy11 = "-" & sy
                Case 1
                    sy11 = "+" & sy
                Case Is > 1
                    sy11 = "+" & (by1 * ky1).ToString & sy
            End Select
            se11 = (c1 * ky1).ToString

            ky2 = Smallbai(Math.Abs(by1), Math.Abs(by2)) / Math.Abs(by2)
            Select Case ax2 * ky2
                Case < -1
                    sx12 = (ax2 * ky2).ToString & sx
                Case -1
                    sx12 = "-" & sx
                Case 1
                    sx12 = sx
                Case Is > 1
                    sx12 = (ax2 * ky2).ToString & sx
            End Select

            Select Case by2 * ky2
                Case < -1
                    sy12 = (by2 * ky2).ToString & sy
                Case -1
                    sy12 = "-" & sy
                Case 1
                    sy12 = "+" & sy
                Case Is > 1
                    sy12 = "+" & (by2 * ky2).ToString & sy
            End Select
            se12 = (c2 * ky2).ToString

            If by1 * by2 > 0 Then
                se = "-)"
                Select Case ky1 * ax1 - ky2 * ax2
                    Case < -1
                        sx21 = (ky1 * ax1 - ky2 * ax2).ToString & sx
                    Case -1
                        sx21 = "-" & sx
                    Case 1
                        sx21 = sx
                    Case Is > 1
                        sx21 = (ky1 * ax1 - ky2 * ax2).ToString & sx
                End Select
                sc1 = (c1 * ky1 - c2 * ky2).ToString
            Else
                se = "+)"
                Select Case ky1 * ax1 + ky2 * ax2
                    Case < -1
                        sx21 = (ky1 * ax1 + ky2 * ax2).ToString & sx
                    Case -1
                        sx21 = "-" & sx
                    Case 1
                        sx21 = sx
                    Case Is > 1
                        sx21 = (ky1 * ax1 + ky2 * ax2).ToString & sx
                End Select
                sc1 = (c1 * ky1 + c2 * ky2).ToString
            End If

            sx11 = sx11.PadLeft(5)
            sy11 = sy11.PadLeft(5)
            sx12 = sx12.PadLeft(5)
            sy12 = sy12.PadLeft(5)
            ' Here the combined line keeps only an x term, so it is padded into the x column and
            ' followed by five spaces where the y column would be.
            sx21 = sx21.PadLeft(5) & "     "
            ' Stored ten entries after the x-elimination working, and it ends with the x answer
            ' instead of the y answer.
            stkota(mon + 10) = sx11 & sy11 & "=" & se11 & "\" & sx12 & sy12 & "=" & se12 & "\" & se & "\" & sx21 & "=" & sc1 & "\" & ansx

            ' Builds the expanded standard form, ax x + by y = c, of both equations with the same
            ' sign rules and stores it at mon+20 with the two rows separated by a backslash.
            Select Case ax1
                Case < -1
                    sx31 = ax1.ToString & sx
                Case -1
                    sx31 = "-" & sx
                Case 1
                    sx31 = sx
                Case Is > 1
                    sx31 = ax1.ToString & sx
            End Select

            Select Case by1
                Case < -1
                    sy31 = by1.ToString & sy
                Case -1
                    sy31 = "-" & sy
                Case 1
                    sy31 = "+" & sy
                Case Is > 1
                    sy31 = "+" & by1.ToString & sy
            End Select

            sc1 = c1.ToString

            Select Case ax2
                Case < -1
                    sx32 = ax2.ToString & sx
                Case -1
                    sx32 = "-" & sx
                Case 1
                    sx32 = sx
                Case Is > 1
                    sx32 = ax2.ToString & sx
            End Select

            Select Case by2
                Case < -1
                    sy32 = by2.ToString & sy
                Case -1
                    sy32 = "-" & sy
                Case 1
                    sy32 = "+" & sy
                Case Is > 1
                    sy32 = "+" & by2.ToString & sy
            End Select

            sc2 = c2.ToString

            stkota(mon + 20) = sx31 & sy31 & "=" & sc1 & "\" & sx32 & sy32 & "=" & sc2

        Next

        ' Drawing starts only after all ten problems are built, beginning with the instruction
        ' line at the top left at size 25.
        Gyou2(0, 0, monst(0), 25)

        ' Problems 1 to 3 are drawn, each block 170 pixels below the previous one, so the labels
        ' start at y = 70, 240 and 410; ax1 and by1 serve as the horizontal and vertical offsets,
        ' both zero for these three.
        For num = 1 To 3
            If num < 4 Then
                ax1 = 0
                by1 = 0
            Else
                ax1 = 300
                by1 = -510
            End If

            ' Splits the stored problem at its first backslash into its two equation lines; the
            ' answer record is split the same way below.
            st = monst(num)
            pos = st.IndexOf("\")
            n1 = st.Substring(0, pos)
            n2 = st.Substring(pos + 1)

            st = mkota(num)
            pos = st.IndexOf("\")
            ansx = st.Substring(0, pos)
            ansy = st.Substring(pos + 1)

            Gyou2(0 + ax1, 170 * num - 100 + by1, "(" & num.ToString & ")", 20)
            Gkakko(70 + ax1, 170 * num - 90 + by1, 150)
            Gyou2(100 + ax1 - 14, 170 * num - 100 + by1, n1, 20)
            Gyou2(100 + ax1 - 14, 170 * num - 100 + 55 + by1, n2, 20)

            ' The combined answer is drawn 110 pixels below the first equation at size 30, and
            ' only while RadioButton5 is checked.
            If RadioButton5.Checked Then Gyou2(100 + ax1, 170 * num - 100 + 110 + by1, ansx & "," & ansy, 30)

        Next

        ' img is assigned to the picture box last, after every drawing call has been made.
        PictureBox1.Image = img
    End Sub

End Class
