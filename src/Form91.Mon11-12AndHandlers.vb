' Builds printable worksheets of ten simultaneous linear equations, each given as two expressions
' for y, and connects the form's buttons to the generators, the answer view, the clipboard copy
' and the follow-up forms. Mon11 and Mon12 fill the shared arrays monst (problem text, with slot 0
' the heading), mkota (answers) and stkota (working steps). They set miti(1) to tag the sheet
' type, draw six problems onto g, and then show img in PictureBox1. Button12_Click reads miti(1)
' later to redraw the same sheet with answers. Buttons 10, 20, 21 and 13 copy those arrays into
' mondai, monkotas, moniti and monstkota before opening Form92, Form93, Form94 and Form96, so a
' generator has to run first for those forms to get current data.
Imports System.Math
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Generates problems y=ax+d and y=cx+e. The slopes a and c are integers from ±1 to ±9 and
    ''' differ, d is from ±1 to ±29, and e is from -30 to 29. It retries until the reduced x and y
    ''' both have a denominator under 11 and a numerator of size under 20. Example: a=2, d=3, c=-1,
    ''' e=9 gives x=6/3=2 and y=-21/-3=7, and both lines give 7 at x=2.
    ''' </summary>
    Sub Mon11()
        syoki()
        ' The tag 9 makes Button12_Click's Case 5 To 9 branch redraw this sheet with answers.
        miti(1) = 9
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim tx1, tx2, st1, st2, st3, st4, st5, st6, st7, st10, st11, st14 As String
        ' Each pass builds problem o and its three step strings, which are kept in stkota slots o,
        ' o+10 and o+20.
        For o = 1 To 10
            tx1 = ""
            tx2 = ""
            st2 = ""
            st3 = ""
            st4 = ""
            st7 = ""
            st14 = ""
            st1 = "x"
            st2 = "y"
            Do
                Do
                    ' Each slope has a size from 1 to 9 and a random sign, so it is never 0.
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then a = -1 * a
                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then c = -1 * c
                Loop While a = c
                d = rnd.Next(1, 30)
                If rnd.Next(0, 2) < 1 Then d = -1 * d
                ' Unlike d, the constant e can be 0.
                e = rnd.Next(0, 60) - 30
                ' Equating the two right sides gives (a-c)x = e-d, so x is f/h. The sign moves
                ' onto the numerator so that the denominator stays positive.
                f = e - d
                h = a - c
                If h < 0 Then
                    h = -1 * h
                    f = -1 * f
                End If
                i = 1
                ' This keeps the largest m up to 200 that divides both values, which is their
                ' greatest common divisor because h is at most 18. When f is 0 it picks h itself,
                ' so 0/h reduces to 0/1.
                For m = 1 To 200
                    If f Mod m = 0 And h Mod m = 0 Then
                        i = m
                    End If
                Next
                f = f / i
                h = h / i
                ' st10 is the answer text. st14 is the same x value in the form used after a
                ' multiplication sign, so a negative whole number gets parentheses and a negative
                ' fraction gets its own enclosing characters.
                If h = 1 Then
                    st10 = "x=" & f.ToString
                    st14 = f.ToString
                    If f < 0 Then st14 = "(" & st14 & ")"
                Else
                    If f < 0 Then
                        st10 = "x=-#" & Abs(f).ToString & "/" & h.ToString & "#"
                        st14 = "Í-#" & Abs(f).ToString & "/" & h.ToString & "#Ì"
                    Else
                        st10 = "x=#" & Abs(f).ToString & "/" & h.ToString & "#"
                        st14 = "#" & Abs(f).ToString & "/" & h.ToString & "#"
                    End If
                End If
                ' y = a(e-d)/(a-c)+d simplifies to (dc-ae)/(c-a), and this is computed and reduced
                ' the same way as x. k starts as |a-c|, but j and k are reduced by their own
                ' divisor, so k can end up different from h.
                j = d * c - a * e
                k = c - a
                If k < 0 Then
                    k = -1 * k
                    j = -1 * j
                End If
                i = 1
                For m = 1 To 2000
                    If j Mod m = 0 And k Mod m = 0 Then
                        i = m
                    End If
                Next
                j = j / i
                k = k / i
                If k = 1 Then
                    st11 = "y=" & j.ToString
                Else
                    If j < 0 Then
                        st11 = "y=-#" & Abs(j).ToString & "/" & k.ToString & "#"
                    Else
                        st11 = "y=#" & Abs(j).ToString & "/" & k.ToString & "#"
                    End If
                End If
            Loop While h >= 11 Or k >= 11 Or Abs(f) >= 20 Or Abs(j) >= 20
            ' The coefficient text drops a 1 and writes -1 as a bare minus sign. a is never 0, so
            ' the four cases cover every value.
            l = a
            Select Case l
                Case Is < -1
                    tx1 = a.ToString & st1
                Case -1
                    tx1 = "-" & st1
                Case 1
                    tx1 = st1
                Case Is > 1
                    tx1 = a.ToString & st1
            End Select
            ' The constant text carries an explicit sign, and a zero constant, which only e can
            ' be, is left out instead of being written as +0.
            l = d
            Select Case l
                Case Is < 0
                    tx2 = d.ToString
                Case 0
                    tx2 = ""
                Case Is > 0
                    tx2 = "+" & d.ToString
            End Select
            l = c
            Select Case l
                Case Is < -1
                    st2 = c.ToString & st1
                Case -1
                    st2 = "-" & st1
                Case 1
                    st2 = st1
                Case Is > 1
                    st2 = c.ToString & st1
            End Select
            l = e
            Select Case l
                Case Is < 0
                    st4 = e.ToString
                Case 0
                    st4 = ""
                Case Is > 0
                    st4 = "+" & e.ToString
            End Select
            ' monst(o) holds both equations separated by a backslash, and mkota(o) holds the x and
            ' y answers in the same form. The drawing loops and Button12_Click split on that
            ' backslash.
            st5 = "y=" & tx1 & tx2
            st6 = "y=" & st2 & st4
            monst(o) = st5 & "\" & st6
            mkota(o) = st10 & "\" & st11
            l = a - c
            Select Case l
                Case Is < -1
                    st3 = (a - c).ToString & st1
                Case -1
                    st3 = "-" & st1
                Case 1
                    st3 = st1
                Case Is > 1
                    st3 = (a - c).ToString & st1
            End Select
            ' The constant e-d of the collected form is shown unreduced, before the division that
            ' gives st10.
            st7 = (e - d).ToString
            ' The working steps are: equate the right sides, collect the x terms, then solve for
            ' x. stkota(o+10) substitutes x into the first equation, and stkota(o+20) gives y.
            stkota(o) = tx1 & tx2 & "=" & st2 & st4 & "\" & st3 & "=" & st7 & "\" & st10
            ' The substitution uses the raw slope a, so a slope of 1 appears as 1×.
            stkota(o + 10) = "y=" & a.ToString & "×" & st14 & tx2
            stkota(o + 20) = st11
        Next
        ' Only problems 1 to 6 are drawn, although ten were generated. All ten stay in the arrays
        ' for the other forms.
        Gyou2(0, 0, monst(0), 25)
        ' Rows 1 to 3 go in the left column and rows 4 to 6 in the right. The offset b=-510 moves
        ' rows 4 to 6 back to the heights of rows 1 to 3; for example, row 4 gives 170*4-100-510 =
        ' 70, the same as row 1.
        For j = 1 To 6
            If j < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If
            tx2 = monst(j)
            k = tx2.IndexOf("\")
            st5 = tx2.Substring(0, k)
            st6 = tx2.Substring(k + 1)
            tx2 = mkota(j)
            k = tx2.IndexOf("\")
            st10 = tx2.Substring(0, k)
            st11 = tx2.Substring(k + 1)
            Gyou2(0 + a, 170 * j - 100 + b, "(" & j.ToString & ")", 20)
            Gkakko(70 + a, 170 * j - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * j - 100 + b, st5, 20)
            Gyou2(100 + a - 14, 170 * j - 100 + 55 + b, st6, 20)
            ' Answers are drawn here only when RadioButton5 is checked, while Button12_Click's
            ' branch for this tag draws them in every case.
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * j - 100 + 110 + b, st10 & "," & st11, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Makes the same sheet as Mon11, but every coefficient and constant is a reduced fraction:
    ''' slopes a/n and c/o, constants d/p and e/q. Numerators run up to 9 in size (e from -10 to
    ''' 10), and denominators run from 1 to 10. The same limits on the answers apply after
    ''' reduction.
    ''' </summary>
    Sub Mon12()

        syoki()
        miti(1) = 9
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, m, n, o, p, q As Integer
        ' l is a Double because the scaled coefficients a*m/n are computed with the / operator and
        ' then compared by value.
        Dim l As Double
        Dim tx1, tx2, st1, st2, st3, st4, st5, st6, st7, st8, st9, st10, st11, st12, st14, st16, st17 As String
        For idx = 1 To 10
            tx1 = ""
            tx2 = ""
            st2 = ""
            st1 = ""
            st3 = ""
            st12 = ""
            st14 = ""
            st9 = ""
            st4 = ""
            st16 = ""
            st17 = ""
            st7 = "x"
            st8 = "y"
            Do
                Do
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then a = -1 * a
                    n = rnd.Next(1, 11)
                    ' Dividing by the largest common divisor up to 10 puts each fraction in lowest
                    ' terms. A search up to 10 is enough because no denominator is larger than 10.
                    f = a
                    h = n
                    i = 1
                    For j = 1 To 10
                        If f Mod j = 0 And h Mod j = 0 Then
                            i = j
                        End If
                    Next
                    a = f / i
                    n = h / i

                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then c = -1 * c
                    o = rnd.Next(1, 11)
                    f = c
                    h = o
                    i = 1
                    For j = 1 To 10
                        If f Mod j = 0 And h Mod j = 0 Then
                            i = j
                        End If
                    Next
                    c = f / i
                    o = h / i
                Loop While a * o = c * n
                d = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then d = -1 * d
                p = rnd.Next(1, 11)
                f = d
                h = p
                i = 1
                For j = 1 To 10
                    If f Mod j = 0 And h Mod j = 0 Then
                        i = j
                    End If
                Next
                d = f / i
                p = h / i
                ' When e is 0, the divisor search ends at q itself, so a zero constant is stored
                ' as 0/1.
                e = rnd.Next(0, 21) - 10
                q = rnd.Next(1, 11)
                f = e
                h = q
                i = 1
                For j = 1 To 10
                    If f Mod j = 0 And h Mod j = 0 Then
                        i = j
                    End If
                Next
                e = f / i
                q = h / i

                ' x = (e/q - d/p)/(a/n - c/o), and multiplying through by n*o*p*q gives this
                ' numerator and denominator.
                f = (e * p - d * q) * o * n
                h = (a * o - c * n) * q * p
                If h < 0 Then
                    h = -1 * h
                    f = -1 * f
                End If
                ' The reduction runs in two passes. The first keeps the largest common divisor up
                ' to 200, and the second removes what is left when the true divisor is larger; for
                ' example, a common divisor of 360 is cut first by 180 and then by 2.
                i = 1
                For j = 1 To 200
                    If f Mod j = 0 And h Mod j = 0 Then
                        i = j
                    End If
                Next
                f = f / i
                h = h / i
                i = 1
                For j = 1 To 100
                    If f Mod j = 0 And h Mod j = 0 Then
                        i = j
                    End If
                Next
                f = f / i
                h = h / i
                If h = 1 Then
                    st10 = "x=" & f.ToString
                    st14 = f.ToString
                    If f < 0 Then st14 = "(" & st14 & ")"
                Else
                    If f < 0 Then
                        st10 = "x=-#" & Abs(f).ToString & "/" & h.ToString & "#"
                        st14 = "Í-#" & Abs(f).ToString & "/" & h.ToString & "#Ì"
                    Else
                        st10 = "x=#" & Abs(f).ToString & "/" & h.ToString & "#"
                        st14 = "#" & Abs(f).ToString & "/" & h.ToString & "#"
                    End If
                End If

                ' y = (c/o·d/p - a/n·e/q)/(c/o - a/n), scaled by n*o*p*q and reduced with the same
                ' two passes.
                j = d * c * n * q - a * e * o * p
                k = (c * n - a * o) * q * p
                If k < 0 Then
                    k = -1 * k
                    j = -1 * j
                End If
                i = 1
                For m = 1 To 200
                    If j Mod m = 0 And k Mod m = 0 Then
                        i = m
                    End If
                Next
                j = j / i
                k = k / i
                i = 1
                For m = 1 To 100
                    If j Mod m = 0 And k Mod m = 0 Then
                        i = m
                    End If
                Next
                j = j / i
                k = k / i
                If k = 1 Then
                    st11 = "y=" & j.ToString
                Else
                    If j < 0 Then
                        st11 = "y=-#" & Abs(j).ToString & "/" & k.ToString & "#"
                    Else
                        st11 = "y=#" & Abs(j).ToString & "/" & k.ToString & "#"
                    End If
                End If

            Loop While h >= 11 Or k >= 11 Or Abs(f) >= 20 Or Abs(j) >= 20
            ' When the denominator is 1, the coefficient text is built as in Mon11. Otherwise it
            ' is a signed #a/n# fraction followed by x.
            If n = 1 Then
                Select Case a
                    Case Is < -1
                        tx1 = a.ToString & st7
                    Case -1
                        tx1 = "-" & st7
                    Case 1
                        tx1 = st7
                    Case Is > 1
                        tx1 = a.ToString & st7
                End Select
            Else
                If a < 0 Then
                    tx1 = "-#" & Abs(a).ToString & "/" & n.ToString & "#" & st7
                Else
                    tx1 = "#" & Abs(a).ToString & "/" & n.ToString & "#" & st7
                End If
            End If
            If p = 1 Then
                Select Case d
                    Case Is < 0
                        tx2 = d.ToString
                    Case 0
                        tx2 = ""
                    Case Is > 0
                        tx2 = "+" & d.ToString
                End Select
            Else
                If d = 0 Then
                    tx2 = ""
                Else
                    If d < 0 Then
                        tx2 = "-#" & Abs(d).ToString & "/" & p.ToString & "#"
                    Else
                        tx2 = "+#" & Abs(d).ToString & "/" & p.ToString & "#"
                    End If
                End If
            End If

            If o = 1 Then
                Select Case c
                    Case Is < -1
                        st1 = c.ToString & st7
                    Case -1
                        st1 = "-" & st7
                    Case 1
                        st1 = st7
                    Case Is > 1
                        st1 = c.ToString & st7
                End Select
            Else
                If c < 0 Then
                    st1 = "-#" & Abs(c).ToString & "/" & o.ToString & "#" & st7
                Else
                    st1 = "#" & Abs(c).ToString & "/" & o.ToString & "#" & st7
                End If
            End If

            If q = 1 Then
                Select Case e
                    Case Is < 0
                        st3 = e.ToString
                    Case 0
                        st3 = ""
                    Case Is > 0
                        st3 = "+" & e.ToString
                End Select
            Else
                If e = 0 Then
                    st3 = ""
                Else
                    If e < 0 Then
                        st3 = "-#" & Abs(e).ToString & "/" & q.ToString & "#"
                    Else
                        st3 = "+#" & Abs(e).ToString & "/" & q.ToString & "#"
                    End If
                End If
            End If

            st5 = "y=" & tx1 & tx2
            st6 = "y=" & st1 & st3
            monst(idx) = st5 & "\" & st6
            mkota(idx) = st10 & "\" & st11

            ' m is the value Smallbai returns for the two slope denominators. The second working
            ' step multiplies both right sides by m, which gives the x coefficients a*m/n and
            ' c*m/o and the constants d*m/p and e*m/q. For example, slopes 1/2 and 1/3 with m=6
            ' become 3x and 2x.
            m = Smallbai(Abs(n), Abs(o))
            l = a * m / n
            ' This Select Case matches the integer coefficient formatting, but the printed number
            ' is recomputed from a*m/n rather than taken from l.
            Select Case l
                Case Is < -1
                    st2 = (a * m / n).ToString & st7
                Case -1
                    st2 = "-" & st7
                Case 1
                    st2 = st7
                Case Is > 1
                    st2 = (a * m / n).ToString & st7
            End Select
            ' The constant d*m/p is reduced with divisors up to 10. It is written with a + when
            ' positive because it follows an x term.
            f = d * m
            h = p
            i = 1
            For j = 1 To 10
                If f Mod j = 0 And h Mod j = 0 Then
                    i = j
                End If
            Next
            f = f / i
            h = h / i
            If h = 1 Then
                If f > 0 Then
                    st9 = "+" & f.ToString
                Else
                    st9 = f.ToString
                End If
            Else
                If f > 0 Then
                    st9 = "+#" & Abs(f).ToString & "/" & h.ToString & "#"
                Else
                    st9 = "-#" & Abs(f).ToString & "/" & h.ToString & "#"
                End If
            End If

            l = c * m / o
            Select Case l
                Case Is < -1
                    st4 = (c * m / o).ToString & st7
                Case -1
                    st4 = "-" & st7
                Case 1
                    st4 = st7
                Case Is > 1
                    st4 = (c * m / o).ToString & st7
            End Select
            ' A zero constant leaves st12 empty, so that term is left out of the step.
            f = e * m
            h = q
            i = 1
            For j = 1 To 10
                If f Mod j = 0 And h Mod j = 0 Then
                    i = j
                End If
            Next
            f = f / i
            h = h / i
            If h = 1 Then
                If f > 0 Then
                    st12 = "+" & f.ToString
                ElseIf f < 0 Then
                    st12 = f.ToString
                End If
            Else
                If f > 0 Then
                    st12 = "+#" & Abs(f).ToString & "/" & h.ToString & "#"
                Else
                    st12 = "-#" & Abs(f).ToString & "/" & h.ToString & "#"
                End If
            End If

            ' The third step collects the x terms on the left, with coefficient a*m/n - c*m/o.
            l = a * m / n - c * m / o
            Select Case l
                Case Is < -1
                    st16 = (a * m / n - c * m / o).ToString & st7
                Case -1
                    st16 = "-" & st7
                Case 1
                    st16 = st7
                Case Is > 1
                    st16 = (a * m / n - c * m / o).ToString & st7
            End Select

            ' The right-hand constant m(e/q - d/p) is written over q*p and reduced with divisors
            ' up to 100.
            f = m * (e * p - d * q)
            h = q * p
            i = 1
            For j = 1 To 100
                If f Mod j = 0 And h Mod j = 0 Then
                    i = j
                End If
            Next
            f = f / i
            h = h / i
            If h = 1 Then
                st17 = f.ToString
            Else
                If f < 0 Then
                    st17 = "-#" & Abs(f).ToString & "/" & h.ToString & "#"
                Else
                    st17 = "#" & Abs(f).ToString & "/" & h.ToString & "#"
                End If
            End If

            ' The steps are the equated right sides, the same equation multiplied by m, and the
            ' collected form. The value of x itself is carried in mkota.
            stkota(idx) = tx1 & tx2 & "=" & st1 & st3 & "\" & st2 & st9 & "=" & st4 & st12 & "\" & st16 & "=" & st17
            ' The first slope is rebuilt with a trailing multiplication sign, so that
            ' stkota(idx+10) reads y = (a/n)×x + d/p.
            If n = 1 Then
                tx1 = a.ToString & "×"
            Else
                If a < 0 Then
                    tx1 = "-#" & Abs(a).ToString & "/" & n.ToString & "#×"
                Else
                    tx1 = "#" & Abs(a).ToString & "/" & n.ToString & "#×"
                End If
            End If
            stkota(idx + 10) = "y=" & tx1 & st14 & tx2
            stkota(idx + 20) = st11
        Next
        ' The layout is identical to Mon11's, with rows 4 to 6 moved into the right column.
        Gyou2(0, 0, monst(0), 25)
        For j = 1 To 6
            If j < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If
            tx2 = monst(j)
            k = tx2.IndexOf("\")
            st5 = tx2.Substring(0, k)
            st6 = tx2.Substring(k + 1)
            tx2 = mkota(j)
            k = tx2.IndexOf("\")
            st10 = tx2.Substring(0, k)
            st11 = tx2.Substring(k + 1)
            Gyou2(0 + a, 170 * j - 100 + b, "(" & j.ToString & ")", 20)
            Gkakko(70 + a, 170 * j - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * j - 100 + b, st5, 20)
            Gyou2(100 + a - 14, 170 * j - 100 + 55 + b, st6, 20)
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * j - 100 + 110 + b, st10 & "," & st11, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        ' Indices 0 to 10 cover the heading and the ten problems. The step array is copied through
        ' index 100, which covers the three blocks of ten filled by the generators here.
        For o = 0 To 10
            mondai(o) = monst(o)
            monkotas(o) = mkota(o)
            moniti(o) = miti(o)
        Next
        For o = 0 To 100
            monstkota(o) = stkota(o)
        Next
        ' Closing first means an open Form92 is replaced by a new one that reads the arrays just
        ' copied.
        Form92.Close()
        Form92.Show()
    End Sub

    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For o = 0 To 10
            mondai(o) = monst(o)
            monkotas(o) = mkota(o)
            moniti(o) = miti(o)
        Next
        For o = 0 To 100
            monstkota(o) = stkota(o)
        Next
        Form93.Close()
        Form93.Show()
    End Sub

    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For o = 0 To 10
            mondai(o) = monst(o)
            monkotas(o) = mkota(o)
            moniti(o) = miti(o)
        Next
        For o = 0 To 100
            monstkota(o) = stkota(o)
        Next
        Form94.Close()
        Form94.Show()
    End Sub

    ''' <summary>
    ''' Asks for confirmation and then puts the current image on the clipboard. The second argument,
    ''' True, keeps the image available after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub

    ''' <summary>
    ''' Each button runs one generator. Button11 runs Mon10 and Button4 runs mon4.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Mon1()
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Mon2()
    End Sub

    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        Mon3()
    End Sub

    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        mon4()
    End Sub

    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Mon6()
    End Sub

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Mon5()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Mon7()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        Mon8()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        Mon9()
    End Sub

    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Form95 is opened without copying the shared arrays.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form95.Close()
        Form95.Show()
    End Sub


    ''' <summary>
    ''' Redraws the current sheet with answers and picks the layout from miti(1), the tag each
    ''' generator sets. Mon11 and Mon12 set 9, which selects the two-equation layout.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        Dim tx1, tx2, tx3, ties, st5, st6, st10, st11 As String
        Dim i, n, n1 As Integer
        For o = 0 To 100
            monstkota(o) = stkota(o)
        Next
        ' Only miti is copied here, through index 20. The problem and answer arrays are read
        ' directly.
        For o = 1 To 20
            moniti(o) = miti(o)
        Next
        ' For tag 5 this clear is skipped, but the 5 To 9 branch clears the canvas and redraws the
        ' heading itself.
        If moniti(1) <> 5 Then
            g.FillRectangle(Brushes.White, 0, 0, 600, 610)
            Gyou2(0, 0, monst(0), 25)
        End If

        ' A tag that no case matches leaves the cleared canvas with only the heading.
        Select Case miti(1)
            ' Each problem goes on one line with its answer joined by =, and rows are 55 pixels
            ' apart starting at 55.
            Case 0, 1, 2
                For o = 1 To 10
                    Gyou2(0, 55 * (o - 1) + 55, "(" + o.ToString + ") " & monst(o) & "=" & mkota(o), 25)
                Next
            ' The problem is drawn at the left and its answer in a second column at x=400.
            Case 3
                For o = 1 To 10
                    Gyou2(0, 55 * (o - 1) + 55, "(" + o.ToString + ") " & monst(o), 25)
                    Gyou2(400, 55 * (o - 1) + 55, mkota(o), 25)
                Next
            ' Here each problem string holds three parts separated by backslashes. The first and
            ' third parts are drawn on two rows at x=90, the middle part sits to their left on the
            ' second row, and a rule is drawn 72 pixels below the top of the row. Each column
            ' holds five problems 110 pixels apart, and problems 6 to 10 shift 300 pixels to the
            ' right.
            Case 4
                Gyou2(0, 0, monst(0), 15)
                For o = 1 To 5
                    tx1 = ""
                    tx3 = ""
                    ties = ""
                    tx2 = monst(o)
                    Gyou2(0, 110 * (o - 1) + 55, "(" + o.ToString + ") ", 15)
                    n = tx2.IndexOf("\")
                    tx1 = tx2.Substring(0, n)
                    tx2 = tx2.Substring(n + 1)
                    n = tx2.IndexOf("\")
                    tx3 = tx2.Substring(0, n)
                    ties = tx2.Substring(n + 1)
                    Gyou2(50, 110 * (o - 1) + 55 + 30, tx3, 15)
                    Gyou2(90, 110 * (o - 1) + 55, tx1, 15)
                    Gyou2(90, 110 * (o - 1) + 55 + 30, ties, 15)

                    g.DrawLine(pen1b, 50, 110 * (o - 1) + 55 + 72, 230, 110 * (o - 1) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(90, 110 * (o - 1) + 55 + 60, mkota(o), 15)
                    End If
                Next
                i = 300
                For o = 6 To 10
                    tx1 = ""
                    tx3 = ""
                    ties = ""
                    tx2 = monst(o)
                    Gyou2(0 + i, 110 * (o - 6) + 55, "(" + o.ToString + ") ", 15)
                    n = tx2.IndexOf("\")
                    tx1 = tx2.Substring(0, n)
                    tx2 = tx2.Substring(n + 1)
                    n = tx2.IndexOf("\")
                    tx3 = tx2.Substring(0, n)
                    ties = tx2.Substring(n + 1)
                    Gyou2(50 + i, 110 * (o - 6) + 55 + 30, tx3, 15)
                    Gyou2(50 + i + 40, 110 * (o - 6) + 55, tx1, 15)
                    Gyou2(50 + i + 40, 110 * (o - 6) + 55 + 30, ties, 15)
                    g.DrawLine(pen1b, 50 + i, 110 * (o - 6) + 55 + 72, 50 + i + 180, 110 * (o - 6) + 55 + 72)
                    If RadioButton5.Checked = True Then
                        Gyou2(50 + i + 40, 110 * (o - 6) + 55 + 60, mkota(o), 15)
                    End If
                Next
            ' The layout matches Mon11 and Mon12, but the answer line is drawn without checking
            ' RadioButton5. The x value 86 equals their 100-14.
            Case 5 To 9
                g.FillRectangle(Brushes.White, 0, 0, 600, 610)
                Gyou2(0, 0, monst(0), 25)

                For o = 1 To 6
                    If o < 4 Then
                        i = 0
                        n = 0
                    Else
                        i = 300
                        n = -510
                    End If
                    tx2 = monst(o)
                    n1 = tx2.IndexOf("\")
                    st5 = tx2.Substring(0, n1)
                    st6 = tx2.Substring(n1 + 1)
                    tx2 = mkota(o)
                    n1 = tx2.IndexOf("\")
                    st10 = tx2.Substring(0, n1)
                    st11 = tx2.Substring(n1 + 1)
                    Gyou2(0 + i, 170 * o - 100 + n, "(" + o.ToString + ")", 20)
                    Gkakko(70 + i, 170 * o - 90 + n, 150)
                    Gyou2(86 + i, 170 * o - 100 + n, st5, 20)
                    Gyou2(86 + i, 170 * o - 100 + 55 + n, st6, 20)
                    Gyou2(100 + i, 170 * o - 100 + 110 + n, st10 & "," & st11, 30)
                Next
            Case 22
                For o = 1 To 10
                    Gyou2(0, 55 * (o - 1) + 55, "(" + o.ToString + ") " & monst(o) & "=" & mkota(o), 25)
                Next
        End Select
        ' After the answers are shown, Button12 is hidden and RadioButton5 is checked, so the next
        ' generator run draws its answers as well.
        PictureBox1.Image = img
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer
        ' Each box must hold a value from 1 to 10, and the first failing box stops the handler
        ' before anything is copied or opened.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            If Not Int32.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If
        If TextBox4.Text <> "" Then
            If Not Int32.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If
        If TextBox5.Text <> "" Then
            If Not Int32.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Int32.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        If TextBox7.Text <> "" Then
            If Not Int32.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Exit Sub
            End If
        End If
        If TextBox8.Text <> "" Then
            If Not Int32.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Exit Sub
            End If
        End If


        ' The arrays are copied and Form96 is opened only after all six boxes pass the checks.
        For o = 0 To 10
            mondai(o) = monst(o)
            monkotas(o) = mkota(o)
            moniti(o) = miti(o)
        Next
        For o = 0 To 100
            monstkota(o) = stkota(o)
        Next
        Form96.Close()
        Form96.Show()
    End Sub

    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        ' キーが押されたときに検証をおこなう
        If ((e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back) Then
            e.Handled = True
        End If
    End Sub
End Class
