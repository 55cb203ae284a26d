Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets the drawing surface and Button12 before a new set is drawn; every generator below
    ''' calls it first.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Button12 stays hidden unless RadioButton6 is checked at the moment of the call, so its
        ' visibility only follows the radio choice when a new set is generated.
        Button12.Hide()
        If RadioButton6.Checked = True Then
            Button12.Show()
        End If
    End Sub
    ''' <summary>
    ''' Builds ten problems of the form kx+my+lx+iy, with like terms interleaved, whose answer is
    ''' (k+l)x+(m+i)y.
    ''' </summary>
    Public Sub Mon1()
        Call syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim k, l, s, t, tk, i, j, n, m As Integer
        Dim open1, open2, open3, open4 As String
        Dim kou1, kou2, kou3, kou4, kou5, kou6 As String
        Dim kou7, kou8, kou9, kou10, kou11, kou12, kou13 As String
        kou1 = "" : kou2 = CStr(22) : kou3 = "" : kou4 = "" : kou5 = ""
        kou9 = "" : kou10 = "" : kou11 = "" : kou12 = "" : kou13 = ""
        Dim seis As Integer, okk As String
        For s = 1 To 10
            ' seis picks the letter pair for this problem: 0 to 7 (eight chances in ten) gives x
            ' and y, 8 gives a and b, and 9 gives "x^" and "x".
            seis = rnd.Next(0, 10)
            If seis >= 0 And seis <= 7 Then
                kou9 = "x" : kou10 = "y"
            ElseIf seis = 8 Then
                kou9 = "a" : kou10 = "b"
            ElseIf seis = 9 Then
                kou9 = "x^" : kou10 = "x"
            End If
            ' Each coefficient is drawn from 1 to 9 and then negated with even odds, so it is
            ' never zero and lies in -9..9; that is why the Select Case blocks below need no zero
            ' branch.
            k = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            End If
            l = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                l = -1 * l
            End If
            m = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                m = -1 * m
            End If
            i = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                i = -1 * i
            End If


            ' The first term of the problem carries no leading plus, and a coefficient of 1 or -1
            ' is written as the bare letter or "-" plus the letter, e.g. k=-1 gives "-x" and k=4
            ' gives "4x".
            Select Case k
                Case Is < -1
                    kou1 = k.ToString & kou9
                Case -1
                    kou1 = "-" & kou9
                Case 1
                    kou1 = kou9
                Case Is > 1
                    kou1 = k.ToString & kou9
            End Select
            ' The raw number k is kept for the bracketed working line in stkota(s+10), where 1 and
            ' -1 are written out rather than dropped.
            kou11 = k.ToString

            ' Terms after the first need an explicit "+" when positive, e.g. l=1 gives "+x" and
            ' l=-3 gives "-3x".
            Select Case l
                Case Is < -1
                    kou2 = l.ToString & kou9
                Case -1
                    kou2 = "-" & kou9
                Case 1
                    kou2 = "+" & kou9
                Case Is > 1
                    kou2 = "+" & l.ToString & kou9
            End Select
            ' kou13 keeps l as a signed number, including for 1 and -1, so the working line can
            ' show the sum inside brackets.
            If l < 0 Then
                kou13 = l.ToString
            Else
                kou13 = "+" & l.ToString
            End If

            Select Case m
                Case Is < -1
                    kou3 = m.ToString & kou10
                Case -1
                    kou3 = "-" & kou10
                Case 1
                    kou3 = "+" & kou10
                Case Is > 1
                    kou3 = "+" & m.ToString & kou10
            End Select

            kou12 = m.ToString
            Select Case i
                Case Is < -1
                    kou4 = i.ToString & kou10
                Case -1
                    kou4 = "-" & kou10
                Case 1
                    kou4 = "+" & kou10
                Case Is > 1
                    kou4 = "+" & i.ToString & kou10
            End Select
            If i < 0 Then
                okk = i.ToString
            Else
                okk = "+" & i.ToString
            End If

            ' The problem interleaves the terms as x, y, x, y, while stkota(s) lists them grouped
            ' by letter as the rearranged step; e.g. k=3, m=-2, l=-5, i=4 give "3x-2y-5x+4y" and
            ' "3x-5x-2y+4y".
            monst(s) = kou1 & kou3 & kou2 & kou4
            stkota(s) = kou1 & kou2 & kou3 & kou4
            ' Working step with the coefficients summed in brackets; the same numbers give
            ' "(3-5)x+(-2+4)y".
            stkota(s + 10) = "(" & kou11 & kou13 & ")" & kou9 & "+(" & kou12 & okk & ")" & kou10
            ' Unlike the single coefficients, the sum j lies in -18..18 and can be zero, in which
            ' case the x term is dropped from the answer entirely.
            j = k + l
            Select Case j
                Case Is < -1
                    kou5 = j.ToString & kou9
                Case -1
                    kou5 = "-" & kou9
                Case 0
                    kou5 = ""
                Case 1
                    kou5 = kou9
                Case Is > 1
                    kou5 = j.ToString & kou9
            End Select
            tk = m + i
            ' When the x term has vanished, the y term leads, so it takes no "+" and a zero y sum
            ' must print "0" rather than leave the answer empty; otherwise a zero y sum just drops
            ' the term. For example, 3,-5,-2,4 give "-2x+2y", and k=3, l=-3, m=2, i=-2 give "0".
            If j = 0 Then
                Select Case tk
                    Case Is < -1
                        kou6 = tk.ToString & kou10
                    Case -1
                        kou6 = "-" & kou10
                    Case 0
                        kou6 = "0"
                    Case 1
                        kou6 = kou10
                    Case Is > 1
                        kou6 = tk.ToString & kou10
                End Select
            Else
                Select Case tk
                    Case Is < -1
                        kou6 = tk.ToString & kou10
                    Case -1
                        kou6 = "-" & kou10
                    Case 0
                        kou6 = ""
                    Case 1
                        kou6 = "+" & kou10
                    Case Is > 1
                        kou6 = "+" & tk.ToString & kou10
                End Select
            End If
            mkota(s) = kou5 & kou6

            ' The third band of stkota repeats the final answers, so stkota(21..30) match
            ' mkota(1..10).
            stkota(s + 20) = mkota(s)

        Next
        ' The heading goes at y=0, and the ten problem lines follow at y=55, 110 and so on up to
        ' 550.
        Call Gyou2(0, 0, monst(0), 30)
        For s = 1 To 10
            ' RadioButton5 decides whether each line is drawn with "=" and its answer or as the
            ' bare problem.
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s) & "=" & mkota(s), 15)
            Else
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s), 15)
            End If
        Next
        ' The Gyou2 calls only change img, so the bitmap must be assigned here for the new set to
        ' appear.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds on Mon1 by adding two constants, giving kx+my+c1+lx+iy+c2 with the answer
    ''' (k+l)x+(m+i)y+(c1+c2).
    ''' </summary>
    Public Sub Mon2()
        Call syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim k, l, t, tk, i, j, n, m, koj1, koj2 As Integer
        Dim kou1 As String
        Dim kou2, kou3, kou4, kou5, kou6, kou7, kou9, kou10, kou11, kou12, kou13 As String
        Dim kou14, kou15, kou16, kou17, kou18, kou19 As String
        kou1 = "" : kou2 = CStr(22) : kou3 = "" : kou4 = "" : kou5 = ""
        kou9 = "" : kou10 = "" : kou11 = "" : kou12 = "" : kou13 = ""
        kou14 = "" : kou15 = "" : kou16 = "" : kou17 = "" : kou18 = ""
        kou19 = ""
        Dim seis As Integer, okk As String
        For s = 1 To 10
            seis = rnd.Next(0, 10)
            ' The letter pair and the four nonzero coefficients are picked exactly as in Mon1.
            If seis >= 0 And seis <= 7 Then
                kou9 = "x" : kou10 = "y"
            ElseIf seis = 8 Then
                kou9 = "a" : kou10 = "b"
            ElseIf seis = 9 Then
                kou9 = "x^" : kou10 = "x"
            End If
            k = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            End If
            l = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                l = -1 * l
            End If
            m = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                m = -1 * m
            End If
            i = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                i = -1 * i
            End If
            ' Unlike the coefficients, the constants range over -10..9 and can be zero; a zero
            ' constant is left out of the problem text because kou5 or kou6 is then empty.
            koj1 = rnd.Next(0, 20) - 10
            koj2 = rnd.Next(0, 20) - 10

            Select Case k
                Case Is < -1
                    kou1 = k.ToString & kou9
                Case -1
                    kou1 = "-" & kou9
                Case 1
                    kou1 = kou9
                Case Is > 1
                    kou1 = k.ToString & kou9
            End Select
            kou18 = k.ToString

            Select Case l
                Case Is < -1
                    kou2 = l.ToString & kou9
                Case -1
                    kou2 = "-" & kou9
                Case 1
                    kou2 = "+" & kou9
                Case Is > 1
                    kou2 = "+" & l.ToString & kou9
            End Select
            If l < 0 Then
                kou19 = l.ToString
            Else
                kou19 = "+" & l.ToString
            End If

            Select Case m
                Case Is < -1
                    kou3 = m.ToString & kou10
                Case -1
                    kou3 = "-" & kou10
                Case 1
                    kou3 = "+" & kou10
                Case Is > 1
                    kou3 = "+" & m.ToString & kou10
            End Select

            kou17 = m.ToString
            Select Case i
                Case Is < -1
                    kou4 = i.ToString & kou10
                Case -1
                    kou4 = "-" & kou10
                Case 1
                    kou4 = "+" & kou10
                Case Is > 1
                    kou4 = "+" & i.ToString & kou10
            End Select
            If i < 0 Then
                okk = i.ToString
            Else
                okk = "+" & i.ToString
            End If

            Select Case koj1
                Case Is < 0
                    kou5 = koj1.ToString
                Case 0
                    kou5 = ""
                Case Is > 0
                    kou5 = "+" & koj1.ToString
            End Select

            Select Case koj2
                Case Is < 0
                    kou6 = koj2.ToString
                Case 0
                    kou6 = ""
                Case Is > 0
                    kou6 = "+" & koj2.ToString
            End Select

            ' kou7 is the signed constant sum for the working line; a zero sum leaves it empty.
            Select Case koj1 + koj2
                Case Is < 0
                    kou7 = (koj1 + koj2).ToString
                Case 0
                    kou7 = ""
                Case Is > 0
                    kou7 = "+" & (koj1 + koj2).ToString
            End Select

            ' The problem puts each constant after its x,y pair, while stkota(s) groups the x
            ' terms, then the y terms, then the two constants.
            monst(s) = kou1 & kou3 & kou5 & kou2 & kou4 & kou6
            stkota(s) = kou1 & kou2 & kou3 & kou4 & kou5 & kou6
            ' With k=3, l=-5, m=-2, i=4, koj1=-7 and koj2=4, the working line reads
            ' "(3-5)x+(-2+4)y-3".
            stkota(s + 10) = "(" & kou18 & kou19 & ")" & kou9 & "+(" & kou17 & okk & ")" & kou10 & kou7
            j = k + l
            Select Case j
                Case Is < -1
                    kou11 = j.ToString & kou9
                Case -1
                    kou11 = "-" & kou9
                Case 0
                    kou11 = ""
                Case 1
                    kou11 = kou9
                Case Is > 1
                    kou11 = j.ToString & kou9
            End Select
            tk = m + i
            If j = 0 Then
                Select Case tk
                    Case Is < -1
                        kou12 = tk.ToString & kou10
                    Case -1
                        kou12 = "-" & kou10
                    Case 0
                        kou12 = "0"
                    Case 1
                        kou12 = kou10
                    Case Is > 1
                        kou12 = tk.ToString & kou10
                End Select
            Else
                Select Case tk
                    Case Is < -1
                        kou12 = tk.ToString & kou10
                    Case -1
                        kou12 = "-" & kou10
                    Case 0
                        kou12 = ""
                    Case 1
                        kou12 = "+" & kou10
                    Case Is > 1
                        kou12 = "+" & tk.ToString & kou10
                End Select
            End If
            ' The letter part is built exactly as in Mon1, so it equals "0" only when both letter
            ' sums are zero.
            mkota(s) = kou11 & kou12
            ' In that case the constant sum replaces it completely, so no stray "0" stays in
            ' front; e.g. constants 6 and -2 give just "4", and a zero constant sum keeps "0".
            If mkota(s) = "0" Then
                Select Case koj1 + koj2
                    Case Is < 0
                        mkota(s) = (koj1 + koj2).ToString
                    Case 0
                        mkota(s) = "0"
                    Case Is > 0
                        mkota(s) = (koj1 + koj2).ToString
                End Select
            Else
                ' Otherwise the constant is appended with its sign, and a zero sum leaves the
                ' letter part unchanged; e.g. "-2x+2y" with constants -7 and 4 becomes "-2x+2y-3".
                Select Case koj1 + koj2
                    Case Is < 0
                        mkota(s) = mkota(s) & (koj1 + koj2).ToString
                    Case 0
                        mkota(s) = mkota(s)
                    Case Is > 0
                        mkota(s) = mkota(s) & "+" & (koj1 + koj2).ToString
                End Select
            End If
            stkota(s + 20) = mkota(s)
        Next
        Call Gyou2(0, 0, monst(0), 15)
        For s = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s) & "=" & mkota(s), 30)
            Else
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s), 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems (kx+ly)+(tx+tk y), the sum of two bracketed binomials, with the answer
    ''' (k+t)x+(l+tk)y.
    ''' </summary>
    Public Sub Mon3()
        Call syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim k, l, t, tk, i As Integer
        Dim koboba, koboby, kobobb, kobobp, kobobq As String
        Dim kou1, kou2, kou3, kou4, kou5, kou9, kou10, kou11, kou12, kou13 As String
        koboba = "" : koboby = "" : kobobb = "" : kobobp = "" : kobobq = ""
        kou1 = "" : kou2 = "" : kou3 = "" : kou4 = "" : kou5 = ""
        kou9 = "" : kou10 = "" : kou11 = "" : kou12 = "" : kou13 = ""
        ' Here okk is the numeric y sum, not a signed string as in Mon1 and Mon2.
        Dim seis, okk As Integer
        For s = 1 To 10
            seis = rnd.Next(0, 10)
            If seis >= 0 And seis <= 7 Then
                kou9 = "x" : kou10 = "y"
            ElseIf seis = 8 Then
                kou9 = "a" : kou10 = "b"
            ElseIf seis = 9 Then
                kou9 = "x^" : kou10 = "x"
            End If
            k = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            Else
                k = k
            End If


            Select Case k
                Case Is < -1
                    kou1 = k.ToString & kou9
                Case -1
                    kou1 = "-" & kou9
                Case 1
                    kou1 = kou9
                Case Is > 1
                    kou1 = k.ToString & kou9
            End Select
            ' koboba and the other kobob copies hold each term in the form it takes once the
            ' brackets are removed, for the stkota working lines.
            koboba = kou1

            l = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                l = -1 * l
            Else
                l = l
            End If

            Select Case l
                Case Is < -1
                    kou2 = l.ToString & kou10
                Case -1
                    kou2 = "-" & kou10
                Case 1
                    kou2 = "+" & kou10
                Case Is > 1
                    kou2 = "+" & l.ToString & kou10
            End Select
            koboby = kou2

            t = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                t = -1 * t
            Else
                t = t
            End If


            ' kou3 leads its own bracket, so a positive t shows no sign, but kobobp sits
            ' mid-expression once the brackets are gone and so gets an explicit "+"; e.g. t=2
            ' gives kou3 "2x" and kobobp "+2x".
            Select Case t
                Case Is < -1
                    kou3 = t.ToString & kou9
                    kobobp = kou3

                Case -1
                    kou3 = "-" & kou9
                    kobobp = kou3
                Case 1
                    kou3 = kou9
                    kobobp = "+" & kou3
                Case Is > 1
                    kou3 = t.ToString & kou9
                    kobobp = "+" & kou3
            End Select

            tk = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                tk = -1 * tk
            Else
                tk = tk
            End If


            Select Case tk
                Case Is < -1
                    kou4 = tk.ToString & kou10
                Case -1
                    kou4 = "-" & kou10
                Case 1
                    kou4 = "+" & kou10
                Case Is > 1
                    kou4 = "+" & tk.ToString & kou10
            End Select
            kobobq = kou4

            ' For example, k=3, l=-1, t=-2 and tk=5 give "(3x-y)+(-2x+5y)".
            monst(s) = "(" & kou1 & kou2 & ")" & "+(" & kou3 & kou4 & ")"
            ' stkota(s) drops the brackets in the original order and stkota(s+10) moves the x
            ' terms ahead of the y terms; the example gives "3x-y-2x+5y" and "3x-2x-y+5y".
            stkota(s) = koboba & koboby & kobobp & kobobq
            stkota(s + 10) = koboba & kobobp & koboby & kobobq

            mkota(s) = ""
            i = k + t
            ' Case 1 comes before Case Is > 0, so that branch only receives 2 and above; a zero x
            ' sum leaves mkota(s) empty, which the y step below checks.
            Select Case i
                Case Is < -1
                    mkota(s) = i.ToString & kou9
                Case -1
                    mkota(s) = "-" & kou9
                Case 0
                    mkota(s) = ""
                Case 1
                    mkota(s) = kou9
                Case Is > 0
                    mkota(s) = i.ToString & kou9
            End Select

            okk = l + tk
            ' An empty x part makes the y term lead, with no "+", and a zero y sum gives "0". In
            ' the example, i=1 gives "x" and okk=4 appends "+4y", for "x+4y".
            If mkota(s) = "" Then
                Select Case okk
                    Case Is < -1
                        mkota(s) = okk.ToString & kou10
                    Case -1
                        mkota(s) = "-" & kou10
                    Case 0
                        mkota(s) = "0"
                    Case 1
                        mkota(s) = kou10
                    Case Is > 1
                        mkota(s) = okk.ToString & kou10
                End Select
            Else
                Select Case okk
                    Case Is < -1
                        mkota(s) = mkota(s) & okk.ToString & kou10
                    Case -1
                        mkota(s) = mkota(s) & "-" & kou10
                    Case 0
                        mkota(s) = mkota(s)
                    Case 1
                        mkota(s) = mkota(s) & "+" & kou10
                    Case Is > 1
                        mkota(s) = mkota(s) & "+" & okk.ToString & kou10
                End Select
            End If
            stkota(s + 20) = mkota(s)
        Next
        Call Gyou2(0, 0, monst(0), 15)
        For s = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s) & "=" & mkota(s), 25)
            Else
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten problems (kx+ly)-(tx+tk y), the difference of two bracketed binomials, with the
    ''' answer (k-t)x+(l-tk)y.
    ''' </summary>
    Public Sub mon4()
        Call syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        Dim k, l, t, tk, i As Integer
        Dim koboba, koboby, kobobb, kobobp, kobobq As String
        Dim kou1, kou2, kou3, kou4, kou5, kou9, kou10, kou11, kou12, kou13 As String
        koboba = "" : koboby = "" : kobobb = "" : kobobp = "" : kobobq = ""
        kou1 = "" : kou2 = "" : kou3 = "" : kou4 = "" : kou5 = ""
        kou9 = "" : kou10 = "" : kou11 = "" : kou12 = "" : kou13 = ""
        Dim seis, okk As Integer
        For s = 1 To 10
            seis = rnd.Next(0, 10)
            If seis >= 0 And seis <= 7 Then
                kou9 = "x" : kou10 = "y"
            ElseIf seis = 8 Then
                kou9 = "a" : kou10 = "b"
            ElseIf seis = 9 Then
                kou9 = "x^" : kou10 = "x"
            End If
            k = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            Else
                k = k
            End If


            Select Case k
                Case Is < -1
                    kou1 = k.ToString & kou9
                Case -1
                    kou1 = "-" & kou9
                Case 1
                    kou1 = kou9
                Case Is > 1
                    kou1 = k.ToString & kou9
            End Select
            koboba = kou1

            l = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                l = -1 * l
            Else
                l = l
            End If

            Select Case l
                Case Is < -1
                    kou2 = l.ToString & kou10
                Case -1
                    kou2 = "-" & kou10
                Case 1
                    kou2 = "+" & kou10
                Case Is > 1
                    kou2 = "+" & l.ToString & kou10
            End Select
            koboby = kou2

            t = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                t = -1 * t
            Else
                t = t
            End If


            ' kou3 keeps the x term as written inside the second bracket, while kobobp holds it
            ' with its sign flipped, as it reads after the minus is distributed: t=-3 gives "+3x"
            ' and t=1 gives "-x".
            Select Case t
                Case Is < -1
                    kou3 = t.ToString & kou9
                    kobobp = "+" & Math.Abs(t).ToString & kou9

                Case -1
                    kou3 = "-" & kou9
                    kobobp = "+" & kou9
                Case 1
                    kou3 = kou9
                    kobobp = "-" & kou9
                Case Is > 1
                    kou3 = t.ToString & kou9
                    kobobp = "-" & Math.Abs(t).ToString & kou9
            End Select

            tk = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                tk = -1 * tk
            Else
                tk = tk
            End If


            ' The same sign flip applies to the y term: tk=4 gives kou4 "+4y" but kobobq "-4y".
            Select Case tk
                Case Is < -1
                    kou4 = tk.ToString & kou10
                    kobobq = "+" & Math.Abs(tk).ToString & kou10
                Case -1
                    kou4 = "-" & kou10
                    kobobq = "+" & kou10
                Case 1
                    kou4 = "+" & kou10
                    kobobq = "-" & kou10
                Case Is > 1
                    kou4 = "+" & tk.ToString & kou10
                    kobobq = "-" & Math.Abs(tk).ToString & kou10
            End Select

            ' For example, k=2, l=3, t=-3 and tk=4 give "(2x+3y)-(-3x+4y)", then "2x+3y+3x-4y" in
            ' stkota(s) and "2x+3x+3y-4y" in stkota(s+10).
            monst(s) = "(" & kou1 & kou2 & ")" & "-(" & kou3 & kou4 & ")"
            stkota(s) = koboba & koboby & kobobp & kobobq
            stkota(s + 10) = koboba & kobobp & koboby & kobobq

            mkota(s) = ""
            ' The difference i lies in -18..18 and may be zero; the example gives 2-(-3)=5, so
            ' "5x".
            i = k - t
            Select Case i
                Case Is < -1
                    mkota(s) = i.ToString & kou9
                Case -1
                    mkota(s) = "-" & kou9
                Case 0
                    mkota(s) = ""
                Case 1
                    mkota(s) = kou9
                Case Is > 0
                    mkota(s) = i.ToString & kou9
            End Select
            ' okk=l-tk goes through the same leading-term logic as in Mon3; the example gives
            ' 3-4=-1, which appends "-y" for the answer "5x-y".
            okk = l - tk
            If mkota(s) = "" Then
                Select Case okk
                    Case Is < -1
                        mkota(s) = okk.ToString & kou10
                    Case -1
                        mkota(s) = "-" & kou10
                    Case 0
                        mkota(s) = "0"
                    Case 1
                        mkota(s) = kou10
                    Case Is > 1
                        mkota(s) = okk.ToString & kou10
                End Select
            Else
                Select Case okk
                    Case Is < -1
                        mkota(s) = mkota(s) & okk.ToString & kou10
                    Case -1
                        mkota(s) = mkota(s) & "-" & kou10
                    Case 0
                        mkota(s) = mkota(s)
                    Case 1
                        mkota(s) = mkota(s) & "+" & kou10
                    Case Is > 1
                        mkota(s) = mkota(s) & "+" & okk.ToString & kou10
                End Select
            End If
            stkota(s + 20) = mkota(s)
        Next
        Call Gyou2(0, 0, monst(0), 15)
        For s = 1 To 10
            If RadioButton5.Checked = True Then
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s) & "=" & mkota(s), 25)
            Else
                Call Gyou2(0, 55 * (s - 1) + 55, "(" & s.ToString & ")" & " " & monst(s), 15)
            End If
        Next
        PictureBox1.Image = img
    End Sub
End Class
