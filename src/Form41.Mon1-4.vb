' Builds worksheets of ten exercises in dividing one monomial by another, draws them into the
' form-level bitmap img through Gyou2, and shows the result in PictureBox1. Mon1, Mon2, Mon3 and
' mon4 follow the same path. Each calls syoki, picks a random divisor and answer, and derives the
' dividend as their product so the division comes out exactly. Each writes the problem text into
' monst, the answer into mkota, and three solution steps per problem into stkota. RadioButton5
' decides whether answers are printed beside the problems, and RadioButton6 decides whether
' Button12 is shown.
Partial Public Class Form41
    Inherits Form

    ''' <summary>
    ''' Every generator calls this first. Button12 is hidden before the check so that a Show from an
    ''' earlier run does not persist once RadioButton6 is cleared.
    ''' </summary>
    Public Sub syoki()
        ' Whitens the whole of img, including any part past the 600-pixel view.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        Button12.Hide()
        If RadioButton6.Checked = True Then Button12.Show()

    End Sub
    ''' <summary>
    ''' Builds ten problems of the form k1·x²y ÷ k2·xy = k3·x with whole coefficients. Example: k2 =
    ''' -3 and k3 = 4 give k1 = -12, so the problem is "-12x^y÷(-3xy)" and the answer is "4x".
    ''' </summary>
    Public Sub Mon1()
        syoki()

        ' Each of the four generators sets this first slot of the form-level miti array to 1
        ' before drawing.
        miti(1) = 1
        ' Whitens the 600×610 area where the heading and the ten rows are drawn below.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        ' Slot 0 of monst holds the heading line. Slots 1 to 10 receive the problems in the loop.
        monst(0) = "次の計算をしなさい。"

        Dim kotaco1 As Integer
        Dim kotaco2 As Integer
        Dim kotaco3 As Integer
        Dim monst1 As String
        Dim monst2 As String
        Dim monst2_1 As String
        Dim monst3 As String
        Dim monst3_1 As String
        Dim monst4 As String
        Dim monst4_1 As String
        Dim monst5_1 As String
        ' Each pass builds problem I. Every part string is reset to "" first, so a branch that
        ' leaves one unassigned cannot carry text over from the previous problem.
        For I As Integer = 1 To 10
            monst1 = ""
            monst2 = ""
            monst3 = ""
            monst3_1 = ""
            monst2_1 = ""
            monst4 = ""
            monst4_1 = ""
            monst5_1 = ""
            Dim moji As Integer
            ' rnd.Next(0, 9) returns 0 to 8. The letters x and y are therefore chosen 8 times in 9
            ' and a and b otherwise, and the two cases cover every value.
            moji = rnd.Next(0, 9)
            Select Case moji
                Case 0 To 7
                    monst2_1 = "x"
                    monst4_1 = "y"
                Case 8
                    monst2_1 = "a"
                    monst4_1 = "b"
            End Select
            ' The divisor and answer coefficients each have a magnitude of 1 to 9 with a random
            ' sign, so they are never 0. Because of that, the four cases below (< -1, -1, 1, > 1)
            ' always match.
            kotaco2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco2 = -1 * kotaco2
            End If
            kotaco3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco3 = -1 * kotaco3
            End If
            ' The dividend coefficient is the product, so dividing it by kotaco2 gives back
            ' kotaco3 exactly. It ranges from -81 to 81 and is never 0.
            kotaco1 = kotaco2 * kotaco3
            ' For ±1 the digit 1 is left out, leaving only the sign. monst1 is the dividend as
            ' shown, with "^" after the letter that monst3 repeats. monst3 writes the magnitude as
            ' an explicit product and becomes the numerator of the second solution step.
            Select Case kotaco1
                Case Is < -1
                    monst1 = kotaco1.ToString & monst2_1 & "^" & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst2_1 & "× " & monst4_1
                Case -1
                    monst1 = "-" & monst2_1 & "^" & monst4_1
                    monst3 = monst2_1 & "× " & monst2_1 & "× " & monst4_1
                Case 1
                    monst1 = monst2_1 & "^" & monst4_1
                    monst3 = monst2_1 & "× " & monst2_1 & "× " & monst4_1
                Case Is > 1
                    monst1 = kotaco1.ToString & monst2_1 & "^" & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst2_1 & "× " & monst4_1
            End Select
            ' monst2 is the divisor as shown; a negative divisor gets parentheses because it
            ' follows "÷". monst3_1 is its reciprocal for the first step, wrapped in Í…Ì when
            ' negative. monst5_1 is its magnitude as a product, used for the denominator of the
            ' second step.
            Select Case kotaco2
                Case Is < -1
                    monst2 = "(" & kotaco2.ToString & monst2_1 & monst4_1 & ")"
                    monst3_1 = "Í-#1/" & (-1 * kotaco2).ToString & monst2_1 & monst4_1 & "#Ì"
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1 & "× " & monst4_1
                Case -1
                    monst2 = "(" & "-" & monst2_1 & monst4_1 & ")"
                    monst3_1 = "Í-#1/" & monst2_1 & monst4_1 & "#Ì"
                    monst5_1 = monst2_1 & "× " & monst4_1
                Case 1
                    monst2 = monst2_1 & monst4_1
                    monst3_1 = "#1/" & monst2_1 & monst4_1 & "#"
                    monst5_1 = monst2_1 & "× " & monst4_1
                Case Is > 1
                    monst2 = kotaco2.ToString & monst2_1 & monst4_1
                    monst3_1 = "#1/" & kotaco2.ToString & monst2_1 & monst4_1 & "#"
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1 & "× " & monst4_1
            End Select
            monst(I) = monst1 & "÷" & monst2
            ' The answer carries only the first letter, because xy cancels one x and the y from
            ' x·x·y.
            Select Case kotaco3
                Case Is < -1
                    mkota(I) = kotaco3.ToString & monst2_1
                Case -1
                    mkota(I) = "-" & monst2_1
                Case 1
                    mkota(I) = monst2_1
                Case Is > 1
                    mkota(I) = kotaco3.ToString & monst2_1
            End Select
            stkota(I) = monst1 & "×" & monst3_1
            ' The quotient is negative exactly when the two coefficients differ in sign. The minus
            ' sign goes in front of the fraction while both parts use magnitudes. Example: -12 and
            ' -3 give a product of 36, so the result is "#12× x× x× y/3× x× y#".
            If kotaco1 * kotaco2 < 0 Then
                stkota(I + 10) = "-#" & monst3 & "/" & monst5_1 & "#"
            Else
                stkota(I + 10) = "#" & monst3 & "/" & monst5_1 & "#"
            End If
            stkota(I + 20) = mkota(I)

        Next
        Gyou2(0, 0, monst(0), 15)
        ' Rows are drawn at y = 55·I, that is 55, 110 and so on up to 550, under the heading at y
        ' = 0. With RadioButton5 checked, "=" and the answer are appended to each row.
        For I As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 25)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 25)
            End If
        Next
        ' Assigning img makes the PictureBox show everything drawn into it through g.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Same steps as Mon1, but the second letter is squared: k1·xy² ÷ k2·xy = k3·y. Example: k2 = 2
    ''' and k3 = -5 give k1 = -10, so "-10xy^÷2xy" has the answer "-5y", and the step is "-#10× x×
    ''' y× y/2× x× y#" because -10·2 &lt; 0.
    ''' </summary>
    Public Sub Mon2()
        syoki()

        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim kotaco1 As Integer
        Dim kotaco2 As Integer
        Dim kotaco3 As Integer
        Dim monst1 As String
        Dim monst2 As String
        Dim monst2_1 As String
        Dim monst3 As String
        Dim monst3_1 As String
        Dim monst4 As String
        Dim monst4_1 As String
        Dim monst5_1 As String
        For I As Integer = 1 To 10
            monst1 = ""
            monst2 = ""
            monst3 = ""
            monst3_1 = ""
            monst2_1 = ""
            monst4 = ""
            monst4_1 = ""
            monst5_1 = ""
            Dim moji As Integer
            moji = rnd.Next(0, 9)
            Select Case moji
                Case 0 To 7
                    monst2_1 = "x"
                    monst4_1 = "y"
                Case 8
                    monst2_1 = "a"
                    monst4_1 = "b"
            End Select
            kotaco2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco2 = -1 * kotaco2
            End If
            kotaco3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco3 = -1 * kotaco3
            End If
            kotaco1 = kotaco2 * kotaco3
            ' Here the "^" follows the second letter, and monst3 repeats that letter instead of
            ' the first.
            Select Case kotaco1
                Case Is < -1
                    monst1 = kotaco1.ToString & monst2_1 & monst4_1 & "^"
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1 & "× " & monst4_1
                Case -1
                    monst1 = "-" & monst2_1 & monst4_1 & "^"
                    monst3 = monst2_1 & "× " & monst4_1 & "× " & monst4_1
                Case 1
                    monst1 = monst2_1 & monst4_1 & "^"
                    monst3 = monst2_1 & "× " & monst4_1 & "× " & monst4_1
                Case Is > 1
                    monst1 = kotaco1.ToString & monst2_1 & monst4_1 & "^"
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1 & "× " & monst4_1
            End Select
            Select Case kotaco2
                Case Is < -1
                    monst2 = "(" & kotaco2.ToString & monst2_1 & monst4_1 & ")"
                    monst3_1 = "Í-#1/" & (-1 * kotaco2).ToString & monst2_1 & monst4_1 & "#Ì"
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1 & "× " & monst4_1
                Case -1
                    monst2 = "(" & "-" & monst2_1 & monst4_1 & ")"
                    monst3_1 = "Í-#1/" & monst2_1 & monst4_1 & "#Ì"
                    monst5_1 = monst2_1 & "× " & monst4_1
                Case 1
                    monst2 = monst2_1 & monst4_1
                    monst3_1 = "#1/" & monst2_1 & monst4_1 & "#"
                    monst5_1 = monst2_1 & "× " & monst4_1
                Case Is > 1
                    monst2 = kotaco2.ToString & monst2_1 & monst4_1
                    monst3_1 = "#1/" & kotaco2.ToString & monst2_1 & monst4_1 & "#"
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1 & "× " & monst4_1
            End Select
            monst(I) = monst1 & "÷" & monst2
            ' The answer keeps only the second letter, because xy cancels x and one y from x·y·y.
            Select Case kotaco3
                Case Is < -1
                    mkota(I) = kotaco3.ToString & monst4_1
                Case -1
                    mkota(I) = "-" & monst4_1
                Case 1
                    mkota(I) = monst4_1
                Case Is > 1
                    mkota(I) = kotaco3.ToString & monst4_1
            End Select
            stkota(I) = monst1 & "×" & monst3_1
            If kotaco1 * kotaco2 < 0 Then
                stkota(I + 10) = "-#" & monst3 & "/" & monst5_1 & "#"
            Else
                stkota(I + 10) = "#" & monst3 & "/" & monst5_1 & "#"
            End If
            stkota(I + 20) = mkota(I)

        Next
        Gyou2(0, 0, monst(0), 15)
        For I As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 25)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 25)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Exercises with fractional coefficients: (k1/k6)·xy ÷ (k2/k5)·y = (k3/k4)·x, with every
    ''' fraction reduced. Example: -4/6 reduces to -2/3, and the answer 3/4 times it gives -6/12,
    ''' which reduces to -1/2. The problem is therefore "-#1/2#xy÷Í-#2/3#yÌ" with the answer
    ''' "#3/4#x".
    ''' </summary>
    Public Sub Mon3()
        syoki()

        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i1, i2, i3, i5 As Integer
        Dim kotaco1 As Integer
        Dim kotaco2 As Integer
        Dim kotaco3 As Integer
        Dim kotaco4 As Integer
        Dim kotaco5 As Integer
        Dim kotaco6 As Integer
        Dim monst1 As String
        Dim monst1_1 As String
        Dim monst1_2 As String
        Dim monst2 As String
        Dim monst2_1 As String
        Dim monst3 As String
        Dim monst3_1 As String
        Dim monst4 As String
        Dim monst4_1 As String
        Dim monst5_1 As String
        For I As Integer = 1 To 10
            monst1 = ""
            monst2 = ""
            monst3 = ""
            monst3_1 = ""
            monst2_1 = ""
            monst4 = ""
            monst4_1 = ""
            monst5_1 = ""
            monst1_1 = ""
            monst1_2 = ""

            Dim moji As Integer
            moji = rnd.Next(0, 9)
            Select Case moji
                Case 0 To 7
                    monst2_1 = "x"
                    monst4_1 = "y"
                Case 8
                    monst2_1 = "a"
                    monst4_1 = "b"
            End Select
            ' The divisor fraction's sign lives only in its numerator, kotaco2. The denominator,
            ' kotaco5, is always 1 to 9 and positive.
            kotaco2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco2 = -1 * kotaco2
            End If
            kotaco5 = rnd.Next(1, 10)
            i1 = kotaco2
            i2 = kotaco5
            i3 = 1
            ' i3 ends as the largest i5 dividing both values. Since both magnitudes are at most 9,
            ' checking up to 10 finds their full greatest common divisor, and i3 is 1 at minimum.
            ' A negative i1 still gives remainder 0 when divisible.
            For i5 = 1 To 10
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            ' "/" divides as floating point and the result is stored back into an Integer. The
            ' value is exact because i3 divides both.
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco2 = i1
            kotaco5 = i2
            ' The answer fraction kotaco3/kotaco4 is drawn and reduced the same way, with the sign
            ' again in the numerator.
            kotaco3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco3 = -1 * kotaco3
            End If
            kotaco4 = rnd.Next(1, 10)
            i1 = kotaco3
            i2 = kotaco4
            i3 = 1
            For i5 = 1 To 10
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco3 = i1
            kotaco4 = i2
            ' The dividend is the divisor times the answer, so the division returns
            ' kotaco3/kotaco4. The product can reach 81 in magnitude, so the divisor search runs
            ' to 100. Example: -2·3 over 3·4 is -6/12, i3 becomes 6, and the result is -1/2.
            i1 = kotaco2 * kotaco3
            i2 = kotaco5 * kotaco4
            i3 = 1
            For i5 = 1 To 100
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco1 = i1
            kotaco6 = i2
            ' A denominator of 1 means a whole coefficient. An empty monst1_1 then tells the step
            ' builder that the dividend adds no denominator factor.
            If kotaco6 = 1 Then
                Select Case kotaco1
                    Case Is < -1
                        monst1 = kotaco1.ToString & monst2_1 & monst4_1
                        monst3 = (-1 * kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1
                    Case -1
                        monst1 = "-" & monst2_1 & monst4_1
                        monst3 = monst2_1 & "× " & monst4_1
                    Case 1
                        monst1 = monst2_1 & monst4_1
                        monst3 = monst2_1 & "× " & monst4_1
                    Case Is > 1
                        monst1 = kotaco1.ToString & monst2_1 & monst4_1
                        monst3 = kotaco1.ToString & "× " & monst2_1 & "× " & monst4_1
                End Select
                monst1_1 = ""
            Else
                ' Otherwise the sign goes before the "#…/…#" fraction, and monst1_1 keeps the
                ' denominator for the step-2 denominator. A numerator of 1 is dropped from monst3,
                ' so -1/2 gives "x× y".
                If kotaco1 < 0 Then
                    monst1 = "-#" & Math.Abs(kotaco1).ToString & "/" & kotaco6.ToString & "#" & monst2_1 & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1
                    monst1_1 = kotaco6.ToString
                    If Math.Abs(kotaco1) = 1 Then monst3 = monst2_1 & "× " & monst4_1
                Else
                    monst1 = "#" & Math.Abs(kotaco1).ToString & "/" & kotaco6.ToString & "#" & monst2_1 & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1

                    monst1_1 = kotaco6.ToString
                    If Math.Abs(kotaco1) = 1 Then monst3 = monst2_1 & "× " & monst4_1
                End If
            End If
            ' A whole divisor leaves monst1_2 empty, so no extra factor joins the step-2
            ' numerator.
            If kotaco5 = 1 Then
                Select Case kotaco2
                    Case Is < -1
                        monst2 = "(" & kotaco2.ToString & monst4_1 & ")"
                        monst3_1 = "Í-#1/" & Math.Abs(kotaco2).ToString & monst4_1 & "#Ì"
                        monst1_2 = ""
                        monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst4_1
                    Case -1
                        monst2 = "(-" & monst4_1 & ")"
                        monst3_1 = "Í-#1/" & monst4_1 & "#Ì"
                        monst1_2 = ""
                        monst5_1 = monst4_1
                    Case 1
                        monst2 = monst4_1
                        monst3_1 = "#1/" & monst4_1 & "#"
                        monst1_2 = ""
                        monst5_1 = monst4_1
                    Case Is > 1
                        monst2 = kotaco2.ToString & monst4_1
                        monst3_1 = "#1/" & Math.Abs(kotaco2).ToString & monst4_1 & "#"
                        monst1_2 = ""
                        monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst4_1
                End Select
            Else
                ' Dividing by a/b multiplies by b/a, so monst3_1 swaps the numbers, with the
                ' letter ending up in the denominator. monst1_2 keeps the divisor's denominator,
                ' which moves into the step-2 numerator. Example: -2/3 gives "Í-#3/2y#Ì" with
                ' monst1_2 = "3" and monst5_1 = "2× y".
                If kotaco2 < 0 Then
                    monst2 = "Í-#" & Math.Abs(kotaco2).ToString & "/" & kotaco5.ToString & "#" & monst4_1 & "Ì"
                    monst3_1 = "Í-#" & kotaco5.ToString & "/" & Math.Abs(kotaco2).ToString & monst4_1 & "#Ì"
                    monst1_2 = kotaco5.ToString
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst4_1
                    If Math.Abs(kotaco2) = 1 Then
                        monst5_1 = monst4_1
                        monst3_1 = "Í-#" & kotaco5.ToString & "/" & monst4_1 & "#Ì"
                    End If
                Else
                    monst2 = "#" & Math.Abs(kotaco2).ToString & "/" & kotaco5.ToString & "#" & monst4_1
                    monst3_1 = "#" & kotaco5.ToString & "/" & Math.Abs(kotaco2).ToString & monst4_1 & "#"
                    monst1_2 = kotaco5.ToString
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst4_1
                    If Math.Abs(kotaco2) = 1 Then
                        monst5_1 = monst4_1
                        monst3_1 = "#" & kotaco5.ToString & "/" & monst4_1 & "#"
                    End If
                End If
            End If
            monst(I) = monst1 & "÷" & monst2
            ' The answer carries the first letter, since xy ÷ y leaves x. It is shown as a
            ' fraction only when the reduced denominator kotaco4 is not 1.
            If kotaco4 = 1 Then
                Select Case kotaco3
                    Case Is < -1
                        mkota(I) = kotaco3.ToString & monst2_1
                    Case -1
                        mkota(I) = "-" & monst2_1
                    Case 1
                        mkota(I) = monst2_1
                    Case Is > 1
                        mkota(I) = kotaco3.ToString & monst2_1
                End Select
            Else
                If kotaco3 < 0 Then
                    mkota(I) = "-#" & Math.Abs(kotaco3).ToString & "/" & kotaco4.ToString & "#" & monst2_1
                Else
                    mkota(I) = "#" & Math.Abs(kotaco3).ToString & "/" & kotaco4.ToString & "#" & monst2_1
                End If
            End If
            stkota(I) = monst1 & "×" & monst3_1
            ' The four branches cover whether the divisor and the dividend each contributed a
            ' denominator. The sign rule is the same as in Mon1. Continuing the example, -1·-2 > 0
            ' gives "#x× y× 3/2× 2× y#", which equals 3x/4.
            If kotaco1 * kotaco2 < 0 Then
                If monst1_2 = "" Then
                    If monst1_1 = "" Then
                        stkota(I + 10) = "-#" & monst3 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "-#" & monst3 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                Else
                    If monst1_1 = "" Then
                        stkota(I + 10) = "-#" & monst3 & "× " & monst1_2 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "-#" & monst3 & "× " & monst1_2 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                End If

            Else
                If monst1_2 = "" Then
                    If monst1_1 = "" Then
                        stkota(I + 10) = "#" & monst3 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "#" & monst3 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                Else
                    If monst1_1 = "" Then
                        stkota(I + 10) = "#" & monst3 & "× " & monst1_2 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "#" & monst3 & "× " & monst1_2 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                End If

            End If
            stkota(I + 20) = mkota(I)

        Next
        ' The last Gyou2 argument is 15 here, where Mon1 and Mon2 pass 25. Row positions are
        ' unchanged.
        Gyou2(0, 0, monst(0), 15)
        For I As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 15)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 15)
            End If
        Next
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Same steps as Mon3, but the divisor is built on the first letter and the answer on the
    ''' second: (k1/k6)·xy ÷ (k2/k5)·x = (k3/k4)·y.
    ''' </summary>
    Sub mon4()
        syoki()
        miti(1) = 1
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の計算をしなさい。"

        Dim i1, i2, i3, i5 As Integer
        Dim kotaco1 As Integer
        Dim kotaco2 As Integer
        Dim kotaco3 As Integer
        Dim kotaco4 As Integer
        Dim kotaco5 As Integer
        Dim kotaco6 As Integer
        Dim monst1 As String
        Dim monst1_1 As String
        Dim monst1_2 As String
        Dim monst2 As String
        Dim monst2_1 As String
        Dim monst3 As String
        Dim monst3_1 As String
        Dim monst4 As String
        Dim monst4_1 As String
        Dim monst5_1 As String
        For I As Integer = 1 To 10
            monst1 = ""
            monst2 = ""
            monst3 = ""
            monst3_1 = ""
            monst2_1 = ""
            monst4 = ""
            monst4_1 = ""
            monst5_1 = ""
            monst1_1 = ""
            monst1_2 = ""

            Dim moji As Integer
            moji = rnd.Next(0, 9)
            Select Case moji
                Case 0 To 7
                    monst2_1 = "x"
                    monst4_1 = "y"
                Case 8
                    monst2_1 = "a"
                    monst4_1 = "b"
            End Select
            kotaco2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco2 = -1 * kotaco2
            End If
            kotaco5 = rnd.Next(1, 10)
            i1 = kotaco2
            i2 = kotaco5
            i3 = 1
            For i5 = 1 To 10
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco2 = i1
            kotaco5 = i2
            kotaco3 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kotaco3 = -1 * kotaco3
            End If
            kotaco4 = rnd.Next(1, 10)
            i1 = kotaco3
            i2 = kotaco4
            i3 = 1
            For i5 = 1 To 10
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco3 = i1
            kotaco4 = i2
            i1 = kotaco2 * kotaco3
            i2 = kotaco5 * kotaco4
            i3 = 1
            For i5 = 1 To 100
                If i1 Mod i5 = 0 And i2 Mod i5 = 0 Then
                    i3 = i5
                End If
            Next
            i1 = i1 / i3
            i2 = i2 / i3
            kotaco1 = i1
            kotaco6 = i2
            If kotaco6 = 1 Then
                Select Case kotaco1
                    Case Is < -1
                        monst1 = kotaco1.ToString & monst2_1 & monst4_1
                        monst3 = (-1 * kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1
                    Case -1
                        monst1 = "-" & monst2_1 & monst4_1
                        monst3 = monst2_1 & "× " & monst4_1
                    Case 1
                        monst1 = monst2_1 & monst4_1
                        monst3 = monst2_1 & "× " & monst4_1
                    Case Is > 1
                        monst1 = kotaco1.ToString & monst2_1 & monst4_1
                        monst3 = kotaco1.ToString & "× " & monst2_1 & "× " & monst4_1
                End Select
                monst1_1 = ""
            Else
                If kotaco1 < 0 Then
                    monst1 = "-#" & Math.Abs(kotaco1).ToString & "/" & kotaco6.ToString & "#" & monst2_1 & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1
                    monst1_1 = kotaco6.ToString
                    If Math.Abs(kotaco1) = 1 Then monst3 = monst2_1 & "× " & monst4_1
                Else
                    monst1 = "#" & Math.Abs(kotaco1).ToString & "/" & kotaco6.ToString & "#" & monst2_1 & monst4_1
                    monst3 = Math.Abs(kotaco1).ToString & "× " & monst2_1 & "× " & monst4_1

                    monst1_1 = kotaco6.ToString
                    If Math.Abs(kotaco1) = 1 Then monst3 = monst2_1 & "× " & monst4_1
                End If
            End If
            ' The divisor strings here use monst2_1, so the letter that cancels is x rather than
            ' y.
            If kotaco5 = 1 Then
                Select Case kotaco2
                    Case Is < -1
                        monst2 = "(" & kotaco2.ToString & monst2_1 & ")"
                        monst3_1 = "Í-#1/" & Math.Abs(kotaco2).ToString & monst2_1 & "#Ì"
                        monst1_2 = ""
                        monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1
                    Case -1
                        monst2 = "(-" & monst2_1 & ")"
                        monst3_1 = "Í-#1/" & monst2_1 & "#Ì"
                        monst1_2 = ""
                        monst5_1 = monst2_1
                    Case 1
                        monst2 = monst2_1
                        monst3_1 = "#1/" & monst2_1 & "#"
                        monst1_2 = ""
                        monst5_1 = monst2_1
                    Case Is > 1
                        monst2 = kotaco2.ToString & monst2_1
                        monst3_1 = "#1/" & Math.Abs(kotaco2).ToString & monst2_1 & "#"
                        monst1_2 = ""
                        monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1
                End Select
            Else
                ' As in Mon3, the reciprocal swaps the numbers and monst1_2 carries the divisor's
                ' denominator into the step-2 numerator. A magnitude of 1 drops the digit from
                ' both the reciprocal and monst5_1.
                If kotaco2 < 0 Then
                    monst2 = "Í-#" & Math.Abs(kotaco2).ToString & "/" & kotaco5.ToString & "#" & monst2_1 & "Ì"
                    monst3_1 = "Í-#" & kotaco5.ToString & "/" & Math.Abs(kotaco2).ToString & monst2_1 & "#Ì"
                    monst1_2 = kotaco5.ToString
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1
                    If Math.Abs(kotaco2) = 1 Then
                        monst5_1 = monst2_1
                        monst3_1 = "Í-#" & kotaco5.ToString & "/" & monst2_1 & "#Ì"
                    End If
                Else
                    monst2 = "#" & Math.Abs(kotaco2).ToString & "/" & kotaco5.ToString & "#" & monst2_1
                    monst3_1 = "#" & kotaco5.ToString & "/" & Math.Abs(kotaco2).ToString & monst2_1 & "#"
                    monst1_2 = kotaco5.ToString
                    monst5_1 = Math.Abs(kotaco2).ToString & "× " & monst2_1
                    If Math.Abs(kotaco2) = 1 Then
                        monst5_1 = monst2_1
                        monst3_1 = "#" & kotaco5.ToString & "/" & monst2_1 & "#"
                    End If
                End If
            End If
            monst(I) = monst1 & "÷" & monst2
            ' The answer carries the second letter, since xy ÷ x leaves y.
            If kotaco4 = 1 Then
                Select Case kotaco3
                    Case Is < -1
                        mkota(I) = kotaco3.ToString & monst4_1
                    Case -1
                        mkota(I) = "-" & monst4_1
                    Case 1
                        mkota(I) = monst4_1
                    Case Is > 1
                        mkota(I) = kotaco3.ToString & monst4_1
                End Select
            Else
                If kotaco3 < 0 Then
                    mkota(I) = "-#" & Math.Abs(kotaco3).ToString & "/" & kotaco4.ToString & "#" & monst4_1
                Else
                    mkota(I) = "#" & Math.Abs(kotaco3).ToString & "/" & kotaco4.ToString & "#" & monst4_1
                End If
            End If
            stkota(I) = monst1 & "×" & monst3_1
            ' The sign and the optional factors monst1_2 (numerator) and monst1_1 (denominator)
            ' combine exactly as in Mon3.
            If kotaco1 * kotaco2 < 0 Then
                If monst1_2 = "" Then
                    If monst1_1 = "" Then
                        stkota(I + 10) = "-#" & monst3 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "-#" & monst3 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                Else
                    If monst1_1 = "" Then
                        stkota(I + 10) = "-#" & monst3 & "× " & monst1_2 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "-#" & monst3 & "× " & monst1_2 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                End If

            Else
                If monst1_2 = "" Then
                    If monst1_1 = "" Then
                        stkota(I + 10) = "#" & monst3 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "#" & monst3 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                Else
                    If monst1_1 = "" Then
                        stkota(I + 10) = "#" & monst3 & "× " & monst1_2 & "/" & monst5_1 & "#"
                    Else
                        stkota(I + 10) = "#" & monst3 & "× " & monst1_2 & "/" & monst1_1 & "× " & monst5_1 & "#"
                    End If
                End If

            End If
            stkota(I + 20) = mkota(I)

        Next
        ' The heading and rows are drawn in the same positions as in the other generators, with
        ' the last Gyou2 argument set to 15.
        Gyou2(0, 0, monst(0), 15)
        For I As Integer = 1 To 10
            If RadioButton5.Checked = True Then
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I) & "=" & mkota(I), 15)
            Else
                Gyou2(0, 55 * (I - 1) + 55, "(" & I.ToString & ") " & monst(I), 15)
            End If
        Next
        ' The PictureBox is only updated after all ten rows are in img.
        PictureBox1.Image = img
    End Sub

End Class
