' Builds sheets of arithmetic problems on the shared drawing surface g and passes them to other
' forms. Mon12 fills monst with a heading and ten problems, mkota with their answers and stkota
' with expected wrong answers, then draws them with Gyou2 and shows img in PictureBox1. The other
' buttons call the remaining generators. Button12 redraws the current set with its answers.
' Button10, 13, 14, 20 and 21 copy monst, mkota, miti and stkota into mondai, monkotas, moniti and
' monstkota before opening another form, so a generator has to run first for those copies to hold
' a set.
Partial Public Class Form11
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Makes ten problems of a signed fraction times a two-term expression, such as -#2/3#(3x-6y).
    ''' The denominator always divides the second coefficient, and the fraction is never a whole
    ''' number. For each t it fills monst(t), mkota(t) and the wrong-answer slots stkota(t),
    ''' stkota(t+10) and stkota(t+20), then draws the sheet.
    ''' </summary>
    Public Sub Mon12()
        Dim i, j, deno, nume, b, t As Integer
        Dim num, sy, yaku, saidai As Integer
        Dim k2, a2, s2, s3, s, r, mon, ts, tn As String
        Dim t2, jj As Integer
        Dim tj, mnj As Integer
        Dim jj2 As Integer
        syoki()
        ' Setting miti(1) to 1 tells Button12 to redraw this set one problem per line, since its
        ' two-column layout is used only when miti(1) is 4.
        miti(1) = 1
        '問題作り
        'キャンバスをクリアする
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"
        For t = 1 To 10

            k2 = ""
            mon = ""
            s2 = ""
            s = ""
            r = ""
            s3 = ""
            a2 = ""
            ts = ""
            tn = ""
            ' Values 0 to 7 give x and y, 8 gives a and b, and 9 gives x^ and x, so x and y come
            ' up about eight times in ten.
            t2 = rnd.Next(0, 10)
            If t2 >= 0 And t2 <= 7 Then
                s2 = "x"
                s3 = "y"
            ElseIf t2 = 8 Then
                s2 = "a"
                s3 = "b"
            ElseIf t2 = 9 Then
                s2 = "x^"
                s3 = "x"
            End If
            ' Repeats until the reduced denominator divides b. Because b is nume times 2 to 6 with
            ' a random sign, both coefficients are nonzero and b is always a multiple of nume.
            Do
                nume = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    nume = -1 * nume
                End If

                b = nume * rnd.Next(2, 7)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
                '係数

                jj = nume
                ' The first term folds its sign into the coefficient: -1 gives -x, 1 gives x, and
                ' any other value gives its number, as -3x or 7x. The second term below always
                ' carries an explicit sign, as +6y or -y.
                If jj < -1 Then
                    k2 = nume.ToString & s2
                ElseIf jj = -1 Then
                    k2 = "-" & s2
                ElseIf jj = 1 Then
                    k2 = s2
                ElseIf jj > 1 Then
                    k2 = nume.ToString & s2
                End If

                ts = k2 '1番目の乗債の係数
                '項
                '分子分母を作る

                jj2 = b

                If jj2 < -1 Then
                    a2 = b.ToString & s3
                ElseIf jj2 = -1 Then
                    a2 = "-" & s3
                ElseIf jj2 = 1 Then
                    a2 = "+" & s3
                ElseIf jj2 > 1 Then
                    a2 = "+" & b.ToString & s3
                End If
                '項

                tn = a2 '1番目の項の文字部分
                ' Draws num and deno from 1 to 9 and repeats while the reduced denominator is 1,
                ' so whole numbers such as 6/3 are refused. Trying divisors 1 to 10 is enough
                ' because both values are at most 9, and the last divisor that fits both is their
                ' greatest common divisor.
                Do
                    num = rnd.Next(1, 10)
                    deno = rnd.Next(1, 10) '分母
                    'この時点で最大公約数を計算する
                    sy = num : yaku = deno
                    saidai = 1
                    For i2 = 1 To 10
                        If sy Mod i2 = 0 And yaku Mod i2 = 0 Then
                            saidai = i2
                        End If
                    Next

                    sy = CInt(sy / saidai)
                    yaku = CInt(yaku / saidai)

                Loop While yaku = 1

                If rnd.Next(0, 2) < 1 Then
                    num = -1 * num
                End If

                '全部の約分
                sy = num : yaku = deno
                ' Reduces again to keep the result, this time with the sign applied. VB Mod keeps
                ' the dividend's sign but still returns 0 for a divisor, so a negative num reduces
                ' the same way. For example, -4/6 becomes -2/3.
                saidai = 1
                For i2 = 1 To 10
                    If sy Mod i2 = 0 And yaku Mod i2 = 0 Then
                        saidai = i2
                    End If
                Next

                sy = CInt(sy / saidai)
                yaku = CInt(yaku / saidai)

                num = sy
                deno = yaku

            Loop While b Mod deno <> 0

            ' Writes the fraction in the sheet's #numerator/denominator# markup, with a minus sign
            ' placed before the opening #, as -#2/3#.
            If deno = 1 Then
                mon = num.ToString
            Else
                If num < 0 Then
                    mon = "-#" + Math.Abs(num).ToString + "/" + deno.ToString + "#"
                Else
                    mon = "#" + Math.Abs(num).ToString + "/" + deno.ToString + "#"

                End If

            End If
            ' Example: num -2, deno 3, nume 3 and b -6 with x and y give -#2/3#(3x-6y).
            monst(t) = mon & "(" & k2 & a2 & ")"

            ' Multiplies out, so j and i are the two new numerators over deno. All three are then
            ' divided by their largest common divisor up to 10. That divisor must divide deno,
            ' which is at most 9, so the search misses none. Example: j = 3*-2 = -6, i = -6*-2 =
            ' 12 and deno = 3 share 3, giving -2, 4 and 1.
            j = nume * num
            i = b * num

            'ここで最大公約数を計算する
            yaku = deno
            saidai = 1
            For i2 = 1 To 10
                If j Mod i2 = 0 And yaku Mod i2 = 0 And i Mod i2 = 0 Then
                    saidai = i2
                End If
            Next

            j = CInt(j / saidai)
            i = CInt(i / saidai)
            yaku = CInt(yaku / saidai)

            tj = j
            If tj < -1 Then
                k2 = j.ToString & s2
            ElseIf tj = -1 Then
                k2 = "-" & s2
            ElseIf tj = 1 Then
                k2 = s2
            ElseIf tj > 1 Then
                k2 = j.ToString & s2
            End If

            mnj = i

            If mnj < -1 Then
                a2 = i.ToString & s3
            ElseIf mnj = -1 Then
                a2 = "-" & s3
            ElseIf mnj = 1 Then
                a2 = "+" & s3
            ElseIf mnj > 1 Then
                a2 = "+" & i.ToString & s3

            End If

            ' In the example the answer is -2x+4y. If the denominator stays above 1, the whole
            ' expression goes over it: num 1, deno 3, nume 2 and b 6 give #2x+6y/3#.
            mkota(t) = k2 & a2

            If yaku = 1 Then
                mkota(t) = mkota(t)
            Else

                mkota(t) = "#" & mkota(t) & "/" & yaku.ToString & "#"

            End If

            'もしも答えが0なら、0と表示する
            If mkota(t) = "" Then
                mkota(t) = "0"
            End If
            '約分した時に発生するかもしれないケースも入れる
            stkota(t) = "#" & num.ToString & "(" & ts & tn & ")/" & deno.ToString & "#"
            ' stkota(t) holds the expected error of multiplying into the numerator without
            ' expanding, as #-2(3x-6y)/3#. A numerator of -1 or 1 is written as #-(3x-6y)/3# or
            ' #3x-6y/3#.
            If num = -1 Then
                stkota(t) = "#" & "-(" & ts & tn & ")/" & deno.ToString & "#"

            End If
            If num = 1 Then
                stkota(t) = "#" & ts & tn & "/" & deno.ToString & "#"
            End If

            'stktoa(t)=期待する誤答

            '係数を作る
            jj = num * nume
            ' Expands without cancelling, multiplying num into each coefficient over deno, which
            ' gives -6x and +12y in the example.
            If jj < -1 Then
                k2 = (num * nume).ToString & s2
            ElseIf jj = -1 Then
                k2 = "-" & s2
            ElseIf jj = 1 Then
                k2 = s2
            ElseIf jj > 1 Then
                k2 = (num * nume).ToString & s2
            End If
            '項を作る

            jj2 = num * b
            If jj2 < -1 Then
                a2 = (num * b).ToString & s3
            ElseIf jj2 = -1 Then
                a2 = "-" & s3
            ElseIf jj2 = 1 Then
                a2 = "+" & s3
            ElseIf jj2 > 1 Then
                a2 = "+" & (num * b).ToString & s3
            End If
            ' Slots t+10 and t+20 hold more outcomes for problem t and are empty when not needed.
            ' If the unexpanded form already equals the answer, both stay empty. Otherwise t+10
            ' gets the uncancelled expansion, #-6x+12y/3# in the example, and t+20 gets a copy of
            ' the answer, -2x+4y, unless t+10 already equals it.
            If stkota(t) = mkota(t) Then
                stkota(t + 10) = ""
                stkota(t + 20) = ""

            Else
                stkota(t + 10) = "#" & k2 & a2 & "/" & deno.ToString & "#"

                'stkota(t + 10)で基本のまちがい小計算式監修する
                If stkota(t + 10) = mkota(t) Then
                    stkota(t + 20) = ""
                Else
                    stkota(t + 20) = mkota(t)
                End If
            End If

            '分配法則あり何もしなくても、先生には教えた仮数
            If num = 1 Then
                ' With numerator 1 there is nothing to multiply, so the uncancelled slot is
                ' dropped: t+10 takes the answer and t+20 stays empty. With nume 2 and b 6,
                ' #2x+6y/3# equals the answer and both slots are emptied; with nume 3 and b 6,
                ' t+10 becomes x+2y.
                stkota(t) = "#" & ts & tn & "/" & deno.ToString & "#"
                If stkota(t) = mkota(t) Then
                    stkota(t + 10) = ""
                    stkota(t + 20) = ""
                Else
                    stkota(t + 10) = mkota(t)
                    stkota(t + 20) = ""
                End If
            End If
        Next
        '計算が終わった後に実行する

        'キャンパスの設定
        Gyou2(0, 0, monst(0), 15)
        '問題
        For t = 1 To 10
            If RadioButton5.Checked = True Then
                ' Problem t is drawn 55 units below the one before, starting 55 under the heading.
                ' When RadioButton5 is checked, each line ends with = and its answer.
                Gyou2(0, 55 * (t - 1) + 55, "(" & t.ToString & ") " & monst(t) & "=" & mkota(t), 30)
            Else
                Gyou2(0, 55 * (t - 1) + 55, "(" & t.ToString & ") " & monst(t), 30)

            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Copies indexes 0 to 10 of problems, answers and miti and 0 to 100 of the wrong-answer slots,
    ''' which covers stkota(t+20) for t up to 10. Closing first disposes any open copy of the form,
    ''' so Show opens a new instance through its default instance instead of bringing the old one
    ''' forward.
    ''' </summary>
    Private Sub Button10_Click(sender As Object, e As EventArgs) Handles Button10.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For z = 0 To 100
            monstkota(z) = stkota(z)
        Next
        Form12.Close()
        Form12.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10, but it opens Form13.
    ''' </summary>
    Private Sub Button20_Click(sender As Object, e As EventArgs) Handles Button20.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For z = 0 To 100
            monstkota(z) = stkota(z)
        Next
        Form13.Close()
        Form13.Show()
    End Sub

    ''' <summary>
    ''' Same hand-off as Button10, but it opens Form14.
    ''' </summary>
    Private Sub Button21_Click(sender As Object, e As EventArgs) Handles Button21.Click
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For z = 0 To 100
            monstkota(z) = stkota(z)
        Next
        Form14.Close()
        Form14.Show()
    End Sub

    ''' <summary>
    ''' Asks before copying the drawn sheet. Passing True to SetDataObject keeps the image on the
    ''' clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'メッセージを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)

        'ダイアログの結果を取得
        If result = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub

    ''' <summary>
    ''' Each generator button only calls its generator. From Button11 on, the button numbers do not
    ''' match the generator numbers: Button11 runs Mon10, Button15 runs Mon11 and Button16 runs
    ''' Mon12.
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
    ''' Reopens Form15 without copying the current set.
    ''' </summary>
    Private Sub Button24_Click(sender As Object, e As EventArgs) Handles Button24.Click
        Form15.Close()
        Form15.Show()
    End Sub


    ''' <summary>
    ''' Copies only the wrong-answer slots and then redraws the current set with every answer,
    ''' without making new problems.
    ''' </summary>
    Private Sub Button12_Click(sender As Object, e As EventArgs) Handles Button12.Click

        For i = 0 To 100
            monstkota(i) = stkota(i)
        Next
        '計算が終わった後に実行する
        'キャンパスをクリアする
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        'キャンパスの設定
        Gyou2(0, 0, monst(0), 15)
        '問題
        For t = 1 To 10
            ' When miti(1) is 4, problems go in two columns of five: t 1 to 5 at x 0 and t 6 to 10
            ' at x 300, each 110 units apart, so t = 7 lands at 300, 165.
            If miti(1) = 4 Then
                ' Column sums (Mon5, Mon8) are redrawn in their own two-column layout.
                Dim a As Integer = 300 * ((t - 1) \ 5), y As Integer = 55 + 110 * ((t - 1) Mod 5)
                ' monst(t) must split on a backslash into at least three parts. p(0) goes on the
                ' top row, p(1) at the left of the second row and p(2) beside it. The rule drawn
                ' under them is 30 units longer when miti(10) is 3, and the answer goes below the
                ' rule.
                Dim p() As String = monst(t).Split("\"c)
                Gyou2(a, y, "(" & t.ToString & ") ", 15)
                Gyou2(50 + a, y + 30, p(1), 15)
                Gyou2(50 + a + 40, y, p(0), 15)
                Gyou2(50 + a + 40, y + 30, p(2), 15)
                g.DrawLine(pen1b, 50 + a, y + 72, 50 + a + 180 + If(miti(10) = 3, 30, 0), y + 72)
                Gyou2(50 + a + 40, y + 60, mkota(t), 15)
            Else
                Gyou2(0, 55 * (t - 1) + 55, "(" & t.ToString & ") " & monst(t) & "=" & mkota(t), 25)
            End If
        Next
        PictureBox1.Image = img
        ' Hides Button12 and checks RadioButton5, so later redraws by Mon12 also show the answers.
        Button12.Hide()
        RadioButton6.Checked = False
        RadioButton5.Checked = True
    End Sub

    ''' <summary>
    ''' After the checks it copies the set as Button10 does and opens Form16. The parsed value in
    ''' num is used only for the range test.
    ''' </summary>
    Private Sub Button13_Click(sender As Object, e As EventArgs) Handles Button13.Click
        Dim num As Integer
        ' Each box must be 1 to 10, and the first bad box is cleared and focused before anything
        ' is opened.
        ' A blank box gets the same message, since the sheet reads every box as a number.
        If TextBox3.Text = "" Or TextBox4.Text = "" Or TextBox5.Text = "" Or TextBox6.Text = "" Or
                TextBox7.Text = "" Or TextBox8.Text = "" Then
            MessageBox.Show("1～10の数字を入力して下さい。")
            Exit Sub
        End If
        If TextBox3.Text <> "" Then

            ' TryParse refuses text that is not an integer, such as pasted letters or a value too
            ' large for Integer. The range test refuses 0 and anything above 10, while a leading
            ' zero passes, so 05 is read as 5.
            If Not Integer.TryParse(TextBox3.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox3.Text = ""
                TextBox3.Focus()
                Exit Sub
            End If
        End If
        If TextBox4.Text <> "" Then

            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If
        If TextBox5.Text <> "" Then
            'textbox5
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        If TextBox7.Text <> "" Then
            If Not Integer.TryParse(TextBox7.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox7.Text = ""
                TextBox7.Focus()
                Exit Sub
            End If
        End If
        If TextBox8.Text <> "" Then
            If Not Integer.TryParse(TextBox8.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox8.Text = ""
                TextBox8.Focus()
                Exit Sub
            End If
        End If
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For z = 0 To 100
            monstkota(z) = stkota(z)
        Next
        Form16.Close()
        Form16.Show()
    End Sub
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox8.KeyPress, TextBox7.KeyPress, TextBox6.KeyPress, TextBox5.KeyPress, TextBox4.KeyPress, TextBox3.KeyPress
        ' Allows only digits and Backspace as typed keys. Pasted text can hold anything, which the
        ' range checks in Button13 and Button14 refuse.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then
            ' Setting Handled keeps the refused character out of the box.
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' After checking four boxes it copies the set as Button10 does and opens Form17.
    ''' </summary>
    Private Sub Button14_Click(sender As Object, e As EventArgs) Handles Button14.Click
        Dim num As Integer
        ' Only TextBox3 to TextBox6 are checked here, while Button13 checks through TextBox8.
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
                Exit Sub
            End If
        End If
        If TextBox4.Text <> "" Then

            If Not Integer.TryParse(TextBox4.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox4.Text = ""
                TextBox4.Focus()
                Exit Sub
            End If
        End If
        If TextBox5.Text <> "" Then
            'textbox5
            If Not Integer.TryParse(TextBox5.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox5.Text = ""
                TextBox5.Focus()
                Exit Sub
            End If
        End If
        If TextBox6.Text <> "" Then
            If Not Integer.TryParse(TextBox6.Text, num) OrElse num < 1 OrElse num > 10 Then
                MessageBox.Show("1～10の数字を入力して下さい。")
                TextBox6.Text = ""
                TextBox6.Focus()
                Exit Sub
            End If
        End If
        For i = 0 To 10
            mondai(i) = monst(i)
            monkotas(i) = mkota(i)
            moniti(i) = miti(i)
        Next
        For z = 0 To 100
            monstkota(z) = stkota(z)
        Next
        Form17.Close()
        Form17.Show()
    End Sub

    Private Sub Button15_Click(sender As Object, e As EventArgs) Handles Button15.Click
        Mon11()
    End Sub

    Private Sub Button16_Click(sender As Object, e As EventArgs) Handles Button16.Click
        ' Makes a new set through Mon12 above and replaces the drawn sheet.
        Mon12()
    End Sub
End Class
