' Generates random algebra exercises for Form105. Each Siki routine calls syoki first, then sets
' entries of miti and the instruction line monst(0), and draws integer coefficients from rnd along
' with a set of letters. It writes the problem text to monst0, the final answer to mkota0, and
' working lines to stkota0, stkota1 and stkota2; a working line is blanked or replaced by the
' answer when there is nothing to show. Siki20 expands and collects two bracketed expressions,
' Siki21 and Siki22 divide a binomial by an integer, and Siki23 to Siki25 multiply monomials with
' integer or fractional coefficients. Fractions are written as #numerator/denominator# and reduced
' by a trial-division loop, and Option Strict Off lets the Double results of "/" be stored back
' into Integer variables.
Option Strict Off

Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds c(aX+bY+d)+h(eX+fY+i) and produces the distributed form, the regrouped form and the
    ''' collected answer. Example: c=2, a=3, b=-1, d=4, h=-3, e=1, f=2, i=5 gives
    ''' "2(3x-y+4)-3(x+2y+5)" with answer "3x-8y-7".
    ''' </summary>
    Sub Siki20()
        ' Runs before any shared field is written here, so the values assigned below win over
        ' anything it sets.
        syoki()

        miti(1) = 2

        ' The instruction line reads "Calculate the following."
        monst(0) = "次の計算をしなさい。"
        'define
        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer
        Dim kad As Integer
        Dim kae As Integer
        Dim kaf As Integer
        Dim kah As Integer
        Dim kai As Integer
        Dim kaj As Integer
        Dim kak As Integer
        Dim kal As Integer

        Dim karaa As String = ""
        Dim karab As String = ""
        Dim karac As String = ""
        Dim karad As String
        Dim karae As String = ""
        karad = ""
        Dim karaf As String = ""
        Dim karah As String = ""
        Dim karai As String = ""
        Dim karaj As String = ""
        Dim karak As String = ""
        Dim kara As String = ""

        'calculate
        Dim ns = rnd.Next(0, 10)
        ' ns runs from 0 to 9. Values 0 to 7 (80%) give x and y, 8 gives a and b, and 9 gives the
        ' x^/x pair. karae holds the first letter and kara the second until they are reused near
        ' the end.
        If ns >= 0 AndAlso ns <= 7 Then
            karae = "x"
            kara = "y"
        ElseIf ns = 8 Then
            karae = "a"
            kara = "b"
        ElseIf ns = 9 Then
            karae = "x^"
            kara = "x"
        End If

        ' rnd.Next(1, 10) yields 1 to 9, and the coin flip negates half the time, so every
        ' coefficient drawn this way is a nonzero value from -9 to 9.
        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        kab = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kab = (-1) * kab
        kac = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kac = (-1) * kac

        ' A multiplier of 1 becomes -1, so the first bracket's multiplier prints as "-" or as a
        ' number of magnitude at least 2.
        If kac = 1 Then kac = -1


        ' The leading term carries no plus sign and shows ±1 as the bare letter or "-letter".
        ' Later terms such as karab always start with an explicit sign.
        Select Case kaa
            Case < -1
                karaa = kaa.ToString + karae
            Case -1
                karaa = "-" + karae
            Case 1
                karaa = karae
            Case > 1
                karaa = kaa.ToString + karae
        End Select
        Select Case kab
            Case < -1
                karab = kab.ToString + kara
            Case -1
                karab = "-" + kara
            Case 1
                karab = "+" + kara
            Case > 1
                karab = "+" + kab.ToString + kara
        End Select
        ' karac is the multiplier printed before the first bracket; -1 shrinks to "-", so the
        ' problem reads "-(...)".
        Select Case kac
            Case < -1
                karac = kac.ToString
            Case -1
                karac = "-"
            Case 1
                karac = ""
            Case > 1
                karac = kac.ToString
        End Select


        kad = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kad = (-1) * kad

        ' kad is never 0 here, so the first bracket always ends with a signed constant such as
        ' "+4".
        If kad < 0 Then
            karai = kad.ToString
        Else
            karai = "+" + kad.ToString
        End If
        If kad = 0 Then karai = ""
        kae = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kae = (-1) * kae
        kaf = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaf = (-1) * kaf
        kah = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kah = (-1) * kah
        ' After this, kah is -9 to -1 or 2 to 9, so karah prints as "-", "-n" or "+n" and joins
        ' the two brackets with a visible operator.
        If kah = 1 Then kah = -1


        Select Case kae
            Case < -1
                karaj = kae.ToString + karae
            Case -1
                karaj = "-" + karae
            Case 1
                karaj = karae
            Case > 1
                karaj = kae.ToString + karae
        End Select
        Select Case kaf
            Case < -1
                karak = kaf.ToString + kara
            Case -1
                karak = "-" + kara
            Case 1
                karak = "+" + kara
            Case > 1
                karak = "+" + kaf.ToString + kara
        End Select
        Select Case kah
            Case < -1
                karah = kah.ToString
            Case -1
                karah = "-"
            Case 1
                karah = "+"
            Case > 1
                karah = "+" + kah.ToString
        End Select


        ' kai ranges from -9 to 9 and includes 0. A zero constant is dropped from the second
        ' bracket by the check two lines down.
        kai = rnd.Next(1, 20) - 10
        If kai <= 0 Then
            karad = kai.ToString
        Else
            karad = "+" + kai.ToString
        End If
        If kai = 0 Then karad = ""

        ' With the example above this is "2(3x-y+4)-3(x+2y+5)".
        monst0 = karac + "(" + karaa + karab + karai + ")" + karah + "(" + karaj + karak + karad + ")"


        ' First-letter coefficient after expanding is c·a + h·e, here 2·3 + (-3)·1 = 3, giving
        ' "3x". It can cancel to 0, and then the term is left out.
        kaj = kaa * kac + kah * kae
        Select Case kaj
            Case < -1
                karad = kaj.ToString + karae
            Case -1
                karad = "-" + karae
            Case 0
                karad = ""
            Case 1
                karad = karae
            Case > 1
                karad = kaj.ToString + karae
        End Select


        'y項
        kak = kac * kab + kah * kaf
        ' kak is c·b + h·f, here 2·(-1) + (-3)·2 = -8. When the first-letter term vanished, this
        ' term leads and a positive value gets no "+"; otherwise it is appended to karad with its
        ' sign. Case > 0 only sees 2 and up because 1 is matched first.
        If kaj = 0 Then
            Select Case kak
                Case < -1
                    mkota0 = kak.ToString + kara
                Case -1
                    mkota0 = "-" + kara
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = kara
                Case > 0
                    mkota0 = kak.ToString + kara
            End Select
        Else
            Select Case kak
                Case < -1
                    mkota0 = karad + kak.ToString + kara
                Case -1
                    mkota0 = karad + "-" + kara
                Case 0
                    mkota0 = karad
                Case 1
                    mkota0 = karad + "+" + kara
                Case > 0
                    mkota0 = karad + "+" + kak.ToString + kara
            End Select
        End If


        ' Constant c·d + h·i, here 8 - 15 = -7, is appended with its sign to give "3x-8y-7". A
        ' zero constant adds nothing unless the string is still empty, in which case the answer is
        ' "0".
        kal = kac * kad + kah * kai
        If mkota0 = "" Then
            If kal < 0 Then
                mkota0 = kal.ToString
            ElseIf kal = 0 Then
                If mkota0 = "" Then
                    mkota0 = "0"
                End If
            ElseIf kal > 0 Then
                mkota0 = kal.ToString
            End If
        Else
            If kal < 0 Then
                mkota0 = mkota0 + kal.ToString
            ElseIf kal = 0 Then
                If mkota0 = "" Then
                    mkota0 = "0"
                End If
            ElseIf kal > 0 Then
                mkota0 = mkota0 + "+" + kal.ToString
            End If
        End If

        ' When every collected coefficient cancels, the answer is forced to "0" whatever the
        ' branches above built.
        If kaj = 0 And kak = 0 And kal = 0 Then
            mkota0 = "0"
        End If

        '----------------------------------------------------------------------------
        'stkota0


        Select Case kac * kaa
            ' The products below are the six terms of the distributed expansion. c·a, c·b, h·e and
            ' h·f multiply two nonzero values, so they need no zero branch.
            Case < -1
                karaa = (kac * kaa).ToString + karae
            Case -1
                karaa = "-" + karae
            Case 1
                karaa = karae
            Case > 1
                karaa = (kac * kaa).ToString + karae
        End Select

        Select Case kac * kab
            Case < -1
                karab = (kac * kab).ToString + kara
            Case -1
                karab = "-" + kara
            Case 1
                karab = "+" + kara
            Case > 1
                karab = "+" + (kac * kab).ToString + kara
        End Select

        ' From here karae and kara stop holding the bare letters and hold the signed terms h·e·X
        ' and h·f·Y. Each Select reads the letter before overwriting it, and only the
        ' concatenations below use the new values.
        Select Case kah * kae
            Case < -1
                karae = (kah * kae).ToString + karae
            Case -1
                karae = "-" + karae
            Case 1
                karae = "+" + karae
            Case > 1
                karae = "+" + (kah * kae).ToString + karae
        End Select

        Select Case kah * kaf
            Case < -1
                kara = (kah * kaf).ToString + kara
            Case -1
                kara = "-" + kara
            Case 1
                kara = "+" + kara
            Case > 1
                kara = "+" + (kah * kaf).ToString + kara
        End Select

        ' c·d is never 0, but h·i is 0 when the second constant was 0, and that term is then
        ' omitted.
        Select Case kac * kad
            Case < 0
                karai = (kac * kad).ToString
            Case 0
                karai = ""
            Case > 0
                karai = "+" + (kac * kad).ToString
        End Select

        Select Case kah * kai
            Case < 0
                karaj = (kah * kai).ToString
            Case 0
                karaj = ""
            Case > 0
                karaj = "+" + (kah * kai).ToString
        End Select

        ' Distributed expansion in the original term order. With the example this is
        ' "6x-2y+8-3x-6y-15".
        stkota0 = karaa + karab + karai + karae + kara + karaj

        ' The same terms regrouped by letter, "6x-3x-2y-6y+8-15"; stkota2 then carries the
        ' collected answer.
        stkota1 = karaa + karae + karab + kara + karai + karaj
        stkota2 = mkota0

    End Sub


    ''' <summary>
    ''' Builds (ac·X + bc·Y)÷c so the division is exact and the answer is aX+bY. Example: a=2, b=-3,
    ''' c=-4 gives "(-8x+12y)÷(-4)", working "-8x÷(-4)+12y÷(-4)" and answer "2x-3y". Here karad and
    ''' karae hold the letters.
    ''' </summary>
    Sub Siki21()
        syoki()

        miti(1) = 1
        miti(10) = 4

        monst(0) = "次の計算をしなさい。"

        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer
        Dim kad As Integer
        Dim kae As Integer

        Dim karaa As String = ""
        Dim karab As String = ""
        Dim karac As String = ""
        Dim karad As String
        karad = ""
        Dim karae As String
        karae = ""
        Dim karaf As String = ""
        Dim karah As String = ""

        ' Same 8:1:1 choice of letter pair as in Siki20.
        Dim ns = rnd.Next(0, 10)
        If ns >= 0 AndAlso ns <= 7 Then
            karad = "x"
            karae = "y"
        ElseIf ns = 8 Then
            karad = "a"
            karae = "b"
        ElseIf ns = 9 Then
            karad = "x^"
            karae = "x"
        End If


        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        kab = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kab = (-1) * kab
        kac = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kac = (-1) * kac

        ' The divisor is never 1, so it prints as "(-1)" or as a value of magnitude at least 2.
        If kac = 1 Then kac = -1


        '(ax+by)÷cの形
        Select Case kaa
            ' karaa and karab are the terms of the quotient; they form mkota0 further down.
            Case < -1
                karaa = kaa.ToString + karad
            Case -1
                karaa = "-" + karad
            Case 1
                karaa = karad
            Case > 1
                karaa = kaa.ToString + karad
        End Select
        Select Case kab
            Case < -1
                karab = kab.ToString + karae
            Case -1
                karab = "-" + karae
            Case 1
                karab = "+" + karae
            Case > 1
                karab = "+" + kab.ToString + karae
        End Select
        ' Negative divisors are parenthesised, giving "÷(-4)" rather than "÷-4".
        Select Case kac
            Case < -1
                karac = "(" + kac.ToString + ")"
            Case -1
                karac = "(-1)"
            Case 1
                karac = "1"
            Case > 1
                karac = kac.ToString
        End Select


        'x項
        kad = kaa * kac
        ' kad = a·c is the first dividend coefficient; both factors are nonzero, so karaf is never
        ' empty.
        Select Case kad
            Case < -1
                karaf = kad.ToString + karad
            Case -1
                karaf = "-" + karad
            Case 0
                karaf = ""
            Case 1
                karaf = karad
            Case > 1
                karaf = kad.ToString + karad
        End Select


        'y項
        kae = kac * kab
        ' The second dividend coefficient b·c always follows karaf, so it carries a leading sign.
        Select Case kae
            Case < -1
                karah = kae.ToString + karae
            Case -1
                karah = "-" + karae
            Case 0
                karah = karaf
            Case 1
                karah = "+" + karae
            Case > 0
                karah = "+" + kae.ToString + karae
        End Select

        ' The problem shows only the multiplied-out dividend, so the student recovers a and b by
        ' dividing.
        monst0 = "(" + karaf + karah + ")÷" + karac
        '----------------------------------------------------------------------------
        'stkota0

        mkota0 = karaa + karab
        ' stkota0 spreads the division over each term, and mkota0 (the quotient aX+bY) becomes the
        ' next line.
        stkota0 = karaf + "÷" + karac + karah + "÷" + karac
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Divides aX+bY by c, where b is a multiple of a, and gives the result as a reduced #
    ''' fraction. Example: a=4, b=-8, c=-6 gives "(4x-8y)÷(-6)", first working "#4x-8y/-6#", answer
    ''' "#-2x+4y/3#".
    ''' </summary>
    Sub Siki22()
        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer
        Dim kad As Integer
        Dim kae As Integer
        Dim kaf As Integer
        Dim kah As Integer
        Dim kai As Integer

        Dim karaa As String = ""
        Dim karab As String
        karab = ""
        Dim karac As String = ""
        Dim karad As String
        karad = ""
        Dim karae As String = ""
        Dim karaf As String
        karaf = ""
        Dim karai As String = ""

        Dim ns = rnd.Next(0, 10)
        If ns >= 0 AndAlso ns <= 7 Then
            karae = "x"
            karaf = "y"
        ElseIf ns = 8 Then
            karae = "a"
            karaf = "b"
        ElseIf ns = 9 Then
            karae = "x^"
            karaf = "x"
        End If


        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        ' kab is a·k with k from 1 to 5 and a random sign, so |b| is a multiple of |a| and can
        ' reach 45.
        kab = rnd.Next(1, 6) * kaa
        If rnd.Next(0, 2) < 1 Then kab = (-1) * kab
        Select Case kaa
            Case < -1
                karaa = kaa.ToString + karae
            Case -1
                karaa = "-" + karae
            Case 1
                karaa = karae
            Case > 1
                karaa = kaa.ToString + karae
        End Select
        Select Case kab
            Case < -1
                karab = kab.ToString + karaf
            Case -1
                karab = "-" + karaf
            Case 1
                karab = "+" + karaf
            Case > 1
                karab = "+" + kab.ToString + karaf
        End Select

        kac = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kac = (-1) * kac
        ' The divisor is never 1, so there is always a real division to show.
        If kac = 1 Then kac = -1

        kad = 1
        ' karac goes into the problem and is parenthesised when negative; karai goes inside the
        ' fraction and keeps the bare sign.
        If kac < 0 Then
            karac = "(" + kac.ToString + ")"
            karai = kac.ToString
        Else
            karac = kac.ToString
            karai = karac
        End If


        monst0 = "(" + karaa + karab + ")÷" + karac
        ' The first working line rewrites the division as an unreduced fraction over c.
        stkota0 = "#" + karaa + karab + "/" + karai + "#"
        '----------------------------------------------------------------------------
        'stkota0


        kae = kaa * kad
        ' kad is fixed at 1, so kae and kaf start as a and b.
        kaf = kab * kad
        kah = kac
        ' Negating numerator terms and denominator together keeps the value and leaves the
        ' denominator positive, so -4, 8 over 6 stands for 4, -8 over -6.
        If kah < 0 Then
            kae = (-1) * kae
            kaf = (-1) * kaf
            kah = (-1) * kah
        End If
        kai = 1
        ' Keeps the largest i from 1 to 10 that divides both numerator coefficients and the
        ' denominator. The denominator is at most 9, so this is their greatest common divisor; Mod
        ' gives 0 for exact multiples of either sign. For -4, 8, 6 it finds 2.
        For i = 1 To 10
            If kae Mod i = 0 And kah Mod i = 0 And kaf Mod i = 0 Then
                kai = i
            End If
        Next

        ' "/" yields a Double, which converts back to Integer exactly because kai divides each
        ' value.
        kae = kae / kai
        kaf = kaf / kai
        kah = kah / kai

        Select Case kae
            Case < -1
                karaa = kae.ToString + karae
            Case -1
                karaa = "-" + karae
            Case 1
                karaa = karae
            Case > 1
                karaa = kae.ToString + karae
        End Select
        Select Case kaf
            Case < -1
                karab = kaf.ToString + karaf
            Case -1
                karab = "-" + karaf
            Case 1
                karab = "+" + karaf
            Case > 1
                karab = "+" + kaf.ToString + karaf
        End Select

        mkota0 = karaa + karab
        ' A denominator reduced to 1 leaves a plain binomial; otherwise the result is wrapped as
        ' #numerator/denominator#.
        If kah = 1 Then
            mkota0 = mkota0
        Else
            mkota0 = "#" + mkota0 + "/" + kah.ToString + "#"
        End If
        If mkota0 = "" Then
            mkota0 = "0"
        End If

        ' When no common factor exists and c was positive, the reduced fraction equals the first
        ' working line, so no further line is shown.
        If stkota0 = mkota0 Then
            stkota1 = ""
            stkota2 = ""
        Else
            stkota1 = mkota0
            stkota2 = ""
        End If


    End Sub


    ''' <summary>
    ''' Multiplies two monomials aX and bY with integer coefficients, shown in random order.
    ''' Example: a=-3, b=4 with x, y gives "(-3x)×4y" or "4y×(-3x)", working "(-3)×4×x×y" and answer
    ''' "-12xy".
    ''' </summary>
    Sub Siki23()
        syoki()

        miti(1) = 1
        miti(10) = 3

        monst(0) = "次の計算をしなさい。"
        'define
        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer

        Dim karaa As String = ""
        Dim karab As String = ""
        Dim karac As String = ""
        Dim karad As String
        karad = ""
        Dim karae As String = ""
        Dim karaf As String = ""
        Dim kara = ""

        'calculate
        Dim ns = rnd.Next(0, 12)
        ' ns runs from 0 to 11. Values 0 to 7 give x and y, and 8 to 11 each give one of the other
        ' four letter sets.
        If ns >= 0 AndAlso ns <= 7 Then
            karac = "x"
            karad = "y"
        ElseIf ns = 8 Then
            karac = "a"
            karad = "b"
        ElseIf ns = 9 Then
            karac = "x^"
            karad = "y"
        ElseIf ns = 10 Then
            karac = "x"
            karad = "y^"
        ElseIf ns = 11 Then
            karac = "xy"
            karad = "z"
        End If

        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        kab = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kab = (-1) * kab

        ' karaa is the factor as shown in the problem, with negatives in parentheses. kara is the
        ' coefficient alone plus "×" for the working line, and it is empty for 1.
        Select Case kaa
            Case < -1
                karaa = "(" + kaa.ToString + karac + ")"
                kara = "(" + kaa.ToString + ")×"
            Case -1
                karaa = "(-" + karac + ")"
                kara = "(-1)×"
            Case 1
                karaa = karac
                kara = ""
            Case > 1
                karaa = kaa.ToString + karac
                kara = kaa.ToString + "×"
        End Select

        Select Case kab
            Case < -1
                karab = "(" + kab.ToString + karad + ")"
                karae = "(" + kab.ToString + ")×"
            Case -1
                karab = "(-" + karad + ")"
                karae = "(-1)×"
            Case 1
                karab = karad
                karae = ""
            Case > 1
                karab = kab.ToString + karad
                karae = kab.ToString + "×"
        End Select

        ' The coin flip only swaps the display order; the answer is built the same way either way.
        If rnd.Next(0, 2) < 1 Then
            monst0 = karaa + "×" + karab
        Else
            monst0 = karab + "×" + karaa
        End If


        kac = kaa * kab

        ' kac = a·b is never 0; ±1 shows as "-" or nothing in front of the letters.
        Select Case kac
            Case < -1
                karaf = kac.ToString
            Case -1
                karaf = "-"
            Case 1
                karaf = ""
            Case > 1
                karaf = kac.ToString
        End Select
        mkota0 = karaf + karac + karad


        ' Coefficients first, then letters, such as "(-3)×4×x×y".
        stkota0 = kara + karae + karac + "×" + karad
        stkota1 = mkota0
        stkota2 = ""

        ' With both coefficients 1 there is nothing to multiply out, so the working line is the
        ' answer itself.
        If kaa = 1 And kab = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub

    ''' <summary>
    ''' Like Siki23, but each coefficient is a fraction p/q with q from 1 to 9, reduced before
    ''' display, and the product is reduced again.
    ''' </summary>
    Sub Siki24()
        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        'define
        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer
        Dim kad As Integer
        Dim kae As Integer
        Dim kaf As Integer
        Dim kah As Integer

        Dim karaa As String = ""
        Dim karab As String = ""
        Dim karac As String = ""
        Dim karad As String
        karad = ""
        Dim karae As String = ""
        Dim kara As String = ""

        'calculate
        Dim ns = rnd.Next(0, 12)
        ' Same letter choice as Siki23.
        If ns >= 0 AndAlso ns <= 7 Then
            karac = "x"
            karad = "y"
        ElseIf ns = 8 Then
            karac = "a"
            karad = "b"
        ElseIf ns = 9 Then
            karac = "x^"
            karad = "y"
        ElseIf ns = 10 Then
            karac = "x"
            karad = "y^"
        ElseIf ns = 11 Then
            karac = "xy"
            karad = "z"
        End If

        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        ' The denominator is drawn positive, so the sign lives only in the numerator kaa.
        kab = rnd.Next(1, 10)
        kae = kaa
        kaf = kab
        kah = 1
        ' Largest common divisor of numerator and denominator, both at most 9 in magnitude, found
        ' by trial from 1 to 10. For 6/4 it finds 2 and leaves 3/2.
        For i = 1 To 10
            If kae Mod i = 0 And kaf Mod i = 0 Then
                kah = i
            End If
        Next
        kae = kae / kah
        kaf = kaf / kah
        kaa = kae
        kab = kaf

        ' A denominator of 1 uses the integer formatting of Siki23. Otherwise the fraction is
        ' written #|p|/q# with any minus placed in front.
        If kab = 1 Then
            Select Case kaa
                Case < -1
                    karaa = "(" + kaa.ToString + karac + ")"
                    kara = "(" + kaa.ToString + ")×"
                Case -1
                    karaa = "(-" + karac + ")"
                    kara = "(-1)×"
                Case 1
                    karaa = karac
                    kara = ""
                Case > 1
                    karaa = kaa.ToString + karac
                    kara = kaa.ToString + "×"
            End Select
        Else
            If kaa < 0 Then
                ' A negative fraction gets the Í and Ì markers where the integer branch uses
                ' parentheses, and kara keeps the same wrapping before "×".
                karaa = "Í-#" + Math.Abs(kaa).ToString + "/" + kab.ToString + "#" + karac + "Ì"
                kara = "Í-#" + Math.Abs(kaa).ToString + "/" + kab.ToString + "#Ì×"
            Else
                karaa = "#" + Math.Abs(kaa).ToString + "/" + kab.ToString + "#" + karac
                kara = "#" + Math.Abs(kaa).ToString + "/" + kab.ToString + "#×"
            End If

        End If


        ' The second factor goes through the same draw, reduction and formatting, using karab and
        ' karae.
        kac = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kac = (-1) * kac
        kad = rnd.Next(1, 10)
        kae = kac
        kaf = kad
        kah = 1
        For i = 1 To 10
            If kae Mod i = 0 And kaf Mod i = 0 Then
                kah = i
            End If
        Next
        kae = kae / kah
        kaf = kaf / kah
        kac = kae
        kad = kaf
        If kad = 1 Then
            Select Case kac
                Case < -1
                    karab = "(" + kac.ToString + karad + ")"
                    karae = "(" + kac.ToString + ")×"
                Case -1
                    karab = "(-" + karad + ")"
                    karae = "(-1)×"
                Case 1
                    karab = karad
                    karae = ""
                Case > 1
                    karab = kac.ToString + karad
                    karae = kac.ToString + "×"
            End Select
        Else
            If kac < 0 Then
                karab = "Í-#" + Math.Abs(kac).ToString + "/" + kad.ToString + "#" + karad + "Ì"
                karae = "Í-#" + Math.Abs(kac).ToString + "/" + kad.ToString + "#Ì×"
            Else
                karab = "#" + Math.Abs(kac).ToString + "/" + kad.ToString + "#" + karad
                karae = "#" + Math.Abs(kac).ToString + "/" + kad.ToString + "#×"
            End If

        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = karaa + "×" + karab
        Else
            monst0 = karab + "×" + karaa
        End If


        ' Numerator a·c and denominator b·d reach 81 in magnitude, so the divisor search runs to
        ' 100. Example: -2/3 times 9/4 gives -18/12, reduced by 6 to -3/2, and the answer
        ' "-#3/2#xy".
        kae = kaa * kac
        kaf = kab * kad
        kah = 1
        For i = 1 To 100
            If kae Mod i = 0 And kaf Mod i = 0 Then
                kah = i
            End If
        Next
        kae = kae / kah
        kaf = kaf / kah
        ' Mirrors the factor formatting: an integer result uses the plain coefficient, and
        ' otherwise a # fraction with the sign written outside.
        If kaf = 1 Then
            Select Case kae
                Case < -1
                    mkota0 = kae.ToString + karac + karad
                Case -1
                    mkota0 = "-" + karac + karad
                Case 1
                    mkota0 = karac + karad
                Case > 1
                    mkota0 = kae.ToString + karac + karad
            End Select
        Else
            If kae < 0 Then
                mkota0 = "-#" + Math.Abs(kae).ToString + "/" + kaf.ToString + "#" + karac + karad
            Else
                mkota0 = "#" + Math.Abs(kae).ToString + "/" + kaf.ToString + "#" + karac + karad
            End If
        End If


        ' Working line multiplies the two coefficients written out, then the letters.
        stkota0 = kara + karae + karac + "×" + karad
        stkota1 = mkota0
        stkota2 = ""

        ' When both factors are bare letters the working line is just the answer.
        If kaa = 1 And kab = 1 And kac = 1 And kad = 1 Then
            stkota0 = mkota0
            stkota1 = ""
            stkota2 = ""
        End If

    End Sub


    ''' <summary>
    ''' Multiplies a raised monomial by a second monomial with fractional coefficient. The answer
    ''' coefficient is a·a·c over d·d·f, and the working line writes the first factor twice.
    ''' Example: a=-2, d=1, c=3/4 with x, y gives "(-2x)^×#3/4#y", working "(-2x)×(-2x)×#3/4#y" and
    ''' answer "3x^y".
    ''' </summary>
    Sub Siki25()
        syoki()

        miti(1) = 1

        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        'define
        Dim kaa As Integer
        Dim kab As Integer
        Dim kac As Integer
        Dim kad As Integer
        Dim kae As Integer
        Dim kaf As Integer
        Dim kah As Integer
        Dim kai As Integer
        Dim kaj As Integer

        Dim karaa As String = ""
        Dim karab As String = ""
        Dim karac As String = ""
        Dim karad As String
        karad = ""
        Dim karae As String
        karae = ""
        Dim karah As String = ""
        Dim karaf As String = ""

        'calculate
        Dim ns = rnd.Next(0, 10)
        ' karac is the base letter of the raised factor, karad its ^ form used in the answer, and
        ' karae the second factor's letter.
        If ns >= 0 AndAlso ns <= 7 Then
            karac = "x"
            karad = "x^"
            karae = "y"
        ElseIf ns = 8 Then
            karac = "a"
            karad = "a^"
            karae = "b"
        ElseIf ns = 9 Then
            karac = "ab"
            karad = "a^b^"
            karae = "c"
        End If


        kaa = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kaa = (-1) * kaa
        ' The first coefficient is never 1.
        If kaa = 1 Then kaa = -1

        ' The first factor's denominator d is drawn from 1 to 9 and reduced with a by the same
        ' trial division.
        kad = rnd.Next(1, 10)
        kah = kaa
        kai = kad
        kaj = 1
        For i = 1 To 10
            If kah Mod i = 0 And kai Mod i = 0 Then
                kaj = i
            End If
        Next
        kah = kah / kaj
        kai = kai / kaj
        kaa = kah
        kad = kai

        Do

            kab = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then kab = (-1) * kab
            kae = rnd.Next(1, 10)
            kah = kab
            kai = kae
            kaj = 1
            For i = 1 To 10
                If kah Mod i = 0 And kai Mod i = 0 Then
                    kaj = i
                End If
            Next
            kah = kah / kaj
            kai = kai / kaj

        Loop While kai = 1

        kab = kah
        kae = kai

        kac = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then kac = (-1) * kac
        kaf = rnd.Next(1, 10)
        kah = kac
        kai = kaf
        kaj = 1
        For i = 1 To 100
            If kah Mod i = 0 And kai Mod i = 0 Then
                kaj = i
            End If
        Next
        kac = kah / kaj
        kaf = kai / kaj


        ' The second factor's coefficient c/f, already reduced, is formatted like the fractions in
        ' Siki24.
        If kaf = 1 Then
            Select Case kac
                Case < -1
                    karah = "(" + kac.ToString + karae + ")"
                Case -1
                    karah = "(-" + karae + ")"
                Case 1
                    karah = karae
                Case > 1
                    karah = kac.ToString + karae
            End Select

        Else
            If kac < 0 Then
                karah = "Í-#" + Math.Abs(kac).ToString + "/" + kaf.ToString + "#" + karae + "Ì"
            Else
                karah = "#" + Math.Abs(kac).ToString + "/" + kaf.ToString + "#" + karae
            End If
        End If

        ' With an integer first coefficient, the factor is a parenthesised monomial followed by
        ' "^". karaf is the same text without "^", and the working line repeats it.
        If kad = 1 Then
            Select Case kaa
                Case < -1
                    karaa = "(" + kaa.ToString + karac + ")^"
                Case -1
                    karaa = "(-" + karac + ")^"
                Case 1
                    karaa = karac + "^"
                Case > 1
                    karaa = "(" + kaa.ToString + karac + ")^"
            End Select
            karaf = karaa
            karaf = karaa.Replace("^", "")
        Else
            ' For a fractional first coefficient, "Ò" follows the closing marker where the integer
            ' branch puts "^". karaf removes every Ò to give the repeated factor.
            If kaa < 0 Then
                karaa = "Í-#" + Math.Abs(kaa).ToString + "/" + kad.ToString + "#" + karac + "ÌÒ"
            Else
                karaa = "Í#" + Math.Abs(kaa).ToString + "/" + kad.ToString + "#" + karac + "ÌÒ"
            End If
            karaf = karaa
            karaf = karaa.Replace("Ò", "")
        End If


        ' Random display order only; the answer does not depend on it.
        If rnd.Next(0, 2) < 1 Then
            monst0 = karaa + "×" + karah
        Else
            monst0 = karah + "×" + karaa
        End If

        ' Numerator a²·c and denominator d²·f reach 729 in magnitude, hence the divisor search up
        ' to 1000. In the example, 4·3 = 12 over 1·1·4 = 4 reduces by 4 to 3.
        kah = kaa * kaa * kac
        kai = kad * kad * kaf
        kaj = 1

        For i = 1 To 1000
            If kah Mod i = 0 And kai Mod i = 0 Then
                kaj = i
            End If
        Next
        kah = kah / kaj
        kai = kai / kaj

        ' The answer uses karad, the ^ form of the base letter, followed by the second letter,
        ' with a plain or # fraction coefficient.
        If kai = 1 Then
            Select Case kah
                Case < -1
                    mkota0 = kah.ToString + karad + karae
                Case -1
                    mkota0 = "-" + karad + karae
                Case 1
                    mkota0 = karad + karae
                Case > 1
                    mkota0 = kah.ToString + karad + karae
            End Select
        Else
            If kah < 0 Then
                mkota0 = "-#" + Math.Abs(kah).ToString + "/" + kai.ToString + "#" + karad + karae
            Else
                mkota0 = "#" + Math.Abs(kah).ToString + "/" + kai.ToString + "#" + karad + karae
            End If
        End If

        ' Working line: the first factor written twice without its exponent mark, then the second
        ' factor.
        stkota0 = karaf + "×" + karaf + "×" + karah
        stkota1 = mkota0
        stkota2 = ""

    End Sub


End Class
