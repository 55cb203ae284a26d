' Builds one randomly generated problem of two linear equations in x and y, where the second
' equation has a bracket in the form ex+d(fx+cy)=r. HoSiki12 draws coefficients until the system
' has one solution whose reduced fractions have small numerators and denominators. It then cancels
' common factors out of each equation, which leaves that solution unchanged. It fills the problem
' text (monst0), the answer (mkota0) and three worked texts: stkota2 expands the bracket, stkota0
' eliminates x and stkota1 eliminates y. Each multi-line text joins its lines with a backslash,
' and fractions sit between # marks.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    Sub HoSiki12()
        syoki()
        miti(1) = 7  '配点
        monst(0) = "次の連立方程式を解きなさい。"

        ' kanxa, kanxb and kumi2 form the first equation ax+by=kumi2. kanxe, kanxd, kanxf, kanxc
        ' and kumi3 form the second, e x + d(f x + c y) = kumi3.
        Dim kanxa, kanxb, kanxc, kanxd, kanxe, kanxf As Integer
        Dim tasityu123 As Integer = 0
        Dim saix, saixm, saixx, kumi, kumi0, kumi1, kumi2, kumi3, k4, k5, k6, k7, k8 As Integer
        Dim st, st2, st3, st0, st1, k33a, k33b As String
        st = ""
        st2 = ""
        st3 = ""
        st0 = ""
        st1 = ""
        k33a = ""
        k33b = ""
        Dim cc, kkotae As String
        cc = ""
        kkotae = ""
        Dim kos, kom, bunsi0, bunmo0, kotae, bunsi As String
        kos = ""
        kom = ""
        bunsi0 = ""
        bunmo0 = ""
        kotae = ""
        bunsi = ""
        Dim kt2, m1, m2, Mx1, Mx2, My1 As String
        kt2 = ""
        m1 = ""
        m2 = ""
        Mx1 = ""
        Mx2 = ""
        My1 = ""

        ' The letters in st0 and st1 are appended to every coefficient term built below.
        st0 = "x"
        st1 = "y"
        ' The outer loop repeats until the determinant is nonzero, both reduced denominators are
        ' at most 10 and both numerators have magnitude at most 9.
        Do
            Do
                ' Each coefficient gets a magnitude of 1 to 9 and a random sign, so it is never
                ' zero. The Select Case blocks below have no zero branch and rely on this.
                kanxa = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxa = -1 * kanxa
                kanxb = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxb = -1 * kanxb
                kanxe = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxe = -1 * kanxe
                kanxd = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxd = -1 * kanxd
                kanxf = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxf = -1 * kanxf
                kanxc = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then kanxc = -1 * kanxc
                ' kumi0 and kumi1 are the x and y coefficients after expanding the bracket:
                ' (e+df)x + dc y. kumi1 can never be zero, so the loop in effect rejects only
                ' kumi0 = 0. That case would leave no x term and would later mean dividing by
                ' |kumi0|.
                kumi0 = kanxe + kanxd * kanxf
                kumi1 = kanxd * kanxc
                ' Right-hand sides range from -29 to 29, and zero is possible.
                kumi2 = rnd.Next(1, 60) - 30
                kumi3 = rnd.Next(1, 60) - 30
            Loop Until kumi0 <> 0 And kumi1 <> 0

            ' By Cramer's rule, x = (kumi2*kumi1 - b*kumi3)/(a*kumi1 - b*kumi0), and the sign flip
            ' makes the denominator positive. Example: a=1, b=1, kumi2=5, e=1, d=2, f=1, c=1,
            ' kumi3=13 gives kumi0=3 and kumi1=2. Then k5=-1 becomes 1 and k6=3, so x=3.
            k6 = kumi2 * kumi1 - kanxb * kumi3
            k5 = kanxa * kumi1 - kanxb * kumi0
            If k5 < 0 Then
                k5 = -1 * k5
                k6 = -1 * k6
            End If
            ' The loop searches for the largest common divisor. The denominator's magnitude is at
            ' most 9*81+9*90=1539, so the bound of 2000 covers it. A zero numerator makes kumi
            ' equal to the denominator, which gives 0/1 and "x=0". Example: -6/4 gives kumi=2, so
            ' the result is -3/2 and the text is "x=-#3/2#".
            kumi = 1
            For k4 = 1 To 2000
                If k6 Mod k4 = 0 And k5 Mod k4 = 0 Then kumi = k4
            Next
            k6 = k6 / kumi
            k5 = k5 / kumi
            If k5 = 1 Then
                Mx1 = "x=" & k6.ToString
            Else
                If k6 < 0 Then
                    Mx1 = "x=" & "-#" & Math.Abs(k6).ToString & "/" & k5.ToString & "#"
                Else
                    Mx1 = "x=" & "#" & Math.Abs(k6).ToString & "/" & k5.ToString & "#"
                End If
            End If
            ' y uses the same rule. k8 is the negative of the x denominator before reduction, so
            ' it has the same bound and is nonzero whenever k5 is.
            k7 = kumi2 * kumi0 - kanxa * kumi3
            k8 = kanxb * kumi0 - kanxa * kumi1
            If k8 < 0 Then
                k8 = -1 * k8
                k7 = -1 * k7
            End If
            kumi = 1
            For k4 = 1 To 2000
                If k7 Mod k4 = 0 And k8 Mod k4 = 0 Then kumi = k4
            Next
            k7 = k7 / kumi
            k8 = k8 / kumi
            If k8 = 1 Then
                My1 = "y=" & k7.ToString
            Else
                If k7 < 0 Then
                    My1 = "y=" & "-#" & Math.Abs(k7).ToString & "/" & k8.ToString & "#"
                Else
                    My1 = "y=" & "#" & Math.Abs(k7).ToString & "/" & k8.ToString & "#"
                End If
            End If
        Loop Until kanxa * kumi1 <> kanxb * kumi0 _
                                  And k5 < 11 And k8 < 11 _
                                  And Math.Abs(k6) < 10 And _
                                  Math.Abs(k7) < 10
        '１
        k6 = kanxa
        ' Divides a, b and the right side by their largest common factor up to 10, which keeps the
        ' solution. 0 Mod k4 is 0, so a zero right side does not block the factor. Example:
        ' 4x+6y=-2 becomes 2x+3y=-1.
        k7 = kanxb
        k5 = kumi2
        kumi = 1
        For k4 = 1 To 10
            If k6 Mod k4 = 0 And k7 Mod k4 = 0 And k5 Mod k4 = 0 Then kumi = k4
        Next
        kanxa = k6 / kumi
        kanxb = k7 / kumi
        kumi2 = k5 / kumi
        '２
        k6 = kanxe
        ' Dividing e, d and kumi3 by the same factor scales the whole second equation.
        k7 = kanxd
        k5 = kumi3
        kumi = 1
        For k4 = 1 To 10
            If k6 Mod k4 = 0 And k7 Mod k4 = 0 And k5 Mod k4 = 0 Then kumi = k4
        Next
        kanxe = k6 / kumi
        kanxd = k7 / kumi
        kumi3 = k5 / kumi
        '３
        k6 = kanxe
        ' d is left alone here. Dividing f and c inside the bracket scales d(fx+cy) by the same
        ' factor as e and kumi3, so the equation still holds. After this, kumi0 and kumi1 are
        ' stale until they are recomputed for the elimination texts.
        k7 = kanxf
        k5 = kanxc
        k8 = kumi3
        kumi = 1
        For k4 = 1 To 10
            If k6 Mod k4 = 0 And k7 Mod k4 = 0 And k5 Mod k4 = 0 And k8 Mod k4 = 0 Then kumi = k4
        Next
        kanxe = k6 / kumi
        kanxf = k7 / kumi
        kanxc = k5 / kumi
        kumi3 = k8 / kumi

        ' A coefficient of ±1 drops the 1. The leading term gets no plus sign, while later terms
        ' get an explicit "+".
        Select Case kanxa
            Case Is < -1
                st = kanxa.ToString + st0
            Case -1
                st = "-" + st0
            Case 1
                st = st0
            Case Is > 1
                st = kanxa.ToString + st0
        End Select
        Select Case kanxb
            Case Is < -1
                st2 = kanxb.ToString + st1
            Case -1
                st2 = "-" + st1
            Case 1
                st2 = "+" + st1
            Case Is > 1
                st2 = "+" + kanxb.ToString + st1
        End Select
        Select Case kanxe
            Case Is < -1
                kt2 = kanxe.ToString + st0
            Case -1
                kt2 = "-" + st0
            Case 1
                kt2 = st0
            Case Is > 1
                kt2 = kanxe.ToString + st0
        End Select
        ' st3 is the multiplier in front of the bracket and has no variable. For example, d=-3
        ' gives "-3(" and d=1 gives "+(".
        Select Case kanxd
            Case Is < -1
                st3 = kanxd.ToString
            Case -1
                st3 = "-"
            Case 1
                st3 = "+"
            Case Is > 1
                st3 = "+" + kanxd.ToString
        End Select
        Select Case kanxf
            Case Is < -1
                k33a = kanxf.ToString + st0
            Case -1
                k33a = "-" + st0
            Case 1
                k33a = st0
            Case Is > 1
                k33a = kanxf.ToString + st0
        End Select
        Select Case kanxc
            Case Is < -1
                k33b = kanxc.ToString + st1
            Case -1
                k33b = "-" + st1
            Case 1
                k33b = "+" + st1
            Case Is > 1
                k33b = "+" + kanxc.ToString + st1
        End Select

        kotae = kumi2.ToString
        kkotae = kumi3.ToString

        ' This picks at random which equation is shown first.
        If rnd.Next(0, 2) < 1 Then
            bunsi0 = st + st2 + "=" + kotae
            bunmo0 = kt2 + st3 + "(" + k33a + k33b + ")=" + kkotae
        Else
            bunmo0 = st + st2 + "=" + kotae
            bunsi0 = kt2 + st3 + "(" + k33a + k33b + ")=" + kkotae
        End If
        monst0 = bunsi0 + "\" + bunmo0
        mkota0 = Mx1 + "\" + My1

        ' These are recomputed from the reduced coefficients. The elimination texts work on the
        ' expanded form kumi0 x + kumi1 y = kumi3.
        kumi0 = kanxe + kanxd * kanxf '計算しやすいほう、ここから先、変える
        kumi1 = kanxd * kanxc
        ' saix scales the first equation and saixm scales the expanded second one. Each is
        ' Smallbai's result divided by that equation's |x coefficient|. Both x coefficients reach
        ' the same magnitude when that result is a multiple of both. Example: a=2, kumi0=3 and a
        ' result of 6 give saix=3 and saixm=2, so both equations have 6x.
        saix = Smallbai(Math.Abs(kanxa), Math.Abs(kumi0)) / Math.Abs(kanxa)
        Select Case kanxa * saix
            Case Is < -1
                kom = (kanxa * saix).ToString + st0
            Case -1
                kom = "-" + st0
            Case 1
                kom = st0
            Case Is > 1
                kom = (kanxa * saix).ToString + st0
        End Select
        Select Case kanxb * saix
            Case Is < -1
                kos = (kanxb * saix).ToString + st1
            Case -1
                kos = "-" + st1
            Case 1
                kos = "+" + st1
            Case Is > 1
                kos = "+" + (kanxb * saix).ToString + st1
        End Select
        cc = (kumi2 * saix).ToString
        saixm = Smallbai(Math.Abs(kanxa), Math.Abs(kumi0)) / Math.Abs(kumi0)
        Select Case kumi0 * saixm
            Case Is < -1
                Mx2 = (kumi0 * saixm).ToString + st0
            Case -1
                Mx2 = "-" + st0
            Case 1
                Mx2 = st0
            Case Is > 1
                Mx2 = (kumi0 * saixm).ToString + st0
        End Select
        Select Case kumi1 * saixm
            Case Is < -1
                m1 = (kumi1 * saixm).ToString + st1
            Case -1
                m1 = "-" + st1
            Case 1
                m1 = "+" + st1
            Case Is > 1
                m1 = "+" + (kumi1 * saixm).ToString + st1
        End Select
        kkotae = (kumi3 * saixm).ToString
        ' When the x coefficients have the same sign the equations are subtracted, otherwise they
        ' are added, so x cancels. m2 keeps only the y term, and bunsi is the combined right side.
        ' y leads that line, so a coefficient of 1 shows as "y" with no plus.
        If (kanxa * kumi0) > 0 Then
            kt2 = "-)"
            saixx = saix * kanxb - saixm * kumi1
            Select Case saixx
                Case Is < -1
                    m2 = (saix * kanxb - saixm * kumi1).ToString + st1
                Case -1
                    m2 = "-" + st1
                Case 1
                    m2 = st1
                Case Is > 1
                    m2 = (saix * kanxb - saixm * kumi1).ToString + st1
            End Select
            bunsi = ((kumi2 * saix) - (kumi3 * saixm)).ToString
        Else
            kt2 = "+)"
            saixx = saix * kanxb + saixm * kumi1
            Select Case saixx
                Case Is < -1
                    m2 = (saix * kanxb + saixm * kumi1).ToString + st1
                Case -1
                    m2 = "-" + st1
                Case 1
                    m2 = st1
                Case Is > 1
                    m2 = (saix * kanxb + saixm * kumi1).ToString + st1
            End Select
            bunsi = ((kumi2 * saix) + (kumi3 * saixm)).ToString
        End If
        ' PadLeft(5) aligns the columns. The five spaces before m2 place the remaining y term
        ' under the y column of the lines above.
        kom = kom.PadLeft(5)
        kos = kos.PadLeft(5)
        Mx2 = Mx2.PadLeft(5)
        m1 = m1.PadLeft(5)
        m2 = "     " + m2.PadLeft(5)
        ' The lines are: scaled first equation, scaled second equation, "-)" or "+)", the y-only
        ' result, then the y answer.
        stkota0 = kom + kos + "=" + cc + "\" + Mx2 + m1 + "=" + kkotae + "\" + kt2 + "\" + m2 + "=" + bunsi + "\" + My1

        ' This mirrors the block above but eliminates y, scaling by |b| and |kumi1| and checking
        ' the sign of b*kumi1. The result keeps x, so the padding goes after m2 to keep x in the
        ' first column, and the text ends with the x answer.
        saix = Smallbai(Math.Abs(kanxb), Math.Abs(kumi1)) / Math.Abs(kanxb)
        Select Case kanxa * saix
            Case Is < -1
                kom = (kanxa * saix).ToString + st0
            Case -1
                kom = "-" + st0
            Case 1
                kom = st0
            Case Is > 1
                kom = (kanxa * saix).ToString + st0
        End Select
        Select Case kanxb * saix
            Case Is < -1
                kos = (kanxb * saix).ToString + st1
            Case -1
                kos = "-" + st1
            Case 1
                kos = "+" + st1
            Case Is > 1
                kos = "+" + (kanxb * saix).ToString + st1
        End Select
        cc = (kumi2 * saix).ToString
        saixm = Smallbai(Math.Abs(kanxb), Math.Abs(kumi1)) / Math.Abs(kumi1)
        Select Case kumi0 * saixm
            Case Is < -1
                Mx2 = (kumi0 * saixm).ToString + st0
            Case -1
                Mx2 = "-" + st0
            Case 1
                Mx2 = st0
            Case Is > 1
                Mx2 = (kumi0 * saixm).ToString + st0
        End Select
        Select Case kumi1 * saixm
            Case Is < -1
                m1 = (kumi1 * saixm).ToString + st1
            Case -1
                m1 = "-" + st1
            Case 1
                m1 = "+" + st1
            Case Is > 1
                m1 = "+" + (kumi1 * saixm).ToString + st1
        End Select
        kkotae = (kumi3 * saixm).ToString
        If (kanxb * kumi1) > 0 Then
            kt2 = "-)"
            saixx = saix * kanxa - saixm * kumi0
            Select Case saixx
                Case Is < -1
                    m2 = (saix * kanxa - saixm * kumi0).ToString + st0
                Case -1
                    m2 = "-" + st0
                Case 1
                    m2 = st0
                Case Is > 1
                    m2 = (saix * kanxa - saixm * kumi0).ToString + st0
            End Select
            bunsi = ((kumi2 * saix) - (kumi3 * saixm)).ToString
        Else
            kt2 = "+)"
            saixx = saix * kanxa + saixm * kumi0
            Select Case saixx
                Case Is < -1
                    m2 = (saix * kanxa + saixm * kumi0).ToString + st0
                Case -1
                    m2 = "-" + st0
                Case 1
                    m2 = st0
                Case Is > 1
                    m2 = (saix * kanxa + saixm * kumi0).ToString + st0
            End Select
            bunsi = ((kumi2 * saix) + (kumi3 * saixm)).ToString
        End If
        kom = kom.PadLeft(5)
        kos = kos.PadLeft(5)
        Mx2 = Mx2.PadLeft(5)
        m1 = m1.PadLeft(5)
        m2 = m2.PadLeft(5) + "     "
        stkota1 = kom + kos + "=" + cc + "\" + Mx2 + m1 + "=" + kkotae + "\" + kt2 + "\" + m2 + "=" + bunsi + "\" + Mx1


        ' stkota2 shows the first equation beside the expanded second one, which is the step
        ' before elimination. st and st2 come out the same as earlier because a and b have not
        ' changed since.
        Select Case kanxa
            Case Is < -1
                st = kanxa.ToString + st0
            Case -1
                st = "-" + st0
            Case 1
                st = st0
            Case Is > 1
                st = kanxa.ToString + st0
        End Select
        Select Case kanxb
            Case Is < -1
                st2 = kanxb.ToString + st1
            Case -1
                st2 = "-" + st1
            Case 1
                st2 = "+" + st1
            Case Is > 1
                st2 = "+" + kanxb.ToString + st1
        End Select
        kotae = kumi2.ToString
        Select Case kumi0
            Case Is < -1
                bunsi0 = kumi0.ToString + st0
            Case -1
                bunsi0 = "-" + st0
            Case 1
                bunsi0 = st0
            Case Is > 1
                bunsi0 = kumi0.ToString + st0
        End Select
        Select Case kumi1
            Case Is < -1
                bunmo0 = kumi1.ToString + st1
            Case -1
                bunmo0 = "-" + st1
            Case 1
                bunmo0 = "+" + st1
            Case Is > 1
                bunmo0 = "+" + kumi1.ToString + st1
        End Select
        kkotae = kumi3.ToString
        stkota2 = st + st2 + "=" + kotae + "\" + bunsi0 + bunmo0 + "=" + kkotae
    End Sub

End Class
