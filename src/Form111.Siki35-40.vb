' Builds randomized exercises that divide one monomial by another. Each public Sub calls syoki,
' sets miti(1) and the instruction line in monst(0), draws a letter pair and signed coefficients
' from rnd, and then writes the problem into monst0, the answer into mkota0, two intermediate
' steps into stkota0 and stkota1, and the answer again into stkota2. The coefficients are chosen
' backwards: the divisor and answer coefficients are drawn first, and the dividend coefficient is
' their product, so every division comes out exact. Siki35 to Siki38 use integer coefficients and
' differ only in which letters and markers appear in the dividend, divisor and answer. Siki39 and
' Siki40 use reduced fractions and differ only in which letter the divisor carries. All five
' output fields are assigned on every call, so each call replaces the previous exercise's strings.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Builds a dividend of moji1 followed by the ~ marker, which sike2 expands as three factors of
    ''' moji1, and a divisor of moji1 alone, so the answer is cc followed by moji1 and the ^ marker.
    ''' Example: bb = -3 and cc = 4 give aa = -12, the dividend "-12x~", the divisor "(-3x)" and the
    ''' answer "4x^".
    ''' </summary>
    Public Sub Siki35()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = ""
        moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = ""
        sike2 = ""
        sike3 = ""


        ' rnd.Next(0, 9) returns 0 to 8, so the letters x and y are picked in eight of nine draws
        ' and a and b only on 8. Both cases are covered, so moji1 is never left empty.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select


        ' bb and cc each have a magnitude of 1 to 9 and are negated on a fair coin flip, since
        ' rnd.Next(0, 2) yields 0 or 1. Neither can be zero.
        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        ' Making the dividend coefficient the product of the divisor and answer coefficients keeps
        ' the division exact. aa lies between -81 and 81 and is never zero, which is why the cases
        ' below need no zero branch.
        aa = bb * cc
        ' A coefficient of magnitude 1 is written without its digit (x rather than 1x, -x rather
        ' than -1x). sike2 holds the dividend expanded into × factors using the absolute value,
        ' and the sign is supplied later when stkota1 is built.
        Select Case aa
            Case Is < -1
                chx = aa.ToString & moji1 & "~"
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji1 & "× " & moji1
            Case -1
                chx = "-" & moji1 & "~"
                sike2 = moji1 & "× " & moji1 & "× " & moji1
            Case 1
                chx = moji1 & "~"
                sike2 = moji1 & "× " & moji1 & "× " & moji1
            Case Is > 1
                chx = aa.ToString & moji1 & "~"
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji1 & "× " & moji1

        End Select
        ' chy puts a negative divisor in parentheses so it reads correctly after ÷. sike1 is the
        ' divisor's reciprocal in the same markup; it gets a leading minus and the Í and Ì
        ' wrappers only when bb is negative. sike3 is the divisor expanded into × factors without
        ' its sign.
        Select Case bb
            Case Is < -1
                chy = "(" & bb.ToString & moji1 & ")"
                sike1 = "Í-#1/" & (-1 * bb).ToString & moji1 & "#Ì"
                sike3 = Math.Abs(bb).ToString & "× " & moji1
            Case -1
                chy = "(-" & moji1 & ")"
                sike1 = "Í-#1/" & moji1 & "#Ì"
                sike3 = moji1
            Case 1
                chy = moji1
                sike1 = "#1/" & moji1 & "#"
                sike3 = moji1
            Case Is > 1
                chy = bb.ToString & moji1
                sike1 = "#1/" & bb.ToString & moji1 & "#"
                sike3 = Math.Abs(bb).ToString & "× " & moji1
        End Select
        monst0 = chx & "÷" & chy
        ' The answer is cc, then moji1, then the ^ marker, and the digit is dropped for 1 and -1
        ' as above.
        Select Case cc
            Case Is < -1
                mkota0 = cc.ToString & moji1 & "^"
            Case -1
                mkota0 = "-" & moji1 & "^"
            Case 1
                mkota0 = moji1 & "^"
            Case Is > 1
                mkota0 = cc.ToString & moji1 & "^"
        End Select
        ' stkota0 rewrites the division as multiplication by the reciprocal held in sike1.
        stkota0 = chx & "×" & sike1
        ' aa * bb equals bb squared times cc, so its sign is the sign of cc, which is the sign of
        ' the quotient; the fraction step therefore gets a leading minus exactly when the answer
        ' is negative. Example: aa = -12 and bb = -3 give 36, so there is no minus, matching the
        ' answer 4x^.
        If aa * bb < 0 Then
            stkota1 = "-#" & sike2 & "/" & sike3 & "#"
        Else
            stkota1 = "#" & sike2 & "/" & sike3 & "#"
        End If

        ' The final step is the bare answer.
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Same construction as Siki35, but the dividend and divisor each carry moji1 and moji2 once,
    ''' so the letters cancel and the answer is the plain integer cc. Example: bb = 2 and cc = -5
    ''' give aa = -10, the dividend "-10xy", the divisor "2xy" and the answer "-5"; aa * bb = -20
    ''' puts a minus on the fraction step.
    ''' </summary>
    Public Sub Siki36()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = ""
        moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = ""
        sike2 = ""
        sike3 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select


        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        aa = bb * cc
        Select Case aa
            Case Is < -1
                chx = aa.ToString & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
            Case -1
                chx = "-" & moji1 & moji2
                sike2 = moji1 & "× " & moji2
            Case 1
                chx = moji1 & moji2
                sike2 = moji1 & "× " & moji2
            Case Is > 1
                chx = aa.ToString & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
        End Select
        Select Case bb
            Case Is < -1
                chy = "(" & bb.ToString & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & (-1 * bb).ToString & moji1 & moji2 & "#Ì"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
            Case -1
                chy = "(-" & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & moji1 & moji2 & "#Ì"
                sike3 = moji1 & "× " & moji2
            Case 1
                chy = moji1 & moji2
                sike1 = "#1/" & moji1 & moji2 & "#"
                sike3 = moji1 & "× " & moji2
            Case Is > 1
                chy = bb.ToString & moji1 & moji2
                sike1 = "#1/" & bb.ToString & moji1 & moji2 & "#"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
        End Select
        monst0 = chx & "÷" & chy
        ' cc.ToString is used directly because no letter remains, so here an answer of 1 or -1
        ' keeps its digit.
        mkota0 = cc.ToString
        stkota0 = chx & "×" & sike1

        If aa * bb < 0 Then
            stkota1 = "-#" & sike2 & "/" & sike3 & "#"
        Else
            stkota1 = "#" & sike2 & "/" & sike3 & "#"
        End If

        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' The dividend is aa, moji1, the ^ marker, then moji2, which sike2 expands as two factors of
    ''' moji1 and one of moji2. The divisor carries moji1 and moji2 once each, so one moji1 remains
    ''' and the answer is cc followed by moji1.
    ''' </summary>
    Public Sub Siki37()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = ""
        moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = ""
        sike2 = ""
        sike3 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select


        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        aa = bb * cc
        Select Case aa
            Case Is < -1
                chx = aa.ToString & moji1 & "^" & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji1 & "× " & moji2
            Case -1
                chx = "-" & moji1 & "^" & moji2
                sike2 = moji1 & "× " & moji1 & "× " & moji2
            Case 1
                chx = moji1 & "^" & moji2
                sike2 = moji1 & "× " & moji1 & "× " & moji2
            Case Is > 1
                chx = aa.ToString & moji1 & "^" & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji1 & "× " & moji2
        End Select
        Select Case bb
            Case Is < -1
                chy = "(" & bb.ToString & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & (-1 * bb).ToString & moji1 & moji2 & "#Ì"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
            Case -1
                chy = "(-" & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & moji1 & moji2 & "#Ì"
                sike3 = moji1 & "× " & moji2
            Case 1
                chy = moji1 & moji2
                sike1 = "#1/" & moji1 & moji2 & "#"
                sike3 = moji1 & "× " & moji2
            Case Is > 1
                chy = bb.ToString & moji1 & moji2
                sike1 = "#1/" & bb.ToString & moji1 & moji2 & "#"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
        End Select
        monst0 = chx & "÷" & chy
        ' The answer drops a digit of 1 in the same way as the coefficient of chx.
        Select Case cc
            Case Is < -1
                mkota0 = cc.ToString & moji1
            Case -1
                mkota0 = "-" & moji1
            Case 1
                mkota0 = moji1
            Case Is > 1
                mkota0 = cc.ToString & moji1
        End Select
        stkota0 = chx & "×" & sike1
        If aa * bb < 0 Then
            stkota1 = "-#" & sike2 & "/" & sike3 & "#"
        Else
            stkota1 = "#" & sike2 & "/" & sike3 & "#"
        End If

        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Mirror of Siki37: the ^ marker follows moji2, and sike2 holds one factor of moji1 and two of
    ''' moji2. After dividing by the moji1 moji2 divisor, the answer is cc followed by moji2.
    ''' </summary>
    Public Sub Siki38()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = ""
        moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = ""
        sike2 = ""
        sike3 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select


        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        aa = bb * cc
        Select Case aa
            Case Is < -1
                chx = aa.ToString & moji1 & moji2 & "^"
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
            Case -1
                chx = "-" & moji1 & moji2 & "^"
                sike2 = moji1 & "× " & moji2 & "× " & moji2
            Case 1
                chx = moji1 & moji2 & "^"
                sike2 = moji1 & "× " & moji2 & "× " & moji2
            Case Is > 1
                chx = aa.ToString & moji1 & moji2 & "^"
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2 & "× " & moji2
        End Select
        Select Case bb
            Case Is < -1
                chy = "(" & bb.ToString & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & (-1 * bb).ToString & moji1 & moji2 & "#Ì"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
            Case -1
                chy = "(-" & moji1 & moji2 & ")"
                sike1 = "Í-#1/" & moji1 & moji2 & "#Ì"
                sike3 = moji1 & "× " & moji2
            Case 1
                chy = moji1 & moji2
                sike1 = "#1/" & moji1 & moji2 & "#"
                sike3 = moji1 & "× " & moji2
            Case Is > 1
                chy = bb.ToString & moji1 & moji2
                sike1 = "#1/" & bb.ToString & moji1 & moji2 & "#"
                sike3 = Math.Abs(bb).ToString & "× " & moji1 & "× " & moji2
        End Select
        monst0 = chx & "÷" & chy
        ' Only moji2 survives the division, so the answer carries moji2 instead of moji1.
        Select Case cc
            Case Is < -1
                mkota0 = cc.ToString & moji2
            Case -1
                mkota0 = "-" & moji2
            Case 1
                mkota0 = moji2
            Case Is > 1
                mkota0 = cc.ToString & moji2
        End Select
        stkota0 = chx & "×" & sike1
        If aa * bb < 0 Then
            stkota1 = "-#" & sike2 & "/" & sike3 & "#"
        Else
            stkota1 = "#" & sike2 & "/" & sike3 & "#"
        End If

        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Fraction version of these exercises. The divisor coefficient bb/ee and the answer
    ''' coefficient cc/ff are drawn and reduced separately, and their reduced product gives the
    ''' dividend coefficient aa/dd. The dividend carries moji1 and moji2, the divisor only moji2 and
    ''' the answer only moji1. ee and ff are always positive, so each fraction's sign lives in its
    ''' numerator.
    ''' </summary>
    Public Sub Siki39()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc, dd, ee, ff As Integer
        Dim aa2, bb2, cc2, dd2, ee2 As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = "" : moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = "" : sike2 = "" : sike3 = ""
        Dim sike5, sike6 As String
        sike5 = "" : sike6 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select

        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        ee = rnd.Next(1, 10)

        ' Reduces bb/ee by keeping the largest i from 1 to 10 that divides both; since both
        ' magnitudes are at most 9, this is their greatest common divisor. VB Mod of a negative
        ' value still gives 0 when it divides evenly, so the sign of bb does not matter. Example:
        ' bb = -4 and ee = 6 leave cc2 = 2.
        aa2 = bb : bb2 = ee : cc2 = 1
        For i As Integer = 1 To 10
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next
        ' The / operator returns a Double that is converted back to Integer. The result is exact
        ' because cc2 divides both values. Example continues: bb = -2, ee = 3.
        aa2 = aa2 / cc2 : bb2 = bb2 / cc2 : bb = aa2 : ee = bb2

        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        ff = rnd.Next(1, 10)

        aa2 = cc : bb2 = ff : cc2 = 1
        For i As Integer = 1 To 10
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next
        ' Same reduction for the answer fraction: for example, cc = 3 and ff = 9 become cc = 1 and
        ' ff = 3.
        aa2 = aa2 / cc2 : bb2 = bb2 / cc2 : cc = aa2 : ff = bb2

        ' Multiplies the two reduced fractions and reduces the result. The numerator and
        ' denominator can each reach 81, so the search runs to 100 to still find their greatest
        ' common divisor. Example: -2 × 1 over 3 × 3 gives -2/9, already in lowest terms, so aa =
        ' -2 and dd = 9.
        aa2 = bb * cc : bb2 = ee * ff : cc2 = 1
        For i As Integer = 1 To 100
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next

        aa2 = aa2 / cc2 : bb2 = bb2 / cc2
        ' bb2 holds the same value as dd from here on, and the branches below read it as the
        ' dividend denominator.
        aa = aa2 : dd = bb2


        ' A whole-number dividend coefficient uses the integer formatting rules and leaves sike5
        ' empty. Otherwise the coefficient is written as a signed fraction, and sike5 keeps its
        ' denominator for the expanded step.
        If dd = 1 Then
            Select Case aa
                Case Is < -1
                    chx = aa.ToString & moji1 & moji2
                    sike2 = (-1 * aa).ToString & "× " & moji1 & "× " & moji2
                Case -1
                    chx = "-" & moji1 & moji2
                    sike2 = moji1 & "× " & moji2
                Case 1
                    chx = moji1 & moji2
                    sike2 = moji1 & "× " & moji2
                Case Is > 1
                    chx = aa.ToString & moji1 & moji2
                    sike2 = aa.ToString & "× " & moji1 & "× " & moji2

            End Select
            sike5 = ""
        Else
            ' In the fraction form chx always shows the numerator, even when its magnitude is 1,
            ' but sike2 drops a 1 from the expanded factors.
            If aa < 0 Then
                chx = "-#" & Math.Abs(aa).ToString & "/" & (bb2).ToString & "#" & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
                sike5 = (bb2).ToString
                If Math.Abs(aa) = 1 Then
                    sike2 = moji1 & "× " & moji2
                End If
            Else
                chx = "#" & Math.Abs(aa).ToString & "/" & (bb2).ToString & "#" & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
                sike5 = (bb2).ToString
                If Math.Abs(aa) = 1 Then
                    sike2 = moji1 & "× " & moji2
                End If
            End If
        End If

        ' Divisor formatting: when ee is 1, the integer rules of Siki35 apply with moji2 and sike6
        ' stays empty. Otherwise chy is a signed fraction, sike1 flips it to ee over bb with moji2
        ' in the denominator, and sike6 keeps ee because it moves to the numerator once the
        ' division becomes multiplication.
        If ee = 1 Then
            Select Case bb
                Case Is < -1
                    chy = "(" & bb.ToString & moji2 & ")"
                    sike1 = "Í-#1/" & Math.Abs(bb).ToString & moji2 & "#Ì"
                    sike6 = ""
                    sike3 = Math.Abs(bb).ToString & "× " & moji2
                Case -1
                    chy = "(-" & moji2 & ")"
                    sike1 = "Í-#1/" & moji2 & "#Ì"
                    sike6 = ""
                    sike3 = moji2
                Case 1
                    chy = moji2
                    sike1 = "#1/" & moji2 & "#"
                    sike6 = ""
                    sike3 = moji2
                Case Is > 1
                    chy = bb.ToString & moji2
                    sike1 = "#1/" & Math.Abs(bb).ToString & moji2 & "#"
                    sike6 = ""
                    sike3 = Math.Abs(bb).ToString & "× " & moji2
            End Select
        Else
            ' Example continues: bb = -2 and ee = 3 give chy "Í-#2/3#yÌ", sike1 "Í-#3/2y#Ì", sike6
            ' "3" and sike3 "2× y". A magnitude of 1 drops the digit from sike3 and from the
            ' reciprocal's denominator.
            If bb < 0 Then
                chy = "Í-#" & Math.Abs(bb).ToString & "/" & ee.ToString & "#" & moji2 & "Ì"
                sike1 = "Í-#" & ee.ToString & "/" & Math.Abs(bb).ToString & moji2 & "#Ì"
                sike6 = ee.ToString
                sike3 = Math.Abs(bb).ToString & "× " & moji2
                If Math.Abs(bb) = 1 Then
                    sike3 = moji2
                    sike1 = "Í-#" & ee.ToString & "/" & moji2 & "#Ì"
                End If
            Else
                chy = "#" & Math.Abs(bb).ToString & "/" & ee.ToString & "#" & moji2
                sike1 = "#" & ee.ToString & "/" & Math.Abs(bb).ToString & moji2 & "#"
                sike6 = ee.ToString
                sike3 = Math.Abs(bb).ToString & "× " & moji2
                If Math.Abs(bb) = 1 Then
                    sike3 = moji2
                    sike1 = "#" & ee.ToString & "/" & moji2 & "#"
                End If

            End If
        End If
        monst0 = chx & "÷" & chy

        ' The answer is cc/ff with moji1, following the same split between whole and fractional
        ' coefficients. Example: cc = 1 and ff = 3 give "#1/3#x".
        If ff = 1 Then
            Select Case cc
                Case Is < -1
                    mkota0 = cc.ToString & moji1
                Case -1
                    mkota0 = "-" & moji1
                Case 1
                    mkota0 = moji1
                Case Is > 1
                    mkota0 = cc.ToString & moji1
            End Select
        Else
            If cc < 0 Then
                mkota0 = "-#" & Math.Abs(cc).ToString & "/" & ff.ToString & "#" & moji1
            Else
                mkota0 = "#" & Math.Abs(cc).ToString & "/" & ff.ToString & "#" & moji1
            End If
        End If


        ' As in the integer versions, the first step multiplies the dividend by the divisor's
        ' reciprocal.
        stkota0 = chx & "×" & sike1

        ' The sign test works as in Siki35, because aa has the sign of bb times cc. The four inner
        ' cases add sike6 as an extra numerator factor and sike5 as an extra denominator factor,
        ' each only when it is set. Example: aa = -2, bb = -2, sike5 "9" and sike6 "3" give "#2×
        ' x× y× 3/9× 2× y#", which reduces to one third of x.
        If aa * bb < 0 Then
            If sike6 = "" Then
                If sike5 = "" Then
                    stkota1 = "-#" & sike2 & "/" & sike3 & "#"
                Else
                    stkota1 = "-#" & sike2 & "/" & sike5 & "× " & sike3 & "#"
                End If
            Else

                If sike5 = "" Then
                    stkota1 = "-#" & sike2 & "× " & sike6 & "/" & sike3 & "#"
                Else
                    stkota1 = "-#" & sike2 & "× " & sike6 & "/" & sike5 & "× " & sike3 & "#"
                End If
            End If
        Else
            If sike6 = "" Then
                If sike5 = "" Then
                    stkota1 = "#" & sike2 & "/" & sike3 & "#"
                Else
                    stkota1 = "#" & sike2 & "/" & sike5 & "× " & sike3 & "#"
                End If
            Else

                If sike5 = "" Then
                    stkota1 = "#" & sike2 & "× " & sike6 & "/" & sike3 & "#"
                Else
                    stkota1 = "#" & sike2 & "× " & sike6 & "/" & sike5 & "× " & sike3 & "#"
                End If
            End If
        End If

        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Same construction as Siki39, except that the divisor carries moji1 and the answer carries
    ''' moji2. Only the letter used in chy, sike1, sike3 and mkota0 changes.
    ''' </summary>
    Public Sub Siki40()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc, dd, ee, ff As Integer
        Dim aa2, bb2, cc2, dd2, ee2 As Integer
        Dim chx As String = ""
        Dim chy As String = ""
        Dim moji1 As String = ""
        Dim moji2, moji3 As String
        moji2 = "" : moji3 = ""
        Dim sike1, sike2, sike3 As String
        sike1 = "" : sike2 = "" : sike3 = ""
        Dim sike5, sike6 As String
        sike5 = "" : sike6 = ""


        Select Case rnd.Next(0, 9)
            Case 0 To 7
                moji1 = "x"
                moji2 = "y"
            Case 8
                moji1 = "a"
                moji2 = "b"
        End Select

        bb = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            bb = -1 * bb
        End If
        ee = rnd.Next(1, 10)

        aa2 = bb : bb2 = ee : cc2 = 1
        For i As Integer = 1 To 10
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next
        aa2 = aa2 / cc2 : bb2 = bb2 / cc2 : bb = aa2 : ee = bb2

        cc = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            cc = -1 * cc
        End If
        ff = rnd.Next(1, 10)

        aa2 = cc : bb2 = ff : cc2 = 1
        For i As Integer = 1 To 10
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next
        aa2 = aa2 / cc2 : bb2 = bb2 / cc2 : cc = aa2 : ff = bb2

        ' As in Siki39, the product fraction is reduced with a search up to 100 because its
        ' numerator and denominator can each reach 81.
        aa2 = bb * cc : bb2 = ee * ff : cc2 = 1
        For i As Integer = 1 To 100
            If aa2 Mod i = 0 And bb2 Mod i = 0 Then
                cc2 = i
            End If
        Next

        aa2 = aa2 / cc2 : bb2 = bb2 / cc2
        aa = aa2 : dd = bb2


        If dd = 1 Then
            Select Case aa
                Case Is < -1
                    chx = aa.ToString & moji1 & moji2
                    sike2 = (-1 * aa).ToString & "× " & moji1 & "× " & moji2
                Case -1
                    chx = "-" & moji1 & moji2
                    sike2 = moji1 & "× " & moji2
                Case 1
                    chx = moji1 & moji2
                    sike2 = moji1 & "× " & moji2
                Case Is > 1
                    chx = aa.ToString & moji1 & moji2
                    sike2 = aa.ToString & "× " & moji1 & "× " & moji2

            End Select

            sike5 = ""
        Else
            If aa < 0 Then
                chx = "-#" & Math.Abs(aa).ToString & "/" & (bb2).ToString & "#" & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
                sike5 = (bb2).ToString
                If Math.Abs(aa) = 1 Then
                    sike2 = moji1 & "× " & moji2
                End If
            Else
                chx = "#" & Math.Abs(aa).ToString & "/" & (bb2).ToString & "#" & moji1 & moji2
                sike2 = Math.Abs(aa).ToString & "× " & moji1 & "× " & moji2
                sike5 = (bb2).ToString
                If Math.Abs(aa) = 1 Then
                    sike2 = moji1 & "× " & moji2
                End If
            End If
        End If


        ' The divisor letter here is moji1, so dividing the moji1 moji2 dividend by it leaves
        ' moji2.
        If ee = 1 Then
            Select Case bb
                Case Is < -1
                    chy = "(" & bb.ToString & moji1 & ")"
                    sike1 = "Í-#1/" & Math.Abs(bb).ToString & moji1 & "#Ì"
                    sike6 = ""
                    sike3 = Math.Abs(bb).ToString & "× " & moji1
                Case -1
                    chy = "(-" & moji1 & ")"
                    sike1 = "Í-#1/" & moji1 & "#Ì"
                    sike6 = ""
                    sike3 = moji1
                Case 1
                    chy = moji1
                    sike1 = "#1/" & moji1 & "#"
                    sike6 = ""
                    sike3 = moji1
                Case Is > 1
                    chy = bb.ToString & moji1
                    sike1 = "#1/" & Math.Abs(bb).ToString & moji1 & "#"
                    sike6 = ""
                    sike3 = Math.Abs(bb).ToString & "× " & moji1
            End Select
        Else
            If bb < 0 Then
                chy = "Í-#" & Math.Abs(bb).ToString & "/" & ee.ToString & "#" & moji1 & "Ì"
                sike1 = "Í-#" & ee.ToString & "/" & Math.Abs(bb).ToString & moji1 & "#Ì"
                sike6 = ee.ToString
                sike3 = Math.Abs(bb).ToString & "× " & moji1
                If Math.Abs(bb) = 1 Then
                    sike3 = moji1
                    sike1 = "Í-#" & ee.ToString & "/" & moji1 & "#Ì"
                End If
            Else
                chy = "#" & Math.Abs(bb).ToString & "/" & ee.ToString & "#" & moji1
                sike1 = "#" & ee.ToString & "/" & Math.Abs(bb).ToString & moji1 & "#"
                sike6 = ee.ToString
                sike3 = Math.Abs(bb).ToString & "× " & moji1
                If Math.Abs(bb) = 1 Then
                    sike3 = moji1
                    sike1 = "#" & ee.ToString & "/" & moji1 & "#"
                End If
            End If

        End If
        monst0 = chx & "÷" & chy


        ' The answer fraction uses moji2. Example: cc = -3 and ff = 2 give "-#3/2#y".
        If ff = 1 Then
            Select Case cc
                Case Is < -1
                    mkota0 = cc.ToString & moji2
                Case -1
                    mkota0 = "-" & moji2
                Case 1
                    mkota0 = moji2
                Case Is > 1
                    mkota0 = cc.ToString & moji2
            End Select
        Else
            If cc < 0 Then
                mkota0 = "-#" & Math.Abs(cc).ToString & "/" & ff.ToString & "#" & moji2
            Else
                mkota0 = "#" & Math.Abs(cc).ToString & "/" & ff.ToString & "#" & moji2
            End If
        End If
        stkota0 = chx & "×" & sike1


        ' The sign and the placement of sike5 and sike6 follow Siki39. When the dividend is whole
        ' and ee is 1, both stay empty and the step reduces to the plain sike2 over sike3 form.
        If aa * bb < 0 Then
            If sike6 = "" Then
                If sike5 = "" Then
                    stkota1 = "-#" & sike2 & "/" & sike3 & "#"
                Else
                    stkota1 = "-#" & sike2 & "/" & sike5 & "× " & sike3 & "#"
                End If
            Else

                If sike5 = "" Then
                    stkota1 = "-#" & sike2 & "× " & sike6 & "/" & sike3 & "#"
                Else
                    stkota1 = "-#" & sike2 & "× " & sike6 & "/" & sike5 & "× " & sike3 & "#"
                End If
            End If
        Else
            If sike6 = "" Then
                If sike5 = "" Then
                    stkota1 = "#" & sike2 & "/" & sike3 & "#"
                Else
                    stkota1 = "#" & sike2 & "/" & sike5 & "× " & sike3 & "#"
                End If
            Else

                If sike5 = "" Then
                    stkota1 = "#" & sike2 & "× " & sike6 & "/" & sike3 & "#"
                Else
                    stkota1 = "#" & sike2 & "× " & sike6 & "/" & sike5 & "× " & sike3 & "#"
                End If
            End If
        End If

        stkota2 = mkota0
    End Sub

End Class
