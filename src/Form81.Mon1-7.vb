' Builds worksheets of ten randomly generated algebra problems: Mon1 to Mon5 rearrange a formula
' for a named letter, while Mon6 and Mon7 pose simultaneous linear equations in x and y with
' integer solutions. Every routine first calls syoki to whiten img and clear stkota. It then fills
' monst with the question text (monst(0) is the heading), mkota with the final answer, and
' stkota(i), stkota(i + 10) and stkota(i + 20) with up to three working steps. Only after the
' arrays are filled does it draw through g onto img and hand img to PictureBox1, with answers
' drawn beside the questions only when RadioButton5 is checked.
Option Explicit On
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Resets shared state before each worksheet: Button12 ends up visible only while RadioButton6
    ''' is checked, all 100 slots of stkota are emptied so no step from an earlier worksheet
    ''' survives, and miti(2) goes back to 0, which is the value Mon6 and Mon7 leave it at since
    ''' they set only miti(1).
    ''' </summary>
    Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        Button12.Hide()
        If RadioButton6.Checked Then Button12.Show()
        For i1 = 1 To 100
            stkota(i1) = ""
        Next
        miti(2) = 0
    End Sub

    ''' <summary>
    ''' Each problem has the form henjo = coefficient·nobasou·kotae2 and is solved by dividing henjo
    ''' by everything in front of kotae2. Example: nmei 5 and your 3 give the question "S=3ab [b]",
    ''' the step "3ab=S" and the answer "b=#S/3a#", with the # marks enclosing the
    ''' numerator/denominator pair.
    ''' </summary>
    Sub Mon1() '等式変形① H 2  APよべだ、
        syoki()
        ' Mon1 to Mon5 set both miti entries to 3; the simultaneous-equation routines set only
        ' miti(1), to 5.
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i1 = 1 To 10
            Dim kesu1 As String = ""
            Dim hyouji As String = ""
            Dim nobasou As String = ""
            Dim henjo As String = ""
            Dim kotae1 As String = ""
            Dim kotae2 As String = ""
            ' Next(0, 16) yields 0 to 15, so each of the four letter sets below has four values
            ' and an equal chance.
            Dim nmei As Integer = rnd.Next(0, 16)
            If nmei >= 0 And nmei <= 3 Then '第一象限
                henjo = "ℓ"
                kotae2 = "r"
                nobasou = "π"
            ElseIf nmei >= 4 And nmei <= 7 Then '第二象限
                henjo = "S"
                nobasou = "a"
                kotae2 = "b"
            ElseIf nmei >= 8 And nmei <= 11 Then '第三象限
                henjo = "V"
                nobasou = "a"
                kotae2 = "S"
            ElseIf nmei >= 12 And nmei <= 15 Then '第四象限
                henjo = "V"
                nobasou = "r^"
                kotae2 = "x"
            End If
            ' The coefficient is 1 to 9; a coefficient of 1 is left out of every string, so the
            ' question reads "ℓ=πr" rather than "ℓ=1πr".
            Dim your As Integer = rnd.Next(1, 10)
            kesu1 = your.ToString
            If your = 1 Then kesu1 = ""
            ' The same kotae2 string fills the bracket after the question and the left side of the
            ' answer, so the two always name the same letter.
            monst(i1) = henjo & "=" & kesu1 & nobasou & kotae2 & "    [" & kotae2 & "]"
            mkota(i1) = kotae2 & "=#" & henjo & "/" & kesu1 & nobasou & "#"
            ' Mon1 has one working step (the equation turned around), then the answer in slot i1 +
            ' 10; slot i1 + 20 is emptied so the step list ends there.
            stkota(i1) = kesu1 & nobasou & kotae2 & "=" & henjo
            stkota(i1 + 10) = mkota(i1)
            stkota(i1 + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 25)
        ' Problem rows are 55 pixels apart starting at y 55, so row 10 sits at y 550, inside the
        ' 610-pixel area whitened above. When RadioButton5 is checked the answer is drawn on the
        ' same row at x 400; both branches draw the question the same way.
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
                Gyou2(400, 55 * (i1 - 1) + 55, mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next
        ' img is assigned after all rows are drawn, so PictureBox1 receives the complete sheet.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Each problem has the form nobasou = your1(mati2 + mati·henjo) and is solved for henjo by
    ''' dividing by your1 and then by mati, giving nobasou/(mati·your1) minus mati2/mati with the
    ''' constant reduced to lowest terms.
    ''' </summary>
    Sub Mon2() '等式変形② H 3
        syoki()
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i1 = 1 To 10
            Dim kesu1 As String = ""
            Dim hyouji As String = ""
            Dim nobasou As String = ""
            Dim henjo As String = ""
            Dim in1 As String = ""
            Dim in2 As String = ""
            Dim kesu2 As String = ""
            Dim your1 As String = ""

            ' Next(0, 12) yields 0 to 11, one third of the values for each letter set.
            Dim nmei As Integer = rnd.Next(0, 12)
            If nmei >= 0 And nmei <= 3 Then '基本文字Ⅰ列 
                nobasou = "a"   '基本文字
                your1 = "b" '答えに使用 表示のみ
                henjo = "x" '答えに使用 表示のみ
            ElseIf nmei >= 4 And nmei <= 7 Then '基本文字Ⅱ列 
                nobasou = "S"    '面積の公式 
                your1 = "a" '答えに使用 表示のみ
                henjo = "r" '答えに使用 表示のみ
            ElseIf nmei >= 8 And nmei <= 11 Then '基本文字Ⅲ列 
                nobasou = "a"      '反比例
                your1 = "b"        '答えに使用 表示のみ
                henjo = "c"  '答えに使用 表示のみ
            End If
            ' mati is the coefficient of henjo and mati2 the constant inside the brackets, both
            ' drawn from 1 to 9.
            Dim mati As Integer = rnd.Next(1, 10)      '待ち　aバラ　a:1
            Dim mati2 As Integer = rnd.Next(1, 10)      '待ち　aバラ　a:1
            ' in1 is the term as it follows the constant inside the brackets (with its plus sign),
            ' while hyouji is the same term written at the start of a line without a plus, for the
            ' working steps.
            Select Case mati
                Case Is < -1                      '待ち　a　バラ
                    in1 = mati.ToString & henjo
                    hyouji = in1
                Case -1
                    in1 = "-" & henjo
                    hyouji = in1
                Case 1
                    in1 = "+" & henjo
                    hyouji = henjo
                Case Is > 1
                    in1 = "+" & mati.ToString & henjo
                    hyouji = mati.ToString & henjo
            End Select
            in2 = mati2.ToString
            kesu2 = in2
            ' Example: letters a, b, x with mati2 4 and mati 6 give the question "a=b(4+6x) [x]".
            monst(i1) = nobasou & "=" & your1 & "(" & in2 & in1 & ")    [" & henjo & "]"
            ' With a coefficient of 1 only your1 divides nobasou and the constant moves across
            ' unchanged, e.g. mati2 4 gives "x=#a/b#-4".
            If mati = 1 Then
                in1 = "#" & nobasou & "/" & your1 & "#"
                in2 = (-1 * mati2).ToString
            Else
                in1 = "#" & nobasou & "/" & mati.ToString & your1 & "#"

                ' Reduces mati2/mati by the largest common divisor up to 10; both are at most 9,
                ' so this is their greatest common divisor. Example: mati2 4 and mati 6 leave i113
                ' at 2 and reduce to 2 and 3.
                Dim i111 As Integer = mati2
                Dim i112 As Integer = mati
                Dim i113 As Integer = 1
                For i11 = 1 To 10
                    If (i111 Mod i11 = 0) And (i112 Mod i11 = 0) Then
                        i113 = i11
                    End If
                Next
                ' The division is exact because i113 divides both values, so storing the result
                ' back in an Integer loses nothing.
                i111 = i111 / i113
                i112 = i112 / i113
                ' A reduced denominator of 1 is written as a plain integer (mati 2, mati2 4 gives
                ' "-2"); otherwise the fraction form is used, such as "-#2/3#".
                If i112 = 1 Then
                    in2 = "-" & i111.ToString
                Else
                    in2 = "-#" & i111.ToString & "/" & i112.ToString & "#"
                End If

            End If
            ' Continuing the example, the answer reads "x=#a/6b#-#2/3#".
            mkota(i1) = henjo & "=" & in1 & in2
            ' The three steps are: divide both sides by your1 ("6x+4=#a/b#"), move the constant
            ' ("6x=#a/b#-4"), then the final answer.
            stkota(i1) = hyouji & "+" & kesu2 & "=#" & nobasou & "/" & your1 & "#"
            stkota(i1 + 10) = hyouji & "=#" & nobasou & "/" & your1 & "#-" & kesu2
            stkota(i1 + 20) = mkota(i1)
        Next
        Gyou2(0, 0, monst(0), 25)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
                Gyou2(400, 55 * (i1 - 1) + 55, mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)

            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Each problem is the fraction your1(his0+his1) over your2·his2, equal to your3, solved for
    ''' his0 by multiplying out the denominator, dividing by your1 and then moving his1 across.
    ''' </summary>
    Sub Mon3() '等式変形③ H 4
        syoki()
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i1 = 1 To 10
            Dim kesu1 As String = ""
            Dim hyouji As String = ""
            Dim nobasou As String = ""
            Dim henjo As String = ""
            Dim his0 As String = ""
            Dim his1 As String = ""
            Dim his2 As String = ""
            Dim your1 As Integer
            Dim your2 As Integer
            Dim your3 As Integer
            Dim your4 As Integer
            Dim your5 As Integer
            Dim can As Integer
            Dim nmei As Integer = rnd.Next(0, 12)
            If nmei >= 0 And nmei <= 3 Then '基本文字Ⅰ列 
                his0 = "x"   '基本文字
                his1 = "y" '答えに使用 
                his2 = "a" '答えに使用 
            ElseIf nmei >= 4 And nmei <= 7 Then '基本文字Ⅱ列 
                his0 = "a"    '面積の公式 
                his1 = "b" '答えに使用 
                his2 = "c" '答えに使用 
            ElseIf nmei >= 8 And nmei <= 11 Then '基本文字Ⅲ列 
                his0 = "x"      '反比例
                his1 = "y"        '答えに使用 
                his2 = "r"  '答えに使用 
            End If
            ' Draws a numerator and denominator, reduces them by their greatest common divisor,
            ' and repeats until the reduced denominator is not 1, so the question always shows a
            ' real fraction; your1 may still reduce to 1, as 3 and 6 become 1 and 2. A draw of 6
            ' and 3 reduces to 2 and 1 and is redrawn.
            Do
                your1 = rnd.Next(1, 10)      '待ち　aバラ　a:1
                your2 = rnd.Next(1, 10)      '待ち　aバラ　a:1
                your4 = your1
                your5 = your2
                can = 1
                For i11 = 1 To 10
                    If (your4 Mod i11 = 0) And (your5 Mod i11 = 0) Then
                        can = i11
                    End If
                Next
                your1 = your4 / can
                your2 = your5 / can
            Loop While your2 = 1
            your3 = rnd.Next(1, 10)
            '表示
            If your1 = 1 Then
                hyouji = his0 & "+" & his1
            Else
                hyouji = your1.ToString & "(" & his0 & "+" & his1 & ")"
            End If
            monst(i1) = "#" & hyouji & "/" & your2.ToString & his2 & "#=" & your3.ToString & "    [" & his0 & "]"
            '最終的な答え
            If your3 * your2 = 1 Then
                stkota(i1) = hyouji & "=" & his2
            Else
                stkota(i1) = hyouji & "=" & (your3 * your2).ToString & his2
            End If
            ' Divides your3·your2 by your1 after reducing the pair by their largest common divisor
            ' up to 10, which is their full greatest common divisor because your1 is at most 9. In
            ' the example 12 and 2 share 2, leaving 6 over 1, so kesu1 becomes "6a".
            your4 = your3 * your2
            your5 = your1
            can = 1
            For i11 = 1 To 10
                If (your4 Mod i11 = 0) And (your5 Mod i11 = 0) Then
                    can = i11
                End If
            Next
            your4 = your4 / can
            your5 = your5 / can
            ' A reduced denominator of 1 gives a whole coefficient, with 1 itself left out;
            ' otherwise kesu1 is a fraction, such as "#8/3#a" for 8 and 3.
            If your5 = 1 Then
                Select Case your4
                    Case 1
                        kesu1 = his2
                    Case Is > 1
                        kesu1 = your4.ToString & his2
                End Select
            Else
                kesu1 = "#" & your4.ToString & "/" & your5.ToString & "#" & his2
            End If
            ' The answer moves his1 to the right side: "x=6a-y" in the example.
            mkota(i1) = his0 & "=" & kesu1 & "-" & his1
            stkota(i1 + 10) = his0 & "+" & his1 & "=" & kesu1
            ' When your1 is 1 the first step already reads "x+y=…", identical to the second, so
            ' the answer moves up to slot i1 + 10 and slot i1 + 20 is emptied, and the same step
            ' is not shown twice.
            If stkota(i1) = stkota(i1 + 10) Then
                stkota(i1 + 10) = mkota(i1)
                stkota(i1 + 20) = ""
            Else
                stkota(i1 + 20) = mkota(i1)
            End If
        Next
        Gyou2(0, 0, monst(0), 25)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
                Gyou2(400, 55 * (i1 - 1) + 55, mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)

            End If
        Next
        PictureBox1.Image = img
    End Sub


    ''' <summary>
    ''' Each problem is his1 = (1/your1)·h·(his0 + your3·his2), solved for h by multiplying both
    ''' sides by your1 and dividing by the bracket.
    ''' </summary>
    Sub mon4() '等式変形④　H ５
        syoki()
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i1 = 1 To 10
            Dim kesu1 As String = ""
            Dim hyouji As String = ""
            Dim your1 As Integer
            Dim your2 As String = ""
            Dim your3 As Integer
            Dim his0 As String = ""
            Dim his1 As String = ""
            Dim his2 As String = ""

            Dim nmei As Integer = rnd.Next(0, 12)
            If nmei >= 0 And nmei <= 3 Then '基本文字Ⅰ列 
                his1 = "S"   '面積の公式 
                his0 = "x"   '基本文字
                his2 = "y" '答えに使用 
            ElseIf nmei >= 4 And nmei <= 7 Then '基本文字Ⅱ列 
                his1 = "a"      '反比例
                his0 = "b"        '答えに使用 
                his2 = "c"  '答えに使用 
            ElseIf nmei >= 8 And nmei <= 11 Then '基本文字Ⅲ列 
                his1 = "S"    '面積の公式 
                his0 = "a" '答えに使用 
                his2 = "b" '答えに使用 
            End If
            ' your1 is 2 to 9, so the factor in front of h is never 1/1; your3 is 1 to 9 and then
            ' negated with even chance, giving ±1 to ±9 and never 0.
            your1 = rnd.Next(2, 10)
            your2 = your1.ToString
            your3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then your3 = your3 * -1
            ' hyouji is the signed second term: -1 and 1 drop the digit to give "-y" or "+y",
            ' while -3 gives "-3y" and 4 gives "+4y".
            Select Case your3
                Case Is < -1
                    hyouji = your3.ToString & his2
                Case -1
                    hyouji = "-" & his2
                Case 1
                    hyouji = "+" & his2
                Case Is > 1
                    hyouji = "+" & your3.ToString & his2
            End Select
            ' Example: S, x, y with your1 5 and your3 -3 give "S=#1/5#h(x-3y) [h]", the step
            ' "h(x-3y)=5S" and the answer "h=#5S/x-3y#".
            monst(i1) = his1 & "=#1/" & your2 & "#h(" & his0 & hyouji & ")    [h]"
            mkota(i1) = "h=#" & your2 & his1 & "/" & his0 & hyouji & "#"
            stkota(i1) = "h(" & his0 & hyouji & ")=" & your2 & his1
            ' Slot i1 + 10 holds the same text as mkota, so the working ends with the answer; slot
            ' i1 + 20 is emptied.
            stkota(i1 + 10) = "h=#" & your2 & his1 & "/" & his0 & hyouji & "#"
            stkota(i1 + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 25)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
                Gyou2(400, 55 * (i1 - 1) + 55, mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Follows mon4 with a π in the coefficient and a ^ after the bracket, both carried unchanged
    ''' from the question into the step and the answer.
    ''' </summary>
    Sub Mon5() '等式変形⑤ H 6
        syoki()
        miti(1) = 3
        miti(2) = 3
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        For i1 = 1 To 10
            Dim kesu1 As String = ""
            Dim hyouji As String = ""
            Dim your1 As Integer
            Dim your2 As String = ""
            Dim your3 As Integer
            Dim his0 As String = ""
            Dim his1 As String = ""
            Dim his2 As String = ""

            Dim nmei As Integer = rnd.Next(0, 12)
            If nmei >= 0 And nmei <= 3 Then '基本文字Ⅰ列 
                his1 = "S"   '面積の公式 
                his0 = "x"   '基本文字
                his2 = "y" '答えに使用 
            ElseIf nmei >= 4 And nmei <= 7 Then '基本文字Ⅱ列 
                his1 = "a"      '反比例
                his0 = "b"        '答えに使用 
                his2 = "c"  '答えに使用 
            ElseIf nmei >= 8 And nmei <= 11 Then '基本文字Ⅲ列 
                his1 = "S"    '面積の公式 
                his0 = "a" '答えに使用 
                his2 = "b" '答えに使用 
            End If
            ' Same ranges as mon4: your1 from 2 to 9, your3 from ±1 to ±9.
            your1 = rnd.Next(2, 10)
            your2 = your1.ToString
            your3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then your3 = your3 * -1
            Select Case your3
                Case Is < -1
                    hyouji = your3.ToString & his2
                Case -1
                    hyouji = "-" & his2
                Case 1
                    hyouji = "+" & his2
                Case Is > 1
                    hyouji = "+" & your3.ToString & his2
            End Select
            ' Example: S, x, y with your1 3 and your3 2 give "S=#1/3π#h(x+2y)^ [h]" and the answer
            ' "h=#3π S/(x+2y)^#"; unlike mon4, the answer keeps the brackets around the
            ' denominator.
            monst(i1) = his1 & "=#1/" & your2 & "π#h(" & his0 & hyouji & ")^    [h]"
            mkota(i1) = "h=#" & your2 & "π " & his1 & "/(" & his0 & hyouji & ")^#"
            stkota(i1) = "h(" & his0 & hyouji & ")^=" & your2 & "π" & his1
            stkota(i1 + 10) = mkota(i1)
            stkota(i1 + 20) = ""
        Next
        Gyou2(0, 0, monst(0), 25)
        For i1 = 1 To 10
            If RadioButton5.Checked Then
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
                Gyou2(400, 55 * (i1 - 1) + 55, mkota(i1), 25)
            Else
                Gyou2(0, 55 * (i1 - 1) + 55, "(" & i1.ToString & ") " & monst(i1), 25)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Builds ten systems whose first equation has x coefficient 1 and whose second has x
    ''' coefficient ±1. It picks the integer solution first and computes the right-hand sides from
    ''' it, so each system has that solution by construction. The working removes x by adding or
    ''' subtracting the equations, gives y, then substitutes y into the first equation.
    ''' </summary>
    Sub Mon6() '連立方程式①
        syoki()
        ' Only miti(1) is set here; miti(2) keeps the 0 written by syoki.
        miti(1) = 5
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        For i1 = 1 To 10
            Dim l1 As String = ""
            Dim l2 As String = ""
            Dim l3 As String = ""
            Dim l4 As String = ""
            Dim l5 As String = ""
            Dim l6 As String = ""
            Dim l7 As String = ""
            Dim l8 As String = ""
            Dim l9 As String = ""
            Dim l10 As String
            Dim l11 As String = ""
            Dim l12 As String = ""
            Dim l13 As String = ""
            Dim l14 As String = ""
            Dim l15 As String = ""
            Dim l16 As String = ""
            Dim l17 As String = ""
            Dim l18 As String = ""
            Dim l20 As String = ""
            Dim l21 As String = ""
            Dim l22 As String = ""
            Dim l23 As String = ""
            Dim l24 As String = ""
            l4 = "x"
            l6 = "y"
            Dim l2A, l2B, l2C, l2D, l2E, l2F, l2H, l2I As Integer
            ' Redraws all values until the determinant l2A·l2C − l2B·l2D is nonzero, so the system
            ' has exactly one solution, and both right-hand sides lie between -29 and 29.
            Do
                l2A = 1 : l2B = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then l2B *= -1
                l2C = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then l2C *= -1 '1
                If rnd.Next(0, 2) < 1 Then l2D = 1 Else l2D = -1  '2
                ' Next(1, 20) − 10 gives solution values from -9 to 9, including 0.
                l2H = rnd.Next(1, 20) - 10
                l2I = rnd.Next(1, 20) - 10
                ' l20 and l21 hold x and y ready for substitution, with negatives bracketed, so -1
                ' becomes "(-1)" and the step reads "x+2×(-1)=2".
                Select Case l2H '3
                    Case Is < 0
                        l20 = "(" & l2H.ToString & ")"
                    Case 0
                        l20 = "0"
                    Case Is > 0
                        l20 = l2H.ToString
                End Select
                Select Case l2I
                    Case Is < 0
                        l21 = "(" & l2I.ToString & ")"
                    Case 0
                        l21 = "0"
                    Case Is > 0
                        l21 = l2I.ToString
                End Select
                ' Right-hand sides come from the chosen solution: with l2B 2, l2C -3, l2D 1, x 4
                ' and y -1, l2E is 4 − 2 = 2 and l2F is 4 + 3 = 7.
                l2E = l2A * l2H + l2B * l2I
                l2F = l2D * l2H + l2C * l2I
                If l2A * l2C <> l2B * l2D And Math.Abs(l2E) < 30 And Math.Abs(l2F) < 30 Then
                    Exit Do
                End If
            Loop
            ' Each coefficient becomes a term: an equation's first term has no leading plus, later
            ' terms do, and ±1 keeps only the sign. The padded copies l13 to l16 are four
            ' characters wide so the equations line up in columns in the working.
            Select Case l2A
                Case Is < -1
                    l1 = l2A.ToString & l4
                Case -1
                    l1 = "-" & l4
                Case 1
                    l1 = l4
                Case Is > 1
                    l1 = l2A.ToString & l4
            End Select
            l13 = l1.PadLeft(4)
            Select Case l2B
                Case Is < -1
                    l2 = l2B.ToString & l6
                Case -1
                    l2 = "-" & l6
                Case 1
                    l2 = "+" & l6
                Case Is > 1
                    l2 = "+" & l2B.ToString & l6
            End Select
            l14 = l2.PadLeft(4)
            Select Case l2D
                Case Is < -1
                    l3 = l2D.ToString & l4
                Case -1
                    l3 = "-" & l4
                Case 1
                    l3 = l4
                Case Is > 1
                    l3 = l2D.ToString & l4
            End Select
            l15 = l3.PadLeft(4)
            Select Case l2C
                Case Is < -1
                    l5 = l2C.ToString & l6
                Case -1
                    l5 = "-" & l6
                Case 1
                    l5 = "+" & l6
                Case Is > 1
                    l5 = "+" & l2C.ToString & l6
            End Select
            l16 = l5.PadLeft(4)
            l7 = l2E.ToString
            l8 = l2F.ToString
            ' monst and mkota join the two equations and the two values with a backslash, which
            ' the drawing loop splits on; the example gives "x+2y=2" and "x-3y=7".
            l22 = l1 & l2 & "=" & l7
            l23 = l3 & l5 & "=" & l8
            monst(i1) = l22 & "\" & l23
            l11 = "x=" & l2H.ToString
            l12 = "y=" & l2I.ToString
            mkota(i1) = l11 & "\" & l12
            '①
            If l2D > 0 Then
                l18 = "-)"
                Select Case l2B - l2C
                    Case Is < -1
                        l9 = (l2B - l2C).ToString & l6
                    Case -1
                        l9 = "-" & l6
                    Case 1
                        l9 = l6
                    Case Is > 1
                        l9 = (l2B - l2C).ToString & l6
                End Select
                ' Padding to eight characters places the y term under the y column of the two
                ' four-wide term columns.
                l24 = l9.PadLeft(8)
                l10 = CStr(l2E - l2F)
                ' stkota(i1) is the vertical working joined by backslashes: first equation,
                ' operator, second equation, result line and y value; the example gives "-)",
                ' "5y=-5" and "y=-1".
                stkota(i1) = l13 & l14 & "=" & l7 & "\" & l18 & "\" & l15 & l16 & "=" & l8 & "\" & l24 & "=" & l10.ToString & "\" & l12
                ' Builds the substitution of y into the first equation, writing the coefficient
                ' out even when it is ±1, e.g. "+1×(-1)".
                Select Case l2B
                    Case Is < -1
                        l14 = l2B.ToString & "×" & l21
                    Case -1
                        l14 = "-1×" & l21
                    Case 1
                        l14 = "+1×" & l21
                    Case Is > 1
                        l14 = "+" & l2B.ToString & "×" & l21
                End Select

                stkota(i1 + 10) = l4 & l14 & "=" & l7
                ' The last step is the value of x, which the substituted first equation gives
                ' directly because its x coefficient is 1.
                stkota(i1 + 20) = l11
            Else
                l18 = "+)"
                Select Case l2B + l2C
                    Case Is < -1
                        l9 = (l2B + l2C).ToString & l6
                    Case -1
                        l9 = "-" & l6
                    Case 1
                        l9 = l6
                    Case Is > 1
                        l9 = (l2B + l2C).ToString & l6
                End Select
                l24 = l9.PadLeft(8)
                l10 = CStr(l2E + l2F)
                stkota(i1) = l13 & l14 & "=" & l7 & "\" & l18 & "\" & l15 & l16 & "=" & l8 & "\" & l24 & "=" & l10.ToString & "\" & l12
                Select Case l2B
                    Case Is < -1
                        l14 = l2B.ToString & "×" & l21
                    Case -1
                        l14 = "-1×" & l21
                    Case 1
                        l14 = "+1×" & l21
                    Case Is > 1
                        l14 = "+" & l2B.ToString & "×" & l21
                End Select

                stkota(i1 + 10) = l4 & l14 & "=" & l7
                stkota(i1 + 20) = l11
            End If
        Next
        Gyou2(0, 0, monst(0), 25)
        Dim xyz, x1, y1 As Integer
        Dim buf, buf1, kaeri, kotae1, kotae2 As String
        ' Only the first six of the ten generated problems are drawn. Problems 1 to 3 form the
        ' left column and 4 to 6 the right, shifted 300 right and 510 up, so problem 4 sits at y
        ' 170·4 − 100 − 510 = 70, level with problem 1.
        For i1 = 1 To 6
            If i1 < 4 Then
                x1 = 0 : y1 = 0
            Else
                x1 = 300 : y1 = -510
            End If
            '問題
            buf = monst(i1)
            ' Each monst and mkota entry from this routine contains exactly one backslash, so
            ' IndexOf finds it and the two Substring calls split the pair.
            xyz = buf.IndexOf("\")
            buf1 = buf.Substring(0, xyz)
            kaeri = buf.Substring(xyz + 1)
            buf = mkota(i1)
            xyz = buf.IndexOf("\")
            kotae1 = buf.Substring(0, xyz)
            kotae2 = buf.Substring(xyz + 1)

            ' Each problem block is 170 pixels tall: label and first equation on its top line, the
            ' second equation 55 below, and, when RadioButton5 is checked, "x=…,y=…" 110 below at
            ' the larger size 30.
            Gyou2(0 + x1, 170 * i1 - 100 + y1, "(" & i1.ToString & ")", 20)
            ' Gkakko is placed 70 right of the block's left edge and 10 below its top line,
            ' between the label and the equations, which start at x 86.
            Gkakko(70 + x1, 170 * i1 - 90 + y1, 150)
            Gyou2(100 + x1 - 14, 170 * i1 - 100 + y1, buf1, 20)
            Gyou2(100 + x1 - 14, 170 * i1 - 100 + 55 + y1, kaeri, 20)
            If RadioButton5.Checked Then
                Gyou2(100 + x1, 170 * i1 - 100 + 110 + y1, kotae1 & "," & kotae2, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Mirrors Mon6 but with y coefficients ±1 and x coefficients from ±1 to ±9, so the working
    ''' removes y instead, solves for x and substitutes x into the first equation.
    ''' </summary>
    Sub Mon7() '連立方程式②
        syoki()
        miti(1) = 5
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        For i1 = 1 To 10
            Dim l1 As String = ""
            Dim l2 As String = ""
            Dim l3 As String = ""
            Dim l4 As String = ""
            Dim l5 As String = ""
            Dim l6 As String = ""
            Dim l7 As String = ""
            Dim l8 As String = ""
            Dim l9 As String = ""
            Dim l10 As String
            Dim l11 As String = ""
            Dim l12 As String = ""
            Dim l13 As String = ""
            Dim l14 As String = ""
            Dim l15 As String = ""
            Dim l16 As String = ""
            Dim l17 As String = ""
            Dim l18 As String = ""
            Dim l20 As String = ""
            Dim l21 As String = ""
            Dim l22 As String = ""
            Dim l23 As String = ""
            Dim l24 As String = ""
            l4 = "x"
            l6 = "y"
            Dim l2A, l2B, l2C, l2D, l2E, l2F, l2H, l2I As Integer
            ' Same redraw rule as Mon6. Example: l2A 3, l2B 1, l2C -1, l2D 2 with x 2 and y -3
            ' give "3x+y=3" and "2x-y=7".
            Do
                l2A = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then l2A *= -1 '最初の数
                If rnd.Next(0, 2) < 1 Then l2B = 1 Else l2B = -1  '方程式１のｙの符号
                If rnd.Next(0, 2) < 1 Then l2C = -1 Else l2C = 1 '方程式２のｙの符号
                l2D = rnd.Next(1, 10) '3
                If rnd.Next(0, 2) < 1 Then l2D *= -1 '最後の数
                l2H = rnd.Next(1, 20) - 10
                l2I = rnd.Next(1, 20) - 10
                ' Here l21 holds x in substitution form, and it feeds the substitution step below.
                Select Case l2H '3
                    Case Is < 0
                        l21 = "(" & l2H.ToString & ")"
                    Case 0
                        l21 = "0"
                    Case Is > 0
                        l21 = l2H.ToString
                End Select
                Select Case l2I
                    Case Is < 0
                        l22 = "(" & l2I.ToString & ")"
                    Case 0
                        l22 = "0"
                    Case Is > 0
                        l22 = l2I.ToString
                End Select
                l2E = l2A * l2H + l2B * l2I
                l2F = l2D * l2H + l2C * l2I
                If l2A * l2C <> l2B * l2D And Math.Abs(l2E) < 30 And Math.Abs(l2F) < 30 Then
                    Exit Do
                End If
            Loop
            Select Case l2A
                Case Is < -1
                    l1 = l2A.ToString & l4
                Case -1
                    l1 = "-" & l4
                Case 1
                    l1 = l4
                Case Is > 1
                    l1 = l2A.ToString & l4
            End Select
            Select Case l2B
                Case Is < -1
                    l2 = l2B.ToString & l6
                Case -1
                    l2 = "-" & l6
                Case 1
                    l2 = "+" & l6
                Case Is > 1
                    l2 = "+" & l2B.ToString & l6
            End Select
            Select Case l2D
                Case Is < -1
                    l3 = l2D.ToString & l4
                Case -1
                    l3 = "-" & l4
                Case 1
                    l3 = l4
                Case Is > 1
                    l3 = l2D.ToString & l4
            End Select
            Select Case l2C
                Case Is < -1
                    l5 = l2C.ToString & l6
                Case -1
                    l5 = "-" & l6
                Case 1
                    l5 = "+" & l6
                Case Is > 1
                    l5 = "+" & l2C.ToString & l6
            End Select
            l7 = l2E.ToString
            l8 = l2F.ToString
            l23 = l1 & l2 & "=" & l7
            l24 = l3 & l5 & "=" & l8
            monst(i1) = l23 & "\" & l24

            l11 = "x=" & l2H.ToString
            l12 = "y=" & l2I.ToString
            mkota(i1) = l11 & "\" & l12

            l13 = l1.PadLeft(4)
            l14 = l2.PadLeft(4)
            l15 = l3.PadLeft(4)
            l16 = l5.PadLeft(4)
            '①
            If l2B * l2C > 0 Then
                l18 = "-)"
                Select Case l2A - l2D
                    Case Is < -1
                        l9 = (l2A - l2D).ToString & l4
                    Case -1
                        l9 = "-" & l4
                    Case 1
                        l9 = l4
                    Case Is > 1
                        l9 = (l2A - l2D).ToString & l4
                End Select
                ' The x term fills the first four-wide column and four spaces take the place of
                ' the empty y column, keeping the result line about as wide as the equation lines.
                l20 = l9.PadLeft(4) & "    "
                l10 = CStr(l2E - l2F)
                ' In the example the signs differ, so the operator is "+)", the result line is
                ' "5x=10" and the last line is "x=2".
                stkota(i1) = l13 & l14 & "=" & l7 & "\" & l18 & "\" & l15 & l16 & "=" & l8 & "\" & l20 & "=" & l10.ToString & "\" & l11
                ' Substitutes x into the first equation with an explicit coefficient, giving
                ' "3×2+y=3"; the y value follows in slot i1 + 20.
                Select Case l2A
                    Case Is < -1
                        l13 = l2A.ToString & "×" & l21
                    Case -1
                        l13 = "-1×" & l21
                    Case 1
                        l13 = "1×" & l21
                    Case Is > 1
                        l13 = l2A.ToString & "×" & l21
                End Select

                stkota(i1 + 10) = l13 & l2 & "=" & l7
                stkota(i1 + 20) = l12
            Else
                l18 = "+)"
                Select Case l2A + l2D
                    Case Is < -1
                        l9 = (l2A + l2D).ToString & l4
                    Case -1
                        l9 = "-" & l4
                    Case 1
                        l9 = l4
                    Case Is > 1
                        l9 = (l2A + l2D).ToString & l4
                End Select
                l20 = l9.PadLeft(4) & "    "
                l10 = CStr(l2E + l2F)
                stkota(i1) = l13 & l14 & "=" & l7 & "\" & l18 & "\" & l15 & l16 & "=" & l8 & "\" & l20 & "=" & l10.ToString & "\" & l11
                Select Case l2A
                    Case Is < -1
                        l13 = l2A.ToString & "×" & l21
                    Case -1
                        l13 = "-1×" & l21
                    Case 1
                        l13 = "1×" & l21
                    Case Is > 1
                        l13 = l2A.ToString & "×" & l21
                End Select
                stkota(i1 + 10) = l13 & l2 & "=" & l7
                stkota(i1 + 20) = l12
            End If
        Next
        Gyou2(0, 0, monst(0), 25)
        Dim xyz, x1, y1 As Integer
        Dim buf, buf1, kaeri, kotae1, kotae2 As String
        ' Draws the first six problems in the same two-column layout as Mon6, with answers only
        ' when RadioButton5 is checked.
        For i1 = 1 To 6
            If i1 < 4 Then
                x1 = 0 : y1 = 0
            Else
                x1 = 300 : y1 = -510
            End If
            '問題
            buf = monst(i1)
            xyz = buf.IndexOf("\")
            buf1 = buf.Substring(0, xyz)
            kaeri = buf.Substring(xyz + 1)
            buf = mkota(i1)
            xyz = buf.IndexOf("\")
            kotae1 = buf.Substring(0, xyz)
            kotae2 = buf.Substring(xyz + 1)

            Gyou2(0 + x1, 170 * i1 - 100 + y1, "(" & i1.ToString & ")", 20)
            Gkakko(70 + x1, 170 * i1 - 90 + y1, 150)
            Gyou2(100 + x1 - 14, 170 * i1 - 100 + y1, buf1, 20)
            Gyou2(100 + x1 - 14, 170 * i1 - 100 + 55 + y1, kaeri, 20)
            If RadioButton5.Checked Then
                Gyou2(100 + x1, 170 * i1 - 100 + 110 + y1, kotae1 & "," & kotae2, 30)
            End If
        Next
        PictureBox1.Image = img
    End Sub

End Class
