' Generates random algebra exercises on dividing terms, one per routine, each built as a problem
' string, an intermediate step and an answer string. Every routine first calls syoki, sets miti(1)
' and the instruction in monst(0), then writes monst0 (the problem), stkota0 (the same factors
' with each divisor replaced by a reciprocal term), mkota0 (the answer), copies mkota0 into
' stkota1 and clears stkota2. Coefficients come from the shared rnd, and Do loops redraw them
' until the result's size or divisibility condition holds. Letter pairs are x/y or a/b, chosen per
' call. The strings carry the characters #, /, ^, ~, Í, Ì and Ò, which are passed through
' unchanged.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces a three-factor problem: a coefficient times zan-style letter power, a divisor whose
    ''' base is the first letter with a possibly fractional coefficient and a trailing "^", and a
    ''' term in the second letter, placed in one of four orders.
    ''' </summary>
    Sub Siki70()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2, X0, Y0, Z0, bunsi, bunbo As Integer
        Dim ans0, ans1, ans2, ans3, ansx, ansy, ansz As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        ans0 = ""
        ans1 = ""
        ans2 = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ' ran is 0..9, so each letter pair is picked with equal odds.
        ran = rnd.Next(0, 10)
        Select Case ran
            Case 0 To 4
                ans2 = "x"
                xmi = "y"
                ymi = "z"
            Case 5 To 9
                ans2 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        ' Each draw gives numerators in -9..-1 or 1..9 (sign flipped on a 50% coin) and
        ' denominators in 1..9. The draw is repeated until the reduced answer coefficient has
        ' numerator and denominator both under 100 in magnitude.
        Do
            x1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
            x2 = rnd.Next(1, 10)
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            y2 = rnd.Next(1, 10)
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
            z2 = rnd.Next(1, 10)
            ' The divisor's pair y1/y2 enters squared and inverted, matching the y2*y2 over y1*y1
            ' reciprocal that ans3 writes below.
            X0 = x1 * z1 * y2 * y2
            Y0 = x2 * z2 * y1 * y1
            Z0 = 1
            ' Keeps the largest i up to 1000 that divides both values; a zero remainder is
            ' detected whatever the dividend's sign.
            For i = 1 To 1000
                If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
            Next
            ' Z0 divides both exactly, so the Integer assignment loses nothing.
            X0 /= Z0
            Y0 /= Z0
        Loop Until Math.Abs(X0) < 100 And Math.Abs(Y0) < 100

        ' Reduces x1/x2 by their largest common divisor; a limit of 10 suffices because both lie
        ' within 1..9 in magnitude. For example, -4/6 gives Z0 = 2 and becomes -2/3.
        X0 = x1
        Y0 = x2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        x1 = X0 / Z0
        x2 = Y0 / Z0
        ' A whole coefficient is written plainly, with 1 omitted and -1 reduced to a minus sign,
        ' and negatives wrapped in round brackets. A fractional one goes in #n/d# form, with a
        ' negative sign and Í…Ì around it, so -2/3 with x and y gives "Í-#2/3#x^yÌ".
        Select Case x2
            Case Is = 1
                Select Case x1
                    Case Is < -1
                        ans1 = "(" + x1.ToString + ans2 + "^" + xmi + ")"
                    Case Is = -1
                        ans1 = "(-" + ans2 + "^" + xmi + ")"
                    Case Is = 1
                        ans1 = ans2 + "^" + xmi
                    Case Is > 1
                        ans1 = x1.ToString + ans2 + "^" + xmi
                End Select
            Case Else
                If x1 < 0 Then
                    ans1 = "Í-#" + Math.Abs(x1).ToString + "/" + x2.ToString + "#" + ans2 + "^" + xmi + "Ì"
                Else
                    ans1 = "#" + Math.Abs(x1).ToString + "/" + x2.ToString + "#" + ans2 + "^" + xmi
                End If
        End Select
        ' Same reduction for the divisor's coefficient. The whole case ends in ")^" or "^", and
        ' the fractional case ends in "ÌÒ".
        X0 = y1
        Y0 = y2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        y1 = X0 / Z0
        y2 = Y0 / Z0
        Select Case y2
            Case Is = 1
                Select Case y1
                    Case Is < -1
                        ans0 = "(" + y1.ToString + ans2 + ")^"
                    Case Is = -1
                        ans0 = "(-" + ans2 + ")^"
                    Case Is = 1
                        ans0 = ans2 + "^"
                    Case Is > 1
                        ans0 = "(" + y1.ToString + ans2 + ")^"
                End Select
            Case Else
                If y1 < 0 Then
                    ans0 = "Í-#" + Math.Abs(y1).ToString + "/" + y2.ToString + "#" + ans2 + "ÌÒ"
                Else
                    ans0 = "Í#" + Math.Abs(y1).ToString + "/" + y2.ToString + "#" + ans2 + "ÌÒ"
                End If
        End Select

        '題意
        If y2 = 1 Then
            ' The reciprocal of the divisor uses squares, so y1's sign drops out. When |y1| is 1,
            ' the 1 in front of the letter is left out.
            ans3 = "#1/" + (y1 * y1).ToString + ans2 + "^#"
            If Math.Abs(y1) = 1 Then ans3 = "#1/" + ans2 + "^#"

        Else
            ans3 = "#" + (y2 * y2).ToString + "/" + (y1 * y1).ToString + ans2 + "^#"
            If Math.Abs(y1) = 1 Then ans3 = "Í#" + (y2 * y2).ToString + "/" + ans2 + "^#Ì"
        End If

        ' Same reduction and formatting for the third term, which carries the second letter.
        X0 = z1
        Y0 = z2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        z1 = X0 / Z0
        z2 = Y0 / Z0
        Select Case z2
            Case Is = 1
                Select Case z1
                    Case Is < -1
                        ansx = "(" + z1.ToString + xmi + ")"
                    Case Is = -1
                        ansx = "(-" + xmi + ")"
                    Case Is = 1
                        ansx = xmi
                    Case Is > 1
                        ansx = z1.ToString + xmi
                End Select
            Case Else
                If z1 < 0 Then
                    ansx = "Í-#" + Math.Abs(z1).ToString + "/" + z2.ToString + "#" + xmi + "Ì"
                Else
                    ansx = "#" + Math.Abs(z1).ToString + "/" + z2.ToString + "#" + xmi
                End If
        End Select

        ' Picks one of four factor orders. stkota0 keeps the same order but writes "× ans3" where
        ' the problem has "÷ ans0".
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = ans1 + "÷" + ans0 + "×" + ansx
                stkota0 = ans1 + "×" + ans3 + "×" + ansx
            Case 1
                monst0 = ans1 + "×" + ansx + "÷" + ans0
                stkota0 = ans1 + "×" + ansx + "×" + ans3
            Case 2
                monst0 = ansx + "÷" + ans0 + "×" + ans1
                stkota0 = ansx + "×" + ans3 + "×" + ans1
            Case 3
                monst0 = ansx + "×" + ans1 + "÷" + ans0
                stkota0 = ansx + "×" + ans1 + "×" + ans3
        End Select

        '答え
        X0 = x1 * z1 * y2 * y2
        ' The coefficient is recomputed from the reduced parts; reduction keeps each value, so the
        ' ratio equals the one the loop accepted. For example, x1=2, x2=1, y1=3, y2=1, z1=-3, z2=2
        ' gives X0 = -6 and Y0 = 18.
        Y0 = x2 * z2 * y1 * y1
        If Y0 < 0 Then
            X0 *= -1
            Y0 *= -1
        End If
        Z0 = 1
        ' Y0 is positive, so the search runs over 1..Y0; for -6/18 it ends with Z0 = 6.
        For i = 1 To Y0
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        bunsi = X0 / Z0
        bunbo = Y0 / Z0
        ' A whole coefficient of 1 is omitted and -1 becomes "-", because a letter follows. Thus
        ' -6/18 reduces to -1/3 and gives "-#1/3#".
        Select Case bunbo
            Case Is = 1
                Select Case bunsi
                    Case Is < -1
                        ansy = bunsi.ToString
                    Case Is = -1
                        ansy = "-"
                    Case Is = 1
                        ansy = ""
                    Case Is > 1
                        ansy = bunsi.ToString
                End Select
            Case Else
                If bunsi < 0 Then
                    ansy = "-#" + Math.Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
                Else
                    ansy = "#" + Math.Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
                End If
        End Select
        ' The answer is the coefficient, then the second letter, then "^", for example "-#1/3#y^".
        mkota0 = ansy + xmi + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Follows the same scheme as Siki70, except that the divisor's base contains both letters. The
    ''' letter parts then cancel, so the answer is a bare number.
    ''' </summary>
    Sub Siki71()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2, X0, Y0, Z0, bunsi, bunbo As Integer
        Dim zan1, zan2, zan3, zan4, zan5, zanx, zany, zanz As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        zan1 = ""
        zan2 = ""
        zan3 = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ran = rnd.Next(0, 10)
        Select Case ran
            Case 0 To 4
                zan3 = "x"
                xmi = "y"
                ymi = "z"
            Case 5 To 9
                zan3 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        ' The redraw rule is identical to Siki70: the reduced answer numerator and denominator
        ' must each stay under 100 in magnitude.
        Do
            x1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
            x2 = rnd.Next(1, 10)
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            y2 = rnd.Next(1, 10)
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
            z2 = rnd.Next(1, 10)
            X0 = x1 * z1 * y2 * y2
            Y0 = x2 * z2 * y1 * y1
            Z0 = 1
            For i = 1 To 1000
                If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
            Next
            X0 /= Z0
            Y0 /= Z0
        Loop Until Math.Abs(X0) < 100 And Math.Abs(Y0) < 100

        X0 = x1
        Y0 = x2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        x1 = X0 / Z0
        x2 = Y0 / Z0
        ' Formats the first term exactly as ans1 does in Siki70, with zan3 as the letter.
        Select Case x2
            Case Is = 1
                Select Case x1
                    Case Is < -1
                        zan1 = "(" + x1.ToString + zan3 + "^" + xmi + ")"
                    Case Is = -1
                        zan1 = "(-" + zan3 + "^" + xmi + ")"
                    Case Is = 1
                        zan1 = zan3 + "^" + xmi
                    Case Is > 1
                        zan1 = x1.ToString + zan3 + "^" + xmi
                End Select
            Case Else
                If x1 < 0 Then
                    zan1 = "Í-#" + Math.Abs(x1).ToString + "/" + x2.ToString + "#" + zan3 + "^" + xmi + "Ì"
                Else
                    zan1 = "#" + Math.Abs(x1).ToString + "/" + x2.ToString + "#" + zan3 + "^" + xmi
                End If
        End Select
        X0 = y1
        Y0 = y2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        y1 = X0 / Z0
        y2 = Y0 / Z0
        Select Case y2
            Case Is = 1
                Select Case y1
                    Case Is < -1
                        ' Both letters sit inside the bracket, and even y1 = 1 keeps its brackets
                        ' so the trailing "^" applies to the whole product.
                        zan2 = "(" + y1.ToString + zan3 + xmi + ")^"
                    Case Is = -1
                        zan2 = "(-" + zan3 + xmi + ")^"
                    Case Is = 1
                        zan2 = "(" + zan3 + xmi + ")^"
                    Case Is > 1
                        zan2 = "(" + y1.ToString + zan3 + xmi + ")^"
                End Select
            Case Else
                If y1 < 0 Then
                    zan2 = "Í-#" + Math.Abs(y1).ToString + "/" + y2.ToString + "#" + zan3 + xmi + "ÌÒ"
                Else
                    zan2 = "Í#" + Math.Abs(y1).ToString + "/" + y2.ToString + "#" + zan3 + xmi + "ÌÒ"
                End If
        End Select

        '題意
        If y2 = 1 Then
            ' The reciprocal of zan2 carries both letters, each followed by "^". Its coefficient
            ' is 1 over y1 squared, or y2 squared over y1 squared, with the 1 dropped when |y1| is
            ' 1.
            zan5 = "#1/" + (y1 * y1).ToString + zan3 + "^" + xmi + "^#"
            If Math.Abs(y1) = 1 Then zan5 = "#1/" + zan3 + "^" + xmi + "^#"
        Else
            zan5 = "#" + (y2 * y2).ToString + "/" + (y1 * y1).ToString + zan3 + "^" + xmi + "^#"
            If Math.Abs(y1) = 1 Then zan5 = "Í#" + (y2 * y2).ToString + "/" + zan3 + "^" + xmi + "^#Ì"
        End If

        X0 = z1
        Y0 = z2
        Z0 = 1
        For i = 1 To 10
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        z1 = X0 / Z0
        z2 = Y0 / Z0
        Select Case z2
            Case Is = 1
                Select Case z1
                    Case Is < -1
                        zanx = "(" + z1.ToString + xmi + ")"
                    Case Is = -1
                        zanx = "(-" + xmi + ")"
                    Case Is = 1
                        zanx = xmi
                    Case Is > 1
                        zanx = z1.ToString + xmi
                End Select
            Case Else
                If z1 < 0 Then
                    zanx = "Í-#" + Math.Abs(z1).ToString + "/" + z2.ToString + "#" + xmi + "Ì"
                Else
                    zanx = "#" + Math.Abs(z1).ToString + "/" + z2.ToString + "#" + xmi
                End If
        End Select

        ' The four orders match Siki70, with "÷ zan2" turned into "× zan5" in stkota0.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = zan1 + "÷" + zan2 + "×" + zanx
                stkota0 = zan1 + "×" + zan5 + "×" + zanx
            Case 1
                monst0 = zan1 + "×" + zanx + "÷" + zan2
                stkota0 = zan1 + "×" + zanx + "×" + zan5
            Case 2
                monst0 = zanx + "÷" + zan2 + "×" + zan1
                stkota0 = zanx + "×" + zan5 + "×" + zan1
            Case 3
                monst0 = zanx + "×" + zan1 + "÷" + zan2
                stkota0 = zanx + "×" + zan1 + "×" + zan5
        End Select

        '答え
        X0 = x1 * z1 * y2 * y2
        Y0 = x2 * z2 * y1 * y1
        If Y0 < 0 Then
            X0 *= -1
            Y0 *= -1
        End If
        Z0 = 1
        ' Y0 = x2*z2*y1*y1 is at least 1, so this search always has a range.
        For i = 1 To Y0
            If X0 Mod i = 0 And Y0 Mod i = 0 Then Z0 = i
        Next
        bunsi = X0 / Z0
        bunbo = Y0 / Z0
        ' No letter follows here, so ±1 is written out as "-1" or "1" instead of being shortened.
        Select Case bunbo
            Case Is = 1
                Select Case bunsi
                    Case Is < -1
                        zany = bunsi.ToString
                    Case Is = -1
                        zany = "-1"
                    Case Is = 1
                        zany = "1"
                    Case Is > 1
                        zany = bunsi.ToString
                End Select
            Case Else
                If bunsi < 0 Then
                    zany = "-#" + Math.Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
                Else
                    zany = "#" + Math.Abs(bunsi).ToString + "/" + bunbo.ToString + "#"
                End If
        End Select
        ' The answer is the number alone.
        mkota0 = zany
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds an integer-only problem: a two-letter term divided by a coefficient times the second
    ''' letter and by a coefficient times the first letter, in either order.
    ''' </summary>
    Sub Siki72()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2 As Integer
        Dim zan1, zan2, zan3, zan4, zan5, zanx, zany, zanz, zans As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        zan1 = ""
        zan2 = ""
        zan3 = ""
        zan4 = ""
        zany = ""
        zanz = ""
        zans = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ' ran is 0..8, so x/y is chosen 8 times in 9 and a/b once.
        ran = rnd.Next(0, 9)
        Select Case ran
            Case 0 To 7
                zan3 = "x"
                xmi = "y"
                ymi = "z"
            Case 8
                zan3 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        ' x1 is drawn from ±1..99 and y1, z1 from ±1..9, repeating until y1*z1 divides x1. For
        ' example, x1 = -24, y1 = 3, z1 = -2 passes because 6 divides 24.
        Do
            x1 = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
        Loop Until x1 Mod (y1 * z1) = 0 And Math.Abs(x1 / y1 / z1) < 100
        ' Coefficient formatting: 1 is omitted, -1 becomes "-", and other negatives are wrapped in
        ' round brackets.
        Select Case x1
            Case Is < -1
                zan1 = "(" + x1.ToString + zan3 + xmi + ")"
            Case Is = -1
                zan1 = "(-" + zan3 + xmi + ")"
            Case Is = 1
                zan1 = zan3 + xmi
            Case Is > 1
                zan1 = x1.ToString + zan3 + xmi
        End Select
        Select Case y1
            Case Is < -1
                zan2 = "(" + y1.ToString + xmi + ")"
            Case Is = -1
                zan2 = "(-" + xmi + ")"
            Case Is = 1
                zan2 = xmi
            Case Is > 1
                zan2 = y1.ToString + xmi
        End Select
        ' The reciprocal of zan2 is 1 over the absolute coefficient; a negative sign is placed in
        ' front inside Í…Ì.
        Select Case y1
            Case Is < -1
                zany = "Í-#1/" + (-1 * y1).ToString + xmi + "#Ì"
            Case Is = -1
                zany = "Í-#1/" + xmi + "#Ì"
            Case Is = 1
                zany = "#1/" + xmi + "#"
            Case Is > 1
                zany = "#1/" + y1.ToString + xmi + "#"
        End Select
        Select Case z1
            Case Is < -1
                zan4 = "(" + z1.ToString + zan3 + ")"
            Case Is = -1
                zan4 = "(-" + zan3 + ")"
            Case Is = 1
                zan4 = zan3
            Case Is > 1
                zan4 = z1.ToString + zan3
        End Select
        Select Case z1
            Case Is < -1
                zanz = "Í-#1/" + (-1 * z1).ToString + zan3 + "#Ì"
            Case Is = -1
                zanz = "Í-#1/" + zan3 + "#Ì"
            Case Is = 1
                zanz = "#1/" + zan3 + "#"
            Case Is > 1
                zanz = "#1/" + z1.ToString + zan3 + "#"
        End Select


        ' A 50% coin picks which divisor comes first, and stkota0 follows the same order with
        ' reciprocals.
        If rnd.Next(0, 2) < 1 Then
            monst0 = zan1 + "÷" + zan2 + "÷" + zan4
            stkota0 = zan1 + "×" + zany + "×" + zanz
        Else
            monst0 = zan1 + "÷" + zan4 + "÷" + zan2
            stkota0 = zan1 + "×" + zanz + "×" + zany
        End If


        '答え
        x2 = x1 / y1 / z1
        ' x1 / y1 / z1 is computed in floating point and stored as Integer; it is exact because
        ' the loop guaranteed divisibility. It is never 0, since x1 is nonzero, so one case always
        ' matches. The example gives -24 / 3 / -2 = 4.
        Select Case x2
            Case Is < -1
                zans = x2.ToString
            Case Is = -1
                zans = "-1"
            Case Is = 1
                zans = "1"
            Case Is > 1
                zans = x2.ToString
        End Select
        mkota0 = zans
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same coefficient drawing as Siki72, but the dividend joins its letters with "~", the first
    ''' divisor holds both letters, and the answer ends in the first letter. It also sets miti(2) to
    ''' 3.
    ''' </summary>
    Sub Siki73()
        Call syoki()
        miti(1) = 1
        miti(2) = 3
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2 As Integer
        Dim zan1, zan2, zan3, zan4, zan5, zanx, zany, zanz, zans As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        zan1 = ""
        zan2 = ""
        zan3 = ""
        zan4 = ""
        zany = ""
        zanz = ""
        zans = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ran = rnd.Next(0, 9)
        Select Case ran
            Case 0 To 7
                zan3 = "x"
                xmi = "y"
                ymi = "z"
            Case 8
                zan3 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        Do
            x1 = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
        Loop Until x1 Mod (y1 * z1) = 0 And Math.Abs(x1 / y1 / z1) < 100
        ' The dividend places "~" between the two letters; signs and ±1 are handled as in Siki72.
        Select Case x1
            Case Is < -1
                zan1 = "(" + x1.ToString + zan3 + "~" + xmi + ")"
            Case Is = -1
                zan1 = "(-" + zan3 + "~" + xmi + ")"
            Case Is = 1
                zan1 = zan3 + "~" + xmi
            Case Is > 1
                zan1 = x1.ToString + zan3 + "~" + xmi
        End Select
        Select Case y1
            Case Is < -1
                zan2 = "(" + y1.ToString + zan3 + xmi + ")"
            Case Is = -1
                zan2 = "(-" + zan3 + xmi + ")"
            Case Is = 1
                zan2 = zan3 + xmi
            Case Is > 1
                zan2 = y1.ToString + zan3 + xmi
        End Select
        Select Case z1
            Case Is < -1
                zan4 = "(" + z1.ToString + zan3 + ")"
            Case Is = -1
                zan4 = "(-" + zan3 + ")"
            Case Is = 1
                zan4 = zan3
            Case Is > 1
                zan4 = z1.ToString + zan3
        End Select
        ' The reciprocal of the two-letter divisor follows the Siki72 sign rule.
        Select Case y1
            Case Is < -1
                zany = "Í-#1/" + (-1 * y1).ToString + zan3 + xmi + "#Ì"
            Case Is = -1
                zany = "Í-#1/" + zan3 + xmi + "#Ì"
            Case Is = 1
                zany = "#1/" + zan3 + xmi + "#"
            Case Is > 1
                zany = "#1/" + y1.ToString + zan3 + xmi + "#"
        End Select
        Select Case z1
            Case Is < -1
                zanz = "Í-#1/" + (-1 * z1).ToString + zan3 + "#Ì"
            Case Is = -1
                zanz = "Í-#1/" + zan3 + "#Ì"
            Case Is = 1
                zanz = "#1/" + zan3 + "#"
            Case Is > 1
                zanz = "#1/" + z1.ToString + zan3 + "#"
        End Select


        If rnd.Next(0, 2) < 1 Then
            monst0 = zan1 + "÷" + zan2 + "÷" + zan4
            stkota0 = zan1 + "×" + zany + "×" + zanz
        Else
            monst0 = zan1 + "÷" + zan4 + "÷" + zan2
            stkota0 = zan1 + "×" + zanz + "×" + zany
        End If


        '答え
        x2 = x1 / y1 / z1
        ' A letter is appended to the answer, so 1 is omitted and -1 becomes "-".
        Select Case x2
            Case Is < -1
                zans = x2.ToString
            Case Is = -1
                zans = "-"
            Case Is = 1
                zans = ""
            Case Is > 1
                zans = x2.ToString
        End Select
        ' The answer is the integer quotient followed by the first letter.
        mkota0 = zans + zan3
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' The dividend's coefficient is built as a multiple of y1 squared times z1. The first divisor
    ''' is a squared first-letter term, and the second is a second-letter term, so the answer is an
    ''' integer times both letters.
    ''' </summary>
    Sub Siki74()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2 As Integer
        Dim zan1, zan2, zan3, zan4, zan5, zanx, zany, zanz, zans As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        zan1 = ""
        zan2 = ""
        zan3 = ""
        zan4 = ""
        zany = ""
        zanz = ""
        zans = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ran = rnd.Next(0, 9)
        Select Case ran
            Case 0 To 7
                zan3 = "x"
                xmi = "y"
                ymi = "z"
            Case 8
                zan3 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        ' x1 = y1*y1*z1*k with k in 1..5 and a random sign, so divisibility holds by construction;
        ' only |x1| < 100 is retried. For example, y1 = -3, z1 = 2, k = 2 gives 36 or -36.
        Do
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
            x1 = y1 * y1 * z1 * rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
        Loop Until Math.Abs(x1) < 100
        ' The dividend carries "~" between the letters and "^" after the second letter; negatives
        ' are bracketed and ±1 coefficients shortened.
        Select Case x1
            Case Is < -1
                zan1 = "(" + x1.ToString + zan3 + "~" + xmi + "^)"
            Case Is = -1
                zan1 = "(-" + zan3 + "~" + xmi + "^)"
            Case Is = 1
                zan1 = zan3 + "~" + xmi + "^"
            Case Is > 1
                zan1 = x1.ToString + zan3 + "~" + xmi + "^"
        End Select
        ' Like Siki70's divisor, the bracket is kept for any coefficient other than 1 so the
        ' trailing "^" covers the coefficient too.
        Select Case y1
            Case Is < -1
                zan2 = "(" + y1.ToString + zan3 + ")^"
            Case Is = -1
                zan2 = "(-" + zan3 + ")^"
            Case Is = 1
                zan2 = zan3 + "^"
            Case Is > 1
                zan2 = "(" + y1.ToString + zan3 + ")^"
        End Select
        Select Case z1
            Case Is < -1
                zan4 = "(" + z1.ToString + xmi + ")"
            Case Is = -1
                zan4 = "(-" + xmi + ")"
            Case Is = 1
                zan4 = xmi
            Case Is > 1
                zan4 = z1.ToString + xmi
        End Select
        ' Squaring removes y1's sign, so zany needs no negative branch; for |y1| = 1 the 1 before
        ' the letter is dropped.
        zany = "#1/" + (y1 * y1).ToString + zan3 + "^#"
        If Math.Abs(y1) = 1 Then zany = "#1/" + zan3 + "^#"
        ' The reciprocal of the second-letter divisor follows the same sign rule as Siki72.
        Select Case z1
            Case Is < -1
                zanz = "Í-#1/" + (-1 * z1).ToString + xmi + "#Ì"
            Case Is = -1
                zanz = "Í-#1/" + xmi + "#Ì"
            Case Is = 1
                zanz = "#1/" + xmi + "#"
            Case Is > 1
                zanz = "#1/" + z1.ToString + xmi + "#"
        End Select


        If rnd.Next(0, 2) < 1 Then
            monst0 = zan1 + "÷" + zan2 + "÷" + zan4
            stkota0 = zan1 + "×" + zany + "×" + zanz
        Else
            monst0 = zan1 + "÷" + zan4 + "÷" + zan2
            stkota0 = zan1 + "×" + zanz + "×" + zany
        End If


        '答え
        x2 = x1 / y1 / z1 / y1
        ' Dividing by y1 twice undoes the y1*y1 factor, so the result is always an integer. With
        ' x1 = 36, y1 = -3, z1 = 2 it is 36 / -3 / 2 / -3 = 2.
        Select Case x2
            Case Is < -1
                zans = x2.ToString
            Case Is = -1
                zans = "-"
            Case Is = 1
                zans = ""
            Case Is > 1
                zans = x2.ToString
        End Select
        ' The answer is the coefficient followed by both letters, for example "2xy".
        mkota0 = zans + zan3 + xmi
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' The dividend is a bracketed two-letter term with a trailing "^". It is divided by a
    ''' two-letter term and by a first-letter term. The step string writes the dividend's
    ''' coefficient as |x1|×|x1|, and the answer is an integer times the second letter.
    ''' </summary>
    Sub Siki75()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        '分数式の除法
        Dim x1, x2, y1, y2, z1, z2 As Integer
        Dim zan1, zan2, zan3, zan4, zan5, zanx, zany, zanz, zans As String
        Dim xmi, ymi, zmi, xxmi, yymi, zzmi As String
        zan1 = ""
        zan2 = ""
        zan3 = ""
        zan4 = ""
        zany = ""
        zanz = ""
        zans = ""
        xmi = ""
        ymi = ""
        zmi = ""
        xxmi = ""
        yymi = ""
        zzmi = ""
        Dim ran As Integer
        ran = rnd.Next(0, 9)
        Select Case ran
            Case 0 To 7
                zan3 = "x"
                xmi = "y"
                ymi = "z"
            Case 8
                zan3 = "a"
                xmi = "b"
                ymi = "c"
        End Select
        ' Mod binds looser than *, so the test is (x1*x1) Mod (y1*z1). It redraws until y1*z1
        ' divides x1 squared and the quotient is under 100 in magnitude. For example, x1 = 6, y1 =
        ' -4, z1 = 3 passes with 36 / -12 = -3.
        Do
            x1 = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then x1 *= -1
            y1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then y1 *= -1
            z1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then z1 *= -1
        Loop Until x1 * x1 Mod (y1 * z1) = 0 And Math.Abs(x1 * x1 / y1 / z1) < 100
        ' The bracket is kept even for x1 = 1 so the trailing "^" covers the whole product.
        Select Case x1
            Case Is < -1
                zan1 = "(" + x1.ToString + zan3 + xmi + ")^"
            Case Is = -1
                zan1 = "(-" + zan3 + xmi + ")^"
            Case Is = 1
                zan1 = "(" + zan3 + xmi + ")^"
            Case Is > 1
                zan1 = "(" + x1.ToString + zan3 + xmi + ")^"
        End Select
        Select Case y1
            Case Is < -1
                zan2 = "(" + y1.ToString + zan3 + xmi + ")"
            Case Is = -1
                zan2 = "(-" + zan3 + xmi + ")"
            Case Is = 1
                zan2 = zan3 + xmi
            Case Is > 1
                zan2 = y1.ToString + zan3 + xmi
        End Select
        Select Case z1
            Case Is < -1
                zan4 = "(" + z1.ToString + zan3 + ")"
            Case Is = -1
                zan4 = "(-" + zan3 + ")"
            Case Is = 1
                zan4 = zan3
            Case Is > 1
                zan4 = z1.ToString + zan3
        End Select
        ' The squared coefficient is never negative, so absolute values are written. When |x1| is
        ' 1, the multiplication is omitted and only the letters with "^" remain.
        zan5 = Math.Abs(x1).ToString + "×" + Math.Abs(x1).ToString + "×" + zan3 + "^" + xmi + "^"
        If Math.Abs(x1) = 1 Then zan5 = zan3 + "^" + xmi + "^"
        ' Reciprocal terms use the same sign placement as Siki72 and Siki73.
        Select Case y1
            Case Is < -1
                zany = "Í-#1/" + (-1 * y1).ToString + zan3 + xmi + "#Ì"
            Case Is = -1
                zany = "Í-#1/" + zan3 + xmi + "#Ì"
            Case Is = 1
                zany = "#1/" + zan3 + xmi + "#"
            Case Is > 1
                zany = "#1/" + y1.ToString + zan3 + xmi + "#"
        End Select
        Select Case z1
            Case Is < -1
                zanz = "Í-#1/" + (-1 * z1).ToString + zan3 + "#Ì"
            Case Is = -1
                zanz = "Í-#1/" + zan3 + "#Ì"
            Case Is = 1
                zanz = "#1/" + zan3 + "#"
            Case Is > 1
                zanz = "#1/" + z1.ToString + zan3 + "#"
        End Select


        If rnd.Next(0, 2) < 1 Then
            monst0 = zan1 + "÷" + zan2 + "÷" + zan4
            stkota0 = zan5 + "×" + zany + "×" + zanz
        Else
            monst0 = zan1 + "÷" + zan4 + "÷" + zan2
            stkota0 = zan5 + "×" + zanz + "×" + zany
        End If


        '答え
        x2 = x1 * x1 / y1 / z1
        ' The quotient is exact because of the loop's Mod test. With x1 = 6, y1 = -4, z1 = 3 it is
        ' 36 / -4 / 3 = -3.
        Select Case x2
            Case Is < -1
                zans = x2.ToString
            Case Is = -1
                zans = "-"
            Case Is = 1
                zans = ""
            Case Is > 1
                zans = x2.ToString
        End Select
        ' The answer is the coefficient followed by the second letter, for example "-3y".
        mkota0 = zans + xmi
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
