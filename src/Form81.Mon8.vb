' Builds ten random systems of two linear equations in x and y with small integer solutions, then
' draws the first six onto the form's picture. Each problem fills monst with the two equations,
' mkota with the solution and stkota with the elimination working. Index qs of stkota holds the
' column-style elimination, qs+10 the back-substitution and qs+20 the reduced one-variable
' equation. Parts inside one stored string are separated by backslashes, which the drawing loop
' splits on. monst(0) holds the instruction line drawn as the heading.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement

Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    Public Sub Mon8()
        Call syoki()
        Dim a, b, c, d, e, f, h, i As Integer
        Dim k, l, m, n, o, p, q, r, s, t, u, v, w, x, y As String
        Dim z, aa, ab, ac, ad, ae, af, ag, ah As String
        Dim j, qs As Integer
        miti(1) = 5
        ' Paints the 600 by 610 drawing area white before the new problems are drawn.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        For qs = 1 To 10
            ' j records which variable the working eliminates: 1 for x, 2 for y.
            j = 0
            k = ""
            l = ""
            n = ""
            o = ""
            q = ""
            p = ""
            m = ""
            r = ""
            y = ""
            z = ""
            aa = ""
            ab = ""
            ac = ""
            ad = ""
            ae = ""
            af = ""
            ag = ""
            ah = ""
            t = ""
            v = ""
            u = ""
            w = ""
            o = "x"
            p = "y"
            ' Coefficients a, b, c, d are nonzero integers from -9 to 9, and the solution h, i
            ' lies in -9 to 9. The loop redraws until the determinant a*c-b*d is nonzero, so there
            ' is exactly one solution, and both right-hand sides are under 30 in size.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                ' With even odds, either the second equation's x coefficient d is set to ±a so x
                ' can cancel (j=1), or its y coefficient c is set to ±b so y can cancel (j=2).
                If rnd.Next(0, 2) < 1 Then
                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        c = -1 * c
                    End If
                    d = a
                    If rnd.Next(0, 2) < 1 Then
                        d = -1 * d
                    End If
                    j = 1
                Else
                    c = b
                    If rnd.Next(0, 2) < 1 Then
                        c = -1 * c
                    End If
                    d = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        d = -1 * d
                    End If
                    j = 2
                End If
                h = rnd.Next(1, 20) - 10
                i = rnd.Next(1, 20) - 10
                ' af and ag are the solution values written for substitution, with negatives
                ' bracketed, so -3 becomes (-3).
                Select Case h
                    Case Is < 0
                        af = "(" & h.ToString & ")"
                    Case 0
                        af = "0"
                    Case Is > 0
                        af = h.ToString
                End Select
                Select Case i
                    Case Is < 0
                        ag = "(" & i.ToString & ")"
                    Case 0
                        ag = "0"
                    Case Is > 0
                        ag = i.ToString
                End Select
                ' The right-hand sides come from putting x=h, y=i into each equation; for example
                ' a=2, b=3, h=1, i=2 gives e=2+6=8.
                e = a * h + b * i
                f = d * h + c * i
            Loop Until a * c <> b * d And Math.Abs(e) < 30 And Math.Abs(f) < 30

            ' A coefficient of 1 is dropped and -1 is shown as a bare minus. The leading x term
            ' gets no plus sign, while the y terms below carry one.
            Select Case a
                Case Is < -1
                    k = a.ToString & o
                Case -1
                    k = "-" & o
                Case 1
                    k = o
                Case Is > 1
                    k = a.ToString & o
            End Select
            Select Case b
                Case Is < -1
                    l = b.ToString & p
                Case -1
                    l = "-" & p
                Case 1
                    l = "+" & p
                Case Is > 1
                    l = "+" & b.ToString & p
            End Select
            Select Case d
                Case Is < -1
                    n = d.ToString & o
                Case -1
                    n = "-" & o
                Case 1
                    n = o
                Case Is > 1
                    n = d.ToString & o
            End Select
            Select Case c
                Case Is < -1
                    m = c.ToString & p
                Case -1
                    m = "-" & p
                Case 1
                    m = "+" & p
                Case Is > 1
                    m = "+" & c.ToString & p
            End Select
            q = e.ToString
            r = f.ToString
            ' For example a=-1, b=3, e=-7 gives "-x+3y=-7".
            v = k & l & "=" & q
            w = n & m & "=" & r
            monst(qs) = v & "\" & w
            t = "x=" & h.ToString
            u = "y=" & i.ToString
            mkota(qs) = t & "\" & u

            ' Each term is padded to four characters so the two equations line up in columns in
            ' the working.
            z = k.PadLeft(4)
            aa = l.PadLeft(4)
            ab = n.PadLeft(4)
            ac = m.PadLeft(4)
            If j = 1 Then
                ' When the x coefficients share a sign (d equals a) the equations are subtracted,
                ' otherwise added. Because the determinant is nonzero, b-c or b+c is never 0 here,
                ' so one Select case always sets ad.
                If a * d > 0 Then
                    y = "-)" '筆算に合わせて、-1を残すこととするため。
                    Select Case b - c
                        Case Is < -1
                            ad = (b - c).ToString & p
                        Case -1
                            ad = "-" & p
                        Case 1
                            ad = p
                        Case Is > 1
                            ad = (b - c).ToString & p
                    End Select
                    ' Padding to eight places the remaining y term under the y column of the two
                    ' four-wide terms above it.
                    ah = ad.PadLeft(8)
                    s = e - f
                    ' With a=2, b=3, d=2, c=-1, h=1, i=2 (so e=8, f=0), this stores 2x, +3y=8,
                    ' then -), then 2x, -y=0, then 4y=8, then y=2.
                    stkota(qs) = z & aa & "=" & q & "\" & y & "\" & ab & ac & "=" & r & "\" & ah & "=" & s.ToString & "\" & u

                    ' aa is rebuilt as the substitution b×(i), keeping an explicit 1 when b is ±1.
                    Select Case b
                        Case Is < -1
                            aa = b.ToString & "×" & ag
                        Case -1
                            aa = "-" & 1 & "×" & ag
                        Case 1
                            aa = "+" & 1 & "×" & ag
                        Case Is > 1
                            aa = "+" & b.ToString & "×" & ag
                    End Select
                    ' The first equation with y replaced, for example 2x+3×2=8, then the reduced
                    ' form 2x=2.
                    stkota(qs + 10) = k & aa & "=" & q
                    stkota(qs + 20) = k & "=" & (a * h).ToString
                Else
                    ' This is the same layout with the equations added, used when d is -a.
                    y = "+)"
                    Select Case b + c
                        Case Is < -1
                            ad = (b + c).ToString & p
                        Case -1
                            ad = "-" & p
                        Case 1
                            ad = p
                        Case Is > 1
                            ad = (b + c).ToString & p
                    End Select
                    ah = ad.PadLeft(8)
                    s = e + f
                    stkota(qs) = z & aa & "=" & q & "\" & y & "\" & ab & ac & "=" & r & "\" & ah & "=" & s.ToString & "\" & u

                    Select Case b
                        Case Is < -1
                            aa = b.ToString & "×" & ag
                        Case -1
                            aa = "-" & 1 & "×" & ag
                        Case 1
                            aa = "+" & 1 & "×" & ag
                        Case Is > 1
                            aa = "+" & b.ToString & "×" & ag
                    End Select
                    stkota(qs + 10) = k & aa & "=" & q
                    stkota(qs + 20) = k & "=" & (a * h).ToString
                End If
            End If

            If j = 2 Then
                ' This mirrors the x case. c is ±b, and the nonzero determinant keeps a-d or a+d
                ' from being 0.
                If b * c > 0 Then
                    y = "-)" '筆算に合わせて、-1を残すこととするため。
                    Select Case a - d
                        Case Is < -1
                            ad = (a - d).ToString & o
                        Case -1
                            ad = "-" & o
                        Case 1
                            ad = o
                        Case Is > 1
                            ad = (a - d).ToString & o
                    End Select

                    ' The x term is padded to four and followed by four spaces so it sits under
                    ' the x column, not the y column.
                    ah = ad.PadLeft(4) + "    "
                    s = e - f
                    ' The working ends with t, the x value, since x is the variable left after y
                    ' cancels.
                    stkota(qs) = z & aa & "=" & q & "\" & y & "\" & ab & ac & "=" & r & "\" & ah & "=" & s.ToString & "\" & t

                    Select Case a
                        Case Is < -1
                            z = a.ToString & "×" & af
                        Case -1
                            z = "-" & 1 & "×" & af
                        Case 1
                            z = "1×" & af
                        Case Is > 1
                            z = a.ToString & "×" & af
                    End Select
                    stkota(qs + 10) = z & l & "=" & q
                    ' The reduced equation is b y = b*i with any plus sign removed, so +3y with
                    ' i=2 becomes 3y=6.
                    stkota(qs + 20) = l.Replace("+", "") & "=" & (b * i).ToString
                Else
                    y = "+)" '筆算に合わせて、-1を残すこととするため。
                    Select Case a + d
                        Case Is < -1
                            ad = (a + d).ToString & o
                        Case -1
                            ad = "-" & o
                        Case 1
                            ad = o
                        Case Is > 1
                            ad = (a + d).ToString & o
                    End Select
                    ah = ad.PadLeft(4) + "    "
                    s = e + f
                    stkota(qs) = z & aa & "=" & q & "\" & y & "\" & ab & ac & "=" & r & "\" & ah & "=" & s.ToString & "\" & t

                    Select Case a
                        Case Is < -1
                            z = a.ToString & "×" & af
                        Case -1
                            z = "-" & 1 & "×" & af
                        Case 1
                            z = "1" & "×" & af
                        Case Is > 1
                            z = a.ToString & "×" & af
                    End Select
                    stkota(qs + 10) = z & l & "=" & q
                    stkota(qs + 20) = l.Replace("+", "") & "=" & (b * i).ToString
                End If
            End If
        Next
        Call Gyou2(0, 0, monst(0), 25)

        ' Only problems 1 to 6 are drawn. Problems 1 to 3 go in a left column, and 4 to 6 are
        ' shifted 300 right and 510 up. Problem 4 therefore starts at y=170*4-100-510=70, level
        ' with problem 1.
        For qs = 1 To 6
            If qs < 4 Then
                a = 0
                b = 0
            Else
                a = 0 + 300
                b = -410 - 100
            End If

            x = monst(qs)
            ' Splits the stored pair at the backslash into the two equations, and below into the x
            ' and y answers.
            h = x.IndexOf("\")
            v = x.Substring(0, h)
            w = x.Substring(h + 1)

            x = mkota(qs)
            h = x.IndexOf("\")
            t = x.Substring(0, h)
            u = x.Substring(h + 1)
            Call Gyou2(0 + a, 170 * qs - 100 + b, "(" & qs.ToString & ")", 20)
            Call Gkakko(70 + a, 170 * qs - 90 + b, 150)
            ' The first equation is drawn level with the "(n)" label and the second 55 pixels
            ' lower.
            Call Gyou2(100 + a - 14, 170 * qs - 100 + b, v, 20)
            Call Gyou2(100 + a - 14, 170 * qs - 100 + 55 + b, w, 20)
            ' Answers are drawn only while RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Call Gyou2(100 + a, 170 * qs - 100 + 110 + b, t & "," & u, 30)
            End If
        Next
        ' The finished image is shown once all problems are drawn.
        PictureBox1.Image = img
    End Sub

End Class
