' Builds random distributive-law exercises. Each routine picks a pair of letters, draws random
' signed coefficients, and writes the problem into monst0 after calling syoki and setting the
' prompt in monst(0). It builds the simplified answer in mkota0 while computing the expanded
' coefficients. It then fills stkota0, stkota1 and stkota2 with the working steps, and the answer
' is always the last of them that is filled. Fractions are written as "#numerator/denominator#", Í
' and Ì enclose bracketed groups that contain fractions, and plain parentheses bracket whole
' numbers and integer terms. Siki15, Siki16 and Siki18 use fractional coefficients with a whole
' multiplier that is a common multiple of every denominator, so each expanded coefficient is
' whole, while Siki17 and Siki19 use whole coefficients only.
Partial Public Class Form101
    Inherits Form


    ''' <summary>
    ''' Expands kot(a/b·nan + c/d·nbn), where kot is a multiple of both denominators. Example:
    ''' anum=1, bnum=2, hum=-1, hum2=3 and kot=6 give the problem 6Í#x/2#-#y/3#Ì, the step
    ''' 6×#x/2#+6×Í-#y/3#Ì and the answer 3x-2y.
    ''' </summary>
    Sub Siki15()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kot As Integer
        Dim hum As Integer
        Dim hum2 As Integer
        Dim hum3 As Integer
        Dim tuni As Integer
        Dim anum As Integer
        Dim bnum As Integer
        Dim nan As String = ""
        Dim nan2 As String
        Dim nan3 As String = ""
        Dim nbn As String = ""
        Dim nbn2 As String = ""
        Dim nchi As String = ""
        Dim bunsi As String = ""
        Dim bunboa As String = ""
        Dim bunbob As String = ""
        Dim box As String = ""
        Dim tuni2, num, i2, i3, tuni3, bun1, bun2, bun3, bun4, tei2, kin1 As Integer
        ' tuni runs from 0 to 9, so the pair is x and y eight times in ten, a and b once, and "x^"
        ' and "x" once. nan names the first term and nbn names the second.
        tuni = rnd.Next(0, 10)
        If tuni >= 0 And tuni <= 7 Then
            nan = "x"
            nbn = "y"
        End If
        If tuni = 8 Then
            nan = "a"
            nbn = "b"
        End If
        If tuni = 9 Then
            nan = "x^"
            nbn = "x"
        End If


        ' The outer loop redraws both fractions until their reduced denominators differ.
        Do
            Do
                ' rnd.Next(1, 10) yields 1 to 9. The coin flip below makes the numerator negative
                ' half the time, while the denominator stays positive.
                anum = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    anum = -1 * anum
                End If
                bnum = rnd.Next(1, 10)

                bun1 = anum
                bun2 = bnum
                bun3 = 1
                ' Keeps the largest divisor from 1 to 10 that the numerator and denominator share.
                ' Both have a magnitude of at most 9, so this is their greatest common divisor. A
                ' negative numerator still gives a zero Mod result exactly when it is divisible.
                For bun4 = 1 To 10

                    If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                        bun3 = bun4
                    End If
                Next
                ' The / result is a Double assigned back to Integer, and the value is exact
                ' because bun3 divides both numbers. For example, -6/4 becomes -3/2.
                bun1 = bun1 / bun3
                bun2 = bun2 / bun3
            Loop Until bun2 <> 1
            anum = bun1
            bnum = bun2

            ' The second fraction is drawn and reduced exactly like the first.
            Do
                hum = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    hum = -1 * hum
                End If
                hum2 = rnd.Next(1, 10)
                bun1 = hum
                bun2 = hum2
                bun3 = 1
                For bun4 = 1 To 10

                    If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                        bun3 = bun4
                    End If
                Next
                bun1 = bun1 / bun3
                bun2 = bun2 / bun3
            Loop Until bun2 <> 1
            hum = bun1
            hum2 = bun2
        Loop Until bnum <> hum2

        ' Finds the least common multiple of the two denominators by dividing each by their gcd
        ' and multiplying the quotients by that gcd. For example, 4 and 6 give gcd 2 and quotients
        ' 2 and 3, so kot = 2*3*2 = 12.
        bun1 = bnum
        bun2 = hum2
        bun3 = 1
        For bun4 = 1 To 10

            If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                bun3 = bun4
            End If
        Next
        bun1 = bun1 / bun3
        bun2 = bun2 / bun3
        kot = bun1 * bun2 * bun3

        ' Gives kot a random sign, then multiplies it by a random factor chosen by magnitude. The
        ' factor is 1 to 19 below 4, 1 to 8 for 5 to 9, 1 to 4 for 10 to 20 and 1 to 3 for 21 to
        ' 30, and other magnitudes keep their value. Any factor leaves kot a multiple of both
        ' denominators.
        If rnd.Next(0, 2) < 1 Then
            kot = -1 * kot
        End If
        Select Case Math.Abs(kot)
            Case Is < 4
                kot = kot * rnd.Next(1, 20)
            Case 5 To 9
                kot = kot * rnd.Next(1, 9)
            Case 10 To 20
                kot = kot * rnd.Next(1, 5)
            Case 21 To 30
                kot = kot * rnd.Next(1, 4)
        End Select

        ' nchi is the plain multiplier, used in the problem and as the step's leading factor. nan2
        ' is the same number in parentheses when negative, so it can stand after +.
        nchi = kot.ToString


        If kot < 0 Then
            nan2 = "(" & kot.ToString & ")"
        Else
            nan2 = nchi
        End If


        ' A coefficient is written as #|num|/den# followed by the letter, except that a magnitude
        ' of 1 moves the letter into the numerator, as in #x/2#. The first term shows only a minus
        ' sign, while the second always shows + or - because it follows the first.
        If anum < 0 Then
            bunsi = "-" & "#" + Math.Abs(anum).ToString + "/" + bnum.ToString + "#" + nan
            If anum = -1 Then
                bunsi = "-" & "#" + nan + "/" + bnum.ToString + "#"
            End If
        Else
            bunsi = "#" + Math.Abs(anum).ToString + "/" + bnum.ToString + "#" + nan
            If anum = 1 Then
                bunsi = "#" + nan + "/" + bnum.ToString + "#"
            End If
        End If
        If hum < 0 Then
            bunboa = "-" & "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nbn
            If hum = -1 Then
                bunboa = "-" & "#" + nbn + "/" + hum2.ToString + "#"
            End If
        Else
            bunboa = "+" & "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nbn
            If hum = 1 Then
                bunboa = "+" & "#" + nbn + "/" + hum2.ToString + "#"
            End If
        End If


        ' In the step, a negative fraction term is wrapped in Í and Ì. A positive second term
        ' drops its + because the step already places + between the products.
        If anum < 0 Then
            nan3 = "Í" & bunsi & "Ì"
        Else
            nan3 = bunsi
        End If
        If hum < 0 Then
            nbn2 = "Í" & bunboa & "Ì"
        Else
            nbn2 = bunboa.Replace("+", "")
        End If

        ' The problem is the multiplier followed by both terms inside one Í...Ì group.
        monst0 = nchi & "Í" & bunsi & bunboa & "Ì"

        ' The division is exact because kot is a multiple of bnum and of hum2. A coefficient of ±1
        ' drops its digit, and the second term gets an explicit + when positive.
        tei2 = anum * kot / bnum
        Select Case tei2
            Case Is < -1
                mkota0 = tei2.ToString & nan
            Case Is = -1
                mkota0 = "-" & nan
            Case Is = 1
                mkota0 = nan
            Case Is > 1
                mkota0 = tei2.ToString & nan
        End Select

        tei2 = hum * kot / hum2
        Select Case tei2
            Case Is < -1
                mkota0 = mkota0 & tei2.ToString & nbn
            Case Is = -1
                mkota0 = mkota0 & "-" & nbn
            Case Is = 1
                mkota0 = mkota0 & "+" & nbn
            Case Is > 1
                mkota0 = mkota0 & "+" & tei2.ToString & nbn
        End Select

        ' The working step multiplies each term by kot and joins the products with +. The answer
        ' goes into stkota1, and stkota2 is left empty.
        stkota0 = nchi & "×" & nan3 & "+" & nan2 & "×" & nbn2
        stkota1 = mkota0

        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same fraction and multiplier generation as Siki15, but writes the multiplier after
    ''' the bracket and on the right of each product. Example: anum=3, bnum=4, hum=1, hum2=2 and
    ''' kot=4 give Í#3/4#x+#y/2#Ì×4, the step #3/4#x×4+#y/2#×4 and the answer 3x+2y.
    ''' </summary>
    Sub Siki16()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kot As Integer
        Dim hum As Integer
        Dim hum2 As Integer
        Dim hum3 As Integer
        Dim tuni As Integer
        Dim anum As Integer
        Dim bnum As Integer
        Dim nan As String = ""
        Dim nan2 As String
        Dim nbn As String = ""
        Dim nbn2 As String = ""
        Dim bunsi As String = ""
        Dim bunboa As String = ""
        Dim bunbob As String = ""
        Dim tuni2, num, i2, i3, tuni3, bun1, bun2, bun3, bun4, tei2, kin1 As Integer
        tuni = rnd.Next(0, 10)
        If tuni >= 0 And tuni <= 7 Then
            nan = "x"
            nbn = "y"
        End If
        If tuni = 8 Then
            nan = "a"
            nbn = "b"
        End If
        If tuni = 9 Then
            nan = "x^"
            nbn = "x"
        End If

        ' Draws two reduced fractions whose denominators are each at least 2 and differ from each
        ' other, using the same gcd search as Siki15.
        Do
            Do
                anum = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    anum = -1 * anum
                End If
                bnum = rnd.Next(1, 10)

                bun1 = anum
                bun2 = bnum
                bun3 = 1
                For bun4 = 1 To 10

                    If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                        bun3 = bun4
                    End If
                Next
                bun1 = bun1 / bun3
                bun2 = bun2 / bun3
            Loop Until bun2 <> 1
            anum = bun1
            bnum = bun2

            Do
                hum = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    hum = -1 * hum
                End If
                hum2 = rnd.Next(1, 10)
                bun1 = hum
                bun2 = hum2
                bun3 = 1
                For bun4 = 1 To 10

                    If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                        bun3 = bun4
                    End If
                Next
                bun1 = bun1 / bun3
                bun2 = bun2 / bun3
            Loop Until bun2 <> 1
            hum = bun1
            hum2 = bun2
        Loop Until bnum <> hum2

        ' kot is the least common multiple of bnum and hum2, given a random sign and scaled by the
        ' same magnitude bands as Siki15.
        bun1 = bnum
        bun2 = hum2
        bun3 = 1
        For bun4 = 1 To 10

            If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                bun3 = bun4
            End If
        Next
        bun1 = bun1 / bun3
        bun2 = bun2 / bun3
        kot = bun1 * bun2 * bun3

        If rnd.Next(0, 2) < 1 Then
            kot = -1 * kot
        End If
        Select Case Math.Abs(kot)
            Case Is < 4
                kot = kot * rnd.Next(1, 20)
            Case 5 To 9
                kot = kot * rnd.Next(1, 9)
            Case 10 To 20
                kot = kot * rnd.Next(1, 5)
            Case 21 To 30
                kot = kot * rnd.Next(1, 4)
        End Select

        ' A negative multiplier is put in parentheses so it can follow ×, as in ×(-12).
        If kot < 0 Then
            nan2 = "(" & kot.ToString & ")"
        Else
            nan2 = kot.ToString
        End If


        ' Terms are formatted as in Siki15: a unit numerator moves the letter into the fraction,
        ' and the second term always carries its sign.
        If anum < 0 Then
            bunsi = "-" & "#" + Math.Abs(anum).ToString + "/" + bnum.ToString + "#" + nan
            If anum = -1 Then
                bunsi = "-" & "#" + nan + "/" + bnum.ToString + "#"
            End If
        Else
            bunsi = "#" + Math.Abs(anum).ToString + "/" + bnum.ToString + "#" + nan
            If anum = 1 Then
                bunsi = "#" + nan + "/" + bnum.ToString + "#"
            End If
        End If
        If hum < 0 Then
            bunboa = "-" & "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nbn
            If hum = -1 Then
                bunboa = "-" & "#" + nbn + "/" + hum2.ToString + "#"
            End If
        Else
            bunboa = "+" & "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nbn
            If hum = 1 Then
                bunboa = "+" & "#" + nbn + "/" + hum2.ToString + "#"
            End If
        End If

        monst0 = "Í" & bunsi & bunboa & "Ì" & "×" & nan2
        ' Each term keeps its own sign, so the leading + or - of bunboa also serves as the
        ' operator between the two products.
        stkota0 = bunsi & "×" & nan2 & bunboa & "×" & nan2
        ' Each coefficient divides exactly because kot is a multiple of both denominators. The
        ' second coefficient gets an explicit + when positive.
        tei2 = anum * kot / bnum
        Select Case tei2
            Case Is < -1
                mkota0 = tei2.ToString & nan
            Case Is = -1
                mkota0 = "-" & nan
            Case Is = 1
                mkota0 = nan
            Case Is > 1
                mkota0 = tei2.ToString & nan
        End Select

        tei2 = hum * kot / hum2
        Select Case tei2
            Case Is < -1
                mkota0 = mkota0 & tei2.ToString & nbn
            Case Is = -1
                mkota0 = mkota0 & "-" & nbn
            Case Is = 1
                mkota0 = mkota0 & "+" & nbn
            Case Is > 1
                mkota0 = mkota0 & "+" & tei2.ToString & nbn
        End Select

        stkota1 = mkota0

        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Expands c(a·nan + b·nbn + d) with whole coefficients from -9 to 9, none zero. Example: c=-2,
    ''' a=3, b=-1 and d=4 give -2(3x-y+4), the step -2×3x+(-2)×(-y)+(-2)×4 and the answer -6x+2y-8.
    ''' </summary>
    Sub Siki17()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim ansa As String = ""
        Dim ansb As String = ""
        Dim ansc As String = ""
        Dim tuni As Integer
        Dim nan As String = ""
        Dim nan2 As String
        Dim nbn As String = ""
        Dim nbn2 As String = ""
        Dim nchi As String = ""


        tuni = rnd.Next(0, 10)
        If tuni >= 0 And tuni <= 7 Then
            nan = "x"
            nbn = "y"
        End If
        If tuni = 8 Then
            nan = "a"
            nbn = "b"
        End If
        If tuni = 9 Then
            nan = "x^"
            nbn = "x"
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        ' Replacing 1 with -1 means c is never 1, so ansc is never empty and the bracket always
        ' has a visible multiplier or minus sign.
        If c = 1 Then
            c = -1
        End If

        ' ansa omits a unit coefficient and writes -nan for -1. ansb always carries a sign because
        ' it follows ansa inside the bracket. ansc becomes a bare minus for -1.
        Select Case a
            Case Is < -1
                ansa = a.ToString & nan
            Case Is = -1
                ansa = "-" & nan
            Case Is = 1
                ansa = nan
            Case Is > 1
                ansa = a.ToString & nan
        End Select

        Select Case b
            Case Is < -1
                ansb = b.ToString & nbn
            Case Is = -1
                ansb = "-" & nbn
            Case Is = 1
                ansb = "+" & nbn
            Case Is > 1
                ansb = "+" & b.ToString & nbn
        End Select


        Select Case c
            Case Is < -1
                ansc = c.ToString
            Case Is = -1
                ansc = "-"
            Case Is = 1
                ansc = ""
            Case Is > 1
                ansc = c.ToString
        End Select

        ' d is the constant term, and nchi always carries its sign so it can be appended inside
        ' the bracket.
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        If d < 0 Then
            nchi = d.ToString
        Else
            nchi = "+" & d.ToString
        End If
        monst0 = ansc & "(" & ansa & ansb & nchi & ")"

        ' The answer's terms are c·a for nan, c·b for nbn with + when positive, and c·d with its
        ' sign. Every product is nonzero because every factor is.
        Select Case a * c
            Case Is < -1
                mkota0 = (a * c).ToString & nan
            Case Is = -1
                mkota0 = "-" & nan
            Case Is = 0
                mkota0 = ""
            Case Is = 1
                mkota0 = nan
            Case Is > 1
                mkota0 = (a * c).ToString & nan
        End Select

        Select Case c * b
            Case Is < -1
                mkota0 = mkota0 & (c * b).ToString & nbn
            Case Is = -1
                mkota0 = mkota0 & "-" & nbn
            Case Is = 0
                mkota0 = mkota0
            Case Is = 1
                mkota0 = mkota0 & "+" & nbn
            Case Is > 0
                mkota0 = mkota0 & "+" & (c * b).ToString & nbn
        End Select

        If c * d < 0 Then
            mkota0 = mkota0 & (c * d).ToString
        Else
            mkota0 = mkota0 & "+" & (c * d).ToString

        End If


        ' For the step, negative terms are put in parentheses, and positive terms lose the leading
        ' + that they carried inside the bracket.
        If a < 0 Then
            ansa = "(" & ansa & ")"
        Else
            ansa = ansa.Replace("+", "")
        End If

        If b < 0 Then
            ansb = "(" & ansb & ")"
        Else
            ansb = ansb.Replace("+", "")
        End If

        ' From here nbn is reused as the form of c for the second and third products: in
        ' parentheses when negative, plain otherwise. For c=-1 the bare minus becomes -1 and (-1).
        If c < 0 Then
            nbn = "(" & ansc & ")"
        Else
            nbn = ansc
        End If
        If c = -1 Then
            ansc = "-1"
            nbn = "(-1)"
        End If

        If d < 0 Then
            nchi = "(" & nchi & ")"
        Else
            nchi = nchi.Replace("+", "")
        End If

        ' The step is c times each of the three terms, joined by +. c appears without parentheses
        ' only in the leading position.
        stkota0 = ansc & "×" & ansa & "+" & nbn & "×" & ansb & "+" & nbn & "×" & nchi

        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Expands kot(h1/h2·nan + h3/h4·nbn + k1/k2), where kot is a common multiple of all three
    ''' denominators below 100. Unlike Siki15, the multiplier is not scaled further, and the
    ''' constant may reduce to a whole number. Example: 1/2, -1/3 and 1/6 with kot=6 give
    ''' 6Í#x/2#-#y/3#+#1/6#Ì and the answer 3x-2y+1.
    ''' </summary>
    Sub Siki18()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim kot As Integer
        Dim bun As String = ""
        Dim nan As String = ""
        Dim nan2 As String
        Dim nbn As String = ""
        Dim nbn2 As String = ""
        Dim hum, hum2, hum3, hum4 As Integer
        Dim tuni As Integer
        Dim bunsi, bunboa, bunhum2, bunhum3, bunanswer As String
        Dim chi As String = ""
        Dim chi2 As String = ""
        Dim chisum2 As Integer
        Dim bun2, num, i2, i3, tuni3, bun1, bun3, bun4, tei2, kin1, kin2, bunhum, bun5, bun6, bun7 As Integer
        Dim nchi As String = ""
        tuni = rnd.Next(0, 10)
        If tuni >= 0 And tuni <= 7 Then
            nan = "x"
            nbn = "y"
        End If
        If tuni = 8 Then
            nan = "a"
            nbn = "b"
        End If
        If tuni = 9 Then
            nan = "x^"
            nbn = "x"
        End If

        'ここからしき
        Do
            ' The two letter fractions are drawn and reduced as in Siki15, and the draw repeats
            ' until their denominators differ.
            Do
                Do
                    hum = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hum = -1 * hum
                    End If
                    hum2 = rnd.Next(1, 10)

                    bun1 = hum
                    bun2 = hum2
                    bun3 = 1
                    For bun4 = 1 To 10

                        If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                            bun3 = bun4
                        End If
                    Next
                    bun1 = bun1 / bun3
                    bun2 = bun2 / bun3
                Loop Until bun2 <> 1
                hum = bun1
                hum2 = bun2

                Do
                    hum3 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        hum3 = -1 * hum3
                    End If
                    hum4 = rnd.Next(1, 10)

                    bun1 = hum3
                    bun2 = hum4
                    bun3 = 1
                    For bun4 = 1 To 10

                        If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                            bun3 = bun4
                        End If
                    Next
                    bun1 = bun1 / bun3
                    bun2 = bun2 / bun3
                Loop Until bun2 <> 1
                hum3 = bun1
                hum4 = bun2
            Loop Until hum2 <> hum4

            ' The constant kin1/kin2 is reduced, but unlike the other terms it is allowed to
            ' become whole. chi is the signed form placed inside the problem's bracket. chi2 is
            ' the form used as a factor in the step: in parentheses for a negative whole number
            ' and in Í...Ì for a negative fraction. For example, -4/6 gives chi -#2/3# and chi2
            ' Í-#2/3#Ì.
            kin1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                kin1 = -1 * kin1
            End If
            kin2 = rnd.Next(1, 10)

            bun1 = kin1
            bun2 = kin2
            bun3 = 1
            For bun4 = 1 To 10

                If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                    bun3 = bun4
                End If
            Next
            kin1 = bun1 / bun3
            kin2 = bun2 / bun3
            If kin2 = 1 Then
                If kin1 < 0 Then
                    chi = kin1.ToString
                    chi2 = "(" & chi & ")"
                Else
                    chi = "+" & kin1.ToString
                    chi2 = kin1.ToString
                End If
            Else
                If kin1 < 0 Then
                    chi = "-" & "#" + Math.Abs(kin1).ToString + "/" + kin2.ToString + "#"
                    chi2 = "Í" & chi & "Ì"
                Else
                    chi = "+" & "#" + Math.Abs(kin1).ToString + "/" + kin2.ToString + "#"
                    chi2 = "#" + Math.Abs(kin1).ToString + "/" + kin2.ToString + "#"
                End If
            End If


            ' Builds a common multiple of hum2, hum4 and kin2. It first removes the divisor common
            ' to all three (bun3), then the divisor left between each pair (bun5, bun6, bun7).
            ' Each denominator equals its reduced value times the factors taken from it, and all
            ' of these enter the product, so kot is divisible by each denominator. For example, 4,
            ' 6 and 9 give bun5=2, bun7=3 and kot=36.
            bun1 = hum2
            bun2 = hum4
            bunhum = kin2
            bun3 = 1
            For bun4 = 1 To 10

                If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 And bunhum Mod bun4 = 0 Then
                    bun3 = bun4
                End If
            Next


            bun1 = bun1 / bun3
            bun2 = bun2 / bun3
            bunhum = bunhum / bun3

            bun5 = 1
            For bun4 = 1 To 10

                If bun1 Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                    bun5 = bun4
                End If
            Next
            bun1 = bun1 / bun5
            bun2 = bun2 / bun5


            bun6 = 1
            For bun4 = 1 To 10

                If bun1 Mod bun4 = 0 And bunhum Mod bun4 = 0 Then
                    bun6 = bun4
                End If
            Next
            bun1 = bun1 / bun6
            bunhum = bunhum / bun6


            bun7 = 1
            For bun4 = 1 To 10

                If bunhum Mod bun4 = 0 And bun2 Mod bun4 = 0 Then
                    bun7 = bun4
                End If
            Next
            bunhum = bunhum / bun7
            bun2 = bun2 / bun7

            ' The outer loop redraws all three fractions until this multiple is below 100.
            kot = bun1 * bun2 * bunhum * bun3 * bun5 * bun6 * bun7
        Loop Until kot < 100

        ' The multiplier gets a random sign. bun holds it as the problem's leading factor and the
        ' step's first factor.
        If rnd.Next(0, 2) < 1 Then
            kot = -1 * kot
        End If
        bun = kot.ToString


        ' Terms are formatted as in Siki15: a unit numerator moves the letter into the fraction,
        ' and the second term always carries its sign.
        If hum < 0 Then
            bunsi = "-" & "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nan
            If hum = -1 Then
                bunsi = "-" & "#" + nan + "/" + hum2.ToString + "#"
            End If
        Else
            bunsi = "#" + Math.Abs(hum).ToString + "/" + hum2.ToString + "#" + nan
            If hum = 1 Then
                bunsi = "#" + nan + "/" + hum2.ToString + "#"
            End If
        End If

        If hum3 < 0 Then
            bunboa = "-" & "#" + Math.Abs(hum3).ToString + "/" + hum4.ToString + "#" + nbn
            If hum3 = -1 Then
                bunboa = "-" & "#" + nbn + "/" + hum4.ToString + "#"
            End If
        Else
            bunboa = "+" & "#" + Math.Abs(hum3).ToString + "/" + hum4.ToString + "#" + nbn
            If hum3 = 1 Then
                bunboa = "+" & "#" + nbn + "/" + hum4.ToString + "#"
            End If
        End If

        ' The problem is the multiplier and all three terms in one Í...Ì group; chi already
        ' carries its own sign.
        monst0 = bun & "Í" & bunsi & bunboa & chi & "Ì"

        ' Each coefficient divides exactly because kot is a multiple of that denominator. The
        ' constant term is appended below with an explicit sign either way.
        tei2 = hum * kot / hum2

        Select Case tei2
            Case Is < -1
                mkota0 = tei2.ToString & nan
            Case Is = -1
                mkota0 = "-" & nan
            Case Is = 1
                mkota0 = nan
            Case Is > 1
                mkota0 = tei2.ToString & nan
        End Select

        tei2 = hum3 * kot / hum4
        Select Case tei2
            Case Is < -1
                mkota0 = mkota0 & tei2.ToString & nbn
            Case Is = -1
                mkota0 = mkota0 & "-" & nbn
            Case Is = 1
                mkota0 = mkota0 & "+" & nbn
            Case Is > 1
                mkota0 = mkota0 & "+" & tei2.ToString & nbn
        End Select

        tei2 = kin1 * kot / kin2
        If tei2 < 0 Then
            mkota0 = mkota0 & tei2.ToString
        Else
            mkota0 = mkota0 & "+" & tei2.ToString
        End If


        ' nchi is the multiplier in parentheses when negative, used as the factor in the second
        ' and third products.
        If kot < 0 Then
            nchi = "(" & bun & ")"
        Else
            nchi = bun
        End If

        If kot = -1 Then
            bun = "-1"
            nchi = "(-1)"
        End If

        ' In the step, negative fraction terms are wrapped in Í...Ì, and a positive second term
        ' drops its +.
        If hum < 0 Then
            bunsi = "Í" & bunsi & "Ì"
        Else
            bunsi = bunsi.Replace("+", "")
        End If

        If hum3 < 0 Then
            bunboa = "Í" & bunboa & "Ì"
        Else
            bunboa = bunboa.Replace("+", "")
        End If

        ' The step is the multiplier times each of the three terms, joined by +.
        stkota0 = bun & "×" & bunsi & "+" & nchi & "×" & bunboa & "+" & nchi & "×" & chi2

        stkota1 = mkota0


        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Simplifies c(a·nan + b·nbn) + f(d·nan + e·nbn) by expanding both brackets and collecting
    ''' like terms. c and f are from -9 to 9 and are never 0 or 1, because 1 is replaced by -1.
    ''' Example: c=2, a=3, b=-1, f=-3, d=1 and e=2 give 2(3x-y)-3(x+2y), then 6x-2y-3x-6y, then
    ''' 6x-3x-2y-6y, then 3x-8y.
    ''' </summary>
    Sub Siki19()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a As Integer
        Dim b As Integer
        Dim c As Integer
        Dim d As Integer
        Dim e As Integer
        Dim f As Integer
        Dim ansa As String = ""
        Dim ansb As String = ""
        Dim ansc As String = ""
        Dim ansd As String = ""
        Dim anse As String = ""
        Dim tuni As Integer
        Dim nan As String = ""
        Dim nan2 As String = ""
        Dim nbn As String = ""
        Dim nbn2 As String = ""
        Dim nchi As String = ""


        tuni = rnd.Next(0, 10)
        If tuni >= 0 And tuni <= 7 Then
            nan = "x"
            nbn = "y"
        End If
        If tuni = 8 Then
            nan = "a"
            nbn = "b"
        End If
        If tuni = 9 Then
            nan = "x^"
            nbn = "x"
        End If

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        If c = 1 Then
            c = -1
        End If

        ' ansa and ansd omit a unit coefficient. ansb and anse always carry a sign because each
        ' follows another term inside its bracket.
        Select Case a
            Case Is < -1
                ansa = a.ToString & nan
            Case Is = -1
                ansa = "-" & nan
            Case Is = 1
                ansa = nan
            Case Is > 1
                ansa = a.ToString & nan
        End Select

        Select Case b
            Case Is < -1
                ansb = b.ToString & nbn
            Case Is = -1
                ansb = "-" & nbn
            Case Is = 1
                ansb = "+" & nbn
            Case Is > 1
                ansb = "+" & b.ToString & nbn
        End Select


        ' -1 leaves a bare minus before the first bracket. The empty case for 1 is not reached
        ' because c=1 was replaced above.
        Select Case c
            Case Is < -1
                ansc = c.ToString
            Case Is = -1
                ansc = "-"
            Case Is = 1
                ansc = ""
            Case Is > 1
                ansc = c.ToString
        End Select

        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If
        If f = 1 Then
            f = -1
        End If

        Select Case d
            Case Is < -1
                ansd = d.ToString & nan
            Case Is = -1
                ansd = "-" & nan
            Case Is = 1
                ansd = nan
            Case Is > 1
                ansd = d.ToString & nan
        End Select

        Select Case e
            Case Is < -1
                anse = e.ToString & nbn
            Case Is = -1
                anse = "-" & nbn
            Case Is = 1
                anse = "+" & nbn
            Case Is > 1
                anse = "+" & e.ToString & nbn
        End Select


        ' nchi is the second multiplier with its sign, and it joins the two bracketed groups: -3
        ' gives -3(, and -1 gives a bare minus before the bracket.
        Select Case f
            Case Is < -1
                nchi = f.ToString
            Case Is = -1
                nchi = "-"
            Case Is = 1
                nchi = "+"
            Case Is > 1
                nchi = "+" & f.ToString
        End Select

        monst0 = ansc & "(" & ansa & ansb & ")" & nchi & "(" & ansd & anse & ")"

        ' nan2 is the collected nan term, a·c + d·f, and it is empty when the terms cancel. For
        ' example, 3·2 + 1·(-3) = 3 gives 3x.
        Select Case a * c + d * f
            Case Is < -1
                nan2 = (a * c + d * f).ToString & nan
            Case Is = -1
                nan2 = "-" & nan
            Case Is = 0
                nan2 = ""
            Case Is = 1
                nan2 = nan
            Case Is > 1
                nan2 = (a * c + d * f).ToString & nan
        End Select

        ' When the nan term cancels, the nbn term leads without a + sign. Otherwise it is appended
        ' to nan2 with its sign. When both cancel, the answer is 0.
        If a * c + d * f = 0 Then
            Select Case c * b + f * e
                Case Is < -1
                    mkota0 = (c * b + f * e).ToString & nbn
                Case Is = -1
                    mkota0 = "-" & nbn
                Case Is = 0
                    mkota0 = "0"
                Case Is = 1
                    mkota0 = nbn
                Case Is > 0
                    mkota0 = (c * b + f * e).ToString & nbn
            End Select
        Else
            Select Case c * b + f * e
                Case Is < -1
                    mkota0 = nan2 & (c * b + f * e).ToString & nbn
                Case Is = -1
                    mkota0 = nan2 & "-" & nbn
                Case Is = 0
                    mkota0 = nan2
                Case Is = 1
                    mkota0 = nan2 & "+" & nbn
                Case Is > 0
                    mkota0 = nan2 & "+" & (c * b + f * e).ToString & nbn
            End Select
        End If
        If a * c + d * f = 0 And c * b + f * e = 0 Then
            mkota0 = "0"
        End If

        ' The expanded products are rebuilt for the steps. Every term after ansa carries an
        ' explicit sign, so the four strings can be joined directly in either order. Each product
        ' is nonzero, so one branch always matches.
        If a * c < -1 Then
            ansa = (c * a).ToString & nan
        ElseIf a * c = -1 Then
            ansa = "-" & nan
        ElseIf a * c = 1 Then
            ansa = nan
        ElseIf a * c > 1 Then
            ansa = (c * a).ToString & nan
        End If

        If b * c < -1 Then
            ansb = (c * b).ToString & nbn
        ElseIf b * c = -1 Then
            ansb = "-" & nbn
        ElseIf b * c = 1 Then
            ansb = "+" & nbn
        ElseIf b * c > 1 Then
            ansb = "+" & (c * b).ToString & nbn
        End If

        If f * d < -1 Then
            ansd = (f * d).ToString & nan
        ElseIf f * d = -1 Then
            ansd = "-" & nan
        ElseIf f * d = 1 Then
            ansd = "+" & nan
        ElseIf f * d > 1 Then
            ansd = "+" & (f * d).ToString & nan
        End If

        If f * e < -1 Then
            anse = (f * e).ToString & nbn
        ElseIf f * e = -1 Then
            anse = "-" & nbn
        ElseIf f * e = 1 Then
            anse = "+" & nbn
        ElseIf f * e > 1 Then
            anse = "+" & (f * e).ToString & nbn
        End If

        ' stkota0 keeps the bracket order, stkota1 puts both nan terms before both nbn terms, and
        ' stkota2 receives the collected answer.
        stkota0 = ansa & ansb & ansd & anse
        stkota1 = ansa & ansd & ansb & anse
        stkota2 = mkota0


    End Sub


End Class
