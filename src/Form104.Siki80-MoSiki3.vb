' Builds randomized algebra drill problems: two exercises that divide powers of monomials, and
' three exercises that solve a literal equation for the letter shown in brackets. Each method
' first calls syoki, sets miti entries and the fixed instruction in monst(0), then writes shared
' fields of the form: the problem text to monst0, the first working step to stkota0, the final
' answer to mkota0, and later steps to stkota1 and stkota2. Coefficients come from the shared rnd
' as 1 to 9, each with a random sign, and are reduced by trial division before being turned into
' text. Fractions are written as #numerator/denominator#.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds (a/e·XY)^ ÷ (b/f·XY) ÷ (c/h·X), with the two divisors in random order, and answers it
    ''' as a single coefficient times the second letter. The power cancels down to just the Y letter
    ''' because X²Y² / (XY · X) = Y.
    ''' </summary>
    Sub Siki80()

        Call syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        Dim m, n, nn, x, y, z, a, b, c, d, e, f, h, i, j, k, l, s, t, u, v As Integer
        Dim xx, yy, zz As String
        xx = ""
        yy = ""
        zz = ""
        Dim monst1, monst2 As String
        Dim kota0 As String = ""
        monst1 = ""
        monst2 = ""
        Dim stkota01, stkota02, stkota03, stkota04, stkota05, stkota06, stkota07 As String
        stkota01 = ""
        stkota02 = ""
        stkota03 = ""
        stkota04 = ""
        stkota05 = ""
        stkota06 = ""
        stkota07 = ""

        ' rnd.Next(0, 9) returns 0 through 8, so the x/y letter pair is used for eight of nine
        ' values and a/b for the remaining one. monst2 is assigned here but later overwritten by
        ' the answer coefficient.
        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                yy = "x"
                monst1 = "y"
                monst2 = "z"
            Case 8
                yy = "a"
                monst1 = "b"
                monst2 = "c"
        End Select
        ' Draws fresh coefficients until the reduced answer fraction a²hf / (e²cb) has both
        ' numerator and denominator below 100 in absolute value, which keeps the answer small.
        ' None of the values can be zero, so the Mod tests below never see a zero numerator.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            Else

            End If

            e = rnd.Next(1, 10)


            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            Else

            End If

            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            Else


            End If


            h = rnd.Next(1, 10)
            ' These are the unreduced numerator and denominator of the answer coefficient, squared
            ' in a and e to match the squared first term.
            j = a * a * h * f
            k = e * e * c * b
            l = 1
            ' Keeps the largest kk up to 100 that divides both values; Mod of a negative number is
            ' zero exactly when it divides. Because the / result is assigned to an Integer and the
            ' division is exact, no rounding happens. Example: 1296 and -96 share 48, giving 27
            ' and -2.
            For kk As Integer = 1 To 100
                If j Mod kk = 0 And k Mod kk = 0 Then
                    l = kk
                End If
            Next
            j = j / l
            k = k / l


            ' A second pass removes a common factor left behind when the true common divisor is
            ' larger than 100, such as 200, where the first pass only divides out 100.
            l = 1
            For kk As Integer = 1 To 100
                If j Mod kk = 0 And k Mod kk = 0 Then
                    l = kk
                End If
            Next
            j = j / l
            k = k / l


        Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100


        ' Reduces the fraction a/e of the first term. A divisor up to 10 is enough because both
        ' values lie within 1 to 9 in size. Example: a=-6, e=4 gives l=2, so a=-3 and e=2.
        j = a
        k = e

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l

        ' With a whole coefficient, a coefficient of ±1 is shown only as its sign. Otherwise the
        ' fraction keeps its sign in front of the # block, and the term is wrapped in marker
        ' characters.
        Select Case e
            Case Is = 1
                Select Case a
                    Case Is < -1
                        xx = "(" + a.ToString + yy + monst1 + ")^"
                    Case Is = -1
                        xx = "(-" + yy + monst1 + ")^"
                    Case Is = 1
                        xx = "(" + yy + monst1 + ")^"
                    Case Is > 1
                        xx = "(" + a.ToString + yy + monst1 + ")^"
                End Select
            Case Else
                If a < 0 Then
                    xx = "Í" + "-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yy + monst1 + "ÌÒ"

                Else
                    xx = "Í" + "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yy + monst1 + "ÌÒ"
                End If

        End Select


        ' This is the expanded square of the first term, with coefficient a² over e². The numeral
        ' is dropped when |a| is 1, because a² is then 1.
        If e = 1 Then
            stkota04 = (a * a).ToString + yy + "^" + monst1 + "^"
            If Math.Abs(a) = 1 Then
                stkota04 = yy + "^" + monst1 + "^"
            End If
        Else
            stkota04 = "#" + (a * a).ToString + yy + "^" + monst1 + "^" + "/" + (e * e).ToString + "#"
            If Math.Abs(a) = 1 Then
                stkota04 = "#" + yy + "^" + monst1 + "^" + "/" + (e * e).ToString + "#"
            End If

        End If


        ' Reduces b/f the same way, so that zz, stkota06 and the final j and k all use the reduced
        ' values.
        j = b
        k = f

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l

        ' zz is the divisor b/f·XY. A positive whole coefficient is written without parentheses.
        Select Case f
            Case Is = 1
                Select Case b
                    Case Is < -1
                        zz = "(" + b.ToString + yy + monst1 + ")"
                    Case Is = -1
                        zz = "(-" + yy + monst1 + ")"
                    Case Is = 1
                        zz = "" + yy + monst1 + ""
                    Case Is > 1
                        zz = "" + b.ToString + yy + monst1 + ""
                End Select
            Case Else
                If b < 0 Then
                    zz = "Í" + "-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yy + monst1 + "Ì"

                Else
                    zz = "Í" + "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yy + monst1 + "Ì"
                End If

        End Select


        ' Reduces c/h for the third term, which carries only the X letter.
        j = c
        k = h

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l

        Select Case h
            Case Is = 1
                Select Case c
                    Case Is < -1
                        stkota01 = "(" + c.ToString + yy + ")"
                    Case Is = -1
                        stkota01 = "(-" + yy + ")"
                    Case Is = 1
                        stkota01 = "" + yy + ""
                    Case Is > 1
                        stkota01 = "" + c.ToString + yy + ""
                End Select
            Case Else
                If c < 0 Then
                    stkota01 = "Í" + "-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yy + "Ì"

                Else
                    stkota01 = "" + "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yy + ""


                End If

        End Select

        ' stkota06 is the reciprocal of zz, f/(b·XY), used when division is rewritten as
        ' multiplication. For a negative b the minus sign is moved in front of the fraction.
        Select Case f
            Case Is = 1
                Select Case b
                    Case Is < -1
                        stkota06 = "Í-#1/" + (-1 * b).ToString + yy + monst1 + "#Ì"
                    Case Is = -1
                        stkota06 = "Í-#1/" + yy + monst1 + "#Ì"
                    Case Is = 1
                        stkota06 = "#1/" + yy + monst1 + "#"
                    Case Is > 1
                        stkota06 = "#1/" + b.ToString + yy + monst1 + "#"
                End Select
            Case Else
                If b < 0 Then
                    stkota06 = "Í" + "-#" + f.ToString + "/" + Math.Abs(b).ToString + yy + monst1 + "#Ì"
                    If Math.Abs(b) = 1 Then
                        stkota06 = "Í" + "-#" + f.ToString + "/" + yy + monst1 + "#Ì"
                    End If

                Else
                    stkota06 = "" + "#" + f.ToString + "/" + Math.Abs(b).ToString + yy + monst1 + "#"
                    If Math.Abs(b) = 1 Then
                        stkota06 = "" + "#" + f.ToString + "/" + yy + monst1 + "#"
                    End If

                End If

        End Select

        ' stkota07 is the reciprocal of stkota01, h/(c·X), built with the same sign rules as
        ' stkota06.
        Select Case h
            Case Is = 1
                Select Case c
                    Case Is < -1
                        stkota07 = "Í-#1/" + (-1 * c).ToString + yy + "#Ì"
                    Case Is = -1
                        stkota07 = "Í-#1/" + yy + "#Ì"
                    Case Is = 1
                        stkota07 = "#1/" + yy + "#"
                    Case Is > 1
                        stkota07 = "#1/" + c.ToString + yy + "#"
                End Select
            Case Else
                If c < 0 Then
                    stkota07 = "Í" + "-#" + h.ToString + "/" + Math.Abs(c).ToString + yy + "#Ì"
                    If Math.Abs(c) = 1 Then
                        stkota07 = "Í" + "-#" + h.ToString + "/" + yy + "#Ì"
                    End If

                Else
                    stkota07 = "" + "#" + h.ToString + "/" + Math.Abs(c).ToString + yy + "#"
                    If Math.Abs(c) = 1 Then
                        stkota07 = "" + "#" + h.ToString + "/" + yy + "#"
                    End If


                End If
        End Select

        ' A single coin flip sets both the order of the divisors in the problem and the matching
        ' order of the reciprocals in the first step, so the two always correspond.
        If rnd.Next(0, 2) < 1 Then
            monst0 = xx + "÷" + zz + "÷" + stkota01
            stkota0 = stkota04 + "×" + stkota06 + "×" + stkota07
        Else
            monst0 = xx + "÷" + stkota01 + "÷" + zz
            stkota0 = stkota04 + "×" + stkota07 + "×" + stkota06
        End If

        ' Recomputes the answer from the reduced terms. If the denominator is negative, the sign
        ' moves to the numerator. Example: a=-3, e=2, b=1, f=3, c=-1, h=2 gives j=54 and k=-4,
        ' which becomes -54/4.
        j = a * a * h * f
        k = e * e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If


        ' Two reducing passes as in the loop. Continuing the example, -54/4 becomes m=-27, n=2.
        l = 1
        For kk As Integer = 1 To 100
            If j Mod kk = 0 And k Mod kk = 0 Then
                l = kk
            End If
        Next
        j = j / l
        k = k / l


        l = 1
        For kk As Integer = 1 To 100
            If j Mod kk = 0 And k Mod kk = 0 Then
                l = kk
            End If
        Next
        m = j / l
        n = k / l

        ' A whole answer of 1 or -1 shows only "" or "-" before the letter. A fraction puts any
        ' minus sign outside the # block, so the example gives -#27/2#.
        Select Case n
            Case Is = 1
                Select Case m
                    Case Is < -1
                        monst2 = m.ToString
                    Case Is = -1
                        monst2 = "-"
                    Case Is = 1
                        monst2 = ""
                    Case Is > 1
                        monst2 = m.ToString
                End Select

            Case Else
                If m < 0 Then
                    monst2 = "-#" + Math.Abs(m).ToString + "/" + n.ToString + "#"
                Else

                    monst2 = "#" + Math.Abs(m).ToString + "/" + n.ToString + "#"

                End If
        End Select

        ' The answer is the coefficient followed by the Y letter (monst1). stkota1 repeats it and
        ' stkota2 is cleared.
        mkota0 = monst2 + monst1

        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same scheme as Siki80, but the first term is cubed, the divisor zz carries a squared Y, and
    ''' the answer is a coefficient times the X letter, because X³Y³ / (XY² · XY) = X.
    ''' </summary>
    Sub Siki81()

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim m, n, nn, x, y, z, a, b, c, d, e, f, h, i, j, k, l, s, t, u, v As Integer
        Dim xx, yy, zz As String
        xx = ""
        yy = ""
        zz = ""
        Dim monst1, monst2 As String
        Dim kota0 As String = ""
        monst1 = ""
        monst2 = ""
        Dim stkota01, stkota02, stkota03, stkota04, stkota05, stkota06, stkota07 As String
        stkota01 = ""
        stkota02 = ""
        stkota03 = ""
        stkota04 = ""
        stkota05 = ""
        stkota06 = ""
        stkota07 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                yy = "x"
                monst1 = "y"
                monst2 = "z"
            Case 8
                yy = "a"
                monst1 = "b"
                monst2 = "c"
        End Select
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            Else

            End If

            e = rnd.Next(1, 10)


            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            Else

            End If

            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            Else


            End If



            h = rnd.Next(1, 10)
            ' The cube of a and e enters the size check. With magnitudes up to 9 the unreduced
            ' product stays well within Integer range, for example 9·9·9·9·9 = 59049.
            j = a * a * a * h * f
            k = e * e * e * c * b
            l = 1
            For kk As Integer = 1 To 100
                If j Mod kk = 0 And k Mod kk = 0 Then
                    l = kk
                End If
            Next
            j = j / l
            k = k / l


            l = 1
            For kk As Integer = 1 To 100
                If j Mod kk = 0 And k Mod kk = 0 Then
                    l = kk
                End If
            Next
            j = j / l
            k = k / l


        Loop Until Math.Abs(j) < 100 And Math.Abs(k) < 100


        j = a
        k = e

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l

        ' Here the power marker is ~, paired with a coefficient multiplied three times in
        ' stkota04, where Siki80 pairs ^ with a².
        Select Case e
            Case Is = 1
                Select Case a
                    Case Is < -1
                        xx = "(" + a.ToString + yy + monst1 + ")~"
                        ' Unlike Siki80, the first step writes the cube as an explicit product of
                        ' three factors instead of a computed number. Negative factors are shown
                        ' in parentheses.
                        stkota04 = "(" + a.ToString + ")" + "×" + "(" + a.ToString + ")" + "×" + "(" + a.ToString + ")" + "×" + yy + "~" + monst1 + "~"

                    Case Is = -1
                        xx = "(-" + yy + monst1 + ")~"
                        stkota04 = "(-1)" + "×" + "(-1)" + "×" + "(-1)" + "×" + yy + "~" + monst1 + "~"

                    Case Is = 1
                        xx = "(" + yy + monst1 + ")~"
                        stkota04 = "" + yy + "~" + monst1 + "~"

                    Case Is > 1
                        xx = "(" + a.ToString + yy + monst1 + ")~"
                        stkota04 = "" + a.ToString + "×" + a.ToString + "×" + a.ToString + "×" + yy + "~" + monst1 + "~"


                End Select
            Case Else
                If a < 0 Then
                    xx = "Í" + "-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yy + monst1 + "ÌÓ"
                    ' For a fractional coefficient, the step writes the three numerator factors
                    ' over the three denominator factors inside one # block, followed by the
                    ' letters with their power markers.
                    stkota04 = "#" + "(" + a.ToString + ")" + "× " + "(" + a.ToString + ")" + "× " + "(" + a.ToString + ")" + "/" + e.ToString + "× " + e.ToString + "× " + e.ToString + "#" + "×" + yy + "~" + monst1 + "~"

                Else
                    xx = "Í" + "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yy + monst1 + "ÌÓ"
                    stkota04 = "#" + a.ToString + "× " + a.ToString + "× " + a.ToString + "/" + e.ToString + "× " + e.ToString + "× " + e.ToString + "#" + "×" + yy + "~" + monst1 + "~"

                End If

        End Select

        j = b
        k = f

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l

        ' zz is b/f·XY^, so ^ appears after the Y letter, inside the parentheses when b is
        ' negative.
        Select Case f
            Case Is = 1
                Select Case b
                    Case Is < -1
                        zz = "(" + b.ToString + yy + monst1 + "^)"
                    Case Is = -1
                        zz = "(-" + yy + monst1 + "^)"
                    Case Is = 1
                        zz = "" + yy + monst1 + "^"
                    Case Is > 1
                        zz = "" + b.ToString + yy + monst1 + "^"
                End Select
            Case Else
                If b < 0 Then
                    zz = "Í" + "-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yy + monst1 + "^Ì"

                Else
                    zz = "Í" + "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yy + monst1 + "^Ì"
                End If

        End Select

        j = c
        k = h

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l

        ' In this method the third term has both letters, which is what leaves only X in the
        ' answer.
        Select Case h
            Case Is = 1
                Select Case c
                    Case Is < -1
                        stkota01 = "(" + c.ToString + yy + monst1 + ")"
                    Case Is = -1
                        stkota01 = "(-" + yy + monst1 + ")"
                    Case Is = 1
                        stkota01 = "" + yy + monst1 + ""
                    Case Is > 1
                        stkota01 = "" + c.ToString + yy + monst1 + ""
                End Select
            Case Else
                If c < 0 Then
                    stkota01 = "Í" + "-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yy + monst1 + "Ì"

                Else
                    stkota01 = "" + "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yy + monst1 + ""


                End If

        End Select

        ' The reciprocal of zz keeps the ^ on the Y letter in its denominator.
        Select Case f
            Case Is = 1
                Select Case b
                    Case Is < -1
                        stkota06 = "Í-#1/" + (-1 * b).ToString + yy + monst1 + "^#Ì"

                    Case Is = -1
                        stkota06 = "Í-#1/" + yy + monst1 + "^#Ì"
                    Case Is = 1
                        stkota06 = "#1/" + yy + monst1 + "^#"
                    Case Is > 1
                        stkota06 = "#1/" + b.ToString + yy + monst1 + "^#"

                End Select
            Case Else
                If b < 0 Then
                    stkota06 = "Í" + "-#" + f.ToString + "/" + Math.Abs(b).ToString + yy + monst1 + "^#Ì"
                    If Math.Abs(b) = 1 Then
                        stkota06 = "Í" + "-#" + f.ToString + "/" + yy + monst1 + "^#Ì"
                    End If

                Else
                    stkota06 = "" + "#" + f.ToString + "/" + Math.Abs(b).ToString + yy + monst1 + "^#"
                    If Math.Abs(b) = 1 Then
                        stkota06 = "" + "#" + f.ToString + "/" + yy + monst1 + "^#"
                    End If

                End If

        End Select

        Select Case h
            Case Is = 1
                Select Case c
                    Case Is < -1
                        stkota07 = "Í-#1/" + (-1 * c).ToString + yy + monst1 + "#Ì"
                    Case Is = -1
                        stkota07 = "Í-#1/" + yy + monst1 + "#Ì"
                    Case Is = 1
                        stkota07 = "#1/" + yy + monst1 + "#"
                    Case Is > 1
                        stkota07 = "#1/" + c.ToString + yy + monst1 + "#"
                End Select
            Case Else
                If c < 0 Then
                    stkota07 = "Í" + "-#" + h.ToString + "/" + Math.Abs(c).ToString + yy + monst1 + "#Ì"
                    If Math.Abs(c) = 1 Then
                        stkota07 = "Í" + "-#" + h.ToString + "/" + yy + monst1 + "#Ì"
                    End If

                Else
                    stkota07 = "" + "#" + h.ToString + "/" + Math.Abs(c).ToString + yy + monst1 + "#"
                    If Math.Abs(c) = 1 Then
                        stkota07 = "" + "#" + h.ToString + "/" + yy + monst1 + "#"
                    End If


                End If
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = xx + "÷" + zz + "÷" + stkota01
            stkota0 = stkota04 + "×" + stkota06 + "×" + stkota07
        Else
            monst0 = xx + "÷" + stkota01 + "÷" + zz
            stkota0 = stkota04 + "×" + stkota07 + "×" + stkota06
        End If

        ' The answer is a³hf / (e³cb) from the reduced terms. The sign is moved to the numerator
        ' and the fraction is reduced twice, as in Siki80.
        j = a * a * a * h * f
        k = e * e * e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If


        l = 1
        For kk As Integer = 1 To 100
            If j Mod kk = 0 And k Mod kk = 0 Then
                l = kk
            End If
        Next
        j = j / l
        k = k / l


        l = 1
        For kk As Integer = 1 To 100
            If j Mod kk = 0 And k Mod kk = 0 Then
                l = kk
            End If
        Next
        m = j / l
        n = k / l

        Select Case n
            Case Is = 1
                Select Case m
                    Case Is < -1
                        monst2 = m.ToString
                    Case Is = -1
                        monst2 = "-"
                    Case Is = 1
                        monst2 = ""
                    Case Is > 1
                        monst2 = m.ToString
                End Select

            Case Else
                If m < 0 Then
                    monst2 = "-#" + Math.Abs(m).ToString + "/" + n.ToString + "#"
                Else

                    monst2 = "#" + Math.Abs(m).ToString + "/" + n.ToString + "#"

                End If
        End Select

        ' The answer letter is yy (the X letter), not monst1.
        mkota0 = monst2 + yy

        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Poses aX + bY = c and solves for X. The answer is X = (-bY + c)/a, reduced and with a
    ''' positive denominator, and the step shows the unreduced form over the original a.
    ''' </summary>
    Sub MoSiki1()

        Call syoki()
        miti(1) = 3
        miti(2) = 2
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b, c, x, y, z, h As Integer
        Dim aa, bb, cc As String
        aa = ""
        bb = ""
        cc = ""
        Dim monst1, monst2, monst3, monst4, monst5 As String
        Dim stkota03, stkota04 As String
        Dim kota0 As String = ""
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        stkota03 = ""
        stkota04 = ""

        ' The values 0 to 11 split evenly into three letter pairs. monst2 is the letter being
        ' solved for and monst3 is the other letter.
        x = rnd.Next(0, 12)

        Select Case x
            Case 0 To 3
                monst2 = "x"
                monst3 = "y"
            Case 4 To 7
                monst2 = "m"
                monst3 = "n"
            Case 8 To 11
                monst2 = "a"
                monst3 = "b"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        Else

        End If
        ' h keeps the original a, including its sign, for the unreduced step, because a is later
        ' overwritten by the reduced denominator.
        h = a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        Else

        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        Else


        End If

        Select Case a
            Case Is < -1
                monst1 = a.ToString + monst2
            Case Is = -1
                monst1 = "-" + monst2
            Case Is = 1
                monst1 = monst2
            Case Is > 1
                monst1 = a.ToString + monst2

        End Select

        ' stkota03 is the Y term after moving it to the right side, so its sign is the opposite of
        ' b's. monst5 carries an explicit + because it follows the X term.
        Select Case b
            Case Is < -1
                monst5 = b.ToString + monst3
                stkota03 = (-1 * b).ToString + monst3
            Case Is = -1
                monst5 = "-" + monst3
                stkota03 = monst3
            Case Is = 1
                monst5 = "+" + monst3
                stkota03 = "-" + monst3
            Case Is > 1
                monst5 = "+" + b.ToString + monst3
                stkota03 = "-" + b.ToString + monst3
        End Select

        ' The right side c is shown without + in the equation, but stkota04 adds + to a positive c
        ' because it follows the Y term in the step.
        monst4 = c.ToString
        stkota04 = monst4
        If c > 0 Then
            stkota04 = "+" + c.ToString
        Else


        End If

        monst0 = monst1 + monst5 + "=" + monst4 + "   [" + monst2 + "]"

        ' First step, such as -2x=-4y+6 for a=-2, b=4, c=6.
        stkota0 = monst1 + "=" + stkota03 + stkota04

        ' Numerator terms -b and c over a. When a is negative all three signs flip, so the
        ' denominator is positive. Example: -4, 6, -2 becomes 4, -6, 2.
        x = -1 * b
        y = c
        z = a
        If z < 0 Then
            x = -1 * x
            y = -1 * y
            z = -1 * z

        End If

        ' Divides out the largest common divisor up to 10 of all three values. In the example l=2,
        ' which gives b=2, c=-3, a=1.
        Dim l As Integer
        l = 1
        For i As Integer = 1 To 10
            If x Mod i = 0 And y Mod i = 0 And z Mod i = 0 Then
                l = i
            End If
        Next
        b = x / l
        c = y / l
        a = z / l
        ' c now follows the Y term, so a positive value gets an explicit +. It cannot be zero
        ' because c was drawn nonzero.
        If c < 0 Then
            monst4 = c.ToString
        Else
            monst4 = "+" + c.ToString
        End If
        Select Case b
            Case Is < -1
                monst5 = b.ToString + monst3
            Case Is = -1
                monst5 = "-" + monst3
            Case Is = 1
                monst5 = "" + monst3
            Case Is > 1
                monst5 = b.ToString + monst3
        End Select

        ' A reduced denominator of 1 drops the fraction. In the example, mkota0 becomes x=2y-3.
        If a = 1 Then
            mkota0 = monst2 + "=" + monst5 + monst4
        Else
            mkota0 = monst2 + "=" + "#" + monst5 + monst4 + "/" + a.ToString + "#"

        End If

        ' stkota1 divides the moved terms by the original h, which can be negative. The example
        ' gives x=#-4y+6/-2#.
        If h = 1 Then
            stkota1 = monst2 + "=" + stkota03 + stkota04
        Else

            stkota1 = monst2 + "=" + "#" + stkota03 + stkota04 + "/" + h.ToString + "#"
        End If

        ' stkota2 repeats the final answer only when it differs from the unreduced step, so an
        ' identical line is not shown twice.
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else

            stkota2 = mkota0
        End If
    End Sub

    ''' <summary>
    ''' Poses Y = aX + b and solves for X. The answer X = (1/a)Y - b/a has the sign moved out of the
    ''' denominator and the constant reduced.
    ''' </summary>
    Sub MoSiki2()

        Call syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b, c, d, e, f, h As Integer
        Dim aa, bb, cc, dd As String
        aa = ""
        bb = ""
        cc = ""
        dd = ""

        Dim x, y As Integer
        Dim xx, yy As String
        Dim i As Integer

        Dim monst1, monst2, monst3, monst4, monst5 As String
        Dim stkota05, stkota07 As String
        Dim kota0 As String = ""
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        stkota05 = ""
        stkota07 = ""

        i = rnd.Next(0, 12)

        Select Case i
            Case 0 To 3
                monst2 = "x"
                monst3 = "y"
            Case 4 To 7
                monst2 = "m"
                monst3 = "n"
            Case 8 To 11
                monst2 = "a"
                monst3 = "b"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        Else

        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        Else

        End If

        ' stkota05 is -aX, the X term moved to the left side with its sign reversed.
        Select Case a
            Case Is < -1
                monst1 = a.ToString + monst2
                stkota05 = (-1 * a).ToString + monst2
            Case Is = -1
                monst1 = "-" + monst2
                stkota05 = monst2
            Case Is = 1
                monst1 = monst2
                stkota05 = "-" + monst2
            Case Is > 1
                monst1 = a.ToString + monst2
                stkota05 = "-" + a.ToString + monst2
        End Select

        ' h = -a is the divisor for the unreduced step, since the step reads -aX = -Y + b.
        h = -1 * a
        If b < 0 Then
            monst4 = b.ToString
        Else
            monst4 = "+" + b.ToString
        End If

        stkota07 = monst4
        ' monst4 keeps the sign of b and adds + when it is positive, because it follows the X
        ' term. Example: a=3, b=-6 gives y=3x-6.
        monst0 = monst3 + "=" + monst1 + monst4 + "    [" + monst2 + "]"
        ' Continuing the example, the step is -3x=-y-6.
        stkota0 = stkota05 + "=-" + monst3 + monst4

        ' The Y coefficient is 1/a. A negative a moves the minus sign onto the numerator 1, so y
        ' holds |a|.
        x = 1
        y = a
        If y < 0 Then
            x = -1 * x
            y = -1 * y
        End If

        ' |a| of 1 leaves only the letter with its sign. Otherwise the form is #1/|a|#, so the
        ' example gives #1/3#y.
        If y = 1 Then
            Select Case x
                Case -1
                    monst5 = "-" + monst3
                Case 1
                    monst5 = monst3
            End Select
        Else

            If x < 0 Then
                monst5 = "-#1/" + y.ToString + "#" + monst3
            Else
                monst5 = "#1/" + y.ToString + "#" + monst3
            End If
        End If


        ' The constant is -b/a with a positive denominator. In the example, 6/3 reduces by the
        ' common divisor 3 to 2/1 and is written as +2.
        c = -1 * b
        d = a
        If d < 0 Then
            c = -1 * c
            d = -1 * d
        End If

        e = 1
        For kk As Integer = 1 To 10
            If c Mod kk = 0 And d Mod kk = 0 Then
                e = kk
            End If
        Next
        c = c / e
        d = d / e

        If d = 1 Then
            If c < 0 Then
                monst4 = c.ToString
            Else
                monst4 = "+" + c.ToString
            End If
        Else
            If c < 0 Then
                monst4 = "-#" + (-1 * c).ToString + "/" + d.ToString + "#"
            Else
                monst4 = "+#" + c.ToString + "/" + d.ToString + "#"
            End If
        End If

        ' The example answer is x=#1/3#y+2.
        mkota0 = monst2 + "=" + monst5 + monst4
        If h = 1 Then
            ' With a = -1 the step reads X = -Y + b, the same text as mkota0, so stkota1 and
            ' stkota2 are left empty.
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        Else

            ' Unreduced step over h. The example gives x=#-y-6/-3#, which differs from mkota0, so
            ' stkota2 below repeats the answer.
            stkota1 = monst2 + "=" + "#" + "-" + monst3 + stkota07 + "/" + h.ToString + "#"
        End If
        ' For h=1 stkota2 stays empty whatever branch ran above.
        If stkota1 = mkota0 Or h = 1 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub


    ''' <summary>
    ''' Poses W = (aX + bY)/c, with W being monst4, and solves for X. The answer is X = (c/a)W -
    ''' (b/a)Y, and the intermediate step is divided by -a.
    ''' </summary>
    Public Sub MoSiki3()

        Call syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a, b, c, d, e, f, g, h As Integer
        Dim aa, bb, cc, dd, ee As String
        aa = ""
        bb = ""
        cc = ""
        dd = ""
        ee = ""

        Dim x, y, z As Integer
        Dim xx, yy, zz As String
        Dim i As Integer

        Dim monst1, monst2, monst3, monst4, monst5, monst6, monst7 As String
        Dim stkota01 As String
        Dim kota0 As String = ""
        monst1 = ""
        monst2 = ""
        monst3 = ""
        monst4 = ""
        monst5 = ""
        monst6 = ""
        monst7 = ""
        stkota01 = ""

        i = rnd.Next(0, 12)

        ' monst2 is the unknown, monst3 the other letter on the right, and monst4 the letter on
        ' the left side of the equation.
        Select Case i
            Case 0 To 3
                monst2 = "x"
                monst3 = "y"
                monst4 = "a"
            Case 4 To 7
                monst2 = "a"
                monst3 = "b"
                monst4 = "x"

            Case 8 To 11
                monst2 = "b"
                monst3 = "c"
                monst4 = "a"


        End Select

        ' Reduces a, b and c by their common divisor up to 10, and redraws while the reduced c is
        ' 1. This keeps a real fraction in the problem. Example: 2, 4, 2 reduces to c=1 and is
        ' redrawn. c is drawn only positive.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            Else
            End If

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            Else
            End If

            c = rnd.Next(1, 10)

            d = a
            e = b
            f = c

            h = 1
            For l As Integer = 1 To 10
                If d Mod l = 0 And e Mod l = 0 And f Mod l = 0 Then
                    h = l
                End If
            Next
            d = d / h
            e = e / h
            f = f / h

        Loop While f = 1

        a = d
        b = e
        c = f

        ' monst7 is -aX, used as the left side of the step once the X term has been moved to the
        ' left and W to the right.
        Select Case a
            Case Is < -1
                monst1 = a.ToString + monst2
                monst7 = (-1 * a).ToString + monst2
            Case Is = -1
                monst1 = "-" + monst2
                monst7 = monst2
            Case Is = 1
                monst1 = "" + monst2
                monst7 = "-" + monst2
            Case Is > 1
                monst1 = a.ToString + monst2
                monst7 = "-" + a.ToString + monst2

        End Select


        ' g = -a is the divisor of the unreduced step.
        g = -1 * a

        Select Case b
            Case Is < -1
                monst5 = b.ToString + monst3
            Case Is = -1
                monst5 = "-" + monst3
            Case Is = 1
                monst5 = "+" + monst3
            Case Is > 1
                monst5 = "+" + b.ToString + monst3
        End Select

        aa = c.ToString

        ' Example with letters x, y, a and a=2, b=-3, c=4: a=#2x-3y/4#   [x].
        monst0 = monst4 + "=" + "#" + monst1 + monst5 + "/" + aa + "#" + "   [" + monst2 + "]"

        ' stkota01 is -cW. The coefficient is omitted when c is 1, a case the loop above rules
        ' out.
        If c = 1 Then
            stkota01 = "-" + monst4
        Else

            stkota01 = "-" + c.ToString + monst4
        End If

        ' Continuing the example: -2x=-4a-3y.
        stkota0 = monst7 + "=" + stkota01 + monst5


        ' The original b term is saved here, because monst5 is overwritten below with the answer's
        ' Y term and stkota1 still needs the unreduced form.
        monst6 = monst5

        ' The W coefficient is c/a with the sign moved to the numerator. In the example, 4/2
        ' reduces to 2/1 and is written as 2a.
        d = c
        f = a
        If f < 0 Then
            d = -1 * d
            f = -1 * f
        End If

        h = 1
        For l As Integer = 1 To 10
            If d Mod l = 0 And f Mod l = 0 Then
                h = l
            End If
        Next
        d = d / h
        f = f / h

        ' Because the W term comes first in the answer, a positive coefficient has no + sign.
        If f = 1 Then
            Select Case d
                Case Is < -1
                    aa = d.ToString + monst4
                Case Is = -1
                    aa = "-" + monst4
                Case Is = 1
                    aa = monst4
                Case Is > 1
                    aa = d.ToString + monst4
            End Select
        Else


            If d < 0 Then
                aa = "-#" + (-1 * d).ToString + "/" + f.ToString + "#" + monst4
            Else

                aa = "#" + d.ToString + "/" + f.ToString + "#" + monst4
            End If
        End If

        ' The Y coefficient is -b/a, written with an explicit sign because it follows the W term.
        ' In the example, 3/2 gives +#3/2#y.
        e = -1 * b
        f = a
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If

        h = 1
        For l As Integer = 1 To 10
            If e Mod l = 0 And f Mod l = 0 Then
                h = l
            End If
        Next
        e = e / h
        f = f / h

        If f = 1 Then
            Select Case e
                Case Is < -1
                    monst5 = e.ToString + monst3
                Case Is = -1
                    monst5 = "-" + monst3
                Case Is = 1
                    monst5 = "+" + monst3
                Case Is > 1
                    monst5 = "+" + e.ToString + monst3
            End Select
        Else


            If e < 0 Then
                monst5 = "-#" + (-1 * e).ToString + "/" + f.ToString + "#" + monst3
            Else

                monst5 = "+#" + e.ToString + "/" + f.ToString + "#" + monst3
            End If
        End If

        ' The example answer is x=2a+#3/2#y.
        mkota0 = monst2 + "=" + aa + monst5

        ' When a is -1, g is 1 and the division does nothing, so stkota1 is just the answer.
        ' Otherwise, the example gives x=#-4a-3y/-2#.
        If g = 1 Then
            stkota1 = mkota0
        Else

            stkota1 = monst2 + "=" + "#" + stkota01 + monst6 + "/" + g.ToString + "#"
        End If
        ' stkota2 stays empty when the step already matches the answer. This is always true for
        ' g=1.
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub

End Class
