' Builds a worksheet of ten random pairs of linear equations in x and y, each with integer
' solutions, and draws the first three onto the shared graphics surface. Each problem is made from
' a·x+b·y=e and a bracketed equation hY1·x+hY2(hY3·x+hk1·y)=f. It is solved by Cramer's rule and
' redrawn until both answers are small nonzero integers. Each equation is then divided by a random
' factor k0, so the printed problem has fractional coefficients. For every index, monst, mkota and
' stkota receive the problem text, the answer and three sets of worked steps, and the drawing loop
' at the end reads back slots 0 to 3.
Imports System.Drawing.Drawing2D
Imports System.Reflection.Emit
Imports System.Runtime.CompilerServices
Imports System.Runtime.Remoting.Messaging
Imports System.Windows.Forms.VisualStyles.VisualStyleElement
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.ProgressBar

Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Each call rewrites every string slot for k from 1 to 10. Strings use a backslash to separate
    ''' display lines and #numerator/denominator# to mark a fraction, with any minus or plus sign
    ''' placed before the first #.
    ''' </summary>
    Sub Mon9()
        syoki()
        miti(1) = 8
        ' Whitens a 600 by 610 area from the origin so the previous sheet does not show through
        ' the new one.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Slot 0 holds the heading drawn above the numbered problems.
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f, bai, bai2, bai3, bai4, bk1, bk2, bk3, bk4, bk5, x, y, hY1, hY2, hY3, hk1, k0, k1, k2, k3, k4, ki, bc1, bc2, bc4 As Integer
        Dim strx, stry, sa0, sa1, sa2, sb0, sb1, sb2, sb3, sb4, sc, sc0, sc1, sc2, sd, se0, se1, se2, sf1, sf2, sx, sy, sk0, sk1, sk2 As String

        ' Each pass builds problem k: its text in monst(k), its answer in mkota(k), and worked
        ' steps in stkota(k), stkota(k+10) and stkota(k+20).
        For k = 1 To 10
            ' Many display strings are set only inside Select Case or If branches, so emptying
            ' them here stops a branch that is not taken from leaving text from the previous
            ' problem.
            sa1 = ""
            sa2 = ""
            sf1 = ""
            strx = ""
            sa0 = ""
            stry = ""
            sf2 = ""
            sb0 = ""
            sc = ""
            se1 = ""
            se2 = ""
            sc1 = ""
            sc2 = ""
            sc0 = ""
            se0 = ""
            sd = ""
            sx = ""
            sk1 = ""
            sy = ""
            sk2 = ""
            sb1 = ""
            sb2 = ""
            sb3 = ""
            sb4 = ""
            strx = "x"
            stry = "y"
            ' Redraws everything until the bottom condition holds: a nonzero determinant, integer
            ' x and y that are both nonzero with magnitude below 10, and |hY2| not equal to 1.
            Do
                ' Each coefficient has magnitude 1 to 9 and a random sign, so it is never zero.
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If


                ' Expanding the bracketed equation gives c = hY1 + hY2·hY3 for x and d = hY2·hk1
                ' for y. The inner loop redraws until both are nonzero; for example hY1=6, hY2=-2,
                ' hY3=3 gives c=0 and is rejected.
                Do
                    hY1 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hY1 = -1 * hY1
                    End If
                    hY2 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hY2 = -1 * hY2
                    End If
                    hY3 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hY3 = -1 * hY3
                    End If
                    hk1 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hk1 = -1 * hk1
                    End If
                    c = hY1 + hY2 * hY3
                    d = hY2 * hk1
                Loop While Not (c <> 0 And d <> 0)

                e = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    e = -1 * e
                End If
                f = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    f = -1 * f
                End If

                ' Cramer's rule gives x = (e·d − b·f)/(a·d − b·c). A negative denominator is made
                ' positive by flipping both signs, and then the fraction is reduced. For bk1=-5
                ' and bk3=-5 the flip gives 5/5, the loop finds 5, and x prints as x=1.
                bk1 = e * d - b * f
                bk3 = a * d - b * c
                If bk3 < 0 Then
                    bk3 = -1 * bk3
                    bk1 = -1 * bk1
                End If
                bai = 1
                ' Keeps the largest mb up to 2000 that divides both values. Here the numerator is
                ' at most 810 and the denominator at most 1539 in magnitude, so this is their full
                ' greatest common divisor. With bk1 = 0 it becomes bk3 itself, turning 0/7 into
                ' 0/1.
                For mb = 1 To 2000
                    If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                        bai = mb
                    End If
                Next
                ' The division is exact because bai divides both values, so converting the result
                ' back to Integer loses nothing.
                bk1 = bk1 / bai
                bk3 = bk3 / bai
                ' A denominator of 1 prints as a whole number; any other denominator prints the
                ' fraction form with its sign in front.
                If bk3 = 1 Then
                    sx = "x=" & bk1.ToString
                Else
                    If bk1 < 0 Then
                        sx = "x=-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                    Else
                        sx = "x=#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                    End If
                End If
                ' Same steps for y = (e·c − a·f)/(b·c − a·d). This denominator is the negative of
                ' the one for x, and the sign flip below absorbs that.
                bk2 = e * c - a * f
                bk4 = b * c - a * d
                If bk4 < 0 Then
                    bk4 = -1 * bk4
                    bk2 = -1 * bk2
                End If
                bai = 1
                For mb = 1 To 2000
                    If bk2 Mod mb = 0 And bk4 Mod mb = 0 Then
                        bai = mb
                    End If
                Next
                bk2 = bk2 / bai
                bk4 = bk4 / bai
                If bk4 = 1 Then
                    sy = "y=" & bk2.ToString
                Else
                    If bk2 < 0 Then
                        sy = "y=-#" & Math.Abs(bk2).ToString & "/" & bk4.ToString & "#"
                    Else
                        sy = "y=#" & Math.Abs(bk2).ToString & "/" & bk4.ToString & "#"
                    End If
                End If
            Loop While Not (Not (a * d = b * c) And Math.Abs(bk1) < 10 And Math.Abs(bk2) < 10 And bk3 = 1 And bk4 = 1 And Not (Math.Abs(hY2) = 1) And Not (sx = "x=0") And Not (sy = "y=0"))

            ' Divides a, b and e by their largest common factor up to 10, which covers every case
            ' since each magnitude is at most 9. The equation and its solution stay the same; for
            ' a=6, b=-4, e=2 the factor is 2, giving 3, -2 and 1.
            bk1 = a
            bk2 = b
            bk3 = e
            bai = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk2 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            a = bk1 / bai
            b = bk2 / bai
            e = bk3 / bai

            ' The factor shared by hY1, hY2 and f divides the whole second equation, because hY2
            ' multiplies the bracket; hY3 and hk1 are left as they are.
            bk1 = hY1
            bk2 = hY2
            bk3 = f
            bai = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk2 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            hY1 = bk1 / bai
            hY2 = bk2 / bai
            f = bk3 / bai


            ' This factor must divide hY1, f and both bracket terms hY3 and hk1, which is the same
            ' as dividing the bracket's contents while keeping hY2. From here c and d describe the
            ' unreduced equation; they are recomputed before the worked steps.
            bk1 = hY1
            bk2 = hY3
            bk3 = hk1
            bk4 = f
            bai = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk2 Mod mb = 0 And bk3 Mod mb = 0 And bk4 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            hY1 = bk1 / bai
            hY3 = bk2 / bai
            hk1 = bk3 / bai
            f = bk4 / bai

            ' Splits the reduced a, b and e into factors. bai is common to all three, then bai2 is
            ' shared by a and b, bai3 by b and e, and bai4 by a and e, each divided out in turn.
            ' Example: a=6, b=4, e=9 gives bai=1, bai2=2 (leaving 3, 2, 9), bai3=1 and bai4=3
            ' (leaving 1, 2, 3).
            bk1 = a
            bk5 = b
            bk2 = e
            bai = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk5 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk5 = bk5 / bai
            bk2 = bk2 / bai

            bai2 = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk5 Mod mb = 0 Then
                    bai2 = mb
                End If
            Next
            bk1 = bk1 / bai2
            bk5 = bk5 / bai2

            bai3 = 1
            For mb = 1 To 10
                If bk5 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai3 = mb
                End If
            Next
            bk5 = bk5 / bai3
            bk2 = bk2 / bai3

            bai4 = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai4 = mb
                End If
            Next
            bk1 = bk1 / bai4
            bk2 = bk2 / bai4

            ' k0 always carries every extracted factor plus a random choice of the leftover parts,
            ' and the first equation is divided by it. In the example, case 4 gives k0 =
            ' 1·2·1·2·1·3 = 12, so the printed coefficients become 1/2, 1/3 and 3/4. k0 is nonzero
            ' because every factor is.
            Select Case rnd.Next(0, 7)
                Case 0
                    k0 = bk1 * bk5 * bk2 * bai * bai2 * bai3 * bai4
                Case 1
                    k0 = bk1 * bai * bai2 * bai3 * bai4
                Case 2
                    k0 = bk5 * bai * bai2 * bai3 * bai4
                Case 3
                    k0 = bk2 * bai * bai2 * bai3 * bai4
                Case 4
                    k0 = bk1 * bk5 * bai * bai2 * bai3 * bai4
                Case 5
                    k0 = bk1 * bk2 * bai * bai2 * bai3 * bai4
                Case 6
                    k0 = bk5 * bk2 * bai * bai2 * bai3 * bai4
            End Select

            ' Coefficient a/k0 for the x term. A negative k0 is made positive by moving its sign
            ' onto the numerator before reducing.
            bk1 = a
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            ' The x term leads its line, so it takes no plus sign, and ±1 prints as x or -x. A
            ' zero numerator cannot occur because a is nonzero.
            If bk3 = 1 Then
                Select Case bk1
                    Case Is < -1
                        sa1 = bk1.ToString & strx
                    Case -1
                        sa1 = "-" & strx
                    Case 1
                        sa1 = strx
                    Case Is > 1
                        sa1 = bk1.ToString & strx
                End Select
            Else
                If bk1 < 0 Then
                    sa1 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & strx
                Else
                    sa1 = "#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & strx
                End If

            End If

            'y=
            bk1 = b
            ' The y term follows the x term, so a positive coefficient gets a leading +.
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            If bk3 = 1 Then
                Select Case bk1
                    Case Is < -1
                        sa2 = bk1.ToString & stry
                    Case -1
                        sa2 = "-" & stry
                    Case 1
                        sa2 = "+" & stry
                    Case Is > 1
                        sa2 = "+" & bk1.ToString & stry
                End Select
            Else
                If bk1 < 0 Then
                    sa2 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & stry
                Else
                    sa2 = "+#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & stry
                End If

            End If

            ' The right-hand side e/k0 stands alone after =, so it is written without a plus sign.
            bk1 = e
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            If bk3 = 1 Then
                Select Case bk1
                    Case Is < 0
                        sa0 = bk1.ToString
                    Case 0
                        sa0 = "0"
                    Case Is > 0
                        sa0 = bk1.ToString
                End Select
            Else
                If bk1 = 0 Then
                    sa0 = "0"
                Else
                    If bk1 < 0 Then
                        sa0 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                    Else
                        sa0 = "#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                    End If
                End If
            End If


            ' The second equation is scaled the same way with its own k0, built from the factors
            ' of hY1, hY2 and f. hY3 and hk1 inside the bracket stay unscaled, so only the outer
            ' coefficients become fractions.
            bk1 = hY1
            bk5 = hY2
            bk2 = f
            bai = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk5 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk5 = bk5 / bai
            bk2 = bk2 / bai

            bai2 = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk5 Mod mb = 0 Then
                    bai2 = mb
                End If
            Next
            bk1 = bk1 / bai2
            bk5 = bk5 / bai2

            bai3 = 1
            For mb = 1 To 10
                If bk5 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai3 = mb
                End If
            Next
            bk5 = bk5 / bai3
            bk2 = bk2 / bai3

            bai4 = 1
            For mb = 1 To 10
                If bk1 Mod mb = 0 And bk2 Mod mb = 0 Then
                    bai4 = mb
                End If
            Next
            bk1 = bk1 / bai4
            bk2 = bk2 / bai4
            ' A fresh random draw, so the second equation's factor need not follow the same case
            ' as the first's.
            Select Case rnd.Next(0, 7)
                Case 0
                    k0 = bk1 * bk5 * bk2 * bai * bai2 * bai3 * bai4
                Case 1
                    k0 = bk1 * bai * bai2 * bai3 * bai4
                Case 2
                    k0 = bk5 * bai * bai2 * bai3 * bai4
                Case 3
                    k0 = bk2 * bai * bai2 * bai3 * bai4
                Case 4
                    k0 = bk1 * bk5 * bai * bai2 * bai3 * bai4
                Case 5
                    k0 = bk1 * bk2 * bai * bai2 * bai3 * bai4
                Case 6
                    k0 = bk5 * bk2 * bai * bai2 * bai3 * bai4
            End Select

            'x=
            bk1 = hY1
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            ' Same sign handling as the first equation's x term.
            If bk3 = 1 Then
                Select Case bk1
                    Case Is < -1
                        sb1 = bk1.ToString & strx
                    Case -1
                        sb1 = "-" & strx
                    Case 1
                        sb1 = strx
                    Case Is > 1
                        sb1 = bk1.ToString & strx
                End Select
            Else
                If bk1 < 0 Then
                    sb1 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & strx
                Else
                    sb1 = "#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#" & strx
                End If

            End If

            'y=
            bk1 = hY2
            ' The bracket's multiplier hY2/k0 is printed with no variable after it, so ±1 shows
            ' only its sign before the bracket.
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            If bk3 = 1 Then
                Select Case bk1
                    Case Is < -1
                        sb2 = bk1.ToString
                    Case -1
                        sb2 = "-"
                    Case 1
                        sb2 = "+"
                    Case Is > 1
                        sb2 = "+" & bk1.ToString
                End Select
            Else
                If bk1 < 0 Then
                    sb2 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                Else
                    sb2 = "+#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                End If

            End If

            ' The bracket holds the reduced integers hY3 and hk1, printed as hY3·x followed by a
            ' signed hk1·y.
            Select Case hY3
                Case Is < -1
                    sb3 = hY3.ToString & strx
                Case -1
                    sb3 = "-" & strx
                Case 1
                    sb3 = strx
                Case Is > 1
                    sb3 = hY3.ToString & strx
            End Select

            Select Case hk1
                Case Is < -1
                    sb4 = hk1.ToString & stry
                Case -1
                    sb4 = "-" & stry
                Case 1
                    sb4 = "+" & stry
                Case Is > 1
                    sb4 = "+" & hk1.ToString & stry
            End Select

            ' Right-hand side f/k0; f is nonzero, so only the signed branches apply.
            bk1 = f
            bk3 = k0
            If bk3 < 0 Then
                bk1 = -1 * bk1
                bk3 = -1 * bk3
            End If
            bai = 1
            For mb = 1 To 1000
                If bk1 Mod mb = 0 And bk3 Mod mb = 0 Then
                    bai = mb
                End If
            Next
            bk1 = bk1 / bai
            bk3 = bk3 / bai

            If bk3 = 1 Then
                Select Case bk1
                    Case Is < 0
                        sb0 = bk1.ToString
                    Case Is > 0
                        sb0 = bk1.ToString
                End Select
            Else
                If bk1 < 0 Then
                    sb0 = "-#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                Else
                    sb0 = "#" & Math.Abs(bk1).ToString & "/" & bk3.ToString & "#"
                End If
            End If

            ' The problem is stored as the first equation, a backslash, then the second, for
            ' example #1/2#x+#1/3#y=#3/4# followed by the bracketed line. The answer is stored as
            ' x=… and y=… joined the same way, and the drawing loop splits both strings at the
            ' backslash.
            sk1 = sa1 & sa2 & "=" & sa0
            sk2 = sb1 & sb2 & "(" & sb3 & sb4 & ")=" & sb0
            monst(k) = sk1 & "\" & sk2
            mkota(k) = sx & "\" & sy

            'c=hY1 + hY2 * hY3
            c = hY1 + hY2 * hY3
            d = hY2 * hk1
            ' k1 and k2 scale the first and second equations for eliminating x. The combined line
            ' below shows only a y term, which matches the working only when |a·k1| equals |c·k2|.
            ' For example, if Smallbai(2, 3) returns 6, then k1 = 3, k2 = 2, and both x terms
            ' become 6x. The / result is converted back to Integer on assignment.
            k1 = Smallbai(Math.Abs(a), Math.Abs(c)) / Math.Abs(a)
            bc1 = a * k1
            If bc1 < -1 Then
                se1 = (a * k1).ToString & strx
            Else
                If bc1 = -1 Then
                    se1 = "-" & strx
                Else
                    If bc1 = 1 Then
                        se1 = strx
                    Else
                        If bc1 > 1 Then
                            se1 = (a * k1).ToString & strx
                        End If
                    End If
                End If
            End If
            bc2 = b * k1
            If bc2 < -1 Then
                se2 = (b * k1).ToString & stry
            Else
                If bc2 = -1 Then
                    se2 = "-" & stry
                Else
                    If bc2 = 1 Then
                        se2 = "+" & stry
                    Else
                        If bc2 > 1 Then
                            se2 = "+" & (b * k1).ToString & stry
                        End If
                    End If
                End If
            End If
            ' Right-hand sides of the scaled equations use plain ToString, so a negative value
            ' keeps its minus sign.
            se0 = (e * k1).ToString

            k2 = Smallbai(Math.Abs(a), Math.Abs(c)) / Math.Abs(c)
            bc1 = c * k2
            If bc1 < -1 Then
                sc1 = (c * k2).ToString & strx
            Else
                If bc1 = -1 Then
                    sc1 = "-" & strx
                Else
                    If bc1 = 1 Then
                        sc1 = strx
                    Else
                        If bc1 > 1 Then
                            sc1 = (c * k2).ToString & strx
                        End If
                    End If
                End If
            End If
            bc2 = d * k2
            If bc2 < -1 Then
                sc2 = (d * k2).ToString & stry
            Else
                If bc2 = -1 Then
                    sc2 = "-" & stry
                Else
                    If bc2 = 1 Then
                        sc2 = "+" & stry
                    Else
                        If bc2 > 1 Then
                            sc2 = "+" & (d * k2).ToString & stry
                        End If
                    End If
                End If
            End If
            sc0 = (f * k2).ToString

            ' When the x terms have the same sign, the second scaled equation is subtracted, shown
            ' as "-)"; opposite signs mean it is added, shown as "+)". sd and sa0 then hold the
            ' resulting y coefficient and right-hand side. Reusing sa0 is possible because the
            ' problem text is already stored in monst(k).
            Select Case a * c
                Case Is > 0
                    sc = "-)"

                    bc4 = k1 * b - k2 * d
                    Select Case bc4
                        Case Is < -1
                            sd = (k1 * b - k2 * d).ToString & stry
                        Case -1
                            sd = "-" & stry
                        Case 1
                            sd = stry
                        Case Is > 1
                            sd = (k1 * b - k2 * d).ToString & stry
                    End Select

                    sa0 = (e * k1 - f * k2).ToString


                Case Else
                    sc = "+)"

                    bc4 = k1 * b + k2 * d
                    Select Case bc4
                        Case Is < -1
                            sd = (k1 * b + k2 * d).ToString & stry
                        Case -1
                            sd = "-" & stry
                        Case 1
                            sd = stry
                        Case Is > 1
                            sd = (k1 * b + k2 * d).ToString & stry
                    End Select

                    sa0 = (e * k1 + f * k2).ToString

            End Select

            ' Padding each term to five characters lines the two scaled equations up in columns.
            ' The five leading spaces on sd put the combined y term under the y column.
            se1 = se1.PadLeft(5)
            se2 = se2.PadLeft(5)
            sc1 = sc1.PadLeft(5)
            sc2 = sc2.PadLeft(5)
            sd = "     " & sd.PadLeft(5)


            ' Steps for eliminating x, separated by backslashes: the scaled first equation, the
            ' scaled second equation, the operator, the combined equation, and finally the y
            ' answer.
            stkota(k) = se1 & se2 & "=" & se0 & "\" & sc1 & sc2 & "=" & sc0 & "\" & sc & "\" & sd & "=" & sa0 & "\" & sy

            ' k3 and k4 do the same job for eliminating y, working from the y coefficients b and
            ' d.
            k3 = Smallbai(Math.Abs(b), Math.Abs(d)) / Math.Abs(b)
            bc1 = a * k3
            If bc1 < -1 Then
                se1 = (a * k3).ToString & strx
            Else
                If bc1 = -1 Then
                    se1 = "-" & strx
                Else
                    If bc1 = 1 Then
                        se1 = strx
                    Else
                        If bc1 > 1 Then
                            se1 = (a * k3).ToString & strx
                        End If
                    End If
                End If
            End If
            bc2 = b * k3
            If bc2 < -1 Then
                se2 = (b * k3).ToString & stry
            Else
                If bc2 = -1 Then
                    se2 = "-" & stry
                Else
                    If bc2 = 1 Then
                        se2 = "+" & stry
                    Else
                        If bc2 > 1 Then
                            se2 = "+" & (b * k3).ToString & stry
                        End If
                    End If
                End If
            End If
            se0 = (e * k3).ToString

            'd = hY2 * hk1
            k4 = Smallbai(Math.Abs(b), Math.Abs(d)) / Math.Abs(d)
            bc1 = c * k4
            If bc1 < -1 Then
                sc1 = (c * k4).ToString & strx
            Else
                If bc1 = -1 Then
                    sc1 = "-" & strx
                Else
                    If bc1 = 1 Then
                        sc1 = strx
                    Else
                        If bc1 > 1 Then
                            sc1 = (c * k4).ToString & strx
                        End If
                    End If
                End If
            End If
            bc2 = d * k4
            If bc2 < -1 Then
                sc2 = (d * k4).ToString & stry
            Else
                If bc2 = -1 Then
                    sc2 = "-" & stry
                Else
                    If bc2 = 1 Then
                        sc2 = "+" & stry
                    Else
                        If bc2 > 1 Then
                            sc2 = "+" & (d * k4).ToString & stry
                        End If
                    End If
                End If
            End If
            sc0 = (f * k4).ToString

            ' The sign test here uses the y coefficients, and the combined line keeps only the x
            ' term.
            Select Case b * d
                Case Is > 0
                    sc = "-)"

                    bc4 = k3 * a - k4 * c
                    Select Case bc4
                        Case Is < -1
                            sd = (k3 * a - k4 * c).ToString & strx
                        Case -1
                            sd = "-" & strx
                        Case 1
                            sd = strx
                        Case Is > 1
                            sd = (k3 * a - k4 * c).ToString & strx
                    End Select

                    sa0 = (e * k3 - f * k4).ToString


                Case Else
                    sc = "+)"

                    bc4 = k3 * a + k4 * c
                    Select Case bc4
                        Case Is < -1
                            sd = (k3 * a + k4 * c).ToString & strx
                        Case -1
                            sd = "-" & strx
                        Case 1
                            sd = strx
                        Case Is > 1
                            sd = (k3 * a + k4 * c).ToString & strx
                    End Select

                    sa0 = (e * k3 + f * k4).ToString

            End Select

            se1 = se1.PadLeft(5)
            se2 = se2.PadLeft(5)
            sc1 = sc1.PadLeft(5)
            sc2 = sc2.PadLeft(5)
            ' Trailing spaces instead of leading ones keep the combined x term in the x column.
            sd = sd.PadLeft(5) & "     "


            ' Stored ten slots after stkota(k), so both elimination orders for problem k sit at
            ' fixed offsets; this one ends with the x answer.
            stkota(k + 10) = se1 & se2 & "=" & se0 & "\" & sc1 & sc2 & "=" & sc0 & "\" & sc & "\" & sd & "=" & sa0 & "\" & sx

            ' The last set shows the unscaled integer system: a·x+b·y=e and the expanded second
            ' equation c·x+d·y=f, stored at k+20.
            Select Case a
                Case Is < -1
                    sa1 = a.ToString & strx
                Case -1
                    sa1 = "-" & strx
                Case 1
                    sa1 = strx
                Case Is > 1
                    sa1 = a.ToString & strx
            End Select

            Select Case b
                Case Is < -1
                    sa2 = b.ToString & stry
                Case -1
                    sa2 = "-" & stry
                Case 1
                    sa2 = "+" & stry
                Case Is > 1
                    sa2 = "+" & b.ToString & stry

            End Select
            sa0 = e.ToString

            Select Case c
                Case Is < -1
                    sf1 = c.ToString & strx
                Case -1
                    sf1 = "-" & strx
                Case 1
                    sf1 = strx
                Case Is > 1
                    sf1 = c.ToString & strx
            End Select

            Select Case d
                Case Is < -1
                    sf2 = d.ToString & stry
                Case -1
                    sf2 = "-" & stry
                Case 1
                    sf2 = "+" & stry
                Case Is > 1
                    sf2 = "+" & d.ToString & stry
            End Select

            sb0 = f.ToString

            stkota(k + 20) = sa1 & sa2 & "=" & sa0 & "\" & sf1 & sf2 & "=" & sb0

        Next

        ' The heading is drawn at the top left before the numbered problems.
        Gyou2(0 + 0, 0, monst(0), 25)
        ' Only problems 1 to 3 are drawn. With i in that range the first branch is taken each
        ' time, so every problem sits at the left edge. Rows start at 170·i−100, which gives 70,
        ' 240 and 410.
        For i = 1 To 3
            If i < 4 Then
                x = 0
                y = 0
            Else
                x = 300
                y = -510
            End If

            ' IndexOf finds the single backslash that joined the two equations, and later the two
            ' answers, when the strings were built.
            sk0 = monst(i)
            ki = sk0.IndexOf("\")
            sk1 = sk0.Substring(0, ki)
            sk2 = sk0.Substring(ki + 1)
            sk0 = mkota(i)
            ki = sk0.IndexOf("\")
            sx = sk0.Substring(0, ki)
            sy = sk0.Substring(ki + 1)

            ' Draws the problem number first, then Gkakko at x 70, then the two equations at x 86
            ' with the second one 55 pixels lower.
            Gyou2(1 * 0 + x, 170 * i - 100 + y, "(" & i.ToString & ")", 20)
            Gkakko(1 * 70 + x, 170 * i - 90 + y, 150)
            Gyou2(1 * 100 + x - 14, 170 * i - 100 + y, sk1, 20)
            Gyou2(1 * 100 + x - 14, 170 * i - 100 + 1 * 55 + y, sk2, 20)
            ' The answer line, drawn 110 pixels below the row start at size 30, appears only while
            ' RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(1 * 100 + x, 170 * i - 100 + 1 * 110 + y, sx & "," & sy, 30)
            End If
        Next

        ' Assigns the shared img bitmap to the picture box once all drawing is done.
        PictureBox1.Image = img

    End Sub
End Class
