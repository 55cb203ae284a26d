' Generates random monomial division exercises and their worked solutions for a Windows form, one
' problem per call of Siki35 through Siki40. Each method first calls syoki, sets miti(1) and the
' instruction line monst(0), and then picks the letters and random nonzero coefficients. It writes
' its results to shared fields: monst0 holds the problem, mkota0 the answer, and stkota0, stkota1
' and stkota2 three solution steps. The steps are multiply by the reciprocal, then write it out as
' one fraction of expanded factors, then give the answer. Problems are built backwards from the
' answer, so every division comes out exact.
Option Strict Off
Option Explicit On
Imports VB = Microsoft.VisualBasic
Partial Public Class Form104
    Inherits System.Windows.Forms.Form
    ''' <summary>
    ''' Builds a ÷ b·x = c·x^ with the dividend suffixed "~", where b and c are random and a = b*c.
    ''' For example, b = -3 and c = 2 give a = -6, monst0 "-6x~÷(-3x)", stkota1 "#6× x× x× x/3× x#"
    ''' and mkota0 "2x^". Here monst2 writes the "~" power as three factors and the divisor has one,
    ''' leaving the two-factor "^" power in the answer.
    ''' </summary>
    Sub Siki35()

        ' Each generator starts the same way: syoki runs before any field is written, then miti(1)
        ' and the instruction line monst(0), which reads "Do the following calculation."
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim kotae As String = ""
        Dim koutaku As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim stmonst1 As String = ""
        Dim ymonst1 As String = ""


        ' rnd.Next(0, 9) returns 0 to 8, so the letters are x and y in eight of nine draws and a
        ' and b in the remaining one.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        b = rnd.Next(1, 10)
        ' b is drawn from 1 to 9, and rnd.Next(0, 2) returns 0 or 1, so b is negated half the
        ' time; c below is drawn the same way, so neither is ever 0.
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If


        ' The dividend coefficient is made from the divisor and the answer, so the division is
        ' always exact; a is never 0 and its size is at most 81.
        a = b * c

        ' The four cases cover every nonzero a. A coefficient of 1 or -1 is written as just the
        ' letter or a minus sign. The expanded form monst2 always uses |a|, because the sign of
        ' the whole fraction is applied later from a*b.
        Select Case a
            Case Is < -1
                monst1 = a.ToString & xy & "~"
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy & "× " & xy
            Case -1
                monst1 = "-" & xy & "~"
                monst2 = xy & "× " & xy & "× " & xy
            Case 1
                monst1 = xy & "~"
                monst2 = xy & "× " & xy & "× " & xy
            Case Is > 1
                monst1 = a.ToString & xy & "~"
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy & "× " & xy
        End Select

        ' koutaku is the divisor as shown in the problem, in parentheses when negative. ymonst1 is
        ' its expanded, unsigned form for the fraction's denominator. stmonst1 is its reciprocal;
        ' negative reciprocals are wrapped in Í and Ì, as koutaku uses parentheses.
        Select Case b
            Case Is < -1
                koutaku = "(" & b.ToString & xy & ")"
                ymonst1 = Math.Abs(b).ToString & "× " & xy
                stmonst1 = "Í-#1/" & (-1 * b).ToString & xy & "#Ì"
            Case -1
                koutaku = "(-" & xy & ")"
                ymonst1 = xy
                stmonst1 = "Í-#1/" & xy & "#Ì"
            Case 1
                koutaku = xy
                ymonst1 = xy
                stmonst1 = "#1/" & xy & "#"
            Case Is > 1
                koutaku = b.ToString & xy
                ymonst1 = Math.Abs(b).ToString & "× " & xy
                stmonst1 = "#1/" & b.ToString & xy & "#"
        End Select
        ' With b = -3 and a = -6 and x chosen, this gives "-6x~÷(-3x)".
        monst0 = monst1 & "÷" & koutaku


        ' The answer keeps c's sign and drops a coefficient of 1, the same way monst1 does.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & xy & "^"
            Case -1
                mkota0 = "-" & xy & "^"
            Case 1
                mkota0 = xy & "^"
            Case Is > 1
                mkota0 = c.ToString & xy & "^"
        End Select

        ' First step: the dividend times the divisor's reciprocal.
        stkota0 = monst1 & "×" & stmonst1
        ' Since a = b*c, a*b equals b²*c, so this product is negative exactly when c is negative;
        ' its size is at most 729, and the minus goes in front of the whole fraction.
        If a * b < 0 Then
            stkota1 = "-#" & monst2 & "/" & ymonst1 & "#"
        Else
            stkota1 = "#" & monst2 & "/" & ymonst1 & "#"
        End If
        ' The last step repeats the answer.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Same construction as Siki35 with the dividend a·xy and the divisor b·xy, so the letters
    ''' cancel fully and the answer is the integer c alone.
    ''' </summary>
    Sub Siki36()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim kotae As String = ""
        Dim koutaku As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim stmonst1 As String = ""
        Dim ymonst1 As String = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If


        a = b * c

        ' monst2 writes each of the two letters once, matching the two in ymonst1, so the expanded
        ' fraction cancels down to a number.
        Select Case a
            Case Is < -1
                monst1 = a.ToString & xy & xy2
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy2
            Case -1
                monst1 = "-" & xy & xy2
                monst2 = xy & "× " & xy2
            Case 1
                monst1 = xy & xy2
                monst2 = xy & "× " & xy2
            Case Is > 1
                monst1 = a.ToString & xy & xy2
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy2
        End Select

        Select Case b
            Case Is < -1
                koutaku = "(" & b.ToString & xy & xy2 & ")"
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "Í-#1/" & (-1 * b).ToString & xy & xy2 & "#Ì"
            Case -1
                koutaku = "(-" & xy & xy2 & ")"
                ymonst1 = xy & "× " & xy2
                stmonst1 = "Í-#1/" & xy & xy2 & "#Ì"
            Case 1
                koutaku = xy & xy2
                ymonst1 = xy & "× " & xy2
                stmonst1 = "#1/" & xy & xy2 & "#"
            Case Is > 1
                koutaku = b.ToString & xy & xy2
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "#1/" & b.ToString & xy & xy2 & "#"
        End Select
        monst0 = monst1 & "÷" & koutaku

        ' Unlike the other cases, the answer is the bare number, so 1 and -1 appear as "1" and
        ' "-1".
        mkota0 = c.ToString

        stkota0 = monst1 & "×" & stmonst1
        If a * b < 0 Then
            stkota1 = "-#" & monst2 & "/" & ymonst1 & "#"
        Else
            stkota1 = "#" & monst2 & "/" & ymonst1 & "#"
        End If
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Dividend a·x^·y divided by b·xy; monst2 expands it as x×x×y, and after one x and the y
    ''' cancel, the answer is c·x.
    ''' </summary>
    Sub Siki37()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim kotae As String = ""
        Dim koutaku As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim stmonst1 As String = ""
        Dim ymonst1 As String = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If


        a = b * c

        Select Case a
            Case Is < -1
                monst1 = a.ToString & xy & "^" & xy2
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy & "× " & xy2
            Case -1
                monst1 = "-" & xy & "^" & xy2
                monst2 = xy & "× " & xy & "× " & xy2
            Case 1
                monst1 = xy & "^" & xy2
                monst2 = xy & "× " & xy & "× " & xy2
            Case Is > 1
                monst1 = a.ToString & xy & "^" & xy2
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy & "× " & xy2
        End Select

        Select Case b
            Case Is < -1
                koutaku = "(" & b.ToString & xy & xy2 & ")"
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "Í-#1/" & (-1 * b).ToString & xy & xy2 & "#Ì"
            Case -1
                koutaku = "(-" & xy & xy2 & ")"
                ymonst1 = xy & "× " & xy2
                stmonst1 = "Í-#1/" & xy & xy2 & "#Ì"
            Case 1
                koutaku = xy & xy2
                ymonst1 = xy & "× " & xy2
                stmonst1 = "#1/" & xy & xy2 & "#"
            Case Is > 1
                koutaku = b.ToString & xy & xy2
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "#1/" & b.ToString & xy & xy2 & "#"
        End Select
        monst0 = monst1 & "÷" & koutaku

        ' The answer carries only the first letter, and its coefficient of ±1 is written as the
        ' sign alone.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & xy
            Case -1
                mkota0 = "-" & xy
            Case 1
                mkota0 = xy
            Case Is > 1
                mkota0 = c.ToString & xy
        End Select

        stkota0 = monst1 & "×" & stmonst1
        If a * b < 0 Then
            stkota1 = "-#" & monst2 & "/" & ymonst1 & "#"
        Else
            stkota1 = "#" & monst2 & "/" & ymonst1 & "#"
        End If
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Dividend a·xy^ divided by b·xy; monst2 expands it as x×y×y, so the answer is c with the
    ''' second letter.
    ''' </summary>
    Sub Siki38()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim kotae As String = ""
        Dim koutaku As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim stmonst1 As String = ""
        Dim ymonst1 As String = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If


        a = b * c

        Select Case a
            Case Is < -1
                monst1 = a.ToString & xy & xy2 & "^"
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy2 & "× " & xy2
            Case -1
                monst1 = "-" & xy & xy2 & "^"
                monst2 = xy & "× " & xy2 & "× " & xy2
            Case 1
                monst1 = xy & xy2 & "^"
                monst2 = xy & "× " & xy2 & "× " & xy2
            Case Is > 1
                monst1 = a.ToString & xy & xy2 & "^"
                monst2 = Math.Abs(a).ToString & "× " & xy & "× " & xy2 & "× " & xy2
        End Select

        Select Case b
            Case Is < -1
                koutaku = "(" & b.ToString & xy & xy2 & ")"
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "Í-#1/" & (-1 * b).ToString & xy & xy2 & "#Ì"
            Case -1
                koutaku = "(-" & xy & xy2 & ")"
                ymonst1 = xy & "× " & xy2
                stmonst1 = "Í-#1/" & xy & xy2 & "#Ì"
            Case 1
                koutaku = xy & xy2
                ymonst1 = xy & "× " & xy2
                stmonst1 = "#1/" & xy & xy2 & "#"
            Case Is > 1
                koutaku = b.ToString & xy & xy2
                ymonst1 = Math.Abs(b).ToString & "× " & xy & "× " & xy2
                stmonst1 = "#1/" & b.ToString & xy & xy2 & "#"
        End Select
        monst0 = monst1 & "÷" & koutaku

        ' The answer uses xy2, the second letter, because x cancels entirely.
        Select Case c
            Case Is < -1
                mkota0 = c.ToString & xy2
            Case -1
                mkota0 = "-" & xy2
            Case 1
                mkota0 = xy2
            Case Is > 1
                mkota0 = c.ToString & xy2
        End Select

        stkota0 = monst1 & "×" & stmonst1
        If a * b < 0 Then
            stkota1 = "-#" & monst2 & "/" & ymonst1 & "#"
        Else
            stkota1 = "#" & monst2 & "/" & ymonst1 & "#"
        End If
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Fraction version: the divisor is (b/e)·y and the answer is (c/f)·x, each reduced, and the
    ''' dividend is their product a/d reduced, attached to xy. For example, b = 4, e = 6 reduces to
    ''' 2/3. With c = -3 and f = 4, the product is -6/12, which reduces to -1/2. That gives monst0
    ''' "-#1/2#xy÷#2/3#y" and mkota0 "-#3/4#x".
    ''' </summary>
    Sub Siki39()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        ' b/e is the first fraction, c/f the second and a/d their product. x, y and gcd are
        ' scratch values reused for each reduction.
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, x As Integer, y As Integer, gcd As Integer
        Dim kotae As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim ymonst2 As String = ""
        Dim stmonst2 As String = ""
        Dim ystmonst2 As String = ""
        Dim maecop As String = ""
        Dim atocop As String = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        '1つ目の分数
        '分子
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        '分母
        e = rnd.Next(1, 10)
        '約分の難
        x = b
        ' The loop keeps the largest i up to 10 that divides both numbers. With |b| and e at most
        ' 9, that is their true greatest common divisor. VB's Mod gives 0 for a negative numerator
        ' that divides evenly, so the sign does not matter.
        y = e
        gcd = 1

        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        ' "/" yields a Double; with Option Strict Off it is converted back to Integer. The result
        ' is exact because gcd divides both values.
        x = x / gcd
        y = y / gcd
        b = x
        e = y

        '2つ目の分数
        '分子
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        '分母
        f = rnd.Next(1, 10)
        '約分の難
        x = c
        y = f
        gcd = 1

        ' The second fraction is reduced the same way, so c/f is in lowest terms before it is
        ' multiplied.
        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        x = x / gcd
        y = y / gcd
        c = x
        f = y

        'それらをまとめた
        'かける分数の計算
        x = b * c
        y = e * f
        gcd = 1

        ' After reduction, both parts of the product are at most 81 in size, so searching up to
        ' 100 still finds the full common divisor.
        For i = 1 To 100
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        x = x / gcd
        y = y / gcd
        a = x
        d = y

        ' d = 1 means the product is a whole number. atocop stays empty so that stkota1 puts no
        ' denominator factor before the divisor's; maecop is the unsigned expanded numerator.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    monst1 = a.ToString & xy & xy2
                    maecop = (a * -1).ToString & "× " & xy & "× " & xy2
                Case -1
                    monst1 = "-" & xy & xy2
                    maecop = xy & "× " & xy2
                Case 1
                    monst1 = xy & xy2
                    maecop = xy & "× " & xy2
                Case Is > 1
                    monst1 = a.ToString & xy & xy2
                    maecop = a.ToString & "× " & xy & "× " & xy2
            End Select
            atocop = ""
        Else
            ' Here y still equals d, so y is the reduced denominator. atocop keeps it for
            ' stkota1's denominator, and an absolute coefficient of 1 is left out of maecop.
            If a < 0 Then
                monst1 = "-#" & Math.Abs(a).ToString & "/" & y.ToString & "#" & xy & xy2
                maecop = Math.Abs(a).ToString & "× " & xy & "× " & xy2
                atocop = y.ToString
                If Math.Abs(a) = 1 Then
                    maecop = xy & "× " & xy2
                End If
            Else
                monst1 = "#" & a.ToString & "/" & y.ToString & "#" & xy & xy2
                maecop = a.ToString & "× " & xy & "× " & xy2
                atocop = y.ToString
                If Math.Abs(a) = 1 Then
                    maecop = xy & "× " & xy2
                End If
            End If
        End If


        ' e = 1 means the divisor is a whole coefficient. An empty ystmonst2 tells stkota1 that
        ' nothing from the divisor moves into the numerator.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monst2 = "(" & b.ToString & xy2 & ")"
                    stmonst2 = "Í-#1/" & Math.Abs(b).ToString & xy2 & "#Ì"
                    ystmonst2 = ""
                    ymonst2 = Math.Abs(b).ToString & "× " & xy2
                Case -1
                    monst2 = "(-" & xy2 & ")"
                    stmonst2 = "Í-#1/" & xy2 & "#Ì"
                    ystmonst2 = ""
                    ymonst2 = xy2
                Case 1
                    monst2 = xy2
                    stmonst2 = "#1/" & xy2 & "#"
                    ystmonst2 = ""
                    ymonst2 = xy2
                Case Is > 1
                    monst2 = b.ToString & xy2
                    stmonst2 = "#1/" & Math.Abs(b).ToString & xy2 & "#"
                    ystmonst2 = ""
                    ymonst2 = Math.Abs(b).ToString & "× " & xy2
            End Select
        Else
            ' For a fractional divisor, the reciprocal stmonst2 is e over |b|·y, so ystmonst2 = e
            ' joins the numerator of stkota1 and ymonst2 the denominator. For b = 2, e = 3 this is
            ' "#3/2y#".
            If b < 0 Then
                monst2 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & xy2 & "Ì"
                stmonst2 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & xy2 & "#Ì"
                ystmonst2 = e.ToString
                ymonst2 = Math.Abs(b).ToString & "× " & xy2
                If Math.Abs(b) = 1 Then
                    ymonst2 = xy2
                    stmonst2 = "Í-#" & e.ToString & "/" & xy2 & "#Ì"
                End If
            Else
                monst2 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & xy2
                stmonst2 = "#" & e.ToString & "/" & Math.Abs(b).ToString & xy2 & "#"
                ystmonst2 = e.ToString
                ymonst2 = Math.Abs(b).ToString & "× " & xy2
                If Math.Abs(b) = 1 Then
                    ymonst2 = xy2
                    stmonst2 = "#" & e.ToString & "/" & xy2 & "#"
                End If
            End If
        End If
        ' The problem puts the signed product fraction in front of the divisor.
        monst0 = monst1 & "÷" & monst2

        ' The answer is c/f with the first letter, keeping c's sign outside the fraction.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & xy
                Case -1
                    mkota0 = "-" & xy
                Case 1
                    mkota0 = xy
                Case Is > 1
                    mkota0 = c.ToString & xy
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & xy
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & xy
            End If
        End If


        ' First step: the dividend times the divisor's reciprocal.
        stkota0 = monst1 & "×" & stmonst2
        ' The sign comes from a*b as in Siki35. The two empty-string checks choose among four
        ' layouts, depending on whether the divisor's denominator and the product's denominator
        ' appear. In the example, a*b = -2 and both are set, giving "-#x× y× 3/2× 2× y#", which is
        ' 3x/4 with a minus.
        If a * b < 0 Then
            If ystmonst2 = "" Then
                If atocop = "" Then
                    stkota1 = "-#" & maecop & "/" & ymonst2 & "#"
                Else
                    stkota1 = "-#" & maecop & "/" & atocop & "× " & ymonst2 & "#"
                End If
            Else
                If atocop = "" Then
                    stkota1 = "-#" & maecop & "× " & ystmonst2 & "/" & ymonst2 & "#"
                Else
                    stkota1 = "-#" & maecop & "× " & ystmonst2 & "/" & atocop & "× " & ymonst2 & "#"
                End If
            End If
        Else
            If ystmonst2 = "" Then
                If atocop = "" Then
                    stkota1 = "#" & maecop & "/" & ymonst2 & "#"
                Else
                    stkota1 = "#" & maecop & "/" & atocop & "× " & ymonst2 & "#"
                End If
            Else
                If atocop = "" Then
                    stkota1 = "#" & maecop & "× " & ystmonst2 & "/" & ymonst2 & "#"
                Else
                    stkota1 = "#" & maecop & "× " & ystmonst2 & "/" & atocop & "× " & ymonst2 & "#"
                End If
            End If
        End If


        ' The last step repeats the answer.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Same construction as Siki39, but the divisor is (b/e)·x and the answer (c/f)·y, so the
    ''' letters trade places.
    ''' </summary>
    Sub Siki40()

        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, x As Integer, y As Integer, gcd As Integer
        Dim kotae As String = ""
        Dim xy As String = ""
        Dim xy2 As String = ""
        Dim monst1 As String = ""
        Dim monst2 As String = ""
        Dim ymonst2 As String = ""
        Dim stmonst2 As String = ""
        Dim ystmonst2 As String = ""
        Dim maecop As String = ""
        Dim atocop As String = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                xy = "x" : xy2 = "y"
            Case 8
                xy = "a" : xy2 = "b"
        End Select

        '計算用
        '1つ目の分数
        '分子
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        '分母
        e = rnd.Next(1, 10)
        '約分の難
        x = b
        y = e
        gcd = 1

        ' Same reduction as the first fraction, for c over f.
        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        x = x / gcd
        y = y / gcd
        b = x
        e = y

        '2つ目の分数
        '分子
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        '分母
        f = rnd.Next(1, 10)
        '約分の難
        x = c
        y = f
        gcd = 1

        For i = 1 To 10
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        x = x / gcd
        y = y / gcd
        c = x
        f = y

        'それらをまとめた
        'かける分数の計算
        x = b * c
        y = e * f
        gcd = 1

        ' The product fraction is reduced before being shown, so a/d is in lowest terms; d = 1
        ' selects the whole-number form below.
        For i = 1 To 100
            If x Mod i = 0 And y Mod i = 0 Then
                gcd = i
            End If
        Next
        x = x / gcd
        y = y / gcd
        a = x
        d = y

        If d = 1 Then
            Select Case a
                Case Is < -1
                    monst1 = a.ToString & xy & xy2
                    maecop = (a * -1).ToString & "× " & xy & "× " & xy2
                Case -1
                    monst1 = "-" & xy & xy2
                    maecop = xy & "× " & xy2
                Case 1
                    monst1 = xy & xy2
                    maecop = xy & "× " & xy2
                Case Is > 1
                    monst1 = a.ToString & xy & xy2
                    maecop = a.ToString & "× " & xy & "× " & xy2
            End Select
            atocop = ""
        Else
            If a < 0 Then
                monst1 = "-#" & Math.Abs(a).ToString & "/" & y.ToString & "#" & xy & xy2
                maecop = Math.Abs(a).ToString & "× " & xy & "× " & xy2
                atocop = y.ToString
                If Math.Abs(a) = 1 Then
                    maecop = xy & "× " & xy2
                End If
            Else
                monst1 = "#" & a.ToString & "/" & y.ToString & "#" & xy & xy2
                maecop = a.ToString & "× " & xy & "× " & xy2
                atocop = y.ToString
                If Math.Abs(a) = 1 Then
                    maecop = xy & "× " & xy2
                End If
            End If
        End If


        ' The divisor here uses xy, the first letter; the empty-ystmonst2 and fraction cases work
        ' as in Siki39.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    monst2 = "(" & b.ToString & xy & ")"
                    stmonst2 = "Í-#1/" & Math.Abs(b).ToString & xy & "#Ì"
                    ystmonst2 = ""
                    ymonst2 = Math.Abs(b).ToString & "× " & xy
                Case -1
                    monst2 = "(-" & xy & ")"
                    stmonst2 = "Í-#1/" & xy & "#Ì"
                    ystmonst2 = ""
                    ymonst2 = xy
                Case 1
                    monst2 = xy
                    stmonst2 = "#1/" & xy & "#"
                    ystmonst2 = ""
                    ymonst2 = xy
                Case Is > 1
                    monst2 = b.ToString & xy
                    stmonst2 = "#1/" & Math.Abs(b).ToString & xy & "#"
                    ystmonst2 = ""
                    ymonst2 = Math.Abs(b).ToString & "× " & xy
            End Select
        Else
            ' A negative fractional divisor and its reciprocal are wrapped in Í and Ì, and a
            ' numerator of 1 drops its coefficient from ymonst2 and stmonst2.
            If b < 0 Then
                monst2 = "Í-#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & xy & "Ì"
                stmonst2 = "Í-#" & e.ToString & "/" & Math.Abs(b).ToString & xy & "#Ì"
                ystmonst2 = e.ToString
                ymonst2 = Math.Abs(b).ToString & "× " & xy
                If Math.Abs(b) = 1 Then
                    ymonst2 = xy
                    stmonst2 = "Í-#" & e.ToString & "/" & xy & "#Ì"
                End If
            Else
                monst2 = "#" & Math.Abs(b).ToString & "/" & e.ToString & "#" & xy
                stmonst2 = "#" & e.ToString & "/" & Math.Abs(b).ToString & xy & "#"
                ystmonst2 = e.ToString
                ymonst2 = Math.Abs(b).ToString & "× " & xy
                If Math.Abs(b) = 1 Then
                    ymonst2 = xy
                    stmonst2 = "#" & e.ToString & "/" & xy & "#"
                End If
            End If
        End If
        monst0 = monst1 & "÷" & monst2

        ' The answer carries the second letter, since x cancels between dividend and divisor.
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString & xy2
                Case -1
                    mkota0 = "-" & xy2
                Case 1
                    mkota0 = xy2
                Case Is > 1
                    mkota0 = c.ToString & xy2
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & xy2
            Else
                mkota0 = "#" & Math.Abs(c).ToString & "/" & f.ToString & "#" & xy2
            End If
        End If


        stkota0 = monst1 & "×" & stmonst2
        ' The sign and the four layouts are chosen exactly as in Siki39, from a*b, ystmonst2 and
        ' atocop.
        If a * b < 0 Then
            If ystmonst2 = "" Then
                If atocop = "" Then
                    stkota1 = "-#" & maecop & "/" & ymonst2 & "#"
                Else
                    stkota1 = "-#" & maecop & "/" & atocop & "× " & ymonst2 & "#"
                End If
            Else
                If atocop = "" Then
                    stkota1 = "-#" & maecop & "× " & ystmonst2 & "/" & ymonst2 & "#"
                Else
                    stkota1 = "-#" & maecop & "× " & ystmonst2 & "/" & atocop & "× " & ymonst2 & "#"
                End If
            End If
        Else
            If ystmonst2 = "" Then
                If atocop = "" Then
                    stkota1 = "#" & maecop & "/" & ymonst2 & "#"
                Else
                    stkota1 = "#" & maecop & "/" & atocop & "× " & ymonst2 & "#"
                End If
            Else
                If atocop = "" Then
                    stkota1 = "#" & maecop & "× " & ystmonst2 & "/" & ymonst2 & "#"
                Else
                    stkota1 = "#" & maecop & "× " & ystmonst2 & "/" & atocop & "× " & ymonst2 & "#"
                End If
            End If
        End If


        ' The final step repeats the answer.
        stkota2 = mkota0
    End Sub
End Class
