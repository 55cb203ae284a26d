' Builds a sheet of simultaneous linear equations in x and y and draws it into img through g. Mon1
' first calls syoki to blank the picture and clear stkota. It then generates ten integer systems,
' storing each problem in monst, its answer in mkota and two elimination walkthroughs in stkota.
' Each stored string joins its lines with a backslash, and the drawing loop splits them again
' before passing each part to Gyou2. Only problems 1 to 6 are drawn, in two columns of three, and
' PictureBox1 shows img at the end.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets shared state before a new sheet. Button12 is visible afterwards only when
    ''' RadioButton6 is checked, and stkota slots 1 to 100 are emptied so no walkthrough from an
    ''' earlier sheet survives.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If

        For i = 1 To 100
            stkota(i) = ""
        Next
    End Sub
    Public Sub Mon1()
        syoki()
        miti(1) = 7
        ' Whitens the 600 by 610 drawing area again after syoki's full clear.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a1, a2, b1, b2, c1, c2, cnt, bai1, bai3, bai2, bai4, m, xDen, xNum, yDen, yNum As Integer
        Dim siki1x, siki1y, siki2y, siki2x, strX, strY, e1, e2, kotaX, kotaY, eq1, eq2, tx, kigou, line1x, line1y, line2x, line2y, work, right2, kotaX2, kotaY2, line3, right1 As String
        Dim pos As Integer
        ' Each pass builds one system a1 x + a2 y = c1 and b2 x + b1 y = c2, stored at index kai.
        ' All working strings are reset first because the Select Case blocks below assign only in
        ' matching cases.
        For kai = 1 To 10
            cnt = 0
            siki1x = ""
            siki1y = ""
            siki2x = ""
            strX = ""
            e1 = ""
            strY = ""
            siki2y = ""
            e2 = ""
            kigou = ""
            line1x = ""
            line1y = ""
            line2x = ""
            line2y = ""
            work = ""
            right2 = ""
            right1 = ""
            kotaX2 = ""
            kotaY2 = ""
            line3 = ""
            kotaX = ""
            eq1 = ""
            kotaY = ""
            eq2 = ""
            strX = "x"
            strY = "y"
            ' Redraws all coefficients until the system has exactly one solution (a1*b1 <> a2*b2),
            ' each reduced denominator is below 21, and each reduced numerator lies between -19
            ' and 19.
            Do
                Do
                    ' Each coefficient is drawn from 1 to 20, skipping 11, 13, 17 and 19, and is
                    ' then negated with probability one half, so no coefficient is ever zero.
                    a1 = rnd.Next(1, 21)
                Loop Until a1 <> 11 And a1 <> 13 And a1 <> 17 And a1 <> 19
                If (rnd.Next(0, 2)) < 1 Then
                    a1 = a1 * -1
                End If
                Do
                    a2 = rnd.Next(1, 21)
                Loop Until a2 <> 11 And a2 <> 13 And a2 <> 17 And a2 <> 19
                If (rnd.Next(0, 2)) < 1 Then
                    a2 = a2 * -1
                End If
                Do
                    b1 = rnd.Next(1, 21)
                Loop Until b1 <> 11 And b1 <> 13 And b1 <> 17 And b1 <> 19
                If (rnd.Next(0, 2)) < 1 Then
                    b1 = b1 * -1
                End If
                Do
                    b2 = rnd.Next(1, 21)
                Loop Until b2 <> 11 And b2 <> 13 And b2 <> 17 And b2 <> 19
                If (rnd.Next(0, 2)) < 1 Then
                    b2 = b2 * -1
                End If
                ' rnd.Next(1, 60) gives 1 to 59, so each right-hand side lies between -29 and 29
                ' and may be zero.
                c1 = rnd.Next(1, 60) - 30
                c2 = rnd.Next(1, 60) - 30
                m = 1
                ' Finds the largest i from 1 to 10 that divides a1, a2 and c1, then divides all
                ' three by it. For example, 6x - 4y = 10 becomes 3x - 2y = 5. A zero c1 never
                ' blocks a factor, since 0 Mod i is 0.
                For i = 1 To 10
                    If a1 Mod i = 0 And a2 Mod i = 0 And c1 Mod i = 0 Then
                        m = i
                    End If
                Next
                a1 = a1 / m
                a2 = a2 / m
                c1 = c1 / m
                m = 1
                For i = 1 To 10
                    If b2 Mod i = 0 And b1 Mod i = 0 And c2 Mod i = 0 Then
                        m = i
                    End If
                Next
                b2 = b2 / m
                b1 = b1 / m
                c2 = c2 / m
                ' Cramer's rule: x = (c1*b1 - a2*c2) / (a1*b1 - a2*b2). For 3x - 2y = 5 and x + 4y
                ' = 8 this gives 36/14.
                xNum = c1 * b1 - a2 * c2
                xDen = a1 * b1 - a2 * b2
                ' Moving the sign onto the numerator keeps the denominator positive, so a negative
                ' answer shows its minus sign once, in front of the fraction.
                If xDen < 0 Then
                    xDen = xDen * -1
                    xNum = xNum * -1
                End If
                ' Divides by the largest common factor, up to the denominator itself, so the fraction
                ' is in lowest terms (572/286 gives 2, where factors only up to 20 left 4/2). The
                ' second pass then finds nothing more to take out.
                m = 1
                For i = 1 To xDen
                    If xNum Mod i = 0 And xDen Mod i = 0 Then
                        m = i
                    End If
                Next
                xNum = xNum / m
                xDen = xDen / m
                m = 1
                For i = 1 To 20
                    If xNum Mod i = 0 And xDen Mod i = 0 Then
                        m = i
                    End If
                Next
                xNum = xNum / m
                xDen = xDen / m

                ' A whole number is written plainly. Otherwise the fraction is wrapped in # marks
                ' with any minus sign outside, so 36/14 becomes "x=#18/7#". kotaX2 holds the same
                ' value without the "x=".
                If xDen = 1 Then
                    kotaX = "x=" + xNum.ToString
                    kotaX2 = xNum.ToString
                Else
                    If xNum < 0 Then
                        kotaX = "x=-#" + System.Math.Abs(xNum).ToString + "/" + xDen.ToString + "#"
                        kotaX2 = "-#" + System.Math.Abs(xNum).ToString + "/" + xDen.ToString + "#"
                    Else
                        kotaX = "x=#" + System.Math.Abs(xNum).ToString + "/" + xDen.ToString + "#"
                        kotaX2 = "#" + System.Math.Abs(xNum).ToString + "/" + xDen.ToString + "#"
                    End If
                End If
                ' yDen is the negated determinant. For the example system, yNum = 5*1 - 3*8 = -19
                ' and yDen = -14, which the sign flip below turns into 19/14, written "y=#19/14#".
                yNum = c1 * b2 - a1 * c2
                yDen = a2 * b2 - a1 * b1
                If yDen < 0 Then
                    yDen = yDen * -1
                    yNum = yNum * -1
                End If

                ' When yNum is 0, every i up to yDen divides it, so y = 0 reduces to 0/1 and is
                ' written "y=0".
                m = 1
                For i = 1 To yDen
                    If yNum Mod i = 0 And yDen Mod i = 0 Then
                        m = i
                    End If
                Next
                yNum = yNum / m
                yDen = yDen / m
                m = 1
                For i = 1 To 20
                    If yNum Mod i = 0 And yDen Mod i = 0 Then
                        m = i
                    End If
                Next
                yNum = yNum / m
                yDen = yDen / m
                If yDen = 1 Then
                    kotaY = "y=" + yNum.ToString
                    kotaY2 = yNum.ToString
                Else
                    If yNum < 0 Then
                        kotaY = "y=-#" + System.Math.Abs(yNum).ToString + "/" + yDen.ToString + "#"
                        kotaY2 = "-#" + System.Math.Abs(yNum).ToString + "/" + yDen.ToString + "#"
                    Else
                        kotaY = "y=#" + System.Math.Abs(yNum).ToString + "/" + yDen.ToString + "#"
                        kotaY2 = "#" + System.Math.Abs(yNum).ToString + "/" + yDen.ToString + "#"
                    End If
                End If

            Loop Until a1 * b1 <> a2 * b2 And xDen < 21 And yDen < 21 And Math.Abs(xNum) < 20 And Math.Abs(yNum) < 20
            ' Coefficient text omits a 1, writes -1 as a bare minus, and gives the y term an
            ' explicit "+" when positive. This keeps the x term first, so 3x - 2y = 5 reads
            ' "3x-2y=5".
            Select Case a1
                Case Is < (-1)
                    siki1x = a1.ToString + strX
                Case (-1)
                    siki1x = "-" + strX
                Case 1
                    siki1x = strX
                Case Is > 1
                    siki1x = a1.ToString + strX
            End Select
            Select Case a2
                Case Is < (-1)
                    siki1y = a2.ToString + strY
                Case (-1)
                    siki1y = "-" + strY
                Case 1
                    siki1y = "+" + strY
                Case Is > 1
                    siki1y = "+" + a2.ToString + strY
            End Select
            Select Case b2
                Case Is < (-1)
                    siki2x = b2.ToString + strX
                Case (-1)
                    siki2x = "-" + strX
                Case 1
                    siki2x = strX
                Case Is > 1
                    siki2x = b2.ToString + strX
            End Select
            Select Case b1
                Case Is < (-1)
                    siki2y = b1.ToString + strY
                Case (-1)
                    siki2y = "-" + strY
                Case 1
                    siki2y = "+" + strY
                Case Is > 1
                    siki2y = "+" + b1.ToString + strY
            End Select

            ' e1 and e2 hold the right-hand sides here. e1 is later reused for the right side of
            ' each combined line.
            e1 = c1.ToString
            e2 = c2.ToString
            eq1 = siki1x + siki1y + "=" + e1
            eq2 = siki2x + siki2y + "=" + e2
            ' monst(kai) holds both equations and mkota(kai) both answers, each pair joined by a
            ' backslash that the drawing loop splits on.
            monst(kai) = eq1 + "\" + eq2
            mkota(kai) = kotaX + "\" + kotaY
            'ここからstkota
            bai1 = Smallbai(Math.Abs(a1), Math.Abs(b2)) / Math.Abs(a1)

            '上の式
            Select Case a1 * bai1
                ' bai1 and bai2 are Smallbai of |a1| and |b2|, divided by |a1| and |b2|
                ' respectively. They scale the first and second equation in the walkthrough that
                ' removes x.
                Case Is < (-1)
                    line1x = (a1 * bai1).ToString + strX
                Case (-1)
                    line1x = "-" + strX
                Case 1
                    line1x = strX
                Case Is > 1
                    line1x = (a1 * bai1).ToString + strX
            End Select
            Select Case a2 * bai1
                Case Is < (-1)
                    line1y = (a2 * bai1).ToString + strY
                Case (-1)
                    line1y = "-" + strY
                Case 1
                    line1y = "+" + strY
                Case Is > 1
                    line1y = "+" + (a2 * bai1).ToString + strY
            End Select
            right1 = (c1 * bai1).ToString
            '下の式
            bai2 = Smallbai(Math.Abs(a1), Math.Abs(b2)) / Math.Abs(b2)
            ' The second equation is scaled by bai2, which comes from the same Smallbai result as
            ' bai1.
            Select Case b2 * bai2
                Case Is < (-1)
                    line2x = (b2 * bai2).ToString + strX
                Case (-1)
                    line2x = "-" + strX
                Case 1
                    line2x = strX
                Case Is > 1
                    line2x = (b2 * bai2).ToString + strX
            End Select
            Select Case b1 * bai2
                Case Is < (-1)
                    line2y = (b1 * bai2).ToString + strY
                Case (-1)
                    line2y = "-" + strY
                Case 1
                    line2y = "+" + strY
                Case Is > 1
                    line2y = "+" + (b1 * bai2).ToString + strY
            End Select
            right2 = (c2 * bai2).ToString
            ' When a1 and b2 have the same sign, the scaled equations are subtracted ("-)").
            ' Otherwise they are added ("+)"). For example, a1 = 3 and b2 = -2 take the "+)"
            ' branch. line3 and e1 then hold the resulting y coefficient and right side.
            If a1 * b2 > 0 Then
                kigou = "-)"
                Select Case bai1 * a2 - bai2 * b1
                    Case Is < (-1)
                        line3 = (bai1 * a2 - bai2 * b1).ToString + strY
                    Case (-1)
                        line3 = "-" + strY
                    Case 1
                        line3 = strY
                    Case Is > 1
                        line3 = (bai1 * a2 - bai2 * b1).ToString + strY
                End Select
                e1 = (c1 * bai1 - c2 * bai2).ToString
            Else
                kigou = "+)"
                Select Case bai1 * a2 + bai2 * b1
                    Case Is < (-1)
                        line3 = (bai1 * a2 + bai2 * b1).ToString + strY
                    Case (-1)
                        line3 = "-" + strY
                    Case 1
                        line3 = strY
                    Case Is > 1
                        line3 = (bai1 * a2 + bai2 * b1).ToString + strY
                End Select
                e1 = (c1 * bai1 + c2 * bai2).ToString
            End If

            ' Padding each term to five characters lines up the x and y columns of the scaled
            ' equations.
            line1x = line1x.PadLeft(5)
            line1y = line1y.PadLeft(5)
            line2x = line2x.PadLeft(5)
            line2y = line2y.PadLeft(5)
            ' Five leading spaces leave the x column blank, since x has been removed and only the
            ' y term is left.
            line3 = "     " + line3.PadLeft(5)

            ' Slots 1 to 10 of stkota hold the x-removing walkthrough: the two scaled equations,
            ' the operator, the combined line, and finally the y answer, all separated by
            ' backslashes.
            stkota(kai) = line1x + line1y + "=" + right1 + "\" + line2x + line2y + "=" + right2 + "\" + kigou + "\" + line3 + "=" + e1 + "\" + kotaY
            'yを消す式
            bai3 = Smallbai(Math.Abs(a2), Math.Abs(b1)) / Math.Abs(a2)
            ' The same steps repeat to remove y, now scaling by bai3 and bai4, which are derived
            ' from |a2| and |b1|.
            Select Case a1 * bai3
                Case Is < (-1)
                    line1x = (a1 * bai3).ToString + strX
                Case (-1)
                    line1x = "-" + strX
                Case 1
                    line1x = strX
                Case Is > 1
                    line1x = (a1 * bai3).ToString + strX
            End Select
            Select Case a2 * bai3
                Case Is < (-1)
                    line1y = (a2 * bai3).ToString + strY
                Case (-1)
                    line1y = "-" + strY
                Case 1
                    line1y = "+" + strY
                Case Is > 1
                    line1y = "+" + (a2 * bai3).ToString + strY
            End Select
            right1 = (c1 * bai3).ToString
            '2つ目下の式
            bai4 = Smallbai(Math.Abs(a2), Math.Abs(b1)) / Math.Abs(b1)
            Select Case b2 * bai4
                Case Is < (-1)
                    line2x = (b2 * bai4).ToString + strX
                Case (-1)
                    line2x = "-" + strX
                Case 1
                    line2x = strX
                Case Is > 1
                    line2x = (b2 * bai4).ToString + strX
            End Select
            Select Case b1 * bai4
                Case Is < (-1)
                    line2y = (b1 * bai4).ToString + strY
                Case (-1)
                    line2y = "-" + strY
                Case 1
                    line2y = "+" + strY
                Case Is > 1
                    line2y = "+" + (b1 * bai4).ToString + strY
            End Select
            right2 = (c2 * bai4).ToString
            ' Here the operator depends on the signs of a2 and b1, and line3 holds the x
            ' coefficient that is left.
            If a2 * b1 > 0 Then
                kigou = "-)"
                Select Case bai3 * a1 - bai4 * b2
                    Case Is < (-1)
                        line3 = (bai3 * a1 - bai4 * b2).ToString + strX
                    Case (-1)
                        line3 = "-" + strX
                    Case 1
                        line3 = strX
                    Case Is > 1
                        line3 = (bai3 * a1 - bai4 * b2).ToString + strX
                End Select
                e1 = (c1 * bai3 - c2 * bai4).ToString
            Else
                kigou = "+)"
                Select Case bai3 * a1 + bai4 * b2
                    Case Is < (-1)
                        line3 = (bai3 * a1 + bai4 * b2).ToString + strX
                    Case (-1)
                        line3 = "-" + strX
                    Case 1
                        line3 = strX
                    Case Is > 1
                        line3 = (bai3 * a1 + bai4 * b2).ToString + strX
                End Select
                e1 = (c1 * bai3 + c2 * bai4).ToString
            End If


            line1x = line1x.PadLeft(5)
            line1y = line1y.PadLeft(5)
            line2x = line2x.PadLeft(5)
            line2y = line2y.PadLeft(5)
            ' Trailing spaces leave the y column blank under the x term that remains.
            line3 = line3.PadLeft(5) + "     "

            ' Slots 11 to 20 hold the y-removing walkthrough, ending with the x answer. Slots 21
            ' to 30 are set empty below.
            stkota(kai + 10) = line1x + line1y + "=" + right1 + "\" + line2x + line2y + "=" + right2 + "\" + kigou + "\" + line3 + "=" + e1 + "\" + kotaX

            stkota(kai + 20) = ""
        Next
        ' Draws the instruction line "Solve the following simultaneous equations" at the top left.
        Gyou2(0, 0, monst(0), 25)
        Dim xx As Integer
        Dim yy As Integer
        ' Only problems 1 to 6 are drawn here, although all ten remain in monst, mkota and stkota.
        For i = 1 To 6
            If i < 4 Then
                xx = 0
                yy = 0
            Else
                ' The -510 offset moves problems 4 to 6 to the heights of problems 1 to 3. For
                ' example, problem 4 lands at 170*4 - 100 - 510 = 70, the same height as problem
                ' 1, but 300 pixels to the right.
                xx = 300
                yy = -510
            End If
            tx = monst(i)
            ' Splits at the backslash written by the generation loop. The second equation is drawn
            ' 55 pixels below the first.
            pos = tx.IndexOf("\")
            eq1 = tx.Substring(0, pos)
            eq2 = tx.Substring(pos + 1)
            tx = mkota(i)
            pos = tx.IndexOf("\")
            kotaX = tx.Substring(0, pos)
            kotaY = tx.Substring(pos + 1)
            Gyou2(0 + xx, 170 * i - 100 + yy, "(" + i.ToString + ")", 20)
            Gkakko(70 + xx, 170 * i - 90 + yy, 150)
            Gyou2(100 + xx - 14, 170 * i - 100 + yy, eq1, 20)
            Gyou2(100 + xx - 14, 170 * i - 100 + 55 + yy, eq2, 20)
            ' Answers go 110 pixels below the first equation, as "x=..,y=..", only when
            ' RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(100 + xx, 170 * i - 100 + 110 + yy, kotaX + "," + kotaY, 30)
            End If
        Next
        ' Assigning img to PictureBox1 shows the finished sheet.
        PictureBox1.Image = img
    End Sub
End Class
