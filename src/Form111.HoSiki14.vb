' Builds one random two-variable linear system problem, its answer, and two worked elimination
' solutions, all as strings. HoSiki14 first redraws coefficients until the system has a unique
' solution whose reduced fractions are small. It then divides each equation by a small common
' factor. The question goes into monst0 and the answer into mkota0. stkota0 holds the elimination
' of x, stkota1 the elimination of y, and stkota2 the collected first equation with the second.
' Lines inside each string are separated by backslashes, and syoki is called before any field is
' set.
Partial Public Class Form111
    Inherits Form

    Sub HoSiki14()
        '連立方程式の問題を作成する
        Call syoki()
        miti(1) = 7
        ' Prompt text: "Solve the following simultaneous equations."
        monst(0) = "次の連立方程式を解きなさい。"

        ' These variables change roles: x2/x3 and y2/y3 first hold the solution's numerator and
        ' denominator, then serve as temporaries for the common-factor reductions.
        Dim x1, x2, y1, y2, x3, y0, x0, y3 As Integer
        Dim d1, d2, d3, d4, d5, d6, d7 As Integer
        Dim kazu, kazu1, kazu2, kazu3, kazu4 As Integer
        Dim kigo, kigoB As String
        kigo = ""
        kigoB = ""
        Dim kigo1, kigo2 As String
        kigo1 = ""
        kigo2 = ""
        Dim kigot1, kigox1, kigoy1, kigoa1 As String
        kigot1 = ""
        kigox1 = ""
        kigoy1 = ""
        kigoa1 = ""
        Dim kigox, kigoa As String
        kigox = ""
        kigoa = ""
        Dim kigoy As String
        kigoy = ""
        Dim kigod As String
        kigod = ""
        Dim kigoz As String
        kigoz = ""
        Dim kigoc As String
        kigoc = ""
        Dim kigox0, kigoy0, kigoz0 As String
        kigox0 = ""
        kigoy0 = ""
        kigoz0 = ""
        Dim kigox2, kigoy2, kigox3, kigoy3, kigor As String
        kigox2 = ""
        kigoy2 = ""
        kigox3 = ""
        kigoy3 = ""
        kigor = ""
        '1 連立方程式
        Dim x, y As String
        x = "x"
        y = "y"
        ' The outer loop redraws everything until the system is solvable and both solution
        ' fractions are small.
        Do
            ' The first equation is d1x+d2y = d5x+d6y+x1. Requiring d1<>d5 and d2<>d6 keeps the
            ' collected coefficients x0=d1-d5 and y0=d2-d6 nonzero.
            Do
                ' Each coefficient is a magnitude from 1 to 15 with a random sign, so it is never
                ' zero.
                d1 = rnd.Next(1, 16)
                If (rnd.Next(0, 2) < 1) Then
                    d1 *= -1
                End If
                d2 = rnd.Next(1, 16)
                If (rnd.Next(0, 2) < 1) Then
                    d2 *= -1
                End If
                d5 = rnd.Next(1, 16)
                If (rnd.Next(0, 2) < 1) Then
                    d5 *= -1
                End If
                d6 = rnd.Next(1, 16)
                If (rnd.Next(0, 2) < 1) Then
                    d6 *= -1
                End If
                If (d1 <> d5 And d2 <> d6) Then
                    Exit Do
                End If
            Loop

            d3 = rnd.Next(1, 16)
            If (rnd.Next(0, 2) < 1) Then
                d3 *= -1
            End If
            d4 = rnd.Next(1, 16)
            If (rnd.Next(0, 2) < 1) Then
                d4 *= -1
            End If

            x0 = d1 - d5
            y0 = d2 - d6
            ' Constants x1 and y1 range over -29..29 because Next's upper bound is exclusive; y1
            ' is the right side of d3x+d4y=y1.
            x1 = rnd.Next(1, 60) - 30
            y1 = rnd.Next(1, 60) - 30
            ' By Cramer's rule on x0x+y0y=x1 and d3x+d4y=y1, x = (x1*d4 - y0*y1)/(x0*d4 - y0*d3).
            ' For example, x0=2, y0=3, d3=1, d4=-1, x1=5, y1=0 gives -5/-5.
            x2 = x1 * d4 - y0 * y1
            x3 = x0 * d4 - y0 * d3
            ' Flipping both signs keeps the value and makes the denominator positive, so only the
            ' numerator carries the sign; -5/-5 becomes 5/5.
            If (x3 < 0) Then
                x3 *= -1
                x2 *= -1
            End If
            ' Keeps the largest bai up to 2000 that divides both parts; 5/5 gives kazu=5, so x=1.
            ' A zero numerator reduces the denominator to 1 when the denominator is at most 2000.
            ' VB Mod gives 0 on exact division of negatives, so the sign does not matter.
            kazu = 1
            For bai = 1 To 2000
                If x2 Mod bai = 0 And x3 Mod bai = 0 Then
                    kazu = bai
                End If
            Next
            ' The / operator divides as Double and the result is converted back to Integer; this
            ' is exact because kazu divides both.
            x2 = x2 / kazu
            x3 = x3 / kazu
            ' Whole answers print plainly; other answers are written as a sign followed by
            ' #numerator/denominator#.
            If (x3 = 1) Then
                kigox1 = "x=" & x2.ToString
            Else
                If (x2 < 0) Then
                    kigox1 = "x=" & "-#" & Math.Abs(x2).ToString & "/" & x3.ToString & "#"
                Else
                    kigox1 = "x=#" & Math.Abs(x2).ToString & "/" & x3.ToString & "#"
                End If
            End If
            ' y2 and y3 are the negated numerator and determinant for y, which leaves the quotient
            ' unchanged; in the example both are 5, so y=1.
            y2 = x1 * d3 - x0 * y1
            y3 = y0 * d3 - x0 * d4
            If (y3 < 0) Then
                y3 *= -1
                y2 *= -1
            End If
            kazu = 1
            For bai = 1 To 2000
                If y2 Mod bai = 0 And y3 Mod bai = 0 Then
                    kazu = bai
                End If
            Next
            y2 = y2 / kazu
            y3 = y3 / kazu

            If (y3 = 1) Then
                kigoy1 = "y=" & y2.ToString
            Else
                If (y2 < 0) Then
                    kigoy1 = "y=" & "-#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
                Else
                    kigoy1 = "y=#" & Math.Abs(y2).ToString & "/" & y3.ToString & "#"
                End If

            End If


            ' A zero determinant means no unique solution and is rejected. The size limits apply
            ' after reduction, so answers have denominators 1..10 and numerators -9..9.
            If (x0 * d4 <> y0 * d3 And x3 < 11 And y3 < 11 And Math.Abs(x2) < 10 And Math.Abs(y2) < 10) Then
                Exit Do
            End If
        Loop

        ' Divides d3x+d4y=y1 by the largest common factor up to 20. Scaling both sides leaves the
        ' solution unchanged, so 4x-6y=2 becomes 2x-3y=1. A zero y1 never blocks a factor.
        x2 = d3
        y2 = d4
        x3 = y1
        kazu = 1
        For bai = 1 To 20
            If x2 Mod bai = 0 And y2 Mod bai = 0 And x3 Mod bai = 0 Then
                kazu = bai
            End If
        Next
        d3 = x2 / kazu
        d4 = y2 / kazu
        y1 = x3 / kazu

        ' Applies the same reduction to all five numbers of the first equation, with d7 as a
        ' temporary for d2.
        x2 = d1
        d7 = d2
        y2 = d5
        x3 = d6
        y3 = x1
        kazu = 1
        For bai = 1 To 20
            If x2 Mod bai = 0 And y2 Mod bai = 0 And x3 Mod bai = 0 _
                   And d7 Mod bai = 0 And y3 Mod bai = 0 Then
                kazu = bai

            End If
        Next
        d1 = x2 / kazu
        d2 = d7 / kazu
        d5 = y2 / kazu
        d6 = x3 / kazu
        x1 = y3 / kazu

        ' Each term drops a coefficient of 1 and writes -1 as a bare minus. Leading x terms carry
        ' no plus sign, while the y terms that follow do. Coefficients are never zero here, so one
        ' case always matches.
        Select Case d1
            Case Is < -1
                kigox = d1.ToString & x
            Case Is = -1
                kigox = "-" & x
            Case Is = 1
                kigox = x
            Case Is > 1
                kigox = d1.ToString & x
        End Select
        Select Case d2
            Case Is < -1
                kigoy = d2.ToString & (y)
            Case Is = -1
                kigoy = "-" & y
            Case Is = 1
                kigoy = "+" & y
            Case Is > 1
                kigoy = "+" & d2.ToString & y
        End Select
        Select Case d5
            Case Is < -1
                kigoa = d5.ToString & x
            Case Is = -1
                kigoa = "-" & x
            Case Is = 1
                kigoa = x
            Case Is > 1
                kigoa = d5.ToString & x
        End Select
        Select Case d6
            Case Is < -1
                kigod = (d6.ToString & y)
            Case Is = -1
                kigod = "-" & y
            Case Is = 1
                kigod = "+" & y
            Case Is > 1
                kigod = "+" & d6.ToString & y
        End Select
        Select Case d3
            Case Is < -1
                kigox2 = d3.ToString & x
            Case Is = -1
                kigox2 = "-" & x
            Case Is = 1
                kigox2 = x
            Case Is > 1
                kigox2 = d3.ToString & x
        End Select
        Select Case d4
            Case Is < -1
                kigoy2 = d4.ToString & y
            Case Is = -1
                kigoy2 = "-" & y
            Case Is = 1
                kigoy2 = "+" & y
            Case Is > 1
                kigoy2 = "+" & d4.ToString & y
        End Select
        ' A zero constant is omitted, so the right side may hold only x and y terms.
        Select Case x1
            Case Is < 0
                kigoz = x1.ToString
            Case Is = 0
                kigoz = ""
            Case Is > 0
                kigoz = "+" & x1.ToString
        End Select
        kigoc = y1.ToString

        ' With d1=3, d2=2, d5=1, d6=-1 and x1=5 this gives 3x+2y=x-y+5. The second equation is
        ' placed first in the question.
        kigo2 = kigox & kigoy & "=" & kigoa & kigod & kigoz
        kigo1 = kigox2 & kigoy2 & "=" & kigoc
        monst0 = kigo1 & "\" & kigo2
        ' The answer uses the fractions found in the loop; these stay correct after the reductions
        ' because each reduction scales a whole equation.
        mkota0 = kigox1 & "\" & kigoy1

        ' Recomputed from the reduced coefficients, so x0x+y0y=x1 is the first equation with all
        ' variable terms on the left.
        x0 = d1 - d5
        y0 = d2 - d6
        ' kazu1 and kazu2 are Smallbai's result divided by |x0| and by |d3|. Multiplying the
        ' equations by them makes both x coefficients equal in magnitude to that result whenever
        ' it divides evenly.
        kazu1 = Smallbai(Math.Abs(x0), Math.Abs(d3)) / Math.Abs(x0)
        Select Case x0 * kazu1
            Case Is < -1
                kigox0 = (x0 * kazu1).ToString & x
            Case Is = -1
                kigox0 = "-" & (x)
            Case Is = 1
                kigox0 = x
            Case Is > 1
                kigox0 = (x0 * kazu1).ToString & x
        End Select
        Select Case y0 * kazu1
            Case Is < -1
                kigoy0 = (y0 * kazu1).ToString & y
            Case Is = -1
                kigoy0 = "-" & (y)
            Case Is = 1
                kigoy0 = "+" & y
            Case Is > 1
                kigoy0 = "+" & (y0 * kazu1).ToString & y
        End Select
        ' The scaled constant is shown as a bare number, even when it is zero or negative.
        kigoz0 = (x1 * kazu1).ToString
        kazu2 = Smallbai(Math.Abs(x0), Math.Abs(d3)) / Math.Abs(d3)
        Select Case d3 * kazu2
            Case Is < -1
                kigox3 = (d3 * kazu2).ToString & (x)
            Case Is = -1
                kigox3 = "-" & (x)
            Case Is = 1
                kigox3 = x
            Case Is > 1
                kigox3 = (d3 * kazu2).ToString & x
        End Select
        Select Case d4 * kazu2
            Case Is < -1
                kigoy3 = (d4 * kazu2).ToString & y
            Case Is = -1
                kigoy3 = "-" & y
            Case Is = 1
                kigoy3 = "+" & y
            Case Is > 1
                kigoy3 = "+" & (d4 * kazu2).ToString & y
        End Select
        kigoa1 = (y1 * kazu2).ToString
        ' Same-signed x coefficients cancel by subtracting the scaled equations; opposite signs
        ' cancel by adding. kigor gets the remaining y term and kigoz the combined constant. When
        ' the x terms cancel exactly, that y coefficient is a nonzero multiple of the determinant.
        If (x0 * d3 > 0) Then
            kigot1 = "-)"
            Select Case (kazu1 * y0 - kazu2 * d4)
                Case Is < -1
                    kigor = (kazu1 * y0 - kazu2 * d4).ToString & y
                Case Is = -1
                    kigor = "-" & y
                Case Is = 1
                    kigor = y
                Case Is > 1
                    kigor = (kazu1 * y0 - kazu2 * d4).ToString & y
            End Select
            kigoz = (x1 * kazu1 - y1 * kazu2).ToString
        Else
            kigot1 = "+)"
            Select Case (kazu1 * y0 + kazu2 * d4)
                Case Is < -1
                    kigor = (kazu1 * y0 + kazu2 * d4).ToString & y
                Case Is = -1
                    kigor = "-" & y
                Case Is = 1
                    kigor = y
                Case Is > 1
                    kigor = (kazu1 * y0 + kazu2 * d4).ToString & y
            End Select
            kigoz = (x1 * kazu1 + y1 * kazu2).ToString
        End If
        ' Each term is padded to width 5 so the two scaled equations line up in columns. The
        ' result line gets five leading spaces so its y term sits under the y column, and the y
        ' answer closes the block.
        kigox0 = kigox0.PadLeft(5)
        kigoy0 = kigoy0.PadLeft(5)
        kigox3 = kigox3.PadLeft(5)
        kigoy3 = kigoy3.PadLeft(5)
        kigor = "     " & kigor.PadLeft(5)
        stkota0 = kigox0 & kigoy0 & "=" & kigoz0 & "\" & kigox3 _
            & kigoy3 & "=" & kigoa1 & "\" & kigot1 & "\" & kigor & "=" & kigoz & "\" & kigoy1


        ' Mirrors the block above with the y coefficients matched, so y cancels and the block ends
        ' with the x answer.
        kazu3 = Smallbai(Math.Abs(y0), Math.Abs(d4)) / Math.Abs(y0)
        Select Case x0 * kazu3
            Case Is < -1
                kigox0 = (x0 * kazu3).ToString & x
            Case Is = -1
                kigox0 = "-" & (x)
            Case Is = 1
                kigox0 = (x)
            Case Is > 1
                kigox0 = (x0 * kazu3).ToString & x
        End Select
        Select Case y0 * kazu3
            Case Is < -1
                kigoy0 = (y0 * kazu3).ToString & y
            Case Is = -1
                kigoy0 = "-" & (y)
            Case Is = 1
                kigoy0 = "+" & y
            Case Is > 1
                kigoy0 = "+" & (y0 * kazu3).ToString & y
        End Select
        kigoz0 = (x1 * kazu3).ToString
        kazu4 = Smallbai(Math.Abs(y0), Math.Abs(d4)) / Math.Abs(d4)
        Select Case d3 * kazu4
            Case Is < -1
                kigox3 = (d3 * kazu4).ToString & (x)
            Case Is = -1
                kigox3 = "-" & (x)
            Case Is = 1
                kigox3 = (x)
            Case Is > 1
                kigox3 = (d3 * kazu4).ToString & x
        End Select
        Select Case d4 * kazu4
            Case Is < -1
                kigoy3 = (d4 * kazu4).ToString & y
            Case Is = -1
                kigoy3 = "-" & y
            Case Is = 1
                kigoy3 = "+" & y
            Case Is > 1
                kigoy3 = "+" & (d4 * kazu4).ToString & y
        End Select
        kigoa1 = (y1 * kazu4).ToString
        If (y0 * d4 > 0) Then
            kigot1 = "-)"
            Select Case (kazu3 * x0 - kazu4 * d3)
                Case Is < -1
                    kigor = (kazu3 * x0 - kazu4 * d3).ToString & x
                Case Is = -1
                    kigor = "-" & x
                Case Is = 1
                    kigor = x
                Case Is > 1
                    kigor = (kazu3 * x0 - kazu4 * d3).ToString & x
            End Select
            kigoz = (x1 * kazu3 - y1 * kazu4).ToString
        Else
            kigot1 = "+)"
            Select Case (kazu3 * x0 + kazu4 * d3)
                Case Is < -1
                    kigor = (kazu3 * x0 + kazu4 * d3).ToString & x
                Case Is = -1
                    kigor = "-" & x
                Case Is = 1
                    kigor = x
                Case Is > 1
                    kigor = (kazu3 * x0 + kazu4 * d3).ToString & x
            End Select
            kigoz = (x1 * kazu3 + y1 * kazu4).ToString
        End If
        kigox0 = kigox0.PadLeft(5)
        kigoy0 = kigoy0.PadLeft(5)
        kigox3 = kigox3.PadLeft(5)
        kigoy3 = kigoy3.PadLeft(5)
        ' Trailing padding keeps the remaining x term under the x column.
        kigor = kigor.PadLeft(5) & "     "
        stkota1 = kigox0 & kigoy0 & "=" & kigoz0 & "\" & kigox3 _
            & kigoy3 & "=" & kigoa1 & "\" & kigot1 & "\" & kigor & "=" & kigoz & "\" & kigox1
        ' The last block is the first equation in collected form x0x+y0y=x1 followed by the
        ' reduced second equation. Unlike in the question, a zero constant prints here as 0.
        Select Case x0
            Case Is < -1
                kigo = x0.ToString & x
            Case Is = -1
                kigo = "-" & x
            Case Is = 1
                kigo = x
            Case Is > 1
                kigo = x0.ToString & x
        End Select
        Select Case y0
            Case Is < -1
                kigoB = y0.ToString & y
            Case Is = -1
                kigoB = "-" & y
            Case Is = 1
                kigoB = "+" & y
            Case Is > 1
                kigoB = "+" & y0.ToString & y
        End Select
        kigoz = x1.ToString
        Select Case d3
            Case Is < -1
                kigox2 = d3.ToString & x
            Case Is = -1
                kigox2 = "-" & x
            Case Is = 1
                kigox2 = x
            Case Is > 1
                kigox2 = d3.ToString & x
        End Select
        Select Case d4
            Case Is < -1
                kigoy2 = d4.ToString & (y)
            Case Is = -1
                kigoy2 = "-" & y
            Case Is = 1
                kigoy2 = "+" & y
            Case Is > 1
                kigoy2 = "+" & d4.ToString & y
        End Select
        kigoc = y1.ToString
        stkota2 = kigo & kigoB & "=" & kigoz & "\" & kigox2 & kigoy2 & "=" & kigoc
    End Sub
End Class
