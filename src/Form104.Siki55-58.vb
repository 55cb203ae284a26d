' Builds four kinds of exercises that multiply (and, in Siki58, divide) letter terms with signed
' coefficients, and also builds their worked answers. Siki55 to Siki57 first pick a letter set.
' They then draw signed numerators over positive denominators until the reduced product
' coefficient falls below 100 in size, reduce each factor by its common divisor, and render each
' factor as a term string. The three terms are shuffled into monst0. The reduced product goes to
' mkota0 and stkota1, and the unreduced fraction of factor products goes to stkota0. Siki58 uses
' whole coefficients with one division and puts its fraction working in stkota1. Every routine
' writes the same form-level members (rnd, miti, monst, monst0, mkota0, stkota0 to stkota2), so
' whichever routine ran last decides what they hold.
Partial Public Class Form104
    Inherits Form

#Region "クラス変数"
#End Region

#Region "パブリック変数"
#End Region

#Region "クリック時"
    '-----------------------------------------------------------
    '問題作成（Siki55)
    '-----------------------------------------------------------
    Public Sub Siki55()
        ' syoki runs before this routine writes anything, so the assignments below take effect
        ' after whatever syoki sets.
        syoki()
        miti(1) = 1                 'モードチェック
        monst(0) = "次の計算をしなさい。"

        ' aa/ee, bb/ff and cc/hh are the numerator/denominator pairs of the three coefficients;
        ' jj, kk and ll are scratch numerator, denominator and common divisor; dd/ii hold the
        ' reduced answer coefficient.
        Dim aa, bb, cc, dd, ee, ff, hh, ii, jj, kk, ll As Integer
        Dim mb1 As String = ""
        Dim ma1, ma2 As String
        Dim ma = "", mb = "", mc = "", me1 = ""
        ma1 = ""
        ma2 = ""
        ' The ra strings collect numerator factors and the rb strings collect denominator factors
        ' for the unreduced fraction in stkota0.
        Dim ra1 As String = ""
        Dim ra2 As String = ""
        Dim ra3 As String = ""
        Dim rb1 As String = ""
        Dim rb11 As String = ""
        Dim rb2 As String = ""
        Dim r1 As Integer
        ' rnd.Next(0, 9) yields 0 to 8, so eight of nine draws pick x, y, z and only 8 picks a, b,
        ' c; the two branches cover every value, so all three letters are always set.
        r1 = rnd.Next(0, 9)
        If r1 >= 0 And r1 <= 7 Then
            mb1 = "x"
            ma1 = "y"
            ma2 = "z"
        ElseIf r1 = 8 Then
            mb1 = "a"
            ma1 = "b"
            ma2 = "c"
        End If

        ' Draws are repeated until the reduced coefficient of the whole product has a numerator
        ' under 100 in size and a denominator under 100.
        Do
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                ' Only numerators get a sign (about half the time); denominators stay in 1 to 9,
                ' so every kk below is positive, which lets later loops run up to kk and lets the
                ' exit test skip Math.Abs on kk.
                aa = -1 * aa
            End If
            ee = rnd.Next(1, 10)
            bb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bb = -1 * bb
            End If
            ff = rnd.Next(1, 10)
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cc = -1 * cc
            End If
            hh = rnd.Next(1, 10)

            ' aa enters the product twice and bb and cc once each, matching the first term, which
            ' is the one written with the "^" marker.
            jj = aa * aa * bb * cc
            kk = ee * ee * ff * hh

            ll = 1
            ' Keeps the largest i up to 1000 that divides both values; VB Mod gives 0 for exact
            ' divisors of negatives too, so the sign does not matter. Example: jj = -18, kk = 12
            ' gives ll = 6, leaving -3 and 2.
            For i = 1 To 1000
                If jj Mod i = 0 And kk Mod i = 0 Then
                    ll = i
                End If
            Next
            ' /= divides as Double and stores back into Integer; the result is exact because ll
            ' divides both values.
            jj /= ll
            kk /= ll
        Loop Until Math.Abs(jj) < 100 And kk < 100


        ' The loop divided only jj and kk, so aa and ee still hold the drawn values and are
        ' reduced here on their own.
        jj = aa        '分子
        kk = ee        '分母
        ll = 1

        ' Searching up to 10 is enough because ee is at most 9. Example: aa = -6, ee = 4 gives ll
        ' = 2, so the factor becomes -3 over 2.
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next


        '~~~(a/b)^~~~の場合
        aa = jj / ll
        ' A zero coefficient cannot arise, since numerators are 1 to 9 in size, so the four cases
        ' below cover every whole value.
        ee = kk / ll
        ' For a whole coefficient, 1 is left out, -1 shows only a minus sign, and other values are
        ' wrapped in parentheses together with the letter before the marker.
        If ee = 1 Then
            Select Case aa
                Case Is < -1
                    ma = "(" & aa.ToString & mb1 & ")^"
                Case -1
                    ma = "(-" & mb1 & ")^"
                Case 1
                    ma = mb1 & "^"
                Case Is > 1
                    ma = "(" & aa.ToString & mb1 & ")^"
            End Select
        Else
            If aa < 0 Then
                ' A fractional coefficient is written as its magnitude and denominator between "#"
                ' characters, with the minus sign placed before the first "#". Example: aa = -3,
                ' ee = 2 gives "Í-#3/2#xÌÒ".
                ma = "Í" & "-#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1 & "ÌÒ"
            Else
                ma = "Í" & "#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1 & "ÌÒ"
            End If
        End If

        '~~~(c/d)^~~~の場合
        jj = bb        '分子
        ' The second factor is reduced the same way; bb can be negative, and ff stays positive.
        kk = ff        '分母
        ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next
        bb = jj / ll
        ff = kk / ll
        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ' A negative whole coefficient is wrapped in parentheses because the term may
                    ' follow a "×"; a positive one is written plainly.
                    mb = "(" & bb.ToString & ma1 & ma2 & ")"
                Case -1
                    mb = "(-" & ma1 & ma2 & ")"
                Case 1
                    mb = ma1 & ma2
                Case Is > 1
                    mb = bb.ToString & ma1 & ma2
            End Select
        Else
            If bb < 0 Then
                ' Only a negative fraction gets the Í and Ì wrapping; the positive branch below is
                ' left unwrapped.
                mb = "Í" & "-#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & ma2 & "Ì"
            Else
                mb = "#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & ma2
            End If
        End If

        '~~~(e/f)^~~~の場合
        jj = cc        '分子
        ' The third factor carries only ma2, so its string is the shortest of the three terms.
        kk = hh        '分母
        ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next

        cc = jj / ll
        hh = kk / ll
        If hh = 1 Then
            Select Case (cc)
                Case Is < -1
                    mc = "(" & cc.ToString & ma2 & ")"
                Case -1
                    mc = "(-" & ma2 & ")"
                Case 1
                    mc = ma2
                Case Is > 1
                    mc = cc.ToString & ma2
            End Select
        Else
            If cc < 0 Then
                mc = "Í" & "-#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2 & "Ì"
            Else
                mc = "#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2
            End If
        End If

        ' The six cases are the six orderings of the three terms, so the displayed order is random
        ' while the product stays the same.
        Select Case rnd.Next(0, 6)              '問題文の数で乱数発生　nextはmaxの値-1まで(0~5)
            Case 0
                monst0 = ma & "×" & mb & "×" & mc
            Case 1
                monst0 = ma & "×" & mc & "×" & mb
            Case 2
                monst0 = mb & "×" & ma & "×" & mc
            Case 3
                monst0 = mb & "×" & mc & "×" & ma
            Case 4
                monst0 = mc & "×" & mb & "×" & ma
            Case 5
                monst0 = mc & "×" & ma & "×" & mb
        End Select

        ' The product is rebuilt from the reduced factors. It has the same value the draw loop
        ' accepted, so the answer coefficient obeys the same size limit.
        jj = aa * aa * bb * cc
        kk = ee * ee * ff * hh

        ll = 1
        ' The search runs up to kk because a common divisor cannot exceed the positive
        ' denominator. Example: jj = 9 × 2 × -1 = -18, kk = 4 × 1 × 3 = 12 gives dd = -3, ii = 2.
        For i = 1 To kk
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next
        dd = jj / ll
        ii = kk / ll


        ' The same display rules apply as for the terms. With ii = 1, a coefficient of 1 becomes
        ' empty and -1 becomes a bare minus sign; otherwise a signed "#" fraction is produced.
        If ii = 1 Then
            Select Case dd
                Case Is < -1
                    me1 = dd.ToString
                Case -1
                    me1 = "-"
                Case 1
                    me1 = ""
                Case Is > 1
                    me1 = dd.ToString
            End Select
        Else
            If dd < 0 Then
                me1 = "-#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"
            Else
                me1 = "#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"

            End If
        End If

        ' The answer is the coefficient followed by the letters in a fixed order; the first letter
        ' carries the same marker as the first term.
        mkota0 = me1 & mb1 & "^" & ma1 & ma2 & "^"


        '~~~~(a/b)^の場合の答え文字列
        If ee = 1 Then
            ' The first factor's numerator carries the "^" marker because it enters the product
            ' twice. It is parenthesised when negative, left out when 1, and followed by a "× "
            ' separator for the next factor.
            Select Case aa
                Case Is < -1
                    ra1 = "(" & aa.ToString & ")^× "
                Case -1
                    ra1 = "(-1)^× "
                Case 1
                    ra1 = ""
                Case Is > 1
                    ra1 = aa.ToString & "^× "
            End Select
            rb1 = ""
        Else
            If aa < 0 Then
                ra1 = "(" & aa.ToString & ")^× "
            Else
                ra1 = aa.ToString & "^× "
                ' When the fraction's numerator is 1 it contributes nothing to the product, so it
                ' is dropped.
                If aa = 1 Then ra1 = ""
            End If
            ' A denominator factor is listed only when it is not 1; otherwise rb1 stays empty.
            rb1 = ee.ToString & "^× "
        End If

        '~~~(c/d)^の場合の答え文字列
        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ra2 = "(" & bb.ToString & ")× "
                Case -1
                    ra2 = "(-1)× "
                Case 1
                    ra2 = ""
                Case Is > 1
                    ra2 = bb.ToString & "× "
            End Select
            rb11 = ""
        Else
            If bb < 0 Then
                ra2 = "(" & bb.ToString & ")× "
            Else
                ra2 = bb.ToString & "× "
            End If
            ' A numerator of 1 is dropped after the sign branch; the denominator is still recorded
            ' in rb11.
            If bb = 1 Then ra2 = ""
            rb11 = ff.ToString & "× "
        End If

        '~~~(e/f)^の場合の答え文字列
        If hh = 1 Then
            ' The third factor is last in the fraction, so its strings end without a separator.
            Select Case cc
                Case Is < -1
                    ra3 = "(" & cc.ToString & ")"
                Case -1
                    ra3 = "(-1)"
                Case 1
                    ra3 = ""
                Case Is > 1
                    ra3 = cc.ToString
            End Select
            rb2 = ""
        Else
            If cc < 0 Then
                ra3 = "(" & cc.ToString & ")"
            Else
                ra3 = cc.ToString
                If cc = 1 Then ra3 = ""
            End If
            rb2 = hh.ToString
        End If


        ' If the last denominator factor is absent, rb11 becomes the last one and is rebuilt
        ' without its trailing separator; here it takes no marker.
        If rb2 = "" Then
            rb11 = ff.ToString
            If ff = 1 Then rb11 = ""
        End If
        ' In the same way, if ra3 is empty, ra2 becomes the last numerator factor and loses its
        ' separator.
        If ra3 = "" Then
            If bb < 0 Then
                ra2 = "(" & bb.ToString & ")"
            Else
                ra2 = bb.ToString
            End If
            If bb = 1 Then ra2 = ""
        End If
        ' With ra2 and ra3 both empty, ra1 closes the numerator and drops its "× "; when aa is 1
        ' too, the numerator reads 1.
        If ra3 = "" And ra2 = "" Then
            ra1 = ra1.Replace("× ", "")
            If aa = 1 Then ra1 = "1"
        End If
        ' If only the first denominator remains, rb1 is rebuilt as the whole denominator. It keeps
        ' its marker, and it becomes "1" when ee is also 1.
        If rb2 = "" And rb11 = "" Then
            rb1 = ee.ToString & "^"
            If ee = 1 Then rb1 = "1"
        End If

        ' Example: aa = -3, ee = 2, bb = 2, ff = 1, cc = -1, hh = 3 with x, y, z gives "#(-3)^× 2×
        ' (-1)/2^× 3#×x^yz^".
        stkota0 = "#" & ra1 & ra2 & ra3 & "/" & rb1 & rb11 & rb2 & "#×" & mb1 & "^" & ma1 & ma2 & "^"
        ' When all three denominators are 1 there is nothing to divide by, so the fraction wrapper
        ' is dropped and only the numerator product precedes the letters.
        If ee = 1 And ff = 1 And hh = 1 Then
            stkota0 = ra1 & ra2 & ra3 & "×" & mb1 & "^" & ma1 & ma2 & "^"
        End If

        '~~~~~~~~~~解答一行目~~~~~~~~~~
        stkota1 = mkota0

        '~~~~~~~~~~解答二行目~~~~~~~~~~
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Works like Siki55, except the second coefficient enters the product twice, so the second
    ''' term (ma1 and ma2) carries the "^" marker, and the answer letters end with a "~" marker.
    ''' </summary>
    Public Sub Siki56()
        syoki()
        miti(1) = 1                 'モードチェック
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc, dd, ee, ff, hh, ii, jj, kk, ll As Integer
        Dim mb1 As String = ""
        Dim ma1, ma2 As String
        Dim ma As String = ""
        Dim mb As String = ""
        Dim mc As String = ""
        Dim me1 As String = ""

        ma1 = "" : ma2 = ""
        Dim ra1 As String = ""
        Dim ra2 As String = ""
        Dim ra3 As String = ""
        Dim rb1 As String = ""
        Dim rb11 As String = ""
        Dim rb2 As String = ""
        Dim r1 As Integer
        ' 0 to 7 selects x, y, z and only 8 selects a, b, c.
        r1 = rnd.Next(0, 9)
        If r1 >= 0 And r1 <= 7 Then
            mb1 = "x" : ma1 = "y" : ma2 = "z"
        ElseIf r1 = 8 Then
            mb1 = "a" : ma1 = "b" : ma2 = "c"
        End If

        Do
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then aa = -1 * aa
            ee = rnd.Next(1, 10)
            bb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bb = -1 * bb
            ff = rnd.Next(1, 10)
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cc = -1 * cc
            hh = rnd.Next(1, 10)
            ' bb is counted twice here, matching the marked second term, while aa and cc are
            ' counted once.
            jj = aa * bb * bb * cc
            kk = ee * ff * ff * hh
            ll = 1
            For i = 1 To 1000
                If jj Mod i = 0 And kk Mod i = 0 Then
                    ll = i
                End If
            Next
            ' Exact division: ll divides both values, so storing the Double quotients back into
            ' Integer loses nothing.
            jj /= ll : kk /= ll
        Loop Until Math.Abs(jj) < 100 And kk < 100


        jj = aa : kk = ee : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next
        ' aa and ee are reduced by their largest common divisor up to 10, which is enough because
        ' ee is at most 9.
        aa = jj / ll : ee = kk / ll

        '~~~a~~~の場合
        If ee = 1 Then
            Select Case aa
                Case Is < -1
                    ma = "(" & aa.ToString & mb1 & ")"
                Case -1
                    ma = "(-" & mb1 & ")"
                Case 1
                    ma = mb1
                Case Is > 1
                    ma = aa.ToString & mb1
            End Select
        Else
            If aa < 0 Then
                ' A negative fractional first term is wrapped in Í and Ì without the Ò that Siki55
                ' appends.
                ma = "Í" & "-#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1 & "Ì"
            Else
                ma = "#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1
            End If
        End If

        '~~~b~~~の場合
        jj = bb : kk = ff : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next
        bb = jj / ll : ff = kk / ll

        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ' Every whole case keeps the parentheses, even for bb = 1, because the marker
                    ' follows the whole group.
                    mb = "(" & bb.ToString & ma1 & ma2 & ")^"
                Case -1
                    mb = "(-" & ma1 & ma2 & ")^"
                Case 1
                    mb = "(" & ma1 & ma2 & ")^"
                Case Is > 1
                    mb = "(" & bb.ToString & ma1 & ma2 & ")^"
            End Select
        Else
            If bb < 0 Then
                mb = "Í" & "-#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & ma2 & "ÌÒ"
            Else
                ' Both fractional branches are wrapped here, because the Ò marker follows the
                ' group whatever the sign.
                mb = "Í" & "#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & ma2 & "ÌÒ"
            End If
        End If

        '~~~~~~c~~~~~~の場合
        jj = cc : kk = hh : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next

        cc = jj / ll : hh = kk / ll
        If hh = 1 Then
            Select Case cc
                Case Is < -1
                    ' The third term is rendered exactly as in Siki55.
                    mc = "(" & cc.ToString & ma2 & ")"
                Case -1
                    mc = "(-" & ma2 & ")"
                Case 1
                    mc = ma2
                Case Is > 1
                    mc = cc.ToString & ma2
            End Select
        Else
            If cc < 0 Then
                mc = "Í" & "-#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2 & "Ì"
            Else
                mc = "#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2
            End If
        End If

        ' As in Siki55, the six cases list every ordering of the three terms.
        Select Case rnd.Next(0, 6)              '問題文の数で乱数発生　nextはmaxの値-1まで(0~5)
            Case 0
                monst0 = ma & "×" & mb & "×" & mc
            Case 1
                monst0 = ma & "×" & mc & "×" & mb
            Case 2
                monst0 = mb & "×" & ma & "×" & mc
            Case 3
                monst0 = mb & "×" & mc & "×" & ma
            Case 4
                monst0 = mc & "×" & mb & "×" & ma
            Case 5
                monst0 = mc & "×" & ma & "×" & mb
        End Select

        ' The denominator product is positive, so the search up to kk always finds at least 1.
        jj = aa * bb * bb * cc : kk = ee * ff * ff * hh : ll = 1
        For i = 1 To kk
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next
        dd = jj / ll : ii = kk / ll

        If ii = 1 Then
            Select Case dd
                Case Is < -1
                    me1 = dd.ToString
                Case -1
                    me1 = "-"
                Case 1
                    me1 = ""
                Case Is > 1
                    me1 = dd.ToString
            End Select
        Else
            If dd < 0 Then
                me1 = "-#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"
            Else
                me1 = "#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"

            End If
        End If

        ' The answer letters put the "^" marker after ma1 and a "~" marker after ma2, unlike the
        ' layout in Siki55.
        mkota0 = me1 & mb1 & ma1 & "^" & ma2 & "~"


        '~~~~(a/b)の場合の答え文字列
        If ee = 1 Then
            Select Case aa
                Case Is < -1
                    ' The first factor now enters once, so its numerator and denominator carry no
                    ' marker.
                    ra1 = "(" & aa.ToString & ")× "
                Case -1
                    ra1 = "(-1)× "
                Case 1
                    ra1 = ""
                Case Is > 1
                    ra1 = aa.ToString & "× "
            End Select
            rb1 = ""
        Else
            If aa < 0 Then
                ra1 = "(" & aa.ToString & ")× "
            Else
                ra1 = aa.ToString & "× "
                If aa = 1 Then ra1 = ""
            End If
            rb1 = ee.ToString & "× "
        End If

        '~~~(c/d)の場合の答え文字列


        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ' The second factor carries the "^" marker in both numerator and denominator
                    ' because bb and ff enter the product twice.
                    ra2 = "(" & bb.ToString & ")^× "
                Case -1
                    ra2 = "(-1)^× "
                Case 1
                    ra2 = ""
                Case Is > 1
                    ra2 = bb.ToString & "^× "
            End Select
            rb11 = ""
        Else
            If bb < 0 Then
                ra2 = "(" & bb.ToString & ")^× "
            Else
                ra2 = bb.ToString & "^× "
            End If
            If bb = 1 Then ra2 = ""
            rb11 = ff.ToString & "^× "
        End If

        '~~~(e/f)の場合の答え文字列
        If hh = 1 Then
            ' The third factor has no separator, since it is last in each product.
            Select Case cc
                Case Is < -1
                    ra3 = "(" & cc.ToString & ")"
                Case -1
                    ra3 = "(-1)"
                Case 1
                    ra3 = ""
                Case Is > 1
                    ra3 = cc.ToString
            End Select
            rb2 = ""
        Else
            If cc < 0 Then
                ra3 = "(" & cc.ToString & ")"
            Else
                ra3 = cc.ToString
                If cc = 1 Then ra3 = ""
            End If
            rb2 = hh.ToString
        End If


        If rb2 = "" Then
            ' Unlike Siki55, the rebuilt rb11 keeps its "^" marker, because ff is counted twice.
            rb11 = ff.ToString & "^"
            If ff = 1 Then rb11 = ""
        End If
        If ra3 = "" Then
            If bb < 0 Then
                ' ra2 is rebuilt with the marker but without the separator, because it is now the
                ' last numerator factor.
                ra2 = "(" & bb.ToString & ")^"
            Else
                ra2 = bb.ToString & "^"
            End If
            If bb = 1 Then ra2 = ""
        End If
        ' With ra2 and ra3 both empty, ra1 closes the numerator and drops its "× "; when aa is 1
        ' too, the numerator reads 1.
        If ra3 = "" And ra2 = "" Then
            ra1 = ra1.Replace("× ", "")
            If aa = 1 Then ra1 = "1"
        End If
        If rb2 = "" And rb11 = "" Then
            ' rb1 is rebuilt plainly, because the first factor enters only once here.
            rb1 = ee.ToString
            If ee = 1 Then rb1 = "1"
        End If

        ' The wrapper and the letter tail follow Siki55's pattern, but the tail now ends with ma1,
        ' "^", ma2 and "~".
        stkota0 = "#" & ra1 & ra2 & ra3 & "/" & rb1 & rb11 & rb2 & "#×" & mb1 & ma1 & "^" & ma2 & "~"
        If ee = 1 And ff = 1 And hh = 1 Then
            stkota0 = ra1 & ra2 & ra3 & "×" & mb1 & ma1 & "^" & ma2 & "~"
        End If

        '~~~~~~~~~~解答一行目~~~~~~~~~~
        stkota1 = mkota0

        '~~~~~~~~~~解答二行目~~~~~~~~~~
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Works like Siki56, but bb enters the product three times, the second term holds only ma1,
    ''' and its marker is "~" instead of "^".
    ''' </summary>
    Public Sub Siki57()
        syoki()
        miti(1) = 1                 'モードチェック
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc, dd, ee, ff, hh, ii, jj, kk, ll As Integer
        Dim mb1 As String = ""
        Dim ma1, ma2 As String
        Dim ma As String = ""
        Dim mb As String = ""
        Dim mc As String = ""
        Dim me1 As String = ""

        ma1 = "" : ma2 = ""
        Dim ra1 As String = ""
        Dim ra2 As String = ""
        Dim ra3 As String = ""
        Dim rb1 As String = ""
        Dim rb11 As String = ""
        Dim rb2 As String = ""
        Dim r1 As Integer
        ' 0 to 7 selects x, y, z and only 8 selects a, b, c, so every branch sets all three
        ' letters.
        r1 = rnd.Next(0, 9)
        If r1 >= 0 And r1 <= 7 Then
            mb1 = "x" : ma1 = "y" : ma2 = "z"
        ElseIf r1 = 8 Then
            mb1 = "a" : ma1 = "b" : ma2 = "c"
        End If

        Do
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then aa = -1 * aa
            ee = rnd.Next(1, 10)
            bb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then bb = -1 * bb
            ff = rnd.Next(1, 10)
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then cc = -1 * cc
            hh = rnd.Next(1, 10)
            ' bb and ff are each counted three times, which raises the product bound and makes
            ' redraws more frequent than in Siki56.
            jj = aa * bb * bb * bb * cc
            kk = ee * ff * ff * ff * hh
            ll = 1
            For i = 1 To 1000
                If jj Mod i = 0 And kk Mod i = 0 Then
                    ll = i
                End If
            Next
            ' The quotients are exact, so the Integer assignment keeps the reduced values.
            jj /= ll : kk /= ll
        Loop Until Math.Abs(jj) < 100 And kk < 100


        jj = aa : kk = ee : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next
        aa = jj / ll : ee = kk / ll

        '~~~a~~~の場合
        If ee = 1 Then
            Select Case aa
                Case Is < -1
                    ma = "(" & aa.ToString & mb1 & ")"
                Case -1
                    ma = "(-" & mb1 & ")"
                Case 1
                    ma = mb1
                Case Is > 1
                    ma = aa.ToString & mb1
            End Select
        Else
            If aa < 0 Then
                ma = "Í" & "-#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1 & "Ì"
            Else
                ma = "#" & Math.Abs(aa).ToString & "/" & ee.ToString & "#" & mb1
            End If
        End If

        '~~~b~~~の場合
        jj = bb : kk = ff : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next
        bb = jj / ll : ff = kk / ll

        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ' Only ma1 goes into the second term here; ma2 stays with the third term.
                    mb = "(" & bb.ToString & ma1 & ")~"
                Case -1
                    mb = "(-" & ma1 & ")~"
                Case 1
                    mb = ma1 & "~"
                Case Is > 1
                    mb = "(" & bb.ToString & ma1 & ")~"
            End Select
        Else
            If bb < 0 Then
                ' A fractional second term is wrapped with Í and Ì and closed with Ó, whatever its
                ' sign.
                mb = "Í" & "-#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & "ÌÓ"
            Else
                mb = "Í" & "#" & Math.Abs(bb).ToString & "/" & ff.ToString & "#" & ma1 & "ÌÓ"
            End If
        End If

        '~~~~~~c~~~~~~の場合
        jj = cc : kk = hh : ll = 1
        For i = 1 To 10
            If jj Mod i = 0 And kk Mod i = 0 Then ll = i
        Next

        cc = jj / ll : hh = kk / ll
        If hh = 1 Then
            Select Case cc
                Case Is < -1
                    ' The third term's rules are unchanged from the earlier routines.
                    mc = "(" & cc.ToString & ma2 & ")"
                Case -1
                    mc = "(-" & ma2 & ")"
                Case 1
                    mc = ma2
                Case Is > 1
                    mc = cc.ToString & ma2
            End Select
        Else
            If cc < 0 Then
                mc = "Í" & "-#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2 & "Ì"
            Else
                mc = "#" & Math.Abs(cc).ToString & "/" & hh.ToString & "#" & ma2
            End If
        End If

        ' Any of the six orderings can appear; the answer does not depend on which is chosen.
        Select Case rnd.Next(0, 6)              '問題文の数で乱数発生　nextはmaxの値-1まで(0~5)
            Case 0
                monst0 = ma & "×" & mb & "×" & mc
            Case 1
                monst0 = ma & "×" & mc & "×" & mb
            Case 2
                monst0 = mb & "×" & ma & "×" & mc
            Case 3
                monst0 = mb & "×" & mc & "×" & ma
            Case 4
                monst0 = mc & "×" & mb & "×" & ma
            Case 5
                monst0 = mc & "×" & ma & "×" & mb
        End Select

        ' The search runs up to kk to find the largest common divisor of the five-factor product.
        jj = aa * bb * bb * bb * cc : kk = ee * ff * ff * ff * hh : ll = 1
        For i = 1 To kk
            If jj Mod i = 0 And kk Mod i = 0 Then
                ll = i
            End If
        Next
        dd = jj / ll : ii = kk / ll

        If ii = 1 Then
            Select Case dd
                Case Is < -1
                    me1 = dd.ToString
                Case -1
                    me1 = "-"
                Case 1
                    me1 = ""
                Case Is > 1
                    me1 = dd.ToString
            End Select
        Else
            If dd < 0 Then
                me1 = "-#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"
            Else
                me1 = "#" & Math.Abs(dd).ToString & "/" & ii.ToString & "#"

            End If
        End If

        ' The answer puts the "~" marker between ma1 and ma2, matching the marked second term.
        mkota0 = me1 & mb1 & ma1 & "~" & ma2

        '~~~~(a/b)の場合の答え文字列
        If ee = 1 Then
            Select Case aa
                Case Is < -1
                    ' The first factor carries no marker, since aa enters once.
                    ra1 = "(" & aa.ToString & ")× "
                Case -1
                    ra1 = "(-1)× "
                Case 1
                    ra1 = ""
                Case Is > 1
                    ra1 = aa.ToString & "× "
            End Select
            rb1 = ""
        Else
            If aa < 0 Then
                ra1 = "(" & aa.ToString & ")× "
            Else
                ra1 = aa.ToString & "× "
                If aa = 1 Then ra1 = ""
            End If
            rb1 = ee.ToString & "× "
        End If

        ' ~~~(c/d)の場合の答え文字列
        If ff = 1 Then
            Select Case bb
                Case Is < -1
                    ' The numerator and denominator of the second factor carry the "~" marker
                    ' because bb and ff enter three times.
                    ra2 = "(" & bb.ToString & ")~× "
                Case -1
                    ra2 = "(-1)~× "
                Case 1
                    ra2 = ""
                Case Is > 1
                    ra2 = bb.ToString & "~× "
            End Select
            rb11 = ""
        Else
            If bb < 0 Then
                ra2 = "(" & bb.ToString & ")~× "
            Else
                ra2 = bb.ToString & "~× "
            End If
            If bb = 1 Then ra2 = ""
            rb11 = ff.ToString & "~× "
        End If

        '~~~(e/f)の場合の答え文字列

        If hh = 1 Then
            Select Case cc
                Case Is < -1
                    ra3 = "(" & cc.ToString & ")"
                Case -1
                    ra3 = "(-1)"
                Case 1
                    ra3 = ""
                Case Is > 1
                    ra3 = cc.ToString
            End Select
            rb2 = ""
        Else
            If cc < 0 Then
                ra3 = "(" & cc.ToString & ")"
            Else
                ra3 = cc.ToString
                If cc = 1 Then ra3 = ""
            End If
            rb2 = hh.ToString
        End If


        If rb2 = "" Then
            ' rb11 keeps its "~" marker when it becomes the last denominator factor.
            rb11 = ff.ToString & "~"
            If ff = 1 Then rb11 = ""
        End If
        If ra3 = "" Then
            If bb < 0 Then
                ' ra2 keeps its marker and drops its separator when it becomes the last numerator
                ' factor.
                ra2 = "(" & bb.ToString & ")~"
            Else
                ra2 = bb.ToString & "~"
            End If
            If bb = 1 Then ra2 = ""
        End If
        ' With ra2 and ra3 both empty, ra1 closes the numerator and drops its "× "; when aa is 1
        ' too, the numerator reads 1.
        If ra3 = "" And ra2 = "" Then
            ra1 = ra1.Replace("× ", "")
            If aa = 1 Then ra1 = "1"
        End If
        If rb2 = "" And rb11 = "" Then
            ' The first denominator is rebuilt plainly when it is the only one left.
            rb1 = ee.ToString
            If ee = 1 Then rb1 = "1"
        End If

        ' The layout matches Siki56 apart from the "~" tail.
        stkota0 = "#" & ra1 & ra2 & ra3 & "/" & rb1 & rb11 & rb2 & "#×" & mb1 & ma1 & "~" & ma2
        If ee = 1 And ff = 1 And hh = 1 Then
            stkota0 = ra1 & ra2 & ra3 & "×" & mb1 & ma1 & "~" & ma2
        End If

        '~~~~~~~~~~解答一行目~~~~~~~~~~
        stkota1 = mkota0

        '~~~~~~~~~~解答二行目~~~~~~~~~~
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a whole-coefficient exercise of the form "multiply two terms, divide by a third". It
    ''' writes the reciprocal form to stkota0, the expanded fraction to stkota1, and the final term
    ''' to both mkota0 and stkota2.
    ''' </summary>
    Public Sub Siki58()
        syoki()
        miti(1) = 1                 'モードチェック
        monst(0) = "次の計算をしなさい。"
        Dim aa, bb, cc, dd As Integer
        Dim ma As String = ""
        Dim mb As String = ""
        Dim mc As String = ""
        Dim ca1, ca2 As String
        Dim co As String = ""
        Dim rc1 As String = ""
        ca1 = "" : ca2 = ""
        Dim ra1 As String = ""
        Dim ra2 As String = ""
        Dim ra3 As String = ""
        Dim r1 As Integer
        ' rnd.Next(0, 10) yields 0 to 9, split evenly between the two letter sets.
        r1 = rnd.Next(0, 10)
        If r1 >= 0 And r1 <= 4 Then
            mc = "x" : ca1 = "y" : ca2 = "z"

        ElseIf r1 >= 5 And r1 <= 9 Then
            mc = "a" : ca1 = "b" : ca2 = "c"
        End If

        ' Signed coefficients are drawn until cc divides aa × bb exactly and the quotient is under
        ' 100 in size. Because * binds tighter than Mod in VB, the test is (aa × bb) Mod cc.
        Do
            aa = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                aa = -1 * aa
            End If
            bb = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                bb = -1 * bb
            End If
            cc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                cc = -1 * cc
            End If
        Loop Until aa * bb Mod cc = 0 And Math.Abs(aa * bb / cc) < 100
        ' ma is first in both problem layouts, so a negative coefficient needs no parentheses
        ' here.
        Select Case aa
            Case Is < -1
                ma = aa.ToString & mc & ca1
            Case -1
                ma = "-" & mc & ca1
            Case 1
                ma = mc & ca1
            Case Is > 1
                ma = aa.ToString & mc & ca1
        End Select
        Select Case bb
            Case Is < -1
                ' mb can follow an operator, so a negative coefficient is parenthesised.
                mb = "(" & bb.ToString & ca1 & ")"
            Case -1
                mb = "(-" & ca1 & ")"
            Case 1
                mb = ca1
            Case Is > 1
                mb = bb.ToString & ca1
        End Select
        Select Case cc
            Case Is < -1
                ' The divisor term carries the "^" marker and is parenthesised when negative,
                ' because it always follows "÷".
                co = "(" & cc.ToString & ca1 & "^)"
            Case -1
                co = "(-" & ca1 & "^)"
            Case 1
                co = ca1 & "^"
            Case Is > 1
                co = cc.ToString & ca1 & "^"
        End Select
        Select Case cc
            Case Is < -1
                ' This builds the reciprocal of the divisor: 1 over the divisor's magnitude and
                ' letter, with any minus sign in front and the Í and Ì wrapping.
                ra3 = "Í-#1/" & (-cc).ToString & ca1 & "^#Ì"
            Case -1
                ra3 = "Í-#1/" & ca1 & "^#Ì"
            Case 1
                ra3 = "#1/" & ca1 & "^" & "#"
            Case Is > 1
                ra3 = "#1/" & cc.ToString & ca1 & "^" & "#"
        End Select
        ' The reciprocal layout keeps the problem's factor order and replaces "÷ co" with "× ra3".
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = ma & "×" & mb & "÷" & co
                stkota0 = ma & "×" & mb & "×" & ra3

            Case 1
                monst0 = ma & "÷" & co & "×" & mb
                stkota0 = ma & "×" & ra3 & "×" & mb

        End Select
        ' aa × bb / cc is a Double division; the loop guaranteed it is exact, so dd is a whole
        ' number. Example: aa = -4, bb = 3, cc = -2 gives dd = 6 and mkota0 = "6x".
        dd = (aa * bb / cc)
        ' The coefficient 1 is hidden and -1 shows as a bare minus sign; dd cannot be 0 because
        ' every drawn coefficient is nonzero.
        Select Case dd
            Case Is < -1
                rc1 = dd.ToString
            Case -1
                rc1 = "-"
            Case 1
                rc1 = ""
            Case Is > 1
                rc1 = dd.ToString
        End Select
        mkota0 = rc1 & mc

        '~~~~~~~~~~解答一行目~~~~~~~~~~
        ra1 = Math.Abs(aa).ToString & "× " : If Math.Abs(aa) = 1 Then ra1 = ""
        ' Magnitudes only are used, because the overall sign is taken once from dd below; a
        ' magnitude of 1 is left out.
        ra2 = Math.Abs(bb).ToString & "× " : If Math.Abs(bb) = 1 Then ra2 = ""
        ' ra3 is reused for the denominator: |cc| times ca1 twice, or just the letters when |cc|
        ' is 1.
        ra3 = Math.Abs(cc).ToString & "× " & ca1 & "× " & ca1 : If Math.Abs(cc) = 1 Then ra3 = ca1 & "× " & ca1
        ' The sign comes from dd. Example: aa = -4, bb = 3, cc = -2 gives dd = 6 and "#4× 3× x× y×
        ' y/2× y× y#".
        If dd < 0 Then
            stkota1 = "-#" & ra1 & ra2 & mc & "× " & ca1 & "× " & ca1 & "/" & ra3 & "#"
        Else
            stkota1 = "#" & ra1 & ra2 & mc & "× " & ca1 & "× " & ca1 & "/" & ra3 & "#"
        End If
        If ra3 = "" And ra2 = "" Then
            If dd < 0 Then
                stkota1 = "-#" & mc & "× " & ca1 & "× " & ca1 & "/" & ra3 & "#"
            Else
                stkota1 = "#" & mc & "× " & ca1 & "× " & ca1 & "/" & ra3 & "#"

            End If


        End If
        '~~~~~~~~~~解答二行目~~~~~~~~~~
        stkota2 = mkota0

    End Sub


#End Region


End Class
