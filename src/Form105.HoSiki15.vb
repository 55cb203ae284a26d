' Builds a random pair of linear equations in x and y whose solution has small terms, then writes
' the problem, the answer and worked elimination steps into form-level strings. The first equation
' is shown as k1x+k2y=k3(x+k4y)+e and the second as aa(cc x+dd y)=bb(ee x+ff y)+f. Expanded, they
' read a x + b y = e and d x + c y = f, and all later arithmetic uses that form. Draws repeat
' until the system has one solution and both answers are small. Each shown equation is then
' divided through by common factors, a, b, c and d are recomputed, and the text goes to monst0,
' mkota0, stkota0, stkota1 and stkota2, with a backslash between the pieces of each.
Option Explicit On

Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    Public Sub HoSiki15()


        ' syoki runs before anything is written, so the assignments to miti(1) and monst(0) below
        ' are not overwritten by it.
        Call syoki()

        miti(1) = 8

        monst(0) = "次の連立方程式を解きなさい。"


        ' Naming is crossed: d is the x coefficient and c is the y coefficient of the expanded
        ' second equation, so the system is a x + b y = e, d x + c y = f.
        Dim a, b, c, d, e, f, k1, k2, k3, k4, x, y, x1, x2, y1, y2, p1, p2, c1, c2, aa, bb, cc, dd, ee, ff, bun, bun1, bun2, bun3, bun4, bun5 As Integer
        Dim p As Integer = 0
        Dim gs1, gs2, gs3 As String
        gs1 = ""
        gs2 = ""
        gs3 = ""
        Dim wx2, wy2, wx3 As String
        wx2 = ""
        wy2 = ""
        wx3 = ""
        Dim w1, w2, w3, w4, w5 As String
        w1 = ""
        w2 = ""
        w3 = ""
        w4 = ""
        w5 = ""
        Dim ra1, ra2, ra3, ra4, ra5, ra6, ra7, ra8, ra9, ra10, ra11, ra12 As String
        ra1 = ""
        ra2 = ""
        ra3 = ""
        ra4 = ""
        ra5 = ""
        ra6 = ""
        ra7 = ""
        ra8 = ""
        ra9 = ""
        ra10 = ""
        ra11 = ""
        ra12 = ""
        Dim ra13, ra14, ra15, ra16, ra17, ra18, ra19, ra20 As String
        ra13 = ""
        ra14 = ""
        ra15 = ""
        ra16 = ""
        ra17 = ""
        ra18 = ""
        ra19 = ""
        ra20 = ""

        wx2 = "x"
        wy2 = "y"

        ' The outer loop rejects any solution whose reduced numerator reaches 10 or more in size
        ' or whose reduced denominator reaches 11 or more, and then redraws everything.
        Do

            Do
                Do

                    ' Each coefficient is a magnitude from 1 to 9, negated on a coin flip, so it
                    ' is never zero.
                    k1 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        k1 = -1 * k1
                    End If
                    k2 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        k2 = -1 * k2
                    End If
                    k3 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        k3 = -1 * k3
                    End If
                    k4 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        k4 = -1 * k4
                    End If

                    ' Expanding k1x+k2y=k3(x+k4y)+e gives (k1-k3)x + (k2-k3*k4)y = e. Requiring
                    ' both to be nonzero keeps x and y in the first equation.
                    a = k1 - k3
                    b = k2 - k4 * k3

                Loop Until Not (a = 0) And Not (b = 0)

                Do
                    aa = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        aa = -1 * aa
                    End If
                    cc = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        cc = -1 * cc
                    End If
                    dd = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        dd = -1 * dd
                    End If
                    bb = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        bb = -1 * bb
                    End If
                    ee = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        ee = -1 * ee
                    End If
                    ff = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        ff = -1 * ff
                    End If

                    ' Expanding aa(cc x+dd y)=bb(ee x+ff y)+f gives (aa*cc-bb*ee)x +
                    ' (aa*dd-bb*ff)y = f.
                    d = aa * cc - bb * ee
                    c = aa * dd - bb * ff
                Loop Until Not (d = 0) And Not (c = 0)

            Loop Until Not (a * c = d * b)

            ' The constants lie in -30 to 29 and are nonzero, so each equation keeps a constant
            ' term.
            Do
                e = rnd.Next(0, 60) - 30
                f = rnd.Next(0, 60) - 30
            Loop Until Not (e = 0) And Not (f = 0)

            ' Cramer's rule: x = (e*c - b*f)/(a*c - b*d). The determinant is nonzero here because
            ' the loop above rejects a*c = d*b. The sign flip keeps the denominator positive.
            ' Example: a=1, b=1, e=5, d=1, c=-1, f=1 gives -6/-2, which flips to 6/2 and reduces
            ' to x=3.
            x1 = e * c - b * f
            y1 = a * c - b * d
            If y1 < 0 Then
                y1 = -1 * y1
                x1 = -1 * x1
            End If
            bun = 1
            ' This keeps the largest n up to y1 that divides both. A zero numerator is divisible
            ' by every n, so the denominator drops to 1 and the answer prints as a whole number.
            For n1 As Integer = 1 To y1
                If x1 Mod n1 = 0 And y1 Mod n1 = 0 Then
                    bun = n1
                End If
            Next
            ' The / operator gives a Double. Because bun divides both values exactly, assigning
            ' back to Integer loses nothing.
            x1 = x1 / bun
            y1 = y1 / bun
            ' A denominator of 1 prints as a plain integer. Otherwise the fraction is wrapped in #
            ' marks, with any minus sign placed outside them.
            If y1 = 1 Then
                w1 = "x=" & x1.ToString
            Else
                If x1 < 0 Then
                    w1 = "x=-#" & Math.Abs(x1).ToString & "/" & y1.ToString & "#"
                Else
                    w1 = "x=#" & Math.Abs(x1).ToString & "/" & y1.ToString & "#"
                End If
            End If

            ' y = (e*d - a*f)/(b*d - a*c), which is the same determinant with its sign negated.
            ' With the example values above this gives 4/2, so y=2.
            x2 = e * d - a * f
            y2 = b * d - a * c
            If y2 < 0 Then
                y2 = -1 * y2
                x2 = -1 * x2
            End If
            bun = 1
            For n2 As Integer = 1 To y2
                If x2 Mod n2 = 0 And y2 Mod n2 = 0 Then
                    bun = n2
                End If
            Next
            x2 = x2 / bun
            y2 = y2 / bun
            If y2 = 1 Then
                w2 = "y=" & x2.ToString
            Else
                If x2 < 0 Then
                    w2 = "y=-#" & Math.Abs(x2).ToString & "/" & y2.ToString & "#"
                Else
                    w2 = "y=#" & Math.Abs(x2).ToString & "/" & y2.ToString & "#"
                End If
            End If

        Loop Until Not (a * c = b * d) And y1 < 11 And y2 < 11 And Math.Abs(x1) < 10 And Math.Abs(x2) < 10

        ' Dividing aa, bb and f by a common factor gives an equivalent second equation, because
        ' the parenthesised terms are untouched. VB's Mod is zero for a negative dividend exactly
        ' when it divides evenly, so negative values are handled.
        x1 = aa
        p2 = bb
        y1 = f

        bun = 1
        For n3 As Integer = 1 To 20
            If x1 Mod n3 = 0 And p2 Mod n3 = 0 And y1 Mod n3 = 0 Then
                bun = n3
            End If
        Next
        aa = x1 / bun
        bb = p2 / bun
        f = y1 / bun

        ' Dividing the four inner coefficients together with f by a common factor also keeps the
        ' second equation equivalent. f has already been reduced by the step above.
        x1 = cc
        x2 = dd
        p2 = ee
        y1 = ff
        y2 = f

        bun = 1
        For n3 As Integer = 1 To 20
            If x1 Mod n3 = 0 And x1 Mod n3 = 0 And x2 Mod n3 = 0 And p2 Mod n3 = 0 And y1 Mod n3 = 0 And y2 Mod n3 = 0 Then
                bun = n3
            End If
        Next
        cc = x1 / bun
        dd = x2 / bun
        ee = p2 / bun
        ff = y1 / bun
        f = y2 / bun

        ' The first equation is reduced the same way through k1, k2, k3 and e. k4 is left alone
        ' because it sits inside the parentheses.
        x1 = k1
        p1 = k2
        x2 = k3
        y2 = e
        bun = 1
        For n3 As Integer = 1 To 20
            If x1 Mod n3 = 0 And x2 Mod n3 = 0 And p1 Mod n3 = 0 And y2 Mod n3 = 0 Then
                bun = n3
            End If
        Next
        k1 = x1 / bun
        k2 = p1 / bun
        k3 = x2 / bun
        e = y2 / bun

        ' A leading coefficient is written without a plus sign, and a coefficient of 1 or -1 shows
        ' only the variable or its sign.
        Select Case k1
            Case Is < -1
                ra1 = k1.ToString & wx2
            Case -1
                ra1 = "-" & wx2
            Case 1
                ra1 = wx2
            Case Is > 1
                ra1 = k1.ToString & wx2
        End Select

        ' Non-leading terms carry an explicit "+" when positive, so the pieces can be joined
        ' straight together.
        Select Case k2
            Case Is < -1
                ra12 = k2.ToString & wy2
            Case -1
                ra12 = "-" & wy2
            Case 1
                ra12 = "+" & wy2
            Case Is > 1
                ra12 = "+" & k2.ToString & wy2
        End Select

        ' A multiplier in front of parentheses shows nothing for 1 and only "-" for -1.
        Select Case k3
            Case Is < -1
                ra3 = k3.ToString
            Case -1
                ra3 = "-"
            Case 1
                ra3 = ""
            Case Is > 1
                ra3 = k3.ToString
        End Select

        Select Case k4
            Case Is < -1
                ra13 = k4.ToString & wy2
            Case -1
                ra13 = "-" & wy2
            Case 1
                ra13 = "+" & wy2
            Case Is > 1
                ra13 = "+" & k4.ToString & wy2
        End Select

        Select Case aa
            Case Is < -1
                ra4 = aa.ToString
            Case -1
                ra4 = "-"
            Case 1
                ra4 = ""
            Case Is > 1
                ra4 = aa.ToString
        End Select

        Select Case cc
            Case Is < -1
                ra9 = cc.ToString & wx2
            Case -1
                ra9 = "-" & wx2
            Case 1
                ra9 = wx2
            Case Is > 1
                ra9 = cc.ToString & wx2
        End Select

        Select Case dd
            Case Is < -1
                ra14 = dd.ToString & wy2
            Case -1
                ra14 = "-" & wy2
            Case 1
                ra14 = "+" & wy2
            Case Is > 1
                ra14 = "+" & dd.ToString & wy2
        End Select

        Select Case bb
            Case Is < -1
                ra15 = bb.ToString
            Case -1
                ra15 = "-"
            Case 1
                ra15 = ""
            Case Is > 1
                ra15 = bb.ToString
        End Select

        Select Case ee
            Case Is < -1
                ra19 = ee.ToString & wx2
            Case -1
                ra19 = "-" & wx2
            Case 1
                ra19 = wx2
            Case Is > 1
                ra19 = ee.ToString & wx2
        End Select

        Select Case ff
            Case Is < -1
                ra16 = ff.ToString & wy2
            Case -1
                ra16 = "-" & wy2
            Case 1
                ra16 = "+" & wy2
            Case Is > 1
                ra16 = "+" & ff.ToString & wy2
        End Select

        ' e and f are nonzero after the draw loop, and dividing by a common factor keeps them
        ' nonzero, so the empty-string branch is only a fallback.
        Select Case e
            Case Is < 0
                ra20 = e.ToString
            Case 0
                ra20 = ""
            Case Is > 0
                ra20 = "+" & e.ToString
        End Select

        Select Case f
            Case Is < 0
                ra18 = f.ToString
            Case 0
                ra18 = ""
            Case Is > 0
                ra18 = "+" & f.ToString
        End Select


        ' ra20 must be used here before it is overwritten below with the combined constants of the
        ' elimination steps.
        w3 = ra1 & ra12 & "=" & ra3 & "(x" & ra13 & ")" & ra20

        w5 = ra4 & "(" & ra9 & ra14 & ")=" & ra15 & "(" & ra19 & ra16 & ")" & ra18
        monst0 = w3 & "\" & w5

        ' w1 and w2 are copied here, and again into the step texts, before they are reused further
        ' down for the expanded first equation.
        mkota0 = w1 & "\" & w2

        ' These must be recomputed because the reductions above changed k1..k3, aa..ff, e and f.
        ' The old a, b, c and d would no longer match the reduced constants.
        a = k1 - k3
        b = k2 - k4 * k3
        d = aa * cc - bb * ee
        c = aa * dd - bb * ff
        ' The first equation is scaled by bun1 and the second by bun2, both taken from
        ' Smallbai(|a|, |d|). The x terms cancel when a*bun1 and d*bun2 have equal size.
        bun1 = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * bun1
            Case Is < -1
                ra2 = (a * bun1).ToString & wx2
            Case -1
                ra2 = "-" & wx2
            Case 1
                ra2 = wx2
            Case Is > 1
                ra2 = (a * bun1).ToString & wx2
        End Select

        Select Case b * bun1
            Case Is < -1
                ra10 = (b * bun1).ToString & wy2
            Case -1
                ra10 = "-" & wy2
            Case 1
                ra10 = "+" & wy2
            Case Is > 1
                ra10 = "+" & (b * bun1).ToString & wy2
        End Select

        ' The right-hand sides are scaled by the same multipliers, so each scaled line stays
        ' equivalent to its equation.
        gs1 = (e * bun1).ToString


        bun2 = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * bun2
            Case Is < -1
                ra5 = (d * bun2).ToString & wx2
            Case -1
                ra5 = "-" & wx2
            Case 1
                ra5 = wx2
            Case Is > 1
                ra5 = (d * bun2).ToString & wx2
        End Select

        Select Case c * bun2
            Case Is < -1
                ra17 = (c * bun2).ToString & wy2
            Case -1
                ra17 = "-" & wy2
            Case 1
                ra17 = "+" & wy2
            Case Is > 1
                ra17 = "+" & (c * bun2).ToString & wy2
        End Select

        gs3 = (f * bun2).ToString
        ' When a and d share a sign, the scaled x terms are equal, so the lines are subtracted
        ' ("-)"). Otherwise they are added ("+)"). For example, with bun1=3, bun2=2, b=1 and c=-4,
        ' subtracting leaves 3*1-2*(-4)=11 as the y coefficient.
        If a * d > 0 Then
            ra6 = "-)"
            bun3 = bun1 * b - bun2 * c
            Select Case bun3
                Case Is < -1
                    wx3 = (bun1 * b - bun2 * c).ToString & wy2
                Case -1
                    wx3 = "-" & wy2
                Case 1
                    wx3 = wy2
                Case Is > 1
                    wx3 = (bun1 * b - bun2 * c).ToString & wy2
            End Select
            ra20 = (e * bun1 - f * bun2).ToString
        Else
            ra6 = "+)"
            bun3 = bun1 * b + bun2 * c
            Select Case bun3
                Case Is < -1
                    wx3 = (bun1 * b + bun2 * c).ToString & wy2
                Case -1
                    wx3 = "-" & wy2
                Case 1
                    wx3 = wy2
                Case Is > 1
                    wx3 = (bun1 * b + bun2 * c).ToString & wy2
            End Select
            ra20 = (e * bun1 + f * bun2).ToString
        End If

        ' Padding to five characters lines up the x and y columns of the two scaled lines in the
        ' step text.
        ra2 = ra2.PadLeft(5)
        ra10 = ra10.PadLeft(5)
        ra5 = ra5.PadLeft(5)
        ra17 = ra17.PadLeft(5)
        ' Five leading spaces push the remaining y term under the y column, because the x column
        ' is now empty. The step ends with w2, the y answer.
        wx3 = "     " & wx3.PadLeft(5)
        stkota0 = ra2 & ra10 & "=" & gs1 & "\" & ra5 & ra17 & "=" & gs3 & "\" & ra6 & "\" & wx3 & "=" & ra20 & "\" & w2

        ' The same steps now eliminate y instead. bun2 is reused because the x-elimination text is
        ' already stored in stkota0.
        bun2 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * bun2
            Case Is < -1
                ra2 = (a * bun2).ToString & wx2
            Case -1
                ra2 = "-" & wx2
            Case 1
                ra2 = wx2
            Case Is > 1
                ra2 = (a * bun2).ToString & wx2
        End Select

        Select Case b * bun2
            Case Is < -1
                ra10 = (b * bun2).ToString & wy2
            Case -1
                ra10 = "-" & wy2
            Case 1
                ra10 = "+" & wy2
            Case Is > 1
                ra10 = "+" & (b * bun2).ToString & wy2
        End Select

        gs1 = (e * bun2).ToString
        bun4 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * bun4
            Case Is < -1
                ra5 = (d * bun4).ToString & wx2
            Case -1
                ra5 = "-" & wx2
            Case 1
                ra5 = wx2
            Case Is > 1
                ra5 = (d * bun4).ToString & wx2
        End Select

        Select Case c * bun4
            Case Is < -1
                ra17 = (c * bun4).ToString & wy2
            Case -1
                ra17 = "-" & wy2
            Case 1
                ra17 = "+" & wy2
            Case Is > 1
                ra17 = "+" & (c * bun4).ToString & wy2
        End Select

        gs3 = (f * bun4).ToString
        ' When b and c share a sign the scaled y terms are subtracted, otherwise added. What
        ' remains is the x coefficient.
        If b * c > 0 Then
            ra6 = "-)"
            bun5 = bun2 * a - bun4 * d
            Select Case bun5
                Case Is < -1
                    wx3 = (bun2 * a - bun4 * d).ToString & wx2
                Case -1
                    wx3 = "-" & wx2
                Case 1
                    wx3 = wx2
                Case Is > 1
                    wx3 = (bun2 * a - bun4 * d).ToString & wx2
            End Select
            ra20 = (e * bun2 - f * bun4).ToString
        Else
            ra6 = "+)"
            bun5 = bun2 * a + bun4 * d
            Select Case bun5
                Case Is < -1
                    wx3 = (bun2 * a + bun4 * d).ToString & wx2
                Case -1
                    wx3 = "-" & wx2
                Case 1
                    wx3 = wx2
                Case Is > 1
                    wx3 = (bun2 * a + bun4 * d).ToString & wx2
            End Select
            ra20 = (e * bun2 + f * bun4).ToString
        End If

        ra2 = ra2.PadLeft(5)
        ra10 = ra10.PadLeft(5)
        ra5 = ra5.PadLeft(5)
        ra17 = ra17.PadLeft(5)
        ' Here the trailing spaces stand in for the cancelled y column, so the x term stays under
        ' the x column. The step ends with w1, the x answer.
        wx3 = wx3.PadLeft(5) & "     "
        stkota1 = ra2 & ra10 & "=" & gs1 & "\" & ra5 & ra17 & "=" & gs3 & "\" & ra6 & "\" & wx3 & "=" & ra20 & "\" & w1

        ' w1 and w2 are rebuilt as the terms of the expanded first equation a x + b y. Their
        ' answer text is already held in mkota0, stkota0 and stkota1.
        Select Case a
            Case Is < -1
                w1 = a.ToString & wx2
            Case -1
                w1 = "-" & wx2
            Case 1
                w1 = wx2
            Case Is > 1
                w1 = a.ToString & wx2
        End Select

        Select Case b
            Case Is < -1
                w2 = b.ToString & wy2
            Case -1
                w2 = "-" & wy2
            Case 1
                w2 = "+" & wy2
            Case Is > 1
                w2 = "+" & b.ToString & wy2
        End Select

        ra20 = e.ToString


        Select Case d
            Case Is < -1
                ra7 = d.ToString & wx2
            Case -1
                ra7 = "-" & wx2
            Case 1
                ra7 = wx2
            Case Is > 1
                ra7 = d.ToString & wx2
        End Select

        Select Case c
            Case Is < -1
                ra11 = c.ToString & wy2
            Case -1
                ra11 = "-" & wy2
            Case 1
                ra11 = "+" & wy2
            Case Is > 1
                ra11 = "+" & c.ToString & wy2
        End Select

        ra18 = f.ToString

        ' stkota2 holds the expanded system a x + b y = e, d x + c y = f, built from the reduced
        ' coefficients so it matches both elimination texts.
        stkota2 = w1 & w2 & "=" & ra20 & "\" & ra7 & ra11 & "=" & ra18

    End Sub

End Class
