' Generates sets of ten random algebra exercises, draws them into one picture, and passes the
' current set to other forms. Mon10, Mon11 and Mon12 each work the same way. They fill monst with
' the problem text (index 0 holds the instruction), mkota with the simplified answers, and stkota
' with working steps in slots i, i+10 and i+20. They then draw the rows and put img in
' PictureBox1. RadioButton5 decides whether answers are drawn with the problems, and Button12 can
' redraw them with answers afterwards. The hand-off buttons copy monst, mkota, miti and stkota
' into mondai, monkotas, moniti and monstkota before opening the target form, so that form gets
' whatever set was generated last.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    '問題文

    Public Sub Mon10()
        syoki()
        ' miti(1) is set after syoki has run, and like every miti entry it is copied to moniti by
        ' the hand-off buttons.
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            Dim a, b, b1 As Integer
            Dim aa As String = ""
            Dim b2 As String = ""
            Dim b3 As String = ""
            Dim makotas1 As String = ""
            Dim makotas2 As String = ""
            Dim makotas3 As String = ""
            Dim kotas As String = ""
            Dim stkotas As String = ""
            ' rr picks the variable letters: values 0 to 7 give x and y (eight draws in ten), 8
            ' gives a and b, and 9 gives x^ with x.
            Dim rr = rnd.Next(0, 10)
            If 0 <= rr AndAlso rr <= 7 Then
                b3 = "x"
                b2 = "y"
            ElseIf rr = 8 Then
                b3 = "a"
                b2 = "b"
            ElseIf rr = 9 Then
                b3 = "x^"
                b2 = "x"
            End If
            ' a is ±1..9 and b is a times 1..5 with its own random sign, so a always divides b and
            ' |b| is at most 45.
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = a * rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then b = -1 * b

            ' Leading term: a coefficient of 1 is dropped and -1 becomes a bare minus, so a=-1
            ' gives "-x".
            Select Case a
                Case Is < -1
                    aa = a.ToString & b3
                Case Is = -1
                    aa = "-" & b3
                Case Is = 1
                    aa = b3
                Case Is > 1
                    aa = a.ToString & b3
            End Select
            ' The second term always shows its sign, so positive values get an explicit "+" before
            ' them.
            Select Case b
                Case Is < -1
                    kotas = b.ToString & b2
                Case Is = -1
                    kotas = "-" & b2
                Case Is = 1
                    kotas = "+" & b2
                Case Is > 1
                    kotas = "+" & b.ToString & b2
            End Select
            ' The divisor is ±1..9, and +1 is turned into -1, so the divisor is never +1 but can
            ' be -1.
            b1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b1 = -1 * b1
            If b1 = 1 Then b1 = -1
            Dim cc As Integer = 1
            ' Negative divisors are wrapped in parentheses in the problem text, while the step
            ' text uses the bare number.
            If b1 < 0 Then
                makotas2 = "(" & b1.ToString & ")"
                stkotas = b1.ToString
            Else
                makotas2 = b1.ToString
                stkotas = makotas2
            End If
            monst(i) = "(" & aa & kotas & ")" & "÷" & makotas2
            ' The first working step writes the whole binomial over the divisor, wrapped in #
            ' markers with a slash between.
            stkota(i) = "#" & aa & kotas & "/" & stkotas & "#"
            Dim aaa As Integer = a * cc
            Dim bbb As Integer = b * cc
            Dim ccc As Integer = b1
            ' Dividing by a negative number flips every sign, so the reduced answer always keeps a
            ' positive denominator.
            If ccc < 0 Then
                aaa = -1 * aaa
                bbb = -1 * bbb
                ccc = -1 * ccc
            End If
            ' dd ends as the largest value from 1 to 10 that divides all three numbers. Since
            ' |ccc| is at most 9, this is their full common divisor. Example: a=6, b=-12, b1=-4
            ' become -6, 12, 4; dd=2 gives -3, 6, 2 and the answer "#-3x+6y/2#".
            Dim dd As Integer = 1
            Dim gg = 1
            Do While gg <= 10
                If aaa Mod gg = 0 And ccc Mod gg = 0 And bbb Mod gg = 0 Then
                    dd = gg
                End If
                gg = gg + 1
            Loop
            ' These divisions are exact because dd divides each value.
            aaa = aaa / dd
            bbb = bbb / dd
            ccc = ccc / dd

            '配列に代入
            Select Case aaa
                Case Is < -1
                    aa = aaa.ToString & b3
                Case Is = -1
                    aa = "-" & b3
                Case Is = 1
                    aa = b3
                Case Is > 1
                    aa = aaa.ToString & b3
            End Select
            Select Case bbb
                Case Is < -1
                    kotas = bbb.ToString & b2
                Case Is = -1
                    kotas = "-" & b2
                Case Is = 1
                    kotas = "+" & b2
                Case Is > 1
                    kotas = "+" & bbb.ToString & b2
            End Select
            mkota(i) = aa & kotas

            ' A denominator of 1 leaves the plain binomial as the answer. Otherwise it is wrapped
            ' as numerator over denominator in # markers.
            If ccc = 1 Then
                mkota(i) = mkota(i)
            Else
                mkota(i) = "#" & mkota(i) & "/" & ccc.ToString & "#"
            End If
            If mkota(i) = "" Then mkota(i) = "0"
            ' If the first step already equals the answer, no second step is kept. Otherwise slot
            ' i+10 repeats the answer, and slot i+20 is always left empty here.
            If stkota(i) = mkota(i) Then
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            Else
                stkota(i + 10) = mkota(i)
                stkota(i + 20) = ""
            End If

        Next
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                ' Row i is drawn at y = 55*i under the instruction line. With RadioButton5
                ' checked, "=answer" is appended to the row.
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 15)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 15)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten products of two monomials, such as "(-3x)×4y", with their answers and a working
    ''' line that separates coefficients from letters.
    ''' </summary>
    Public Sub Mon11()
        syoki()
        miti(1) = 1
        ' This set also marks miti(10) with 3, which is copied to moniti along with the rest on
        ' hand-off.
        miti(10) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            Dim a, b, c As Integer
            Dim aa As String = ""
            Dim bb As String = ""
            Dim b3 As String = ""
            Dim makotas1 As String = ""
            Dim makotas2 As String = ""
            Dim kotas As String = ""

            Dim makotasmon1 As String = ""
            Dim makotasmon2 As String = ""
            ' rr from 0 to 11 picks the letter pair. Cases 10 and 11 add y^, and xy with z, for
            ' three-letter products.
            Dim rr = rnd.Next(0, 12)
            If 0 <= rr AndAlso rr <= 7 Then
                b3 = "x"
                makotas1 = "y"
            ElseIf rr = 8 Then
                b3 = "a"
                makotas1 = "b"
            ElseIf rr = 9 Then
                b3 = "x^"
                makotas1 = "y"
            ElseIf rr = 10 Then
                b3 = "x"
                makotas1 = "y^"
            ElseIf rr = 11 Then
                b3 = "xy"
                makotas1 = "z"
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            ' A negative factor is parenthesised so "×" is never followed directly by a minus.
            ' kotas holds the coefficient plus "×" for the working line and is empty for a
            ' coefficient of 1.
            Select Case a
                Case Is < -1
                    aa = "(" & a.ToString & b3 & ")"
                    kotas = "(" & a.ToString & ")" & "×"
                Case Is = -1
                    aa = "(" & "-" & b3 & ")"
                    kotas = "(-1)×"
                Case Is = 1
                    aa = b3
                    kotas = ""
                Case Is > 1
                    aa = a.ToString & b3
                    kotas = a.ToString & "×"
            End Select
            Select Case b
                Case Is < -1
                    bb = "(" & b.ToString & makotas1 & ")"
                    makotasmon1 = "(" & b.ToString & ")×"
                Case Is = -1
                    bb = "(" & "-" & makotas1 & ")"
                    makotasmon1 = "(-1)×"

                Case Is = 1
                    bb = makotas1
                    makotasmon1 = ""
                Case Is > 1
                    bb = b.ToString & makotas1
                    makotasmon1 = b.ToString & "×"
            End Select

            ' The factor order is random, but the answer does not depend on it.
            If rnd.Next(0, 2) < 1 Then
                monst(i) = aa & "×" & bb
            Else
                monst(i) = bb & "×" & aa
            End If

            ' The product coefficient drops a 1 and shows -1 as "-". Example: a=-3, b=4 gives
            ' stkota "(-3)×4×x×y" and answer "-12xy".
            Dim cc As Integer = a * b
            Select Case cc
                Case Is < -1
                    makotas2 = cc.ToString
                Case Is = -1
                    makotas2 = "-"
                Case Is = 1
                    makotas2 = ""
                Case Is > 1
                    makotas2 = cc.ToString
            End Select

            mkota(i) = makotas2 & b3 & makotas1
            stkota(i) = kotas + makotasmon1 + b3 & "×" & makotas1
            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            ' When both coefficients are 1 there is no multiplication to show, so the working step
            ' is just the answer.
            If a = 1 And b = 1 Then
                stkota(i) = mkota(i)
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

        Next

        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                ' Rows here pass 25 as the last argument to Gyou2, where Mon10 passes 15.
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Like Mon11, but each coefficient is a reduced fraction: numerator ±1..9 over denominator
    ''' 1..9, and the answer is the reduced product.
    ''' </summary>
    Public Sub Mon12()
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For i = 1 To 10
            Dim a, b, c, d As Integer
            Dim aa As String = ""
            Dim bb As String = ""
            Dim aa1 As String = ""
            Dim bb1 As String = ""
            Dim b3 As String = ""
            Dim b4 As String = ""
            Dim makotas1 As String = ""
            Dim makotas2 As String = ""
            Dim makotas3 As String = ""
            Dim kotas As String = ""

            Dim makotasmon1 As String = ""
            Dim makotasmon2 As String = ""
            Dim rr = rnd.Next(0, 12)
            If 0 <= rr AndAlso rr <= 7 Then
                b3 = "x"
                makotas1 = "y"
            ElseIf rr = 8 Then
                b3 = "a"
                makotas1 = "b"
            ElseIf rr = 9 Then
                b3 = "x^"
                makotas1 = "y"
            ElseIf rr = 10 Then
                b3 = "x"
                makotas1 = "y^"
            ElseIf rr = 11 Then
                b3 = "xy"
                makotas1 = "z"
            End If
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            ' Denominators are always positive, so the sign lives only in the numerator.
            b = rnd.Next(1, 10)
            Dim aaa As Integer = a
            Dim bbb As Integer = b
            Dim cc As Integer = 1
            Dim gg = 1
            ' Reduces a/b by its largest common divisor up to 10, which covers all values 1..9.
            ' For example, -4/6 becomes -2/3.
            Do While gg <= 10
                If aaa Mod gg = 0 And bbb Mod gg = 0 Then
                    cc = gg
                End If
                gg = gg + 1
            Loop
            aaa = aaa / cc
            bbb = bbb / cc
            a = aaa
            b = bbb
            ' A denominator of 1 gives the integer form used in Mon11. Otherwise the fraction is
            ' written with the absolute numerator, and negative ones get a minus plus the Í and Ì
            ' marker characters around them.
            If b = 1 Then
                Select Case a
                    Case Is < -1
                        aa = "(" & a.ToString & b3 & ")"
                        b4 = "(" & a.ToString & ")×"
                    Case Is = -1
                        aa = "(-" & b3 & ")"
                        b4 = "(-1)×"
                    Case Is = 1
                        aa = b3
                        b4 = ""
                    Case Is > 1
                        aa = a.ToString & b3
                        b4 = a.ToString & "×"
                End Select
            Else
                If a < 0 Then
                    aa = "Í" & "-" + "#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#" & b3 & "Ì"
                    b4 = "Í-" & "#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#Ì" & "×"
                Else
                    aa = "#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#" & b3
                    b4 = "#" & (Math.Abs(a)).ToString & "/" & b.ToString & "#" & "×"
                End If
            End If

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            Dim ccc As Integer = c
            Dim ddd As Integer = d
            Dim dd As Integer = 1
            Dim ii = 1
            Do While ii <= 10
                If ccc Mod ii = 0 And ddd Mod ii = 0 Then
                    dd = ii
                End If
                ii = ii + 1
            Loop
            ccc = ccc / dd
            ddd = ddd / dd
            c = ccc
            d = ddd
            ' The second factor is formatted the same way as the first, but with makotas1 as its
            ' letter.
            If d = 1 Then
                Select Case c
                    Case Is < -1
                        bb = "(" & c.ToString & makotas1 & ")"
                        bb1 = "(" & c.ToString & ")×"
                    Case Is = -1
                        bb = "(" & "-" & makotas1 & ")"
                        bb1 = "(-1)×"
                    Case Is = 1
                        bb = makotas1
                        bb1 = ""
                    Case Is > 1
                        bb = c.ToString & makotas1
                        bb1 = c.ToString & "×"
                End Select
            Else
                If c < 0 Then
                    bb = "Í" & "-" + "#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#" & makotas1 & "Ì"
                    bb1 = "Í-" & "#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#Ì" & "×"
                Else
                    bb = "#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#" & makotas1
                    bb1 = "#" & (Math.Abs(c)).ToString & "/" & d.ToString & "#" & "×"
                End If
            End If
            If rnd.Next(0, 2) < 1 Then
                monst(i) = aa & "×" & bb
            Else
                monst(i) = bb & "×" & aa
            End If

            ' Numerator and denominator of the product can each reach 81, so searching divisors up
            ' to 100 finds the full common divisor. Example: 2/3 times -3/4 gives -6/12, reduced
            ' by 6 to -1/2, and the answer "-#1/2#xy".
            Dim ee = a * c
            Dim ff = b * d
            Dim gg2 As Integer = 1
            Dim jj = 1
            Do While jj <= 100
                If ee Mod jj = 0 And ff Mod jj = 0 Then
                    gg2 = jj
                End If
                jj = jj + 1
            Loop
            ee = ee / gg2
            ff = ff / gg2
            ' A reduced denominator of 1 gives an integer coefficient. Otherwise the minus sign
            ' goes outside the # markers.
            If ff = 1 Then
                Select Case ee
                    Case Is < -1
                        mkota(i) = ee.ToString & b3 & makotas1
                    Case Is = -1
                        mkota(i) = "-" & b3 & makotas1
                    Case Is = 1
                        mkota(i) = b3 & makotas1
                    Case Is > 1
                        mkota(i) = ee.ToString & b3 & makotas1
                End Select

            Else
                If ee < 0 Then
                    mkota(i) = "-" + "#" & (Math.Abs(ee)).ToString & "/" & ff.ToString & "#" & b3 & makotas1
                Else
                    mkota(i) = "#" & (Math.Abs(ee)).ToString & "/" & ff.ToString & "#" & b3 & makotas1
                End If
            End If
            ' The working line multiplies both formatted coefficients and then the two letters.
            stkota(i) = b4 + bb1 + b3 & "×" & makotas1

            stkota(i + 10) = mkota(i)
            stkota(i + 20) = ""
            ' This is checked after reduction, so a fraction such as 3/3 counts as 1 here.
            If a = 1 And b = 1 And c = 1 And d = 1 Then
                stkota(i) = mkota(i)
                stkota(i + 10) = ""
                stkota(i + 20) = ""
            End If

        Next

        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
            Else
                Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i), 25)
            End If

        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Copies the current set into the hand-off arrays and opens Form22.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        ' Copies 101 stkota entries, so stkota and monstkota need at least 101 elements, even
        ' though the generators fill only up to index 30.
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        ' Closing first means Show opens a new default instance of the form, rather than bringing
        ' back one that is already open.
        Form22.Close()
        Form22.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10, but opens Form23.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form23.Close()
        Form23.Show()
    End Sub


    ''' <summary>
    ''' Same hand-off as Button10, but opens Form24.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form24.Close()
        Form24.Show()
    End Sub


    ''' <summary>
    ''' Asks for confirmation, then copies the drawn picture to the clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo,
MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub

    ''' <summary>
    ''' Buttons 1 to 9 each run the generator of the same number. The Button4 call works even though
    ''' mon4 is written in lower case, because Visual Basic names are case-insensitive.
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

    ''' <summary>
    ''' Button11 runs Mon10, so button numbers and generator numbers differ from here on.
    ''' </summary>
    Private Sub Button11_Click(sender As Object, e As EventArgs) Handles Button11.Click
        Mon10()
    End Sub

    ''' <summary>
    ''' Opens Form25 without copying any arrays.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form25.Close()
        Form25.Show()
    End Sub

    ''' <summary>
    ''' Redraws the current set with answers, without generating new problems, and refreshes
    ''' monstkota first.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        Gyou2(0, 0, monst(0), 15)
        For i = 1 To 10
            ' Every row here uses 25 as the last argument and always includes "=answer".
            Gyou2(0, 55 * (i - 1) + 55, "(" & i.ToString & ") " & monst(i) & "=" & mkota(i), 25)
        Next
        PictureBox1.Image = img
        ' Button12 hides itself and selects RadioButton5, so sets generated later are drawn with
        ' answers.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer
        ' Each box must hold a problem number from 1 to 10. On the first bad value, the box is
        ' cleared and focused and nothing is opened.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            ' Typed keys are limited to digits, so parsing fails mainly on overlong or pasted
            ' input. "010" is accepted as 10, while "0" and "11" are rejected.
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Return
            End If

        End If
        If TextBox4.Text <> "" Then
            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Return
            End If
        End If
        If TextBox5.Text <> "" Then
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Return
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Return
            End If
        End If
        If TextBox7.Text <> "" Then
            If Not Integer.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Return
            End If
        End If
        If TextBox8.Text <> "" Then
            If Not Integer.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Return
            End If
        End If

        ' The set is copied only after all six boxes pass, then Form26 opens.
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form26.Close()
        Form26.Show()
    End Sub
    ''' <summary>
    ''' Lets only digit keys and Backspace through. Pasted text does not raise KeyPress, which is
    ''' why the button handlers still parse and range-check the boxes.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) _
        Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress,
        TextBox4.KeyPress, TextBox3.KeyPress
        '0～9とバックスペースの場合は、入力を許可する
        If ("0"c <= e.KeyChar AndAlso "9"c >= e.KeyChar) OrElse
            e.KeyChar = ControlChars.Back Then
        Else
            '上記以外の時は、イベントをキャンセルする
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Same checks as Button13, limited to TextBox3 through TextBox6, then the set is copied and
    ''' Form27 opens.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim num As Integer
        ' Only the first four boxes are checked here. TextBox7 and TextBox8 are not read before
        ' Form27 opens.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Return
            End If

        End If
        If TextBox4.Text <> "" Then
            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Return
            End If
        End If
        If TextBox5.Text <> "" Then
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Return
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Return
            End If
        End If
        For i As Integer = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For i As Integer = 0 To 100
            monstkota(i) = stkota(i)
        Next
        Form27.Close()
        Form27.Show()
    End Sub

    ''' <summary>
    ''' Button15 runs Mon11, and Button16 runs Mon12.
    ''' </summary>
    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        Mon12()
    End Sub
End Class
