' Builds a worksheet of ten problems that add or subtract two fractions whose numerators are
' two-term expressions, and draws it into img for PictureBox1. Mon1 first calls syoki to blank img
' and set Button12's visibility. For each problem i it then fills monst(i) with the problem text
' and mkota(i) with the reduced answer. It also fills stkota(i), stkota(i+10) and stkota(i+20)
' with the common-denominator step, the expanded numerator and the result. Fractions in these
' strings are written as "#numerator/denominator#", and once all ten are built Gyou2 draws the
' heading and each row.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Button12 is hidden first and then shown only when RadioButton6 is checked, so each call
        ' leaves its visibility matching that radio button.
        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()
    End Sub


    ''' <summary>
    ''' Each call draws fresh rnd values and overwrites monst and mkota at 0 to 10 and stkota at 1
    ''' to 30; the draws pick the variables, coefficients, denominators and whether the second
    ''' fraction is subtracted.
    ''' </summary>
    Sub Mon1()
        syoki()
        miti(1) = 1
        miti(10) = 4
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' monst(0) is the heading line, drawn above the ten numbered rows.
        monst(0) = "次の計算をしなさい。"
        Dim i, ii As Integer
        Dim a, b, c, d, e, f, h, j, k, l, m, jj, kk As Integer
        Dim t, u, v, w, x, y, z, o, p, q, r, s As String

        For i = 1 To 10
            ' All twelve strings are reset for each problem so no text carries over from the
            ' previous one.
            t = ""
            u = ""
            v = ""
            z = ""
            y = ""
            r = ""
            w = ""
            x = ""
            o = ""
            s = ""
            p = ""
            q = ""
            ' ii in 0..9 picks the variable pair: 0 to 7 (eight chances in ten) give x and y, 8
            ' gives a and b, 9 gives "x^" and "x". z follows the first coefficient of each
            ' numerator and w the second.
            ii = rnd.Next(0, 10)
            If ii >= 0 AndAlso ii <= 7 Then
                z = "x"
                w = "y"
            ElseIf ii = 8 Then
                z = "a"
                w = "b"
            ElseIf ii = 9 Then
                z = "x^"
                w = "x"
            End If

            ' First fraction (a z + b w)/c: a and b are nonzero in -9..9 and c is in 2..9. All
            ' three are divided by the largest j up to 10 dividing each, and the draw repeats if c
            ' becomes 1, so this term always keeps a denominator. Example: a=4, b=-6, c=8 gives
            ' m=2 and (2x-3y)/4.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                c = rnd.Next(2, 10)
                jj = a
                kk = b
                h = c
                m = 1
                For j = 1 To 10
                    If jj Mod j = 0 And h Mod j = 0 And kk Mod j = 0 Then
                        m = j
                    End If
                Next
                ' The / is floating division assigned back to Integer; it is exact because m
                ' divides each value.
                a = jj / m
                b = kk / m
                c = h / m
            Loop While c = 1
            ' Coefficients of 1 and -1 are written without the digit, and the second term carries
            ' its own sign, so v and x join into text such as "2x-3y".
            Select Case a
                Case Is < -1
                    v = a.ToString & z
                Case -1
                    v = "-" & z
                Case 1
                    v = z
                Case Is > 1
                    v = a.ToString & z
            End Select
            Select Case b
                Case Is < -1
                    x = b.ToString & w
                Case -1
                    x = "-" & w
                Case 1
                    x = "+" & w
                Case Is > 1
                    x = "+" & b.ToString & w
            End Select
            o = c.ToString
            ' Second fraction: d and e are nonzero in -9..9 and f is in -9..-2 or 2..9, the sign
            ' of f standing for subtraction when negative. It is not redrawn after reduction, so f
            ' can become -1 or 1: d=2, e=4, f=-2 reduce to x+2y with f=-1.
            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            e = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then e = -1 * e
            f = rnd.Next(2, 10)
            If rnd.Next(0, 2) < 1 Then f = -1 * f
            h = d
            j = e
            k = f
            m = 1
            For l = 1 To 10
                If h Mod l = 0 And k Mod l = 0 And j Mod l = 0 Then
                    m = l
                End If
            Next
            h = h / m
            j = j / m
            k = k / m

            d = h
            e = j
            f = k
            Select Case d
                Case Is < -1
                    q = d.ToString & z
                Case -1
                    q = "-" & z
                Case 1
                    q = z
                Case Is > 1
                    q = d.ToString & z
            End Select
            Select Case e
                Case Is < -1
                    r = e.ToString & w
                Case -1
                    r = "-" & w
                Case 1
                    r = "+" & w
                Case Is > 1
                    r = "+" & e.ToString & w
            End Select
            ' l is used as the shared denominator in the shown steps: the first numerator is
            ' scaled by l/c and the second by l/|f|.
            l = Smallbai(c, Math.Abs(f))
            ' Four layouts by f: below -1 a subtracted fraction, -1 a subtracted bracket with no
            ' denominator, 1 an added bracket, above 1 an added fraction.
            Select Case f
                Case Is < -1
                    monst(i) = "#" & v & x & "/" & o & "#-#" & q & r & "/" & Math.Abs(f).ToString & "#"
                    stkota(i) = "#" & (l / c).ToString & "(" & v & x & ")-" &
                        (l / Math.Abs(f)).ToString & "(" & q & r & ")/" & l.ToString & "#"
                    ' These Ifs drop a multiplier of 1 from the step; when c equals |f| the last
                    ' one overrides both.
                    If l / c = 1 Then
                        stkota(i) = "#" & "(" & v & x & ")-" &
                            (l / Math.Abs(f)).ToString & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    If l / Math.Abs(f) = 1 Then
                        stkota(i) = "#" & (l / c).ToString & "(" & v & x & ")-" & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    If c = Math.Abs(f) Then
                        stkota(i) = "#" & "(" & v & x & ")-" & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    ' v and x are rebuilt from the scaled first numerator; with l=12, c=4 and a=3
                    ' the coefficient shown is 9.
                    Select Case l / c * a
                        Case Is < -1
                            v = (l / c * a).ToString & z
                        Case -1
                            v = "-" & z
                        Case 1
                            v = z
                        Case Is > 1
                            v = (l / c * a).ToString & z
                    End Select
                    Select Case l / c * b
                        Case Is < -1
                            x = (l / c * b).ToString & w
                        Case -1
                            x = "-" & w
                        Case 1
                            x = "+" & w
                        Case Is > 1
                            x = "+" & (l / c * b).ToString & w
                    End Select
                    ' Because the fraction is subtracted, each sign flips as the bracket is
                    ' removed: a scaled d of -4 is written "+4" and one of 1 is written "-"
                    ' followed by z.
                    Select Case l / Math.Abs(f) * d
                        Case Is < -1
                            q = "+" & Math.Abs(l / Math.Abs(f) * d).ToString & z
                        Case -1
                            q = "+" & z
                        Case 1
                            q = "-" & z
                        Case Is > 1
                            q = "-" & Math.Abs(l / Math.Abs(f) * d).ToString & z
                    End Select

                    Select Case l / Math.Abs(f) * e
                        Case Is < -1
                            r = "+" & Math.Abs(l / Math.Abs(f) * e).ToString & w
                        Case -1
                            r = "+" & w
                        Case 1
                            r = "-" & w
                        Case Is > 1
                            r = "-" & Math.Abs(l / Math.Abs(f) * e).ToString & w
                    End Select
                    ' stkota(i+10) is one fraction over l with the expanded numerator, before like
                    ' terms are combined.
                    stkota(i + 10) = "#" & v & x & q & r & "/" & l.ToString & "#"

                Case -1
                    ' With f = -1 the second term is the bare expression, so the step writes it
                    ' times c over c, and stkota(i+10) negates c*d and c*e to remove the bracket.
                    monst(i) = "#" & v & x & "/" & o & "#-(" & q & r & ")"
                    stkota(i) = "#" & v & x & "-" & o & "(" & q & r & ")/" & o & "#"
                    Select Case c * d
                        Case Is < -1
                            q = "+" & Math.Abs(c * d).ToString & z
                        Case -1
                            q = "+" & z
                        Case 1
                            q = "-" & z
                        Case Is > 1
                            q = "-" & Math.Abs(c * d).ToString & z
                    End Select
                    Select Case c * e
                        Case Is < -1
                            r = "+" & Math.Abs(c * e).ToString & w
                        Case -1
                            r = "+" & w
                        Case 1
                            r = "-" & w
                        Case Is > 1
                            r = "-" & Math.Abs(c * e).ToString & w
                    End Select
                    stkota(i + 10) = "#" & v & x & q & r & "/" & o & "#"
                Case 1
                    ' Same as the f = -1 case with addition, so c*d and c*e keep their signs.
                    monst(i) = "#" & v & x & "/" & o & "#" & "+" & "(" & q & r & ")"
                    stkota(i) = "#" & v & x & "+" & o & "(" & q & r & ")/" & o & "#"
                    Select Case c * d
                        Case Is < -1
                            q = "-" & Math.Abs(c * d).ToString & z
                        Case -1
                            q = "-" & z
                        Case 1
                            q = "+" & z
                        Case Is > 1
                            q = "+" & Math.Abs(c * d).ToString & z
                    End Select
                    Select Case c * e
                        Case Is < -1
                            r = "-" & Math.Abs(c * e).ToString & w
                        Case -1
                            r = "-" & w
                        Case 1
                            r = "+" & w
                        Case Is > 1
                            r = "+" & Math.Abs(c * e).ToString & w
                    End Select
                    stkota(i + 10) = "#" & v & x & q & r & "/" & o & "#"
                Case Is > 1
                    ' Same steps as the f below -1 case, but added, so the scaled d and e keep
                    ' their signs.
                    monst(i) = "#" & v & x & "/" & o & "#" & "+" & "#" & q & r & "/" & Math.Abs(f).ToString & "#"
                    stkota(i) = "#" & (l / c).ToString & "(" & v & x & ")+" & (l / Math.Abs(f)).ToString & "(" & q & r & ")/" & l.ToString & "#"
                    If l / c = 1 Then
                        stkota(i) = "#" & "(" & v & x & ")+" & (l / Math.Abs(f)).ToString & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    If l / Math.Abs(f) = 1 Then
                        stkota(i) = "#" & (l / c).ToString & "(" & v & x & ")+" & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    If c = Math.Abs(f) Then
                        stkota(i) = "#" & "(" & v & x & ")+" & "(" & q & r & ")/" & l.ToString & "#"
                    End If
                    Select Case l / c * a
                        Case Is < -1
                            v = (l / c * a).ToString & z
                        Case -1
                            v = "-" & z
                        Case 1
                            v = z
                        Case Is > 1
                            v = (l / c * a).ToString & z
                    End Select
                    Select Case l / c * b
                        Case Is < -1
                            x = (l / c * b).ToString & w
                        Case -1
                            x = "-" & w
                        Case 1
                            x = "+" & w
                        Case Is > 1
                            x = "+" & (l / c * b).ToString & w
                    End Select
                    Select Case l / Math.Abs(f) * d
                        Case Is < -1
                            q = "-" & Math.Abs(l / Math.Abs(f) * d).ToString & z
                        Case -1
                            q = "-" & z
                        Case 1
                            q = "+" & z
                        Case Is > 1
                            q = "+" & Math.Abs(l / Math.Abs(f) * d).ToString & z
                    End Select
                    Select Case l / Math.Abs(f) * e
                        Case Is < -1
                            r = "-" & Math.Abs(l / Math.Abs(f) * e).ToString & w
                        Case -1
                            r = "-" & w
                        Case 1
                            r = "+" & w
                        Case Is > 1
                            r = "+" & Math.Abs(l / Math.Abs(f) * e).ToString & w
                    End Select
                    stkota(i + 10) = "#" & v & x & q & r & "/" & l.ToString & "#"
            End Select
            ' The answer comes from cross-multiplying, not from the strings: a/c + d/f with f
            ' signed, so subtraction needs no separate branch. Example: (x+2y)/3 with d=1, e=-1,
            ' f=-2 gives h=-2+3=1, j=-4-3=-7, k=-6.
            h = a * f + d * c
            j = b * f + e * c
            k = c * f
            ' A negative denominator moves its sign into the numerator so k stays positive; the
            ' example becomes h=-1, j=7, k=6, that is (-x+7y)/6.
            If k < 0 Then
                h = -1 * h
                j = -1 * j
                k = -1 * k
            End If
            m = 1
            ' Since |k| is at most 81, the largest l up to 100 dividing all three is their full
            ' common divisor; when h and j are both 0 it turns k into 1.
            For l = 1 To 100
                If h Mod l = 0 And k Mod l = 0 And j Mod l = 0 Then
                    m = l
                End If
            Next
            h = h / m
            j = j / m
            k = k / m

            ' y is the first term of the answer; a zero coefficient leaves it empty.
            Select Case h
                Case Is < -1
                    y = h.ToString & z
                Case -1
                    y = "-" & z
                Case 0
                    y = ""
                Case 1
                    y = z
                Case Is > 1
                    y = h.ToString & z
            End Select
            ' The second term gets a "+" only when a first term precedes it, and with both
            ' coefficients zero the answer is "0".
            Select Case j
                Case Is < -1
                    mkota(i) = y & j.ToString & w
                Case -1
                    mkota(i) = y & "-" & w
                Case 0
                    If y = "" Then
                        mkota(i) = "0"
                    Else
                        mkota(i) = y
                    End If
                Case 1
                    If y = "" Then
                        mkota(i) = w
                    Else
                        mkota(i) = y & "+" & w
                    End If
                Case Is > 1
                    If y = "" Then
                        mkota(i) = j.ToString & w
                    Else
                        mkota(i) = y & "+" & j.ToString & w
                    End If
            End Select

            ' k = 1 means the answer is a plain expression with no denominator.
            If k = 1 Then
                If mkota(i) = "" Then
                    mkota(i) = "0"
                Else
                    mkota(i) = mkota(i)
                End If
            Else
                ' Otherwise the whole numerator is wrapped as one fraction over k.
                If mkota(i) = "0" Then
                    mkota(i) = "0"
                ElseIf mkota(i) = "" Then
                    mkota(i) = "0"
                Else
                    mkota(i) = "#" & mkota(i) & "/" & k.ToString & "#"
                End If
                ' When only one term is left, it is rewritten with the sign in front and the
                ' variable after the fraction: h=0, j=-7, k=6 gives "-#7/6#" followed by w.
                If h = 0 Then
                    Select Case j
                        Case Is < 0
                            mkota(i) = "-" & "#" & Math.Abs(j).ToString & "/" & k.ToString & "#" & w
                        Case 0
                            mkota(i) = "0"
                        Case Is > 0
                            mkota(i) = "#" & Math.Abs(j).ToString & "/" & k.ToString & "#" & w
                    End Select
                End If

                If j = 0 Then
                    Select Case h
                        Case Is < 0
                            mkota(i) = "-" & "#" & Math.Abs(h).ToString & "/" & k.ToString & "#" & z
                        Case 0
                            mkota(i) = "0"
                        Case Is > 0
                            mkota(i) = "#" & Math.Abs(h).ToString & "/" & k.ToString & "#" & z
                    End Select
                End If
            End If
            ' stkota(i+20) holds the same final form as mkota(i).
            stkota(i + 20) = mkota(i)


        Next
        ' The heading is drawn at the top with 30 as the last argument, the rows with 15; row i
        ' starts 55*i pixels down, so row 10 is at 550, inside the 610-pixel area whitened above.
        Gyou2(0, 0, monst(0), 30)
        For i = 1 To 10
            ' RadioButton5 decides whether each row shows its answer after "=".
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 15)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 15)
            End If
        Next

        ' img is handed to the picture box only after every row has been drawn into it.
        PictureBox1.Image = img
    End Sub
End Class
