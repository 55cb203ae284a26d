' Generates random exercises on simultaneous equations in two unknowns, one kind per method, and
' writes the problem, the answer and the worked-solution text into shared form fields. Each method
' draws integer coefficients in a retry loop until the system has a unique solution whose reduced
' fractions stay small, then formats that answer from Cramer-style numerators over the
' determinant. HoSiki11 shows one equation with decimal coefficients and the other with fractional
' ones, while HoSiki12 shows one equation with a bracketed term. Both then build two elimination
' walk-throughs (removing x, then removing y) in stkota0 and stkota1, and the plain integer system
' in stkota2. Rows are joined by backslashes and fractions are wrapped in # marks.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' Draws the system ax1·x + bx1·y = e1, d1·x + c1·y = f1 in integers. It displays the first
    ''' equation with every term divided by 10 and the second with every term divided by a random
    ''' factor h, so both show non-integer coefficients but keep the same solution.
    ''' </summary>
    Sub HoSiki11()
        Dim ax1, bx1, c1, d1, e1, f1, h As Integer
        Dim x, y, w, z, y2, m, n, o, p, ans1, ans2, ans3, ans4 As Integer
        Dim sx, sy, sax, say, sbx, sby, ssc, ssd, sanx, sany, smx, smy As String
        Dim ssx, skx1, sky1, skx2, smx1, smy1, smy2, sdy As String

        syoki()
        miti(1) = 7

        monst(0) = "次の連立方程式を解きなさい。"

        sax = "" : say = "" : sbx = "" : sby = "" : ssc = "" : ssd = "" : sanx = "" : sany = "" : smx = "" : smy = ""
        ssx = "" : skx1 = "" : sky1 = "" : skx2 = "" : smx1 = "" : smy1 = "" : smy2 = "" : sdy = ""
        sx = "x" : sy = "y"

        ' Retries until the determinant ax1*c1 - bx1*d1 is nonzero, both reduced denominators are
        ' below 11 and both numerator magnitudes are below 20. Coefficients are 1 to 9 and
        ' constants 1 to 29, each with a random sign, so no term is zero.
        Do
            ax1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ax1 = -1 * ax1
            bx1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then bx1 = -1 * bx1
            c1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then c1 = -1 * c1
            d1 = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then d1 = -1 * d1
            e1 = rnd.Next(1, 30) : If rnd.Next(0, 2) < 1 Then e1 = -1 * e1
            f1 = rnd.Next(1, 30) : If rnd.Next(0, 2) < 1 Then f1 = -1 * f1
            ' Cramer's rule gives x = (e1*c1 - bx1*f1) / (ax1*c1 - bx1*d1). Any minus sign is
            ' moved onto the numerator so that the denominator is positive.
            x = e1 * c1 - bx1 * f1
            y = ax1 * c1 - bx1 * d1
            If y < 0 Then
                y = -1 * y
                x = -1 * x
            End If

            ' Keeps the largest i up to 2000 that divides both values, which is their full gcd
            ' because |y| is at most 162. Example: x = -12 and y = 18 give m = 6 and the answer
            ' -2/3. If x is 0, m becomes y itself, so y reduces to 1 and the text reads "x=0".
            m = 1
            For i As Integer = 1 To 2000
                If (x Mod i = 0) And (y Mod i = 0) Then
                    m = i
                End If
            Next i
            ' Integer "/" yields a Double; because m divides exactly, the assignment back to
            ' Integer loses nothing.
            x = x / m
            y = y / m

            ' Whole answers are written plainly. Other answers put the numerator's magnitude and
            ' the denominator between # marks, with any minus sign placed before the first mark,
            ' e.g. "x=-#2/3#".
            If y = 1 Then
                sanx = "x=" & x.ToString
            Else
                If x < 0 Then
                    sanx = "x=-#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
                Else
                    sanx = "x=#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
                End If
            End If

            ' y = (e1*d1 - ax1*f1) / (bx1*d1 - ax1*c1) uses the same determinant with both signs
            ' flipped, and is reduced and formatted in the same way as x.
            z = e1 * d1 - ax1 * f1

            y2 = bx1 * d1 - ax1 * c1
            If y2 < 0 Then
                y2 = -1 * y2
                z = -1 * z
            End If

            m = 1
            For i As Integer = 1 To 2000
                If (z Mod i = 0) And (y2 Mod i = 0) Then
                    m = i
                End If
            Next i
            z = z / m
            y2 = y2 / m

            If y2 = 1 Then
                sany = "y=" & z.ToString
            Else
                If z < 0 Then
                    sany = "y=-#" & Math.Abs(z).ToString & "/" & y2.ToString & "#"
                Else
                    sany = "y=#" & Math.Abs(z).ToString & "/" & y2.ToString & "#"
                End If
            End If

        Loop Until ax1 * c1 <> bx1 * d1 And y < 11 And y2 < 11 And Math.Abs(x) < 20 And Math.Abs(z) < 20

        ' Removes the largest common factor up to 10 from the first equation's terms; since |ax1|
        ' is at most 9, this is their full common factor. Example: 2x + 4y = 6 becomes x + 2y = 3.
        x = ax1 : w = bx1 : z = e1
        m = 1
        For i As Integer = 1 To 10
            If (x Mod i = 0) And (w Mod i = 0) And (z Mod i = 0) Then m = i
        Next i
        ax1 = x / m
        bx1 = w / m
        e1 = z / m

        ' The first equation is displayed with each term divided by h = 10.
        h = 10

        ' Each term over 10 is reduced first. A whole result keeps integer form, with 1 and -1
        ' shown as a bare x or -x; otherwise the quotient is printed as a decimal. Example: ax1 =
        ' 3 gives "0.3x", and ax1 = 5 reduces to 1/2, giving "0.5x". Double.ToString follows the
        ' current culture's decimal separator.
        x = ax1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        If y = 1 Then
            Select Case x
                Case Is < -1
                    sax = x.ToString & sx
                Case Is = -1
                    sax = "-" & sx
                Case Is = 1
                    sax = sx
                Case Is > 1
                    sax = x.ToString & sx
            End Select
        Else
            sax = (x / y).ToString & sx
        End If

        ' The y term always carries its sign, with a leading + when positive, so it can be
        ' appended straight after the x term.
        x = bx1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        If y = 1 Then
            Select Case x
                Case Is < -1
                    say = x.ToString & sy
                Case Is = -1
                    say = "-" & sy
                Case Is = 1
                    say = "+" & sy
                Case Is > 1
                    say = "+" & x.ToString & sy
            End Select
        Else
            If x < 0 Then
                say = (x / y).ToString & sy
            Else
                say = "+" & (x / y).ToString & sy
            End If
        End If

        ' Constant term e1/10, in the same style but with no variable and no leading +.
        x = e1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        If y = 1 Then
            Select Case x
                Case Is < 0
                    ssc = x.ToString
                Case Is = 0
                    ssc = "0"
                Case Is > 0
                    ssc = x.ToString
            End Select
        Else
            If x = 0 Then
                ssc = "0"
            Else
                ssc = (x / y).ToString
            End If
        End If

        ' Splits the factors of the copies x, w, z of d1, c1, f1. First m, their common factor up
        ' to 10, is divided out; then n, o and p, the remaining pairwise common factors of (x,w),
        ' (w,z) and (x,z). d1, c1 and f1 themselves stay unchanged.
        x = d1 : w = c1 : z = f1
        m = 1
        For i As Integer = 1 To 10
            If (x Mod i = 0) And (w Mod i = 0) And (z Mod i = 0) Then m = i
        Next i
        x = x / m
        w = w / m
        z = z / m
        n = 1
        For i As Integer = 1 To 10
            If (x Mod i = 0) And (w Mod i = 0) Then n = i
        Next i
        x = x / n
        w = w / n
        o = 1
        For i As Integer = 1 To 10
            If (w Mod i = 0) And (z Mod i = 0) Then o = i
        Next i
        w = w / o
        z = z / o
        p = 1
        For i As Integer = 1 To 10
            If (x Mod i = 0) And (z Mod i = 0) Then p = i
        Next i
        x = x / p
        z = z / p
        ' Sets h to a random product of those factors, so that the second equation's terms over h
        ' become fractions that partly cancel. Example: d1=2, c1=3, f1=4 give m=n=o=1, p=2 and
        ' z=2; case 3 makes h = 4, and the equation shows as #1/2#x+#3/4#y=1. h can be negative or
        ' 1.
        Select Case rnd.Next(0, 7)
            Case 0
                h = x * w * z * m * n * o * p
            Case 1
                h = x * m * n * o * p
            Case 2
                h = w * m * n * o * p
            Case 3
                h = z * m * n * o * p
            Case 4
                h = x * w * m * n * o * p
            Case 5
                h = x * z * m * n * o * p
            Case 6
                h = w * z * m * n * o * p
        End Select

        ' A negative h is moved onto the numerator, so the printed denominator is positive.
        x = d1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        ' Unlike the first equation, these terms keep the # fraction form rather than decimals.
        If y = 1 Then
            Select Case x
                Case Is < -1
                    sbx = x.ToString & sx
                Case Is = -1
                    sbx = "-" & sx
                Case Is = 1
                    sbx = sx
                Case Is > 1
                    sbx = x.ToString & sx
            End Select
        Else
            If x < 0 Then
                sbx = "-#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & sx
            Else
                sbx = "#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & sx
            End If
        End If

        x = c1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        If y = 1 Then
            Select Case x
                Case Is < -1
                    sby = x.ToString & sy
                Case Is = -1
                    sby = "-" & sy
                Case Is = 1
                    sby = "+" & sy
                Case Is > 1
                    sby = "+" & x.ToString & sy
            End Select
        Else
            If x < 0 Then
                sby = "-#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & sy
            Else
                sby = "+#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & sy
            End If
        End If

        x = f1 : y = h
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If
        m = 1
        For i As Integer = 1 To 1000
            If (x Mod i = 0) And (y Mod i = 0) Then m = i
        Next i
        x = x / m
        y = y / m
        If y = 1 Then
            Select Case x
                Case Is < 0
                    ssd = x.ToString
                Case Is = 0
                    ssd = "0"
                Case Is > 0
                    ssd = x.ToString
            End Select
        Else
            If x = 0 Then
                ssd = "0"
            Else
                If x < 0 Then
                    ssd = "-#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
                Else
                    ssd = "#" & Math.Abs(x).ToString & "/" & y.ToString & "#"
                End If

            End If
        End If

        ' Problem text is the decimal equation, a backslash, then the fractional equation; mkota0
        ' joins the two answers the same way.
        smx = sax & say & "=" & ssc
        smy = sbx & sby & "=" & ssd

        monst0 = smx & "\" & smy
        mkota0 = sanx & "\" & sany


        ' Reduces both equations to smallest integer terms for the worked solutions. The first
        ' search finds the largest common factor up to 20, and the repeat runs again on the
        ' already reduced values.
        m = 1
        For i As Integer = 1 To 20
            If (ax1 Mod i = 0) And (bx1 Mod i = 0) And (e1 Mod i = 0) Then m = i
        Next i
        ax1 = ax1 / m
        bx1 = bx1 / m
        e1 = e1 / m
        m = 1
        For i As Integer = 1 To 20
            If (ax1 Mod i = 0) And (bx1 Mod i = 0) And (e1 Mod i = 0) Then m = i
        Next i
        ax1 = ax1 / m
        bx1 = bx1 / m
        e1 = e1 / m

        m = 1
        For i As Integer = 1 To 20
            If (d1 Mod i = 0) And (c1 Mod i = 0) And (f1 Mod i = 0) Then m = i
        Next i
        d1 = d1 / m
        c1 = c1 / m
        f1 = f1 / m
        m = 1
        For i As Integer = 1 To 20
            If (d1 Mod i = 0) And (c1 Mod i = 0) And (f1 Mod i = 0) Then m = i
        Next i
        d1 = d1 / m
        c1 = c1 / m
        f1 = f1 / m

        ' Multiplier for the first equation when eliminating x: Smallbai's result for |ax1| and
        ' |d1|, divided by |ax1|. ans2 divides the same result by |d1|. Only magnitudes enter, so
        ' the signs of ax1 and d1 decide below whether the scaled rows are added or subtracted.
        ans1 = Smallbai(Math.Abs(ax1), Math.Abs(d1)) / Math.Abs(ax1)
        ' Formatting rule used in every worked row: 1 and -1 drop the digit, and a y term gets a
        ' leading + when positive, while an x term, which starts its row, does not. A zero value
        ' matches no case and leaves the string as it was.
        Select Case ax1 * ans1
            Case Is < -1
                skx1 = (ax1 * ans1).ToString & sx
            Case Is = -1
                skx1 = "-" & sx
            Case Is = 1
                skx1 = sx
            Case Is > 1
                skx1 = (ax1 * ans1).ToString & sx
        End Select

        Select Case bx1 * ans1
            Case Is < -1
                sky1 = (bx1 * ans1).ToString & sy
            Case Is = -1
                sky1 = "-" & sy
            Case Is = 1
                sky1 = "+" & sy
            Case Is > 1
                sky1 = "+" & (bx1 * ans1).ToString & sy
        End Select

        skx2 = (e1 * ans1).ToString

        ans2 = Smallbai(Math.Abs(ax1), Math.Abs(d1)) / Math.Abs(d1)
        Select Case d1 * ans2
            Case Is < -1
                smx1 = (d1 * ans2).ToString & sx
            Case Is = -1
                smx1 = "-" & sx
            Case Is = 1
                smx1 = sx
            Case Is > 1
                smx1 = (d1 * ans2).ToString & sx
        End Select

        Select Case c1 * ans2
            Case Is < -1
                smy1 = (c1 * ans2).ToString & sy
            Case Is = -1
                smy1 = "-" & sy
            Case Is = 1
                smy1 = "+" & sy
            Case Is > 1
                smy1 = "+" & (c1 * ans2).ToString & sy
        End Select

        smy2 = (f1 * ans2).ToString

        ' Scaled x coefficients of the same sign mean the second row is subtracted ("-)");
        ' otherwise it is added ("+)"). sdy and ssc receive the resulting y coefficient and
        ' constant; ssc is reused here after its earlier use in the problem text.
        If ax1 * d1 > 0 Then
            ssx = "-)"
            Select Case ans1 * bx1 - ans2 * c1
                Case Is < -1
                    sdy = (ans1 * bx1 - ans2 * c1).ToString & sy
                Case Is = -1
                    sdy = "-" & sy
                Case Is = 1
                    sdy = sy
                Case Is > 1
                    sdy = (ans1 * bx1 - ans2 * c1).ToString & sy
            End Select
            ssc = (e1 * ans1 - f1 * ans2).ToString
        Else
            ssx = "+)"
            Select Case ans1 * bx1 + ans2 * c1
                Case Is < -1
                    sdy = (ans1 * bx1 + ans2 * c1).ToString & sy
                Case Is = -1
                    sdy = "-" & sy
                Case Is = 1
                    sdy = sy
                Case Is > 1
                    sdy = (ans1 * bx1 + ans2 * c1).ToString & sy
            End Select
            ssc = (e1 * ans1 + f1 * ans2).ToString
        End If

        ' Pads each term to width 5 so the two scaled rows line up in columns. The result row gets
        ' five leading spaces, which put its y term under the y column.
        skx1 = skx1.PadLeft(5)
        sky1 = sky1.PadLeft(5)
        smx1 = smx1.PadLeft(5)
        smy1 = smy1.PadLeft(5)
        sdy = "     " & sdy.PadLeft(5)

        ' Worked solution eliminating x: scaled first row, scaled second row, operator, result row
        ' and the y answer, all joined by backslashes.
        stkota0 = skx1 & sky1 & "=" & skx2 & "\" & smx1 & smy1 & "=" & smy2 & "\" & ssx & "\" & sdy & "=" & ssc & "\" & sany

        ' Second walk-through, eliminating y, with multipliers built from |bx1| and |c1| and the
        ' same formatting rules.
        ans3 = Smallbai(Math.Abs(bx1), Math.Abs(c1)) / Math.Abs(bx1)
        Select Case ax1 * ans3
            Case Is < -1
                skx1 = (ax1 * ans3).ToString & sx
            Case Is = -1
                skx1 = "-" & sx
            Case Is = 1
                skx1 = sx
            Case Is > 1
                skx1 = (ax1 * ans3).ToString & sx
        End Select

        Select Case bx1 * ans3
            Case Is < -1
                sky1 = (bx1 * ans3).ToString & sy
            Case Is = -1
                sky1 = "-" & sy
            Case Is = 1
                sky1 = "+" & sy
            Case Is > 1
                sky1 = "+" & (bx1 * ans3).ToString & sy
        End Select

        skx2 = (e1 * ans3).ToString

        ans4 = Smallbai(Math.Abs(bx1), Math.Abs(c1)) / Math.Abs(c1)
        Select Case d1 * ans4
            Case Is < -1
                smx1 = (d1 * ans4).ToString & sx
            Case Is = -1
                smx1 = "-" & sx
            Case Is = 1
                smx1 = sx
            Case Is > 1
                smx1 = (d1 * ans4).ToString & sx
        End Select

        Select Case c1 * ans4
            Case Is < -1
                smy1 = (c1 * ans4).ToString & sy
            Case Is = -1
                smy1 = "-" & sy
            Case Is = 1
                smy1 = "+" & sy
            Case Is > 1
                smy1 = "+" & (c1 * ans4).ToString & sy
        End Select

        smy2 = (f1 * ans4).ToString

        ' Here the signs of the y coefficients decide between subtraction and addition, and the
        ' result row holds an x term.
        If bx1 * c1 > 0 Then
            ssx = "-)"
            Select Case ans3 * ax1 - ans4 * d1
                Case Is < -1
                    sdy = (ans3 * ax1 - ans4 * d1).ToString & sx
                Case Is = -1
                    sdy = "-" & sx
                Case Is = 1
                    sdy = sx
                Case Is > 1
                    sdy = (ans3 * ax1 - ans4 * d1).ToString & sx
            End Select
            ssc = (e1 * ans3 - f1 * ans4).ToString
        Else
            ssx = "+)"
            Select Case ans3 * ax1 + ans4 * d1
                Case Is < -1
                    sdy = (ans3 * ax1 + ans4 * d1).ToString & sx
                Case Is = -1
                    sdy = "-" & sx
                Case Is = 1
                    sdy = sx
                Case Is > 1
                    sdy = (ans3 * ax1 + ans4 * d1).ToString & sx
            End Select
            ssc = (e1 * ans3 + f1 * ans4).ToString
        End If

        skx1 = skx1.PadLeft(5)
        sky1 = sky1.PadLeft(5)
        smx1 = smx1.PadLeft(5)
        smy1 = smy1.PadLeft(5)
        ' Trailing spaces rather than leading ones keep this x result under the x column.
        sdy = sdy.PadLeft(5) & "     "

        ' Same row layout as stkota0, but it ends with the x answer.
        stkota1 = skx1 & sky1 & "=" & skx2 & "\" & smx1 & smy1 & "=" & smy2 & "\" & ssx & "\" & sdy & "=" & ssc & "\" & sanx


        ' stkota2 shows the reduced system in integers, first equation then second.
        Select Case ax1
            Case Is < -1
                sax = ax1.ToString & sx
            Case Is = -1
                sax = "-" & sx
            Case Is = 1
                sax = sx
            Case Is > 1
                sax = ax1.ToString & sx
        End Select

        Select Case bx1
            Case Is < -1
                say = bx1.ToString & sy
            Case Is = -1
                say = "-" & sy
            Case Is = 1
                say = "+" & sy
            Case Is > 1
                say = "+" & bx1.ToString & sy
        End Select

        ssc = e1.ToString

        Select Case d1
            Case Is < -1
                sbx = d1.ToString & sx
            Case Is = -1
                sbx = "-" & sx
            Case Is = 1
                sbx = sx
            Case Is > 1
                sbx = d1.ToString & sx
        End Select

        Select Case c1
            Case Is < -1
                sby = c1.ToString & sy
            Case Is = -1
                sby = "-" & sy
            Case Is = 1
                sby = "+" & sy
            Case Is > 1
                sby = "+" & c1.ToString & sy
        End Select

        ssd = f1.ToString

        stkota2 = sax & say & "=" & ssc & "\" & sbx & sby & "=" & ssd

    End Sub

    ''' <summary>
    ''' Draws a system whose second equation is shown as s·x + r(u·x + t·y) = f, which expands to (s
    ''' + r·u)x + r·t·y = f. d and c hold that expanded form, and the answer and the worked
    ''' solutions are computed from them.
    ''' </summary>
    Public Sub HoSiki12()
        Call syoki()
        miti(1) = 7


        monst(0) = "次の連立方程式を解きなさい。"


        Dim a, b, c, d, e, f As Integer
        Dim h As Integer = 0
        Dim i, j, k, l, m, n, o, p, q, r, s, t, u As Integer
        Dim A0 As String = ""
        Dim B0 As String = ""
        Dim C0 As String = ""
        Dim D0 As String = ""
        Dim A1 As String = ""
        Dim A2 As String = ""
        Dim A3 As String = ""
        Dim A4 As String = ""
        Dim A5 As String = ""
        Dim A6 As String = ""
        Dim A7 As String = ""
        Dim A8, A9, AA As String
        Dim AB As String = ""
        Dim B8, B9, BA As String
        Dim C1 As String
        Dim C2 As String
        Dim C3 As String
        Dim C4 As String
        A0 = ""
        B0 = ""
        C0 = ""
        D0 = ""
        A8 = ""
        AA = ""
        A9 = ""
        BA = ""
        Dim D1, D2, D3 As String
        Dim D4 As String = ""
        D1 = ""
        D2 = ""
        D3 = ""
        D4 = ""
        C1 = "x"
        C2 = "y"

        ' The outer loop accepts a draw only when the determinant is nonzero, the answer
        ' denominators are below 11 and the numerator magnitudes are below 10. The inner loop
        ' first rejects any draw whose expanded x coefficient d is 0, because Math.Abs(d) is later
        ' used as a divisor. c = r*t can never be 0, since r and t are nonzero.
        Do
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b

                s = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then s = -1 * s

                r = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then r = -1 * r

                u = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then u = -1 * u

                t = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then t = -1 * t

                d = s + r * u

                c = r * t
                ' rnd.Next(1, 60) - 30 ranges over -29 to 29, so unlike the coefficients the
                ' constants can be 0.
                e = rnd.Next(1, 60) - 30
                f = rnd.Next(1, 60) - 30
            Loop Until d <> 0 And c <> 0



            ' Same Cramer numerators and reduction as in HoSiki11, using the expanded d and c. |n|
            ' is at most 9*81 + 9*90 = 1539, under the 2000 search limit, so m is the full gcd.
            o = e * c - b * f
            n = a * c - b * d
            If n < 0 Then
                n = -1 * n
                o = -1 * o
            End If
            m = 1
            For i = 1 To 2000
                If o Mod i = 0 And n Mod i = 0 Then m = i
            Next
            o = o / m
            n = n / m

            If n = 1 Then
                A8 = "x=" & o.ToString
            Else
                If o < 0 Then
                    A8 = "x=-#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                Else
                    A8 = "x=#" & Math.Abs(o).ToString & "/" & n.ToString & "#"
                End If
            End If


            q = e * d - a * f
            p = b * d - a * c
            If p < 0 Then
                p = -1 * p
                q = -1 * q
            End If
            m = 1
            For j = 1 To 2000
                If q Mod j = 0 And p Mod j = 0 Then m = j
            Next
            q = q / m
            p = p / m
            If p = 1 Then
                A9 = "y=" & q.ToString
            Else
                If q < 0 Then
                    A9 = "y=-#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                Else
                    A9 = "y=#" & Math.Abs(q).ToString & "/" & p.ToString & "#"
                End If
            End If

        Loop Until a * c <> b * d And n < 11 And p < 11 And Math.Abs(o) < 10 And Math.Abs(q) < 10


        ' Divides a, b and e by their largest common factor up to 10. If e is 0, every i divides
        ' it, so only a and b limit m.
        o = a
        q = b
        n = e
        m = 1
        For i = 1 To 10
            If o Mod i = 0 And q Mod i = 0 And n Mod i = 0 Then m = i
        Next
        a = o / m
        b = q / m
        e = n / m

        ' Divides s, r and f by a common factor; dividing s·x + r(...) = f through by that factor
        ' leaves the bracket unchanged.
        o = s
        q = r
        n = f
        m = 1
        For j = 1 To 10
            If o Mod j = 0 And q Mod j = 0 And n Mod j = 0 Then m = j
        Next
        s = o / m
        r = q / m
        f = n / m

        ' Then divides s, u, t and f by a common factor, which scales the bracket instead of r.
        ' Both steps keep the solution unchanged. Example: 2x + 3(2x + 4y) = 6 becomes x + 3(x +
        ' 2y) = 3.
        o = s
        q = u
        n = t
        p = f
        m = 1
        For k = 1 To 10
            If o Mod k = 0 And q Mod k = 0 And n Mod k = 0 And p Mod k = 0 Then m = k
        Next
        s = o / m
        u = q / m
        t = n / m
        f = p / m


        Select Case a
            Case Is < -1
                A0 = a.ToString & C1
            Case Is = -1
                A0 = "-" & C1
            Case 1
                A0 = C1
            Case Is > 1
                A0 = a.ToString & C1
        End Select

        Select Case b
            Case Is < -1
                B0 = b.ToString & C2
            Case Is = -1
                B0 = "-" & C2
            Case Is = 1
                B0 = "+" & C2
            Case Is > 1
                B0 = "+" & b.ToString & C2
        End Select

        Select Case s
            Case Is < -1
                D1 = s.ToString & C1
            Case Is = -1
                D1 = "-" & C1
            Case 1
                D1 = C1
            Case Is > 1
                D1 = s.ToString & C1
        End Select

        ' r is printed as a sign and a number only, directly before the bracket: -3 gives "-3("
        ' and 1 gives "+(". u opens the bracket, so it gets no leading +.
        Select Case r
            Case Is < -1
                D2 = r.ToString
            Case Is = -1
                D2 = "-"
            Case 1
                D2 = "+"
            Case Is > 1
                D2 = "+" & r.ToString
        End Select

        Select Case u
            Case Is < -1
                D3 = u.ToString & C1
            Case Is = -1
                D3 = "-" & C1
            Case 1
                D3 = C1
            Case Is > 1
                D3 = u.ToString & C1
        End Select

        Select Case t
            Case Is < -1
                D4 = t.ToString & C2
            Case Is = -1
                D4 = "-" & C2
            Case Is = 1
                D4 = "+" & C2
            Case Is > 1
                D4 = "+" & t.ToString & C2
        End Select

        C0 = e.ToString
        D0 = f.ToString


        ' The order in which the two equations are displayed is chosen at random.
        If rnd.Next(0, 2) < 1 Then
            B8 = A0 & B0 & "=" & C0
            BA = D1 & D2 & "(" & D3 & D4 & ")" & "=" & D0
        Else
            BA = A0 & B0 & "=" & C0
            B8 = D1 & D2 & "(" & D3 & D4 & ")" & "=" & D0
        End If


        ' A8 and A9 were formatted from the unreduced draw; the reductions above keep an
        ' equivalent system, so the answers still hold.
        monst0 = B8 & "\" & BA
        mkota0 = A8 & "\" & A9


        ' Recomputes the expanded coefficients from the reduced s, r, u and t; the worked
        ' solutions and stkota2 use these values, not the ones from the loop.
        d = s + r * u
        c = r * t

        ' Multipliers i and k for eliminating x, built from |a| and |d| as in HoSiki11.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

        Select Case a * i
            Case Is < -1
                A1 = (a * i).ToString & C1
            Case Is = -1
                A1 = "-" & C1
            Case 1
                A1 = C1
            Case Is > 1
                A1 = (a * i).ToString & C1
        End Select

        Select Case b * i
            Case Is < -1
                A2 = (b * i).ToString & C2
            Case Is = -1
                A2 = "-" & C2
            Case Is = 1
                A2 = "+" & C2
            Case Is > 1
                A2 = "+" & (b * i).ToString & C2
        End Select


        A7 = (e * i).ToString

        k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * k
            Case Is < -1
                A3 = (d * k).ToString & C1
            Case Is = -1
                A3 = "-" & C1
            Case 1
                A3 = C1
            Case Is > 1
                A3 = (d * k).ToString & C1
        End Select

        Select Case c * k
            Case Is < -1
                A4 = (c * k).ToString & C2
            Case Is = -1
                A4 = "-" & C2
            Case Is = 1
                A4 = "+" & C2
            Case Is > 1
                A4 = "+" & (c * k).ToString & C2
        End Select

        A5 = (f * k).ToString


        ' Same-sign x coefficients mean subtract, otherwise add; AA and AB receive the result
        ' row's y term and constant.
        If a * d > 0 Then
            A6 = "-)"
            Select Case i * b - k * c
                Case Is < -1
                    AA = (i * b - k * c).ToString & C2
                Case Is = -1
                    AA = "-" & C2
                Case 1
                    AA = C2
                Case Is > 1
                    AA = (i * b - k * c).ToString & C2
            End Select

            AB = (e * i - f * k).ToString

        Else
            A6 = "+)"
            Select Case i * b + k * c
                Case Is < -1
                    AA = (i * b + k * c).ToString & C2
                Case Is = -1
                    AA = "-" & C2
                Case 1
                    AA = C2
                Case Is > 1
                    AA = (i * b + k * c).ToString & C2
            End Select

            AB = (e * i + f * k).ToString
        End If

        ' Pads to width 5 so the columns line up; the leading spaces on AA place its y term under
        ' the y column.
        A1 = A1.PadLeft(5)
        A2 = A2.PadLeft(5)
        A3 = A3.PadLeft(5)
        A4 = A4.PadLeft(5)
        AA = "     " & AA.PadLeft(5)

        stkota0 = A1 & A2 & "=" & A7 & "\" & A3 & A4 & "=" & A5 & "\" & A6 & "\" & AA & "=" & AB & "\" & A9


        ' Multipliers j and l for eliminating y, built from |b| and |c|; the result row here holds
        ' an x term.
        j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * j
            Case Is < -1
                A1 = (a * j).ToString & C1
            Case Is = -1
                A1 = "-" & C1
            Case 1
                A1 = C1
            Case Is > 1
                A1 = (a * j).ToString & C1
        End Select

        Select Case b * j
            Case Is < -1
                A2 = (b * j).ToString & C2
            Case Is = -1
                A2 = "-" & C2
            Case Is = 1
                A2 = "+" & C2
            Case Is > 1
                A2 = "+" & (b * j).ToString & C2
        End Select

        A7 = (e * j).ToString

        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case Is < -1
                A3 = (d * l).ToString & C1
            Case Is = -1
                A3 = "-" & C1
            Case 1
                A3 = C1
            Case Is > 1
                A3 = (d * l).ToString & C1
        End Select

        Select Case c * l
            Case Is < -1
                A4 = (c * l).ToString & C2
            Case Is = -1
                A4 = "-" & C2
            Case Is = 1
                A4 = "+" & C2
            Case Is > 1
                A4 = "+" & (c * l).ToString & C2
        End Select

        A5 = (f * l).ToString


        If b * c > 0 Then
            A6 = "-)"

            Select Case j * a - l * d
                Case Is < -1
                    AA = (j * a - l * d).ToString & C1
                Case Is = -1
                    AA = "-" & C1
                Case 1
                    AA = C1
                Case Is > 1
                    AA = (j * a - l * d).ToString & C1
            End Select

            AB = (e * j - f * l).ToString

        Else
            A6 = "+)"

            Select Case j * a + l * d
                Case Is < -1
                    AA = (j * a + l * d).ToString & C1
                Case Is = -1
                    AA = "-" & C1
                Case 1
                    AA = C1
                Case Is > 1
                    AA = (j * a + l * d).ToString & C1
            End Select

            AB = (e * j + f * l).ToString
        End If

        A1 = A1.PadLeft(5)
        A2 = A2.PadLeft(5)
        A3 = A3.PadLeft(5)
        A4 = A4.PadLeft(5)
        ' Trailing spaces keep the x result under the x column.
        AA = AA.PadLeft(5) & "     "
        stkota1 = A1 & A2 & "=" & A7 & "\" & A3 & A4 & "=" & A5 & "\" & A6 & "\" & AA & "=" & AB & "\" & A8

        Select Case a
            Case Is < -1
                A0 = a.ToString & C1
            Case Is = -1
                A0 = "-" & C1
            Case 1
                A0 = C1
            Case Is > 1
                A0 = a.ToString & C1
        End Select

        Select Case b
            Case Is < -1
                B0 = b.ToString & C2
            Case Is = -1
                B0 = "-" & C2
            Case Is = 1
                B0 = "+" & C2
            Case Is > 1
                B0 = "+" & b.ToString & C2
        End Select

        C0 = e.ToString

        ' A8 and A9 are reused here for the terms of the expanded second equation. This overwrite
        ' must stay after the answers have been copied into mkota0, stkota0 and stkota1.
        Select Case d
            Case Is < -1
                A8 = d.ToString & C1
            Case Is = -1
                A8 = "-" & C1
            Case 1
                A8 = C1
            Case Is > 1
                A8 = d.ToString & C1
        End Select

        Select Case c
            Case Is < -1
                A9 = c.ToString & C2
            Case Is = -1
                A9 = "-" & C2
            Case Is = 1
                A9 = "+" & C2
            Case Is > 1
                A9 = "+" & c.ToString & C2
        End Select

        D0 = f.ToString

        ' stkota2 is the expanded integer system, always with the a/b equation first, whatever
        ' display order was chosen above.
        stkota2 = A0 & B0 & "=" & C0 & "\" & A8 & A9 & "=" & D0
    End Sub

End Class
