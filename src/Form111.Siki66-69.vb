' Generates random exercises of the form term ÷ term × term, where each term is a fractional
' coefficient times letters, and each routine fixes which letters go on which term. A routine
' calls syoki, sets miti(1) and the fixed prompt in monst(0), and picks a letter set. It then
' draws signed coefficients until the reduced overall coefficient has a numerator and denominator
' below 100 in size. Each term's coefficient is reduced and written in a markup where #p/q# is a
' fraction and a negative fractional term is wrapped in Í and Ì. One of four term orders goes to
' monst0, the same order with the divisor replaced by its reciprocal goes to stkota0, and the
' reduced answer goes to mkota0 and stkota1; these are fields declared outside these routines, not
' return values.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Builds A ÷ B × C in one of four orders, with A a coefficient times x y^, B (the divisor) a
    ''' coefficient times x, and C a coefficient times y, so the letter part of the answer is y~.
    ''' </summary>
    Public Sub Siki66()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim ans, bns, cns, dns, ens As Integer
        Dim fns, hns, iji, jns, kns, mns, ai As Integer
        Dim bunsi0, bunsi1, bunsi2, bunmo0 As String
        Dim bunsi3, bunsi4, bunsi5, bunmo1, monst1, monst2 As String
        ' Every string local starts empty, and the shared monst0, mkota0 and stkota0 are cleared
        ' before any term is built.
        bunsi0 = ""
        bunsi1 = ""
        bunsi2 = ""
        bunmo0 = ""
        bunsi3 = ""
        bunsi4 = ""
        bunsi5 = ""
        bunmo1 = ""
        monst1 = ""
        monst2 = ""
        monst0 = ""
        mkota0 = ""
        stkota0 = ""
        Dim iji1 As Integer
        Dim x, y, z As String
        ' Next(0, 10) returns 0 to 9, so one of the two branches runs on every call and each
        ' letter set is chosen half the time.
        iji1 = rnd.Next(0, 10)
        If iji1 >= 0 And iji1 <= 4 Then
            x = "x"
            y = "y"
            z = "z"
        ElseIf iji1 >= 5 And iji1 <= 9 Then
            x = "a"
            y = "b"
            z = "c"
        End If
        ' Numerators a, b, c come from ±1..±9 and denominators e, f, h from 1..9, so no
        ' coefficient is ever zero and the four Select Case arms below cover every value. The loop
        ' retries until the reduced answer coefficient is small; for example, a=9, c=9, f=9 with
        ' e=h=b=1 gives 729/1 and is redrawn.
        Do
            ans = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ans = (-1) * ans
            End If
            ens = rnd.Next(1, 10)
            bns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bns = (-1) * bns
            End If
            fns = rnd.Next(1, 10)
            cns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cns = (-1) * cns
            End If
            hns = rnd.Next(1, 10)
            ' Dividing by B multiplies by f/b, so the answer coefficient is (a/e)·(f/b)·(c/h),
            ' that is a·c·f over e·h·b; each product is at most 9·9·9 = 729 in size.
            jns = ans * cns * fns
            kns = ens * hns * bns
            mns = 1
            ' Trying every divisor up to 1000 leaves mns at the greatest common divisor, because
            ' neither product exceeds 729; Mod of a negative value is still 0 when the division is
            ' even.
            For ai = 1 To 1000
                If jns Mod ai = 0 And kns Mod ai = 0 Then
                    mns = ai
                End If
            Next
            ' mns divides both values evenly, so the Double produced by / converts back to the
            ' Integer without losing anything; these reduced values are used only by the exit
            ' test.
            jns = jns / mns
            kns = kns / mns
        Loop Until Math.Abs(jns) < 100 And Math.Abs(kns) < 100
        ' The accepted draw is still in ans through hns. Each term's fraction is now reduced on
        ' its own, and divisors up to 10 are enough because both parts are at most 9; for example,
        ' -6/4 becomes -3/2.
        jns = ans
        kns = ens
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        ans = jns / mns
        ens = kns / mns
        ' With a denominator of 1 the coefficient prints as an integer: 1 is dropped, -1 leaves
        ' only the minus, and other negatives are put in parentheses. Otherwise the fraction is
        ' written as #|a|/e# followed by the letters.
        If ens = 1 Then
            Select Case ans
                Case Is < -1
                    bunsi0 = "(" + ans.ToString + x + y + "^)"
                Case -1
                    bunsi0 = "(-" + x + y + "^)"
                Case 1
                    bunsi0 = x + y + "^"
                Case Is > 1
                    bunsi0 = ans.ToString + x + y + "^"
            End Select
        Else
            ' For a negative fraction the minus goes in front of the # markers and the absolute
            ' value goes inside; for a=-3, e=4 with x, y this gives Í-#3/4#xy^Ì.
            If ans < 0 Then
                bunsi0 = "Í-#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y + "^Ì"
            Else
                bunsi0 = "#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y + "^"
            End If
        End If
        ' The divisor B is reduced the same way; its sign stays on the numerator bns because fns
        ' is positive.
        jns = bns
        kns = fns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        bns = jns / mns
        fns = kns / mns
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi1 = "(" + bns.ToString + x + ")"
                Case -1
                    bunsi1 = "(-" + x + ")"
                Case 1
                    bunsi1 = x
                Case Is > 1
                    bunsi1 = bns.ToString + x
            End Select
        Else
            If bns < 0 Then
                bunsi1 = "Í-#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x + "Ì"
            Else
                bunsi1 = "#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x
            End If
        End If
        ' bunsi4 is the reciprocal of B, f over b·x, and appears only in stkota0. For b=2, f=3 it
        ' is #3/2x#; for b=-2, f=1 it is Í-#1/2x#Ì.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi4 = "Í-#1/" + (-1 * bns).ToString + x + "#Ì"
                Case -1
                    bunsi4 = "Í-#1/" + x + "#Ì"
                Case 1
                    bunsi4 = "#1/" + x + "#"
                Case Is > 1
                    bunsi4 = "#1/" + bns.ToString + x + "#"
            End Select
        Else
            If bns < 0 Then
                bunsi4 = "Í-#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + "#Ì"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "Í-#" + fns.ToString + "/" + x + "#Ì"
                End If
            Else
                bunsi4 = "#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + "#"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "#" + fns.ToString + "/" + x + "#"
                End If
            End If
        End If
        ' C is reduced the same way and carries the second letter only.
        jns = cns
        kns = hns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        cns = jns / mns
        hns = kns / mns
        If hns = 1 Then
            Select Case cns
                Case Is < -1
                    bunsi3 = "(" + cns.ToString + y + ")"
                Case -1
                    bunsi3 = "(-" + y + ")"
                Case 1
                    bunsi3 = y
                Case Is > 1
                    bunsi3 = cns.ToString + y
            End Select
        Else
            If cns < 0 Then
                bunsi3 = "Í-#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + y + "Ì"
            Else
                bunsi3 = "#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + y
            End If
        End If
        ' Each order puts B as the only divisor, so all four have the same value. stkota0 repeats
        ' monst0 with ÷ B replaced by × bunsi4 in the same position, which keeps the two lines
        ' term-for-term aligned.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = bunsi0 + "÷" + bunsi1 + "×" + bunsi3
                stkota0 = bunsi0 + "×" + bunsi4 + "×" + bunsi3
            Case 1
                monst0 = bunsi0 + "×" + bunsi3 + "÷" + bunsi1
                stkota0 = bunsi0 + "×" + bunsi3 + "×" + bunsi4
            Case 2
                monst0 = bunsi3 + "÷" + bunsi1 + "×" + bunsi0
                stkota0 = bunsi3 + "×" + bunsi4 + "×" + bunsi0
            Case 3
                monst0 = bunsi3 + "×" + bunsi0 + "÷" + bunsi1
                stkota0 = bunsi3 + "×" + bunsi0 + "×" + bunsi4
        End Select
        ' These products come from the individually reduced terms, but their ratio equals the one
        ' the loop accepted, so the reduced answer still stays below 100 in size.
        jns = ans * cns * fns
        kns = ens * hns * bns
        ' Only bns can be negative in kns, and the sign is moved onto the numerator; jns=27 with
        ' kns=-8 becomes -27 over 8.
        If kns < 0 Then
            jns = (-1) * jns
            kns = (-1) * kns
        End If
        mns = 1
        ' The greatest common divisor is found again because reducing each term separately does
        ' not reduce across terms; for example, 6 over 4 becomes 3/2 here.
        For ai = 1 To 1000
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        dns = jns / mns
        iji = kns / mns
        ' iji is positive at this point, so iji = 1 means an integer answer. Unlike the problem
        ' terms, a negative answer gets no parentheses and no Í and Ì, only a leading minus.
        If iji = 1 Then
            Select Case dns
                Case Is < -1
                    monst1 = dns.ToString
                Case -1
                    monst1 = "-"
                Case 1
                    monst1 = ""
                Case Is > 1
                    monst1 = dns.ToString
            End Select
        Else
            If dns < 0 Then
                monst1 = "-#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            Else
                monst1 = "#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            End If
        End If
        ' Trace: a=-3, e=4, b=2, f=3, c=3, h=1 gives jns = -3·3·3 = -27 and kns = 4·1·2 = 8, so
        ' mkota0 is -#27/8#y~ when the letters are x, y. stkota1 receives the same text and
        ' stkota2 is emptied.
        mkota0 = monst1 + y + "~"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Uses the same steps as Siki66, but A is a coefficient times x y~, the divisor B is a
    ''' coefficient times x y, and C is a coefficient times x, so the answer's letter part is x y^.
    ''' </summary>
    Public Sub Siki67()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim ans, bns, cns, dns, ens As Integer
        Dim fns, hns, iji, jns, kns, mns, ai As Integer
        Dim bunsi0, bunsi1, bunsi2, bunmo0 As String
        Dim bunsi3, bunsi4, bunsi5, bunmo1, monst1, monst2 As String
        bunsi0 = ""
        bunsi1 = ""
        bunsi2 = ""
        bunmo0 = ""
        bunsi3 = ""
        bunsi4 = ""
        bunsi5 = ""
        bunmo1 = ""
        monst1 = ""
        monst2 = ""
        monst0 = ""
        mkota0 = ""
        stkota0 = ""
        Dim iji1 As Integer
        Dim x, y, z As String
        iji1 = rnd.Next(0, 10)
        If iji1 >= 0 And iji1 <= 4 Then
            x = "x"
            y = "y"
            z = "z"
        ElseIf iji1 >= 5 And iji1 <= 9 Then
            x = "a"
            y = "b"
            z = "c"
        End If
        Do
            ans = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ans = (-1) * ans
            End If
            ens = rnd.Next(1, 10)
            bns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bns = (-1) * bns
            End If
            fns = rnd.Next(1, 10)
            cns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cns = (-1) * cns
            End If
            hns = rnd.Next(1, 10)
            ' The coefficient formula is unchanged, a·c·f over e·h·b, because B is still the
            ' divisor and C is still the multiplied term.
            jns = ans * cns * fns
            kns = ens * hns * bns
            mns = 1
            For ai = 1 To 1000
                If jns Mod ai = 0 And kns Mod ai = 0 Then
                    mns = ai
                End If
            Next
            jns = jns / mns
            kns = kns / mns
        Loop Until Math.Abs(jns) < 100 And Math.Abs(kns) < 100
        jns = ans
        kns = ens
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        ans = jns / mns
        ens = kns / mns

        ' A negative integer coefficient other than -1 is placed in parentheses together with the
        ' letters and the ~ marker, for example (-4xy~).
        If ens = 1 Then
            Select Case ans
                Case Is < -1
                    bunsi0 = "(" + ans.ToString + x + y + "~)"
                Case -1
                    bunsi0 = "(-" + x + y + "~)"
                Case 1
                    bunsi0 = x + y + "~"
                Case Is > 1
                    bunsi0 = ans.ToString + x + y + "~"
            End Select
        Else
            If ans < 0 Then
                bunsi0 = "Í-#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y + "~Ì"
            Else
                bunsi0 = "#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y + "~"
            End If
        End If
        jns = bns
        kns = fns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        bns = jns / mns
        fns = kns / mns
        ' The divisor here carries both letters, and a negative fraction is written as
        ' Í-#|b|/f#xyÌ.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi1 = "(" + bns.ToString + x + y + ")"
                Case -1
                    bunsi1 = "(-" + x + y + ")"
                Case 1
                    bunsi1 = x + y
                Case Is > 1
                    bunsi1 = bns.ToString + x + y
            End Select
        Else
            If bns < 0 Then
                bunsi1 = "Í-#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x + y + "Ì"
            Else
                bunsi1 = "#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x + y
            End If
        End If
        ' Both letters go into the reciprocal's denominator; for b=-3, f=2 this gives Í-#2/3xy#Ì,
        ' and for |b| = 1 the numeral is dropped, as in #2/xy#.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi4 = "Í-#1/" + (-1 * bns).ToString + x + y + "#Ì"
                Case -1
                    bunsi4 = "Í-#1/" + x + y + "#Ì"
                Case 1
                    bunsi4 = "#1/" + x + y + "#"
                Case Is > 1
                    bunsi4 = "#1/" + bns.ToString + x + y + "#"
            End Select
        Else
            If bns < 0 Then
                bunsi4 = "Í-#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + y + "#Ì"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "Í-#" + fns.ToString + "/" + x + y + "#Ì"
                End If
            Else
                bunsi4 = "#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + y + "#"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "#" + fns.ToString + "/" + x + y + "#"
                End If
            End If
        End If
        jns = cns
        kns = hns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        cns = jns / mns
        hns = kns / mns
        If hns = 1 Then
            Select Case cns
                Case Is < -1
                    bunsi3 = "(" + cns.ToString + x + ")"
                Case -1
                    bunsi3 = "(-" + x + ")"
                Case 1
                    bunsi3 = x
                Case Is > 1
                    bunsi3 = cns.ToString + x
            End Select
        Else
            If cns < 0 Then
                bunsi3 = "Í-#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + x + "Ì"
            Else
                bunsi3 = "#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + x
            End If
        End If
        ' As before, ÷ B in monst0 becomes × bunsi4 in stkota0 at the same position, so the two
        ' lines differ only in that operator and operand.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = bunsi0 + "÷" + bunsi1 + "×" + bunsi3
                stkota0 = bunsi0 + "×" + bunsi4 + "×" + bunsi3
            Case 1
                monst0 = bunsi0 + "×" + bunsi3 + "÷" + bunsi1
                stkota0 = bunsi0 + "×" + bunsi3 + "×" + bunsi4
            Case 2
                monst0 = bunsi3 + "÷" + bunsi1 + "×" + bunsi0
                stkota0 = bunsi3 + "×" + bunsi4 + "×" + bunsi0
            Case 3
                monst0 = bunsi3 + "×" + bunsi0 + "÷" + bunsi1
                stkota0 = bunsi3 + "×" + bunsi0 + "×" + bunsi4
        End Select
        ' For a=2, e=1, b=-3, f=2, c=1, h=1 this gives jns = 4 and kns = -3; after the sign flip
        ' and reduction, the answer coefficient is -#4/3#.
        jns = ans * cns * fns
        kns = ens * hns * bns
        If kns < 0 Then
            jns = (-1) * jns
            kns = (-1) * kns
        End If
        mns = 1
        For ai = 1 To 1000
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        dns = jns / mns
        iji = kns / mns
        If iji = 1 Then
            Select Case dns
                Case Is < -1
                    monst1 = dns.ToString
                Case -1
                    monst1 = "-"
                Case 1
                    monst1 = ""
                Case Is > 1
                    monst1 = dns.ToString
            End Select
        Else
            If dns < 0 Then
                monst1 = "-#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            Else
                monst1 = "#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            End If
        End If
        ' The answer's letters are x, then y with the ^ marker, written after the coefficient
        ' text; an answer coefficient of exactly 1 contributes nothing, which leaves just the
        ' letters.
        mkota0 = monst1 + x + y + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Here the divisor is the x y term C (bunsi3) rather than bunsi1, so the answer coefficient is
    ''' (a/e)·(b/f)·(h/c). A is a coefficient times x^ y and B is a coefficient times y, which makes
    ''' the answer's letter part plain x y.
    ''' </summary>
    Public Sub Siki68()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim ans, bns, cns, dns, ens As Integer
        Dim fns, hns, iji, jns, kns, mns, ai As Integer
        Dim bunsi0, bunsi1, bunsi2, bunmo0 As String
        Dim bunsi3, bunsi4, bunsi5, bunmo1, monst1, monst2 As String
        bunsi0 = ""
        bunsi1 = ""
        bunsi2 = ""
        bunmo0 = ""
        bunsi3 = ""
        bunsi4 = ""
        bunsi5 = ""
        bunmo1 = ""
        monst1 = ""
        monst2 = ""
        monst0 = ""
        mkota0 = ""
        stkota0 = ""
        Dim iji1 As Integer
        Dim x, y, z As String
        iji1 = rnd.Next(0, 10)
        If iji1 >= 0 And iji1 <= 4 Then
            x = "x"
            y = "y"
            z = "z"
        ElseIf iji1 >= 5 And iji1 <= 9 Then
            x = "a"
            y = "b"
            z = "c"
        End If
        Do
            ans = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ans = (-1) * ans
            End If
            ens = rnd.Next(1, 10)
            bns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bns = (-1) * bns
            End If
            fns = rnd.Next(1, 10)
            cns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cns = (-1) * cns
            End If
            hns = rnd.Next(1, 10)
            ' The products follow the changed divisor: a·b·h over e·f·c. The final computation
            ' repeats this same pairing, so the exit test and the answer agree.
            jns = ans * bns * hns
            kns = ens * fns * cns
            mns = 1
            For ai = 1 To 1000
                If jns Mod ai = 0 And kns Mod ai = 0 Then
                    mns = ai
                End If
            Next
            jns = jns / mns
            kns = kns / mns
        Loop Until Math.Abs(jns) < 100 And Math.Abs(kns) < 100
        jns = ans
        kns = ens
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        ans = jns / mns
        ens = kns / mns
        ' In A the ^ marker sits between the two letters, for example 3x^y or Í-#3/4#x^yÌ.
        If ens = 1 Then
            Select Case ans
                Case Is < -1
                    bunsi0 = "(" + ans.ToString + x + "^" + y + ")"
                Case -1
                    bunsi0 = "(-" + x + "^" + y + ")"
                Case 1
                    bunsi0 = x + "^" + y
                Case Is > 1
                    bunsi0 = ans.ToString + x + "^" + y
            End Select
        Else
            If ans < 0 Then
                bunsi0 = "Í-#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + "^" + y + "Ì"
            Else
                bunsi0 = "#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + "^" + y
            End If
        End If
        jns = bns
        kns = fns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        bns = jns / mns
        fns = kns / mns
        ' B is only multiplied in this routine, so it gets no reciprocal text and bunsi4 stays
        ' empty.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi1 = "(" + bns.ToString + y + ")"
                Case -1
                    bunsi1 = "(-" + y + ")"
                Case 1
                    bunsi1 = y
                Case Is > 1
                    bunsi1 = bns.ToString + y
            End Select
        Else
            If bns < 0 Then
                bunsi1 = "Í-#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + y + "Ì"
            Else
                bunsi1 = "#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + y
            End If
        End If
        jns = cns
        kns = hns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        cns = jns / mns
        hns = kns / mns
        If hns = 1 Then
            Select Case cns
                Case Is < -1
                    bunsi3 = "(" + cns.ToString + x + y + ")"
                Case -1
                    bunsi3 = "(-" + x + y + ")"
                Case 1
                    bunsi3 = x + y
                Case Is > 1
                    bunsi3 = cns.ToString + x + y
            End Select
        Else
            If cns < 0 Then
                bunsi3 = "Í-#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + x + y + "Ì"
            Else
                bunsi3 = "#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + x + y
            End If
        End If
        ' bunsi5 is the reciprocal of C, h over c·x y, and is used only in stkota0; for c=4, h=3
        ' it is #3/4xy#.
        If hns = 1 Then
            Select Case cns
                Case Is < -1
                    bunsi5 = "Í-#1/" + (-1 * cns).ToString + x + y + "#Ì"
                Case -1
                    bunsi5 = "Í-#1/" + x + y + "#Ì"
                Case 1
                    bunsi5 = "#1/" + x + y + "#"
                Case Is > 1
                    bunsi5 = "#1/" + cns.ToString + x + y + "#"
            End Select
        Else
            If cns < 0 Then
                bunsi5 = "Í-#" + hns.ToString + "/" + Math.Abs(cns).ToString + x + y + "#Ì"
                If Math.Abs(cns) = 1 Then
                    bunsi5 = "Í-#" + hns.ToString + "/" + x + y + "#Ì"
                End If
            Else
                bunsi5 = "#" + hns.ToString + "/" + Math.Abs(cns).ToString + x + y + "#"
                If Math.Abs(cns) = 1 Then
                    bunsi5 = "#" + hns.ToString + "/" + x + y + "#"
                End If
            End If
        End If

        ' The orders now divide by C: A ÷ C × B, A × B ÷ C, B ÷ C × A and B × A ÷ C, each mirrored
        ' in stkota0 with × bunsi5.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = bunsi0 + "÷" + bunsi3 + "×" + bunsi1
                stkota0 = bunsi0 + "×" + bunsi5 + "×" + bunsi1
            Case 1
                monst0 = bunsi0 + "×" + bunsi1 + "÷" + bunsi3
                stkota0 = bunsi0 + "×" + bunsi1 + "×" + bunsi5
            Case 2
                monst0 = bunsi1 + "÷" + bunsi3 + "×" + bunsi0
                stkota0 = bunsi1 + "×" + bunsi5 + "×" + bunsi0
            Case 3
                monst0 = bunsi1 + "×" + bunsi0 + "÷" + bunsi3
                stkota0 = bunsi1 + "×" + bunsi0 + "×" + bunsi5
        End Select
        ' For a=-2, e=1, b=3, f=1, c=-4, h=1 the values are jns = -6 and kns = -4. Both are
        ' flipped to 6 and 4, which reduces to 3/2, so mkota0 reads #3/2#xy.
        jns = ans * bns * hns
        kns = ens * fns * cns
        If kns < 0 Then
            jns = (-1) * jns
            kns = (-1) * kns
        End If
        mns = 1
        For ai = 1 To 1000
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        dns = jns / mns
        iji = kns / mns
        If iji = 1 Then
            Select Case dns
                Case Is < -1
                    monst1 = dns.ToString
                Case -1
                    monst1 = "-"
                Case 1
                    monst1 = ""
                Case Is > 1
                    monst1 = dns.ToString
            End Select
        Else
            If dns < 0 Then
                monst1 = "-#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            Else
                monst1 = "#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            End If
        End If
        ' No marker follows the letters, because x^ y divided by x y times y leaves x y in the
        ' shown scheme.
        mkota0 = monst1 + x + y
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Uses the same steps as Siki66, but A is a coefficient times x y, the divisor B is a
    ''' coefficient times x, and C is a coefficient times y, so the letter part of the answer is y^.
    ''' </summary>
    Public Sub Siki69()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim ans, bns, cns, dns, ens As Integer
        Dim fns, hns, iji, jns, kns, mns, ai As Integer
        Dim bunsi0, bunsi1, bunsi2, bunmo0 As String
        Dim bunsi3, bunsi4, bunsi5, bunmo1, monst1, monst2 As String
        bunsi0 = ""
        bunsi1 = ""
        bunsi2 = ""
        bunmo0 = ""
        bunsi3 = ""
        bunsi4 = ""
        bunsi5 = ""
        bunmo1 = ""
        monst1 = ""
        monst2 = ""
        monst0 = ""
        mkota0 = ""
        stkota0 = ""
        Dim iji1 As Integer
        Dim x, y, z As String
        iji1 = rnd.Next(0, 10)
        If iji1 >= 0 And iji1 <= 4 Then
            x = "x"
            y = "y"
            z = "z"
        ElseIf iji1 >= 5 And iji1 <= 9 Then
            x = "a"
            y = "b"
            z = "c"
        End If
        Do
            ans = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ans = (-1) * ans
            End If
            ens = rnd.Next(1, 10)
            bns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bns = (-1) * bns
            End If
            fns = rnd.Next(1, 10)
            cns = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cns = (-1) * cns
            End If
            hns = rnd.Next(1, 10)
            ' The coefficient is again a·c·f over e·h·b, and its reduced numerator and denominator
            ' must both be below 100 for the draw to stay.
            jns = ans * cns * fns
            kns = ens * hns * bns
            mns = 1
            For ai = 1 To 1000
                If jns Mod ai = 0 And kns Mod ai = 0 Then
                    mns = ai
                End If
            Next
            jns = jns / mns
            kns = kns / mns
        Loop Until Math.Abs(jns) < 100 And Math.Abs(kns) < 100
        jns = ans
        kns = ens
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        ans = jns / mns
        ens = kns / mns
        ' A carries both letters with no marker, so an integer coefficient of 1 leaves just xy or
        ' ab.
        If ens = 1 Then
            Select Case ans
                Case Is < -1
                    bunsi0 = "(" + ans.ToString + x + y + ")"
                Case -1
                    bunsi0 = "(-" + x + y + ")"
                Case 1
                    bunsi0 = x + y
                Case Is > 1
                    bunsi0 = ans.ToString + x + y
            End Select
        Else
            If ans < 0 Then
                bunsi0 = "Í-#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y + "Ì"
            Else
                bunsi0 = "#" + Math.Abs(ans).ToString + "/" + ens.ToString + "#" + x + y
            End If
        End If
        jns = bns
        kns = fns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        bns = jns / mns
        fns = kns / mns
        ' B carries only the first letter; for b=-4, f=6 the reduction gives -2/3, written
        ' Í-#2/3#xÌ.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi1 = "(" + bns.ToString + x + ")"
                Case -1
                    bunsi1 = "(-" + x + ")"
                Case 1
                    bunsi1 = x
                Case Is > 1
                    bunsi1 = bns.ToString + x
            End Select
        Else
            If bns < 0 Then
                bunsi1 = "Í-#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x + "Ì"
            Else
                bunsi1 = "#" + Math.Abs(bns).ToString + "/" + fns.ToString + "#" + x
            End If
        End If
        ' The reciprocal of (b/f)x becomes f over b·x, with the numeral dropped when |b| = 1. Only
        ' a negative reciprocal is wrapped in Í and Ì.
        If fns = 1 Then
            Select Case bns
                Case Is < -1
                    bunsi4 = "Í-#1/" + (-1 * bns).ToString + x + "#Ì"
                Case -1
                    bunsi4 = "Í-#1/" + x + "#Ì"
                Case 1
                    bunsi4 = "#1/" + x + "#"
                Case Is > 1
                    bunsi4 = "#1/" + bns.ToString + x + "#"
            End Select
        Else
            If bns < 0 Then
                bunsi4 = "Í-#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + "#Ì"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "Í-#" + fns.ToString + "/" + x + "#Ì"
                End If
            Else
                bunsi4 = "#" + fns.ToString + "/" + Math.Abs(bns).ToString + x + "#"
                If Math.Abs(bns) = 1 Then
                    bunsi4 = "#" + fns.ToString + "/" + x + "#"
                End If
            End If
        End If
        jns = cns
        kns = hns
        mns = 1
        For ai = 1 To 10
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        cns = jns / mns
        hns = kns / mns
        ' C carries only the second letter, and an h of 1 after reduction prints an integer
        ' coefficient such as (-5y).
        If hns = 1 Then
            Select Case cns
                Case Is < -1
                    bunsi3 = "(" + cns.ToString + y + ")"
                Case -1
                    bunsi3 = "(-" + y + ")"
                Case 1
                    bunsi3 = y
                Case Is > 1
                    bunsi3 = cns.ToString + y
            End Select
        Else
            If cns < 0 Then
                bunsi3 = "Í-#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + y + "Ì"
            Else
                bunsi3 = "#" + Math.Abs(cns).ToString + "/" + hns.ToString + "#" + y
            End If
        End If
        ' Whichever order is chosen, monst0 and stkota0 use the same term order, and only B is
        ' exchanged for bunsi4.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = bunsi0 + "÷" + bunsi1 + "×" + bunsi3
                stkota0 = bunsi0 + "×" + bunsi4 + "×" + bunsi3
            Case 1
                monst0 = bunsi0 + "×" + bunsi3 + "÷" + bunsi1
                stkota0 = bunsi0 + "×" + bunsi3 + "×" + bunsi4
            Case 2
                monst0 = bunsi3 + "÷" + bunsi1 + "×" + bunsi0
                stkota0 = bunsi3 + "×" + bunsi4 + "×" + bunsi0
            Case 3
                monst0 = bunsi3 + "×" + bunsi0 + "÷" + bunsi1
                stkota0 = bunsi3 + "×" + bunsi0 + "×" + bunsi4
        End Select
        ' For a=4, e=3, b=-2, f=1, c=3, h=2 the values are jns = 12 and kns = -12. After the flip
        ' and reduction by 12 this gives dns=-1 and iji=1, so the coefficient text is just -.
        jns = ans * cns * fns
        kns = ens * hns * bns
        If kns < 0 Then
            jns = (-1) * jns
            kns = (-1) * kns
        End If
        mns = 1
        For ai = 1 To 1000
            If jns Mod ai = 0 And kns Mod ai = 0 Then
                mns = ai
            End If
        Next
        dns = jns / mns
        iji = kns / mns
        If iji = 1 Then
            Select Case dns
                Case Is < -1
                    monst1 = dns.ToString
                Case -1
                    monst1 = "-"
                Case 1
                    monst1 = ""
                Case Is > 1
                    monst1 = dns.ToString
            End Select
        Else
            If dns < 0 Then
                monst1 = "-#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            Else
                monst1 = "#" + Math.Abs(dns).ToString + "/" + iji.ToString + "#"
            End If
        End If
        ' With that trace the answer reads -y^, using whichever letter was chosen for y; stkota1
        ' copies it and stkota2 is emptied.
        mkota0 = monst1 + y + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
End Class
