' Builds random exercises in multiplying, dividing and squaring monomials, one exercise per
' method. Each method calls syoki, sets miti(1) and the instruction line monst(0), and picks the
' letters. It then draws signed coefficients from rnd and writes four shared fields: the question
' text to monst0, the answer to mkota0, and the worked steps to stkota0 through stkota2. A later
' call overwrites all of them. In the text, "#n/d#" is a fraction and a letter followed by "^" is
' that letter times itself, so x×x becomes "x^". The markers "Í" and "Ì" wrap some signed fraction
' terms.
Imports System.Windows.Forms.VisualStyles.VisualStyleElement.Window

Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Question: a term with coefficient v0/y0 and the squared letter, times a term with
    ''' coefficient x0/q0 and the second letter, in random order. The answer is the reduced product
    ''' coefficient followed by the squared letter and the second letter.
    ''' </summary>
    Sub Siki26()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, x0, y0, z0, q0, v2, v1, z1 As Integer
        Dim kou As String = ""
        Dim low0 As String = ""
        Dim low1 As String = ""
        Dim low0o, low1o As String
        Dim kou1 As String = ""
        low0o = ""
        low1o = ""
        Dim stl0 As String = ""
        Dim stl1 As String = ""

        ' Values 0–7 pick x and y, 8 picks a and b, and 9 picks ab and c. low0o puts "^" after
        ' every letter, so "ab" squared reads "a^b^" and the answer stays well formed for the
        ' two-letter case.
        Select Case rnd.Next(0, 10) 'かっこなしか、でる文字決定
            Case 0 To 7
                low0 = "x"
                low0o = "x^"
                low1 = "y"
            Case 8
                low0 = "a"
                low0o = "a^"
                low1 = "b"
            Case 9
                low0 = "ab"
                low0o = "a^b^"
                low1 = "c"
        End Select

        '-----ここから最初の項-----
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        ' A drawn 1 becomes -1, so before reduction this coefficient is never 1. That makes -1
        ' twice as likely as any other value.
        If v0 = 1 Then
            v0 = -1
        End If

        y0 = rnd.Next(1, 10)
        'v0とy0約分
        z0 = v0
        z1 = y0
        v1 = 1
        ' Keeps the largest i from 1 to 10 that divides both values. Both magnitudes are at most
        ' 9, so every common divisor is in range and v1 ends as their greatest common divisor. VB
        ' Mod takes the sign of the dividend, but the zero test works for negative z0 too.
        ' Example: -6 and 4 give v1 = 2.
        For i As Integer = 1 To 10
            If z0 Mod i = 0 And z1 Mod i = 0 Then
                v1 = i
            End If
        Next i
        ' Dividing by v1 yields a Double that is stored back into an Integer. v1 divides both
        ' values, so the result is exact: -6/2 = -3 and 4/2 = 2 give the fraction -3/2.
        z0 = z0 / v1
        z1 = z1 / v1
        v0 = z0
        y0 = z1

        Do
            v2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                v2 = -1 * v2
            End If
            x0 = rnd.Next(1, 10)
            'v2とx0約分
            Dim va, vb As Integer
            va = v2
            vb = x0
            v1 = 1
            For i As Integer = 1 To 10
                If va Mod i = 0 And vb Mod i = 0 Then
                    v1 = i
                End If
            Next i
            va = va / v1
            vb = vb / v1
            v2 = va
            x0 = vb
        Loop Until x0 <> 1
        ' A denominator of 1 after reduction means a whole coefficient. kou is the term for the
        ' question. kou1 is the bare coefficient with a trailing "×" for the step line, and it is
        ' empty for 1 so "1×" never appears.
        If y0 = 1 Then '分子だけ
            Select Case v0
                Case Is < -1
                    kou = "(" & v0.ToString & low0o & ")"
                    kou1 = "(" & v0.ToString & ")×"
                Case -1
                    kou = "(-" & low0o & ")"
                    kou1 = "(-1)×"
                Case 1
                    kou = low0o
                    kou1 = ""
                Case Is > 1
                    kou = "(" & v0.ToString & low0o & ")"
                    kou1 = v0.ToString & "×"
            End Select
        Else '分数
            ' The sign is written outside the "#n/d#" fraction, so the numerator uses Math.Abs. A
            ' negative term is wrapped in Í…Ì both in the question term and in the step
            ' coefficient.
            If v0 < 0 Then
                kou = "Í-#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#" & low0o & "Ì"
                kou1 = "Í-#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#Ì×"
            Else
                kou = "Í#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#" & low0o & "Ì"
                kou1 = "#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#×"
            End If
        End If
        '---2つめの項-----
        x0 = rnd.Next(1, 10)
        ' The second term gets a sign and then a denominator q0 from 1 to 9. The pair is reduced
        ' by the same largest-common-divisor loop.
        If rnd.Next(0, 2) < 1 Then
            x0 = -1 * x0
        End If
        q0 = rnd.Next(1, 10)
        'x0とq0約分
        Dim vc, vd As Integer
        vc = x0
        vd = q0
        v1 = 1
        For i As Integer = 1 To 10
            If vc Mod i = 0 And vd Mod i = 0 Then
                v1 = i
            End If
        Next i
        vc = vc / v1
        vd = vd / v1
        x0 = vc
        q0 = vd
        '------
        If q0 = 1 Then
            ' A whole coefficient puts parentheses only around negative terms, and a coefficient
            ' of 1 or -1 shows just the letter or "-letter". stl1 mirrors kou1 for the step line.
            Select Case x0
                Case Is < -1
                    stl0 = "(" & x0.ToString & low1 & ")"
                    stl1 = "(" & x0.ToString & ")×"
                Case -1
                    stl0 = "(-" & low1 & ")"
                    stl1 = "(-1)×"
                Case 1
                    stl0 = low1
                    stl1 = ""
                Case Is > 1
                    stl0 = x0.ToString & low1
                    stl1 = x0.ToString & "×"
            End Select
        Else '分数
            If x0 < 0 Then
                stl0 = "Í-#" & Math.Abs(x0).ToString & "/" & q0.ToString & "#" & low1 & "Ì"
                stl1 = "Í-#" & Math.Abs(x0).ToString & "/" & q0.ToString & "#Ì×"
            Else
                stl0 = "#" & Math.Abs(x0).ToString & "/" & q0.ToString & "#" & low1
                stl1 = "#" & Math.Abs(x0).ToString & "/" & q0.ToString & "#×"
            End If
        End If

        ' A coin flip decides which term comes first. Multiplication commutes, so the answer and
        ' step strings do not depend on the order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = kou & "×" & stl0
        Else
            monst0 = stl0 & "×" & kou
        End If


        '係数の積を約分
        z0 = v0 * x0
        ' The product coefficient is (v0·x0)/(y0·q0). Each factor has magnitude at most 9, so both
        ' parts are at most 81 in magnitude. The loop therefore runs to 100 rather than 10 to
        ' catch every common divisor.
        z1 = y0 * q0
        v1 = 1
        ' Example: v0/y0 = -2/3 and x0/q0 = 3/1 give z0 = -6 and z1 = 3. The largest i dividing
        ' both is 3, which reduces to -2/1, so z1 = 1 and the answer is "-2x^y".
        For i As Integer = 1 To 100
            If z0 Mod i = 0 And z1 Mod i = 0 Then
                v1 = i
            End If
        Next i
        z0 = z0 / v1
        z1 = z1 / v1
        ' When the reduced denominator is 1, the answer is a plain coefficient. A coefficient of
        ' ±1 is shown only as its sign, so "1x^y" never appears. Otherwise it is a "#n/d#"
        ' fraction with the sign in front.
        If z1 = 1 Then
            Select Case z0
                Case Is < -1
                    mkota0 = z0.ToString & low0o & low1
                Case -1
                    mkota0 = "-" & low0o & low1
                Case 1
                    mkota0 = low0o & low1
                Case Is > 1
                    mkota0 = z0.ToString & low0o & low1
            End Select
        Else
            If z0 < 0 Then
                mkota0 = "-#" & Math.Abs(z0).ToString & "/" & z1.ToString & "#" & low0o & low1
            Else
                mkota0 = "#" & Math.Abs(z0).ToString & "/" & z1.ToString & "#" & low0o & low1
            End If
        End If
        '---------------

        stkota0 = kou1 & stl1 & low0o & "×" & low1
        ' stkota0 holds the expanded step, such as "Í-#2/3#Ì×3×x^×y", built from the two
        ' coefficient pieces and the letters. stkota1 repeats the answer, and stkota2 stays empty
        ' because this exercise has no third step.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Division of monomials. The dividend is sv0·x·y and the divisor is v0 times one of the
    ''' letters, so the quotient is v1 times the other letter. The quotient is whole because sv0 is
    ''' built as v0·v1.
    ''' </summary>
    Sub Siki27()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, v1, sv0 As Integer
        Dim putst As String = ""
        Dim putst2 As String = ""
        Dim plus As String = ""
        Dim plus2 As String = ""
        Dim stplus As String = ""
        Dim stplus2 As String = ""
        Dim stkou As String = ""
        ' rnd.Next(0, 9) returns 0 to 8 here. Only x/y or a/b can come up; the two-letter "ab"
        ' case is absent in this method.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                plus = "x"
                plus2 = "y"
            Case 8
                plus = "a"
                plus2 = "b"
        End Select

        '--------
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        v1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v1 = -1 * v1
        End If
        ' Building the dividend coefficient as a product means the division always comes out
        ' whole. For example, v0 = -3 and v1 = 2 give sv0 = -6, and -6xy ÷ (-3y) = 2x.
        sv0 = v0 * v1
        ' The coin flip chooses whether the divisor carries the second letter, leaving the first
        ' letter in the answer, or the first letter, leaving the second letter in the answer. The
        ' two branches differ only in that letter swap.
        If rnd.Next(0, 2) < 1 Then
            Select Case sv0
                Case Is < -1
                    putst = sv0.ToString & plus & plus2
                    stplus = Math.Abs(sv0).ToString & "× " & plus & "× " & plus2
                Case -1
                    putst = "-" & plus & plus2
                    stplus = plus & "× " & plus2
                Case 1
                    putst = plus & plus2
                    stplus = plus & "× " & plus2
                Case Is > 1
                    putst = sv0.ToString & plus & plus2
                    stplus = Math.Abs(sv0).ToString & "× " & plus & "× " & plus2
            End Select

            Select Case v0
                Case Is < -1
                    putst2 = "(" & v0.ToString & plus2 & ")"
                    ' stkou is the reciprocal of the divisor, "#1/…#", used to rewrite the
                    ' division as a multiplication in stkota0. A negative divisor gives a negative
                    ' reciprocal, which is wrapped in Í…Ì.
                    stkou = "Í-#1/" & (-1 * v0).ToString & plus2 & "#Ì"
                    stplus2 = Math.Abs(v0).ToString & "× " & plus2
                Case -1
                    putst2 = "(-" & plus2 & ")"
                    stkou = "Í-#1/" & plus2 & "#Ì"
                    stplus2 = plus2
                Case 1
                    putst2 = plus2
                    stkou = "#1/" & plus2 & "#"
                    stplus2 = plus2
                Case Is > 1
                    putst2 = v0.ToString & plus2
                    stkou = "#1/" & v0.ToString & plus2 & "#"
                    stplus2 = Math.Abs(v0).ToString & "× " & plus2
            End Select
            monst0 = putst & "÷" & putst2

            ' The answer is the coefficient v1 times the letter that did not cancel. A coefficient
            ' of ±1 collapses to the bare letter or "-letter".
            Select Case v1
                Case Is < -1
                    mkota0 = v1.ToString & plus
                Case -1
                    mkota0 = "-" & plus
                Case 1
                    mkota0 = plus
                Case Is > 1
                    mkota0 = v1.ToString & plus
            End Select

            stkota0 = putst & "×" & stkou
            ' sv0·v0 equals v0²·v1, so this test is negative exactly when v1 < 0. The fraction
            ' step then gets a leading "-", and its parts are magnitudes such as "6× x× y/3× y".
            If sv0 * v0 < 0 Then
                stkota1 = "-#" & stplus & "/" & stplus2 & "#"
            Else
                stkota1 = "#" & stplus & "/" & stplus2 & "#"
            End If
            stkota2 = mkota0
        Else
            ' This branch is the same as the one above with the letters swapped. The divisor uses
            ' the first letter, so the second letter is left in the answer.
            Select Case sv0
                Case Is < -1
                    putst = sv0.ToString & plus & plus2
                    stplus = Math.Abs(sv0).ToString & "× " & plus & "× " & plus2
                Case -1
                    putst = "-" & plus & plus2
                    stplus = plus & "× " & plus2
                Case 1
                    putst = plus & plus2
                    stplus = plus & "× " & plus2
                Case Is > 1
                    putst = sv0.ToString & plus & plus2
                    stplus = Math.Abs(sv0).ToString & "× " & plus & "× " & plus2
            End Select
            Select Case v0
                Case Is < -1
                    putst2 = "(" & v0.ToString & plus & ")"
                    stkou = "Í-#1/" & (-1 * v0).ToString & plus & "#Ì"
                    stplus2 = Math.Abs(v0).ToString & "× " & plus
                Case -1
                    putst2 = "(-" & plus & ")"
                    stkou = "Í-#1/" & plus & "#Ì"
                    stplus2 = plus
                Case 1
                    putst2 = plus
                    stkou = "#1/" & plus & "#"
                    stplus2 = plus
                Case Is > 1
                    putst2 = v0.ToString & plus
                    stkou = "#1/" & v0.ToString & plus & "#"
                    stplus2 = Math.Abs(v0).ToString & "× " & plus
            End Select
            monst0 = putst & "÷" & putst2
            Select Case v1
                Case Is < -1
                    mkota0 = v1.ToString & plus2
                Case -1
                    mkota0 = "-" & plus2
                Case 1
                    mkota0 = plus2
                Case Is > 1
                    mkota0 = v1.ToString & plus2
            End Select
            stkota0 = putst & "×" & stkou
            If sv0 * v0 < 0 Then
                stkota1 = "-#" & stplus & "/" & stplus2 & "#"
            Else
                stkota1 = "#" & stplus & "/" & stplus2 & "#"
            End If
            stkota2 = mkota0
        End If
    End Sub


    ''' <summary>
    ''' Divides a coefficient times a squared letter by a coefficient times the same letter. The
    ''' quotient is v1 times that letter; for example -6x^ ÷ (-3x) gives 2x.
    ''' </summary>
    Sub Siki28()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, v1, sv0 As Integer
        Dim putst As String = ""
        Dim putst2 As String = ""
        Dim plus As String = ""
        Dim plus2o, plus2 As String
        Dim stpuls As String = ""
        Dim stpluso As String = ""
        Dim stpuls2 As String = ""
        Dim stkou As String = ""
        plus2o = ""
        plus2 = ""
        stpluso = ""
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                plus = "x"
                plus2 = "y"
            Case 8
                plus = "a"
                plus2 = "b"
        End Select

        '--------
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        v1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v1 = -1 * v1
        End If
        ' sv0 = v0·v1, so dividing by v0 is always exact. putst writes the letter with "^" because
        ' the dividend holds it twice.
        sv0 = v0 * v1 '割られる式
        Select Case sv0
            Case Is < -1
                putst = sv0.ToString & plus & "^"
                ' The step numerator spells out the square as "letter× letter" next to the
                ' magnitude of the coefficient. One copy then matches the single letter in the
                ' denominator stpuls2.
                stpluso = Math.Abs(sv0).ToString & "× " & plus & "× " & plus
            Case -1
                putst = "-" & plus & "^"
                stpluso = plus & "× " & plus
            Case 1
                putst = plus & "^"
                stpluso = plus & "× " & plus
            Case Is > 1
                putst = sv0.ToString & plus & "^"
                stpluso = Math.Abs(sv0).ToString & "× " & plus & "× " & plus
        End Select

        Select Case v0 'v0に対応
            Case Is < -1
                putst2 = "(" & v0.ToString & plus & ")"
                ' Reciprocal of the divisor for the multiply-by-reciprocal step. The negative
                ' forms are wrapped in Í…Ì, as in Siki27.
                stkou = "Í-#1/" & (-1 * v0).ToString & plus & "#Ì"
                stpuls2 = Math.Abs(v0).ToString & "× " & plus
            Case -1
                putst2 = "(-" & plus & ")"
                stkou = "Í-#1/" & plus & "#Ì"
                stpuls2 = plus
            Case 1
                putst2 = plus
                stkou = "#1/" & plus & "#"
                stpuls2 = plus
            Case Is > 1
                putst2 = v0.ToString & plus
                stkou = "#1/" & v0.ToString & plus & "#"
                stpuls2 = Math.Abs(v0).ToString & "× " & plus
        End Select
        monst0 = putst & "÷" & putst2
        Select Case v1
            Case Is < -1
                mkota0 = v1.ToString & plus
            Case -1
                mkota0 = "-" & plus
            Case 1
                mkota0 = plus
            Case Is > 1
                mkota0 = v1.ToString & plus
        End Select

        stkota0 = putst & "×" & stkou
        ' As in Siki27, sv0·v0 = v0²·v1, so the fraction step is signed negative exactly when v1
        ' is negative.
        If sv0 * v0 < 0 Then
            stkota1 = "-#" & stpluso & "/" & stpuls2 & "#"
        Else
            stkota1 = "#" & stpluso & "/" & stpuls2 & "#"
        End If
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Multiplies two terms with the same letter to give their coefficient product times the
    ''' squared letter. For example (-3x)×2x gives "-6x^", with step "(-3)×2×x×x".
    ''' </summary>
    Sub Siki29()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, x0, y0 As Integer
        Dim kou, kou2 As String
        Dim low0, low1, low2 As String
        kou = ""
        kou2 = ""
        low0 = ""
        low1 = ""
        low2 = ""
        Dim stl0, stl1 As String
        stl0 = ""
        stl1 = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                low0 = "x"
                low1 = "x^"
                low2 = "y"
            Case 8
                low0 = "a"
                low1 = "a^"
                low2 = "b"
            Case 9
                low0 = "ab"
                low1 = "a^b^"
                low2 = "c"
        End Select
        '-----ここから最初の項-----
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        ' Both coefficients turn a drawn 1 into -1, so neither factor is a bare letter with
        ' coefficient 1.
        If v0 = 1 Then
            v0 = -1
        End If
        '----------------
        x0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            x0 = -1 * x0
        End If
        If x0 = 1 Then
            x0 = -1
        End If
        '---------------
        Select Case v0
            Case Is < -1
                kou = "(" & v0.ToString & low0 & ")"
                stl0 = "(" & v0.ToString & ")×"
            Case -1
                kou = "(-" & low0 & ")"
                stl0 = "(-1)×"
            Case 1
                kou = low0
                stl0 = ""
            Case Is > 1
                kou = v0.ToString & low0
                stl0 = v0.ToString & "×"
        End Select
        Select Case x0
            Case Is < -1
                kou2 = "(" & x0.ToString & low0 & ")"
                stl1 = "(" & x0.ToString & ")×"
            Case -1
                kou2 = "(-" & low0 & ")"
                stl1 = "(-1)×"
            Case 1
                kou2 = low0
                stl1 = ""
            Case Is > 1
                kou2 = x0.ToString & low0
                stl1 = x0.ToString & "×"
        End Select


        ' Unlike the other methods, the two factors always appear in this fixed order.
        monst0 = kou & "×" & kou2
        '----------------
        y0 = v0 * x0
        ' y0 is the product of two values in ±1..9 that are not 1, so its magnitude is at most 81.
        ' A result of ±1 is shown only as its sign before the squared letter.
        Select Case y0
            Case Is < -1
                mkota0 = y0.ToString & low1
            Case -1
                mkota0 = "-" & low1
            Case 1
                mkota0 = low1
            Case Is > 1
                mkota0 = y0.ToString & low1
        End Select
        ' The step lists the coefficient pieces, which are empty for 1 and parenthesized when
        ' negative, and then the letter twice.
        stkota0 = stl0 & stl1 & low0 & "×" & low0
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Squares a single term. The question is the parenthesized term followed by "^", and the
    ''' answer is v0² before the squared letters. For example v0 = -3 gives "(-3x)^" and "9x^".
    ''' </summary>
    Sub Siki30()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, v1 As Integer
        Dim putst As String = ""
        Dim plus As String = ""
        Dim plus2, plus2o As String
        Dim stpuls As String = ""
        Dim stpluso As String = ""
        plus2 = ""
        plus2o = ""
        stpluso = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                plus = "x"
                plus2o = "x^"
                plus2 = "y"
            Case 8
                plus = "a"
                plus2o = "a^"
                plus2 = "b"
            Case 9
                plus = "ab"
                plus2o = "a^b^"
                plus2 = "c"
        End Select
        '---------------------------------
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        If v0 = 1 Then
            v0 = -1
        End If
        '----------------
        v1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v1 = -1 * v1
        End If
        If v1 = 1 Then
            v1 = -1
        End If
        '---------------
        Select Case v0
            Case Is < -1
                putst = "(" & v0.ToString & plus & ")"
            Case -1
                putst = "(-" & plus & ")"
            Case 1
                putst = "(" & plus & ")"
            Case Is > 1
                putst = "(" & v0.ToString & plus & ")"
        End Select

        ' The "^" marker is appended after the closing parenthesis here, so it applies to the
        ' whole term, coefficient included.
        monst0 = putst & "^"
        mkota0 = (v0 * v0).ToString & plus2o
        ' v0 never stays 1 after the swap above, so v0² = 1 only for v0 = -1. The answer then
        ' drops the coefficient and is just the squared letters.
        If v0 * v0 = 1 Then
            mkota0 = plus2o
        End If

        stkota0 = putst & "×" & putst
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Multiplies the square of a term in the first letter by a term in the second letter. The
    ''' answer coefficient is v0²·v2, so its sign always matches v2's.
    ''' </summary>
    Sub Siki31()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, v1, v2 As Integer
        Dim kou, kou2 As String
        Dim low0, low0o, low1 As String
        kou = ""
        kou2 = ""
        low0 = ""
        low0o = ""
        low1 = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                low0 = "x"
                low0o = "x^"
                low1 = "y"
            Case 8
                low0 = "a"
                low0o = "a^"
                low1 = "b"
            Case 9
                low0 = "ab"
                low0o = "a^b^"
                low1 = "c"
        End Select
        '---------------------------------
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        If v0 = 1 Then
            v0 = -1
        End If
        '----------------
        v1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v1 = -1 * v1
        End If
        If v1 = 1 Then
            v1 = -1
        End If
        '----------------
        v2 = rnd.Next(1, 10) '前
        If rnd.Next(0, 2) < 1 Then
            v2 = -1 * v2
        End If
        ' v2 is not swapped away from 1, so the second factor can be the bare letter. Only
        ' negative values are parenthesized here.
        Select Case v2
            Case Is < -1
                kou = "(" & v2.ToString & low1 & ")"
            Case -1
                kou = "(-" & low1 & ")"
            Case 1
                kou = low1
            Case Is > 1
                kou = v2.ToString & low1
        End Select
        Select Case v0
            Case Is < -1
                kou2 = "(" & v0.ToString & low0 & ")"
            Case -1
                kou2 = "(-" & low0 & ")"
            Case 1
                kou2 = "(" & low0 & ")"
            Case Is > 1
                kou2 = "(" & v0.ToString & low0 & ")"
        End Select
        ' Either order is allowed. The "^" squaring marker stays attached to the parenthesized
        ' kou2 in both.
        If rnd.Next(0, 2) < 1 Then
            monst0 = kou2 & "^×" & kou
        Else
            monst0 = kou & "×" & kou2 & "^"
        End If
        '----------------------------

        Select Case v0 * v0 * v2
            ' Example: v0 = -2 and v2 = 3 give a coefficient of (-2)·(-2)·3 = 12, so the answer is
            ' "12x^y". The magnitude can reach 81·9 = 729.
            Case Is < -1
                mkota0 = (v0 * v0 * v2).ToString & low0o & low1
            Case -1
                mkota0 = "-" & low0o & low1
            Case 1
                mkota0 = low0o & low1
            Case Is > 1
                mkota0 = (v0 * v0 * v2).ToString & low0o & low1
        End Select
        ' The step writes the square out as the term repeated, "kou2×kou2×kou".
        stkota0 = kou2 & "×" & kou2 & "×" & kou
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Multiplies a coefficient times a squared letter by a coefficient times the second letter.
    ''' The answer is the coefficient product times both.
    ''' </summary>
    Sub Siki32()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, v1, v2 As Integer
        Dim kou, kou2 As String
        Dim low0, low0o, low1 As String
        kou = ""
        kou2 = ""
        low0 = ""
        low0o = ""
        low1 = ""
        Dim stlo, stlc As String
        stlo = ""
        stlc = ""
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                low0 = "x"
                low0o = "x^"
                low1 = "y"
            Case 8
                low0 = "a"
                low0o = "a^"
                low1 = "b"
            Case 9
                low0 = "ab"
                low0o = "a^b^"
                low1 = "c"
        End Select
        '---------------------------------
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        If v0 = 1 Then
            v0 = -1
        End If
        '----------------
        v1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v1 = -1 * v1
        End If
        If v1 = 1 Then
            v1 = -1
        End If
        '----------------
        Select Case v0
            ' stlo is the first coefficient as it appears in the step line: parenthesized with "×"
            ' when negative, empty when 1.
            Case Is < -1
                kou = "(" & v0.ToString & low0o & ")"
                stlo = "(" & v0.ToString & ")×"
            Case -1
                kou = "(-" & low0o & ")"
                stlo = "(-1)×"
            Case 1
                kou = low0o
                stlo = ""
            Case Is > 1
                kou = v0.ToString & low0o
                stlo = v0.ToString & "×"
        End Select
        v2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v2 = -1 * v2
        End If
        Select Case v2
            Case Is < -1
                kou2 = "(" & v2.ToString & low1 & ")"
                stlc = "(" & v2.ToString & ")×"
            Case -1
                kou2 = "(-" & low1 & ")"
                stlc = "(-1)×"
            Case 1
                kou2 = low1
                stlc = ""
            Case Is > 1
                kou2 = v2.ToString & low1
                stlc = v2.ToString & "×"
        End Select

        ' The factor order is a coin flip. The answer and steps do not depend on it.
        If rnd.Next(0, 2) < 1 Then
            monst0 = kou & "×" & kou2
        Else
            monst0 = kou2 & "×" & kou
        End If

        ' Example: v0 = -4 and v2 = -1 give a product of 4, so the answer is "4x^y". The step is
        ' "(-4)×(-1)×x^×y".
        Select Case v0 * v2
            Case Is < -1
                mkota0 = (v0 * v2).ToString & low0o & low1
            Case -1
                mkota0 = "-" & low0o & low1
            Case 1
                mkota0 = low0o & low1
            Case Is > 1
                mkota0 = (v0 * v2).ToString & low0o & low1
        End Select
        ' The step always lists the coefficients in the order v0 then v2, whichever order the
        ' question shows.
        stkota0 = stlo & stlc & low0o & "×" & low1
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Multiplies two same-letter terms that may have fractional coefficients. The reduced product
    ''' coefficient goes in front of the squared letter.
    ''' </summary>
    Sub Siki33()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, x0, y0, z0, v2, v1, z1 As Integer
        Dim kou As String = ""
        Dim kou2 As String = ""
        Dim low0 As String = ""
        Dim low1, low2 As String
        low1 = ""
        low2 = ""
        Dim kou1, kou3 As String
        kou1 = ""
        kou3 = ""

        Select Case rnd.Next(0, 10) 'かっこなしか、でる文字決定
            Case 0 To 7
                low0 = "x"
                low1 = "x^"
                low2 = "y"
            Case 8
                low0 = "a"
                low1 = "a^"
                low2 = "b"
            Case 9
                low0 = "ab"
                low1 = "a^b^"
                low2 = "c"
        End Select
        '-----ここから最初の項-----
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        If v0 = 1 Then
            v0 = -1
        End If

        y0 = rnd.Next(1, 10)
        'v0とy0約分
        z0 = v0
        z1 = y0
        v1 = 1
        For i As Integer = 1 To 10
            If z0 Mod i = 0 And z1 Mod i = 0 Then
                v1 = i
            End If
        Next i
        z0 = z0 / v1
        z1 = z1 / v1
        v0 = z0
        y0 = z1

        ' Redraws until the reduced denominator x0 is not 1, so the second factor always has a
        ' genuine fractional coefficient. For example, 4/2 reduces to 2/1 and is drawn again.
        Do
            v2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                v2 = -1 * v2
            End If
            x0 = rnd.Next(1, 10)
            'v2とx0約分
            Dim va, vb As Integer
            va = v2
            vb = x0
            v1 = 1
            For i As Integer = 1 To 10
                If va Mod i = 0 And vb Mod i = 0 Then
                    v1 = i
                End If
            Next i
            va = va / v1
            vb = vb / v1
            v2 = va
            x0 = vb
        Loop Until x0 <> 1
        If y0 = 1 Then '分子だけ
            Select Case v0
                Case Is < -1
                    kou = "(" & v0.ToString & low0 & ")"
                    kou1 = "(" & v0.ToString & ")×"
                Case -1
                    kou = "(-" & low0 & ")"
                    kou1 = "(-1)×"
                Case 1
                    kou = low0
                    kou1 = ""
                Case Is > 1
                    kou = v0.ToString & low0
                    kou1 = v0.ToString & "×"
            End Select
        Else '分数
            ' A negative fraction term is wrapped in Í…Ì, while a positive one appears bare as
            ' "#n/d#letter".
            If v0 < 0 Then
                kou = "Í-#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#" & low0 & "Ì"
                kou1 = "Í-#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#Ì×"
            Else
                kou = "#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#" & low0
                kou1 = "#" & Math.Abs(v0).ToString & "/" & y0.ToString & "#×"
            End If
        End If

        '---はじめの項---
        '---２つめの項
        If x0 = 1 Then
            Select Case v2
                Case Is < -1
                    kou2 = "(" & v2.ToString & low0 & ")"
                    kou3 = "(" & v2.ToString & ")×"
                Case -1
                    kou2 = "(-" & low0 & ")"
                    kou3 = "(-1)×"
                Case 1
                    kou2 = low0
                    kou3 = ""
                Case Is > 1
                    kou2 = v2.ToString & low0
                    kou3 = v2.ToString & "×"
            End Select
        Else '分数
            If v2 < 0 Then
                kou2 = "Í-#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#" & low0 & "Ì"
                kou3 = "Í-#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#Ì×"
            Else
                kou2 = "#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#" & low0
                kou3 = "#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#×"
            End If
        End If
        '2つめここまで
        monst0 = kou & "×" & kou2

        '係数の積を約分
        z0 = v0 * v2
        ' Example: -2/3 times 3/4 gives z0 = -6 and z1 = 12. The loop up to 100 finds 6, so the
        ' result is -1/2 and the answer is "-#1/2#x^".
        z1 = y0 * x0
        v1 = 1
        ' Both products have magnitude at most 81, so checking divisors up to 100 finds their
        ' greatest common divisor.
        For i As Integer = 1 To 100
            If z0 Mod i = 0 And z1 Mod i = 0 Then
                v1 = i
            End If
        Next i
        z0 = z0 / v1
        z1 = z1 / v1
        If z1 = 1 Then '分母になにもない場合
            Select Case z0
                Case Is < -1
                    mkota0 = z0.ToString & low1
                Case -1
                    mkota0 = "-" & low1
                Case 1
                    mkota0 = low1
                Case Is > 1
                    mkota0 = z0.ToString & low1
            End Select
        Else 'あった場合
            If z0 < 0 Then
                mkota0 = "-#" & Math.Abs(z0).ToString & "/" & z1.ToString & "#" & low1
            Else
                mkota0 = "#" & Math.Abs(z0).ToString & "/" & z1.ToString & "#" & low1
            End If
        End If
        '---------------

        stkota0 = kou1 & kou3 & low0 & "×" & low0
        ' The step is the two coefficient pieces followed by the letter twice, such as
        ' "Í-#2/3#Ì×#3/4#×x×x". stkota1 repeats the answer.
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Squares a term whose coefficient is the reduced fraction v2/x0 times the letter. The answer
    ''' is v2²/x0² before the squared letter.
    ''' </summary>
    Sub Siki34()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim v0, x0, y0, z0, v2, v1, z1 As Integer
        Dim kou As String = ""
        Dim kou2 As String = ""
        Dim low0 As String = ""
        Dim low1, low2 As String
        low1 = ""
        low2 = ""

        Select Case rnd.Next(0, 10) 'かっこなしか、でる文字決定
            Case 0 To 7
                low0 = "x"
                low1 = "x^"
                low2 = "y"
            Case 8
                low0 = "a"
                low1 = "a^"
                low2 = "b"
            Case 9
                low0 = "ab"
                low1 = "a^b^"
                low2 = "c"
        End Select
        '-----ここから最初の項-----
        v0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            v0 = -1 * v0
        End If
        If v0 = 1 Then
            v0 = -1
        End If

        y0 = rnd.Next(1, 10)
        'v0とy0約分
        z0 = v0
        z1 = y0
        v1 = 1
        For i As Integer = 1 To 10
            If z0 Mod i = 0 And z1 Mod i = 0 Then
                v1 = i
            End If
        Next i
        z0 = z0 / v1
        z1 = z1 / v1
        v0 = z0
        y0 = z1
        '------
        Do
            ' Same redraw as in Siki33: the loop ends only once the reduced denominator differs
            ' from 1.
            v2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                v2 = -1 * v2
            End If
            x0 = rnd.Next(1, 10)
            'v2とx0約分
            Dim va, vb As Integer
            va = v2
            vb = x0
            v1 = 1
            For i As Integer = 1 To 10
                If va Mod i = 0 And vb Mod i = 0 Then
                    v1 = i
                End If
            Next i
            va = va / v1
            vb = vb / v1
            v2 = va
            x0 = vb
        Loop Until x0 <> 1
        If x0 = 1 Then
            Select Case v2
                Case Is < -1
                    kou = "(" & v2.ToString & low0 & ")"
                Case -1
                    kou = "(-" & low0 & ")"
                Case 1
                    kou = low0
                Case Is > 1
                    kou = v2.ToString & low0
            End Select
        Else
            ' Both signs wrap the fraction term in Í…Ì here. The minus sign is kept only for
            ' negative v2.
            If v2 < 0 Then
                kou = "Í-#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#" & low0 & "Ì"
            Else
                kou = "Í#" & Math.Abs(v2).ToString & "/" & x0.ToString & "#" & low0 & "Ì"
            End If
        End If
        ' The question is the term followed by the "Ò" marker. The step line shows the same term
        ' multiplied by itself.
        monst0 = kou & "Ò"
        ' v2 and x0 share no factor after reduction, so their squares share none either, and the
        ' fraction needs no further reduction. Math.Abs keeps the answer positive, as a square is.
        ' For example v2 = -2 and x0 = 3 give "#4/9#x^".
        mkota0 = "#" & Math.Abs(v2 * v2).ToString & "/" & (x0 * x0).ToString & "#" & low1

        stkota0 = kou & "×" & kou
        stkota1 = mkota0
        stkota2 = ""

    End Sub
End Class
