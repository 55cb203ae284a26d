' Generates two kinds of random simultaneous-equation exercises for Form101 and fills the form's
' shared strings with the problem, the answer and the worked steps. HoSiki6 builds a system whose
' first equation is already solved for x and has integer answers, with a substitution solution;
' HoSiki7 builds a general system with non-integer fractional answers and shows elimination of x
' and of y. Both run syoki first, then set miti(1) and monst(0), then write the problem to monst0,
' the answer to mkota0 and the steps to stkota0 to stkota2. Each of those strings is made of rows
' separated by "\", and fractions are written as "#numerator/denominator#".
Imports System.Runtime.InteropServices.ComTypes

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Picks the solution first (kx, tx), then derives the right-hand sides from it, so the answer
    ''' is always an integer pair in -9..9.
    ''' </summary>
    Sub HoSiki6()   '①
        syoki()
        miti(1) = 6
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ex As Integer
        Dim fx As Integer
        Dim kx As Integer
        Dim tx As Integer
        Dim big As Integer = 0
        Dim axstr As String = ""
        Dim bxstr As String = ""
        Dim cxstr As String
        Dim dxstr As String = ""
        Dim exstr As String = ""
        Dim fxstr As String
        Dim eqstr As String = ""
        fxstr = ""
        cxstr = ""
        Dim answerstr As String = ""
        Dim axstr0, axstr1, axstr2, axstr3 As String
        Dim eq1 As String = ""
        Dim eq2 As String = ""
        Dim eq3 As String = ""
        Dim eq4 As String = ""
        Dim eq5 As String = ""
        Dim eq6 As String = ""
        Dim eq7 As String = ""
        Dim eq8 As String = ""
        Dim eq9 As String = ""
        Dim eqa As String = ""
        axstr0 = ""
        axstr2 = ""
        axstr1 = ""
        axstr3 = ""
        exstr = "x"
        fxstr = "y"

        ' Redraws until the system "x + bx·y = ex, dx·x + cx·y = fx" has a nonzero determinant (cx
        ' - bx·dx, since ax is 1) and both right-hand sides lie in -29..29. bx, cx and dx are
        ' ±1..9, never 0.
        Do
            ax = 1
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
            dx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then dx = -1 * dx
            ' kx and tx are the answers x and y, each in -9..9, zero included.
            kx = rnd.Next(1, 20) - 10
            tx = rnd.Next(1, 20) - 10
            Select Case kx
                Case Is < 0
                    eq8 = "(" + kx.ToString + ")"
                Case 0
                    eq8 = "0"
                Case Is > 0
                    eq8 = kx.ToString
            End Select
            ' A negative y is wrapped in parentheses so the back-substitution row in stkota1 reads
            ' e.g. "×(-3)".
            Select Case tx
                Case Is < 0
                    eq9 = "(" + tx.ToString + ")"
                Case 0
                    eq9 = "0"
                Case Is > 0
                    eq9 = tx.ToString
            End Select
            ' Because ex and fx come from the chosen answers, substituting x=kx, y=tx satisfies
            ' both equations exactly.
            ex = ax * kx + bx * tx
            fx = dx * kx + cx * tx
        Loop Until (ax * cx <> bx * dx) _
                    And Math.Abs(ex) < 30 And Math.Abs(fx) < 30

        ' ax is fixed at 1, so only the Case 1 branch is reached and axstr is "x".
        Select Case ax
            Case Is < -1
                axstr = ax.ToString + exstr
            Case -1
                axstr = "-" + exstr
            Case 1
                axstr = exstr
            Case Is > 1
                axstr = ax.ToString + exstr
        End Select

        ' The first equation is printed as x = -bx·y + ex, so the sign of bx is flipped: bx=2
        ' gives "-2y", bx=-1 gives "y".
        Select Case bx
            Case Is < -1
                bxstr = (-1 * bx).ToString + fxstr
            Case -1
                bxstr = fxstr
            Case 1
                bxstr = "-" + fxstr
            Case Is > 1
                bxstr = (-1 * bx).ToString + fxstr
        End Select

        ' eq4 opens the substitution d(…) used in the first solution row; dx=-1 gives "-(" and
        ' dx=1 gives "(".
        Select Case dx
            Case Is < -1
                dxstr = dx.ToString + exstr
                eq4 = dx.ToString + "("
            Case -1
                dxstr = "-" + exstr
                eq4 = "-("
            Case 1
                dxstr = exstr
                eq4 = "("
            Case Is > 1
                dxstr = dx.ToString + exstr
                eq4 = dx.ToString + "("
        End Select

        ' cxstr follows another term, so a positive coefficient carries an explicit "+".
        Select Case cx
            Case Is < -1
                cxstr = cx.ToString + fxstr
            Case -1
                cxstr = "-" + fxstr
            Case 1
                cxstr = "+" + fxstr
            Case Is > 1
                cxstr = "+" + cx.ToString + fxstr
        End Select

        ' ex=0 prints nothing, so the equation reads "x=-3y" rather than ending in "+0".
        Select Case ex
            Case Is < 0
                eqstr = ex.ToString
            Case 0
                eqstr = ""
            Case Is > 0
                eqstr = "+" + ex.ToString
        End Select
        answerstr = fx.ToString
        axstr2 = axstr + "=" + bxstr + eqstr
        axstr3 = dxstr + cxstr + "=" + answerstr
        monst0 = axstr2 + "\" + axstr3
        axstr0 = "x=" + kx.ToString
        axstr1 = "y=" + tx.ToString
        mkota0 = axstr0 + "\" + axstr1

        ' The coefficient of y after expanding d(-b·y) is -bx·dx; both factors are nonzero, so one
        ' branch always assigns eq3.
        Select Case (-1 * bx) * dx
            Case Is < -1
                eq3 = (-1 * bx * dx).ToString + fxstr
            Case -1
                eq3 = "-" + fxstr
            Case 1
                eq3 = fxstr
            Case Is > 1
                eq3 = (-1 * bx * dx).ToString + fxstr
        End Select
        ' eq7 is the expanded constant d·e with its sign; ex=0 never reaches the display here
        ' because that case rebuilds stkota0 below.
        If dx * ex < 0 Then
            eq7 = (dx * ex).ToString
        Else
            eq7 = "+" + (dx * ex).ToString
        End If
        ' The combined y coefficient c - b·d equals the loop's determinant, which is nonzero, so
        ' eq2 is always assigned.
        Select Case -1 * dx * bx + cx
            Case Is < -1
                eq2 = CStr(-1 * dx * bx + cx) + fxstr
            Case -1
                eq2 = "-" + fxstr
            Case 1
                eq2 = fxstr
            Case Is > 1
                eq2 = (-1 * dx * bx + cx).ToString + fxstr
        End Select
        ' Example: bx=2, dx=3, cx=-1, kx=1, tx=2 give ex=5, fx=1 and the problem "x=-2y+5\3x-y=1";
        ' the rows are "3(-2y+5)-y=1", "-6y+15-y=1", "-7y=-14" (fx - ex·dx = 1 - 15).
        stkota0 = eq4 + bxstr + eqstr + ")" + cxstr + "=" + answerstr + "\" + eq3 + eq7 + cxstr + "=" + answerstr + "\" + eq2 + "=" + (fx - ex * dx).ToString
        ' With ex=0 there is no constant to expand, so the parenthesis row is dropped; the rows
        ' become -bd·y + c·y = f, then (c-bd)·y = (c-bd)·tx, then y=tx. (c-bd)·tx equals fx here
        ' because kx = -bx·tx.
        If ex = 0 Then
            Select Case -1 * dx * bx
                Case Is < -1
                    eq4 = (-1 * bx * dx).ToString + fxstr
                Case -1
                    eq4 = "-" + fxstr
                Case 1
                    eq4 = fxstr
                Case Is > 1
                    eq4 = (-1 * bx * dx).ToString + fxstr
            End Select

            Select Case -1 * dx * bx + cx
                Case Is < -1
                    eq5 = (-1 * dx * bx + cx).ToString + fxstr
                Case -1
                    eq5 = "-" + fxstr
                Case 1
                    eq5 = fxstr
                Case Is > 1
                    eq5 = (-1 * bx * dx + cx).ToString + fxstr
            End Select
            stkota0 = eq4 + cxstr + "=" + answerstr + "\" + eq5 + "=" + ((-1 * bx * dx + cx) * tx).ToString + "\" + axstr1
        End If
        ' Back-substitutes y into the first equation, e.g. "x=-2×2+5"; stkota2 then states x
        ' alone.
        stkota1 = exstr + "=" + (-1 * bx).ToString + "×" + eq9 + eqstr
        stkota2 = axstr0

    End Sub
    ''' <summary>
    ''' Draws a general system with all four coefficients ±1..9 and right-hand sides in -29..29,
    ''' keeping only draws whose x and y are both proper fractions with denominators below 21 and
    ''' numerators below 20 in size.
    ''' </summary>
    Sub HoSiki7()   '②
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"

        Dim ax As Integer
        Dim bx As Integer
        Dim cx As Integer
        Dim dx As Integer
        Dim ex As Integer
        Dim fx As Integer
        Dim kx As Integer
        Dim tx As Integer
        Dim big As Integer = 0
        Dim axstr As String = ""
        Dim bxstr As String = ""
        Dim cxstr As String
        Dim dxstr As String = ""
        Dim exstr As String = ""
        Dim fxstr As String
        Dim eqstr As String = ""
        fxstr = ""
        cxstr = ""
        Dim answerstr As String = ""
        Dim axstr0, axstr1, axstr2, axstr3 As String
        Dim eq1 As String = ""
        Dim eq2 As String = ""
        Dim eq3 As String = ""
        Dim eq4 As String = ""
        Dim eq5 As String = ""
        Dim eq6 As String = ""
        Dim eq7 As String = ""
        Dim answerx, answery, eqans As String
        Dim eqa As String = ""
        answerx = ""
        answery = ""
        eqans = ""
        axstr0 = ""
        axstr2 = ""
        axstr1 = ""
        axstr3 = ""
        exstr = "x"
        fxstr = "y"
        Dim xx As Integer
        Dim px As Integer
        Dim goukei As Integer
        Dim bairitux As Integer
        Dim bairitux0 As Integer
        Dim bairituy As Integer
        Dim bairituy0 As Integer

        Do

            ax = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then ax = -1 * ax
            bx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bx = -1 * bx
            cx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cx = -1 * cx
            dx = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then dx = -1 * dx
            ex = rnd.Next(1, 60) - 30
            fx = rnd.Next(1, 60) - 30
            goukei = 1
            ' goukei ends as the largest i up to 10 dividing ax, bx and ex, so the first equation
            ' is shown in reduced form; e.g. 4, -6, 10 become 2, -3, 5. Since 0 Mod i is 0, ex=0
            ' lets goukei reach the common divisor of ax and bx alone. The divisions are exact.
            For i = 1 To 10

                If (ax Mod i = 0) And (bx Mod i = 0) And (ex Mod i = 0) Then
                    goukei = i
                End If


            Next
            ax = ax / goukei
            bx = bx / goukei
            ex = ex / goukei
            goukei = 1
            For i = 1 To 10

                If (dx Mod i = 0) And (cx Mod i = 0) And (fx Mod i = 0) Then
                    goukei = i
                End If


            Next
            dx = dx / goukei
            cx = cx / goukei
            fx = fx / goukei

            ' Cramer's rule: x = (e·c - b·f) / (a·c - b·d), held as numerator px over denominator
            ' xx.
            px = ex * cx - bx * fx
            xx = ax * cx - bx * dx
            ' Moving the sign to the numerator keeps the denominator positive so the fraction text
            ' can put "-" in front.
            If xx < 0 Then
                xx = -1 * xx
                px = -1 * px
            End If

            ' Reduces the fraction by the largest common divisor up to 200; the denominator is at
            ' most 162 in size, so a zero numerator reduces the denominator to 1 and the draw is
            ' then rejected by xx <> 1. A zero determinant is rejected by the first loop test.
            goukei = 1
            For i = 1 To 200

                If (px Mod i = 0) And (xx Mod i = 0) Then
                    goukei = i
                End If


            Next

            px = px / goukei
            xx = xx / goukei
            ' Example: px=-3, xx=4 gives "x=-#3/4#"; answerx holds the same text without "x=".
            If xx = 1 Then
                axstr0 = "x=" + px.ToString
                answerx = px.ToString
            Else
                If px < 0 Then
                    axstr0 = "x=-#" + (Math.Abs(px)).ToString + "/" + xx.ToString + "#"
                    answerx = "-#" + (Math.Abs(px)).ToString + "/" + xx.ToString + "#"
                Else
                    axstr0 = "x=#" + (Math.Abs(px)).ToString + "/" + xx.ToString + "#"
                    answerx = "#" + (Math.Abs(px)).ToString + "/" + xx.ToString + "#"
                End If
            End If


            ' y = (e·d - a·f) / (b·d - a·c), reduced and signed the same way as x.
            bairitux = ex * dx - ax * fx
            bairituy = bx * dx - ax * cx
            If bairituy < 0 Then
                bairituy = -1 * bairituy
                bairitux = -1 * bairitux
            End If

            goukei = 1
            For i = 1 To 200

                If (bairitux Mod i = 0) And (bairituy Mod i = 0) Then
                    goukei = i
                End If


            Next
            bairitux = bairitux / goukei
            bairituy = bairituy / goukei

            If bairituy = 1 Then
                axstr1 = "y=" + bairitux.ToString
                answery = bairitux.ToString
            Else
                If bairitux < 0 Then
                    axstr1 = "y=-#" + (Math.Abs(bairitux)).ToString + "/" + bairituy.ToString + "#"
                    answery = "-#" + (Math.Abs(bairitux)).ToString + "/" + bairituy.ToString + "#"
                Else
                    axstr1 = "y=#" + (Math.Abs(bairitux)).ToString + "/" + bairituy.ToString + "#"
                    answery = "#" + (Math.Abs(bairitux)).ToString + "/" + bairituy.ToString + "#"
                End If
            End If

        Loop Until (ax * cx <> bx * dx) And (xx < 21) And (bairituy < 21) _
                And (Math.Abs(px) < 20) And (Math.Abs(bairitux) < 20) And xx <> 1 And bairituy <> 1

        Select Case ax
            Case Is < -1
                axstr = ax.ToString + exstr
            Case -1
                axstr = "-" + exstr
            Case 1
                axstr = exstr
            Case Is > 1
                axstr = ax.ToString + exstr
        End Select

        ' bxstr follows the x term, so positive coefficients carry "+".
        Select Case bx
            Case Is < -1
                bxstr = bx.ToString + fxstr
            Case -1
                bxstr = "-" + fxstr
            Case 1
                bxstr = "+" + fxstr
            Case Is > 1
                bxstr = "+" + bx.ToString + fxstr
        End Select

        Select Case dx
            Case Is < -1
                dxstr = dx.ToString + exstr
            Case -1
                dxstr = "-" + exstr
            Case 1
                dxstr = exstr
            Case Is > 1
                dxstr = dx.ToString + exstr
        End Select

        Select Case cx
            Case Is < -1
                cxstr = cx.ToString + fxstr
            Case -1
                cxstr = "-" + fxstr
            Case 1
                cxstr = "+" + fxstr
            Case Is > 1
                cxstr = "+" + cx.ToString + fxstr
        End Select

        ' Example: a=2, b=3, e=5, d=1, c=4, f=6 give x=2/5 and y=7/5, so monst0 is
        ' "2x+3y=5\x+4y=6" and mkota0 is "x=#2/5#\y=#7/5#".
        eqstr = ex.ToString
        answerstr = fx.ToString
        axstr2 = axstr + bxstr + "=" + eqstr
        axstr3 = dxstr + cxstr + "=" + answerstr
        monst0 = axstr2 + "\" + axstr3
        mkota0 = axstr0 + "\" + axstr1


        Dim bx0 As Integer
        ' bx0 and bx1 are Smallbai(|ax|,|dx|) divided by |ax| and by |dx|; they multiply the first
        ' and second equations so their x terms become ax·bx0 and dx·bx1.
        bx0 = Smallbai(Math.Abs(ax), Math.Abs(dx)) / Math.Abs(ax)
        Select Case ax * bx0
            Case Is < -1
                eq2 = (ax * bx0).ToString + exstr
            Case -1
                eq2 = "-" + exstr
            Case 1
                eq2 = exstr
            Case Is > 1
                eq2 = (ax * bx0).ToString + exstr
        End Select

        Select Case bx * bx0
            Case Is < -1
                eq3 = (bx * bx0).ToString + fxstr
            Case -1
                eq3 = "-" + fxstr
            Case 1
                eq3 = "+" + fxstr
            Case Is > 1
                eq3 = "+" + (bx * bx0).ToString + fxstr
        End Select
        eqa = (ex * bx0).ToString


        Dim bx1 As Integer
        bx1 = Smallbai(Math.Abs(ax), Math.Abs(dx)) / Math.Abs(dx)
        Select Case dx * bx1
            Case Is < -1
                eq4 = (dx * bx1).ToString + exstr
            Case -1
                eq4 = "-" + exstr
            Case 1
                eq4 = exstr
            Case Is > 1
                eq4 = (dx * bx1).ToString + exstr
        End Select


        Select Case cx * bx1
            Case Is < -1
                eq5 = (cx * bx1).ToString + fxstr
            Case -1
                eq5 = "-" + fxstr
            Case 1
                eq5 = "+" + fxstr
            Case Is > 1
                eq5 = "+" + (cx * bx1).ToString + fxstr
        End Select
        eq7 = (fx * bx1).ToString

        ' When the x coefficients have the same sign the rows are subtracted, marked "-)";
        ' otherwise they are added, marked "+)". The result row keeps only the y term and the
        ' combined constant.
        If ax * dx > 0 Then
            eq1 = "-)"
            Select Case bx0 * bx - bx1 * cx
                Case Is < -1
                    eqans = (bx0 * bx - bx1 * cx).ToString + fxstr
                Case -1
                    eqans = "-" + fxstr
                Case 1
                    eqans = fxstr
                Case Is > 1
                    eqans = (bx0 * bx - bx1 * cx).ToString + fxstr
            End Select
            eqstr = (ex * bx0 - fx * bx1).ToString
        Else
            eq1 = "+)"
            Select Case bx0 * bx + bx1 * cx
                Case Is < -1
                    eqans = (bx0 * bx + bx1 * cx).ToString + fxstr
                Case -1
                    eqans = "-" + fxstr
                Case 1
                    eqans = fxstr
                Case Is > 1
                    eqans = (bx0 * bx + bx1 * cx).ToString + fxstr
            End Select
            eqstr = (ex * bx0 + fx * bx1).ToString

        End If

        ' Each term is padded to width 5 so the two multiplied equations line up as columns.
        eq2 = eq2.PadLeft(5)
        eq3 = eq3.PadLeft(5)
        eq4 = eq4.PadLeft(5)
        eq5 = eq5.PadLeft(5)
        ' Five leading spaces put the lone y term under the y column, since the x column is empty
        ' in the result row.
        eqans = "     " + eqans.PadLeft(5)
        ' Rows: first equation × bx0, second × bx1, the operation mark, the result in y, then y's
        ' value from axstr1.
        stkota0 = eq2 + eq3 + "=" + eqa + "\" + eq4 + eq5 + "=" + eq7 + "\" _
             + eq1 + "\" + eqans + "=" + eqstr + "\" + axstr1


        Dim bx2 As Integer
        ' The second solution repeats the elimination for y, using bx2 and bx3 built from |bx| and
        ' |cx|.
        bx2 = Smallbai(Math.Abs(bx), Math.Abs(cx)) / Math.Abs(bx)
        Select Case ax * bx2
            Case Is < -1
                eq2 = (ax * bx2).ToString + exstr
            Case -1
                eq2 = "-" + exstr
            Case 1
                eq2 = exstr
            Case Is > 1
                eq2 = (ax * bx2).ToString + exstr
        End Select

        Select Case bx * bx2
            Case Is < -1
                eq3 = (bx * bx2).ToString + fxstr
            Case -1
                eq3 = "-" + fxstr
            Case 1
                eq3 = "+" + fxstr
            Case Is > 1
                eq3 = "+" + (bx * bx2).ToString + fxstr
        End Select
        eqa = (ex * bx2).ToString


        Dim bx3 As Integer

        bx3 = Smallbai(Math.Abs(bx), Math.Abs(cx)) / Math.Abs(cx)

        Select Case dx * bx3
            Case Is < -1
                eq4 = (dx * bx3).ToString + exstr
            Case -1
                eq4 = "-" + exstr
            Case 1
                eq4 = exstr
            Case Is > 1
                eq4 = (dx * bx3).ToString + exstr
        End Select


        Select Case cx * bx3
            Case Is < -1
                eq5 = (cx * bx3).ToString + fxstr
            Case -1
                eq5 = "-" + fxstr
            Case 1
                eq5 = "+" + fxstr
            Case Is > 1
                eq5 = "+" + (cx * bx3).ToString + fxstr
        End Select
        eq7 = (fx * bx3).ToString

        ' Same sign of the y coefficients means subtracting the rows; opposite signs mean adding
        ' them.
        If bx * cx > 0 Then
            eq1 = "-)"
            Select Case bx2 * ax - bx3 * dx
                Case Is < -1
                    eqans = (bx2 * ax - bx3 * dx).ToString + exstr
                Case -1
                    eqans = "-" + exstr
                Case 1
                    eqans = exstr
                Case Is > 1
                    eqans = (bx2 * ax - bx3 * dx).ToString + exstr
            End Select
            eqstr = (ex * bx2 - fx * bx3).ToString
        Else
            eq1 = "+)"
            Select Case bx2 * ax + bx3 * dx
                Case Is < -1
                    eqans = (bx2 * ax + bx3 * dx).ToString + exstr
                Case -1
                    eqans = "-" + exstr
                Case 1
                    eqans = exstr
                Case Is > 1
                    eqans = (bx2 * ax + bx3 * dx).ToString + exstr
            End Select
            eqstr = (ex * bx2 + fx * bx3).ToString

        End If

        eq2 = eq2.PadLeft(5)
        eq3 = eq3.PadLeft(5)
        eq4 = eq4.PadLeft(5)
        eq5 = eq5.PadLeft(5)
        ' Here the x column comes first, so the result term is padded on the right to leave the y
        ' column empty.
        eqans = eqans.PadLeft(5) + "     "
        stkota1 = eq2 + eq3 + "=" + eqa + "\" + eq4 + eq5 + "=" + eq7 + "\" _
             + eq1 + "\" + eqans + "=" + eqstr + "\" + axstr0


        ' HoSiki7 has no third solution string, so stkota2 is emptied.
        stkota2 = ""


    End Sub


End Class
