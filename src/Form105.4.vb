Partial Public Class Form105
    Inherits Form

    Dim rnd As Random
    Public monst() As String
    Public miti() As Integer
    Public monst0, mkota0, stkota0, stkota1, stkota2 As String
    ''' <summary>
    ''' Builds (ax+by+c)+(dx+ey+f) with the terms placed in random order inside each bracket. monst0
    ''' receives the question, mkota0 and stkota1 the simplified answer, and stkota0 the step with
    ''' brackets removed.
    ''' </summary>
    Sub Siki6()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"

        Dim r0, r1, r, r2, r3, r4, r5, k0, k1 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9, s10, s11 As String
        s0 = ""
        s1 = 22
        s2 = ""
        s3 = ""
        s8 = ""
        s10 = ""
        s11 = ""
        s9 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        ' Ten equally likely draws: 0 to 7 give x and y, 8 gives a and b, and 9 gives the "x^" and
        ' "x" pair.
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s8 = "x"
                s9 = "y"
            Case 8
                s8 = "a"
                s9 = "b"
            Case 9
                s8 = "x^"
                s9 = "x"
        End Select
        ' Each coefficient is 1 to 9 with a random sign, so it is never zero. For ±1 only the sign
        ' and the variable are printed.
        r1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r1 = -1 * r1
        End If
        r2 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r2 = -1 * r2
        End If
        r3 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r3 = -1 * r3
        End If
        r4 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r4 = -1 * r4
        End If
        k0 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k0 = -1 * k0
        End If
        k1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k1 = -1 * k1
        End If
        Select Case r1
            Case Is < -1
                s0 = r1.ToString & s8
            Case -1
                s0 = "-" & s8
            Case 1
                s0 = "+" & s8
            Case Is > 1
                s0 = "+" & r1.ToString & s8
        End Select
        Select Case r3
            Case Is < -1
                s2 = r3.ToString & s9
            Case -1
                s2 = "-" & s9
            Case 1
                s2 = "+" & s9
            Case Is > 1
                s2 = "+" & r3.ToString & s9
        End Select
        Select Case k0
            Case Is < 0
                s4 = k0.ToString
            Case 0
                s4 = ""
            Case Is > 0
                s4 = "+" & k0.ToString
        End Select

        ' This picks which of the three terms leads the bracket. The leading term drops its "+" so
        ' the bracket does not open with a plus sign, and the other two are placed in random
        ' order.
        Select Case rnd.Next(0, 3)
            Case 0
                s0 = s0.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s0 & s2 & s4 & ")"
                    Case 1
                        s6 = "(" & s0 & s4 & s2 & ")"
                End Select
            Case 1
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s2 & s0 & s4 & ")"
                    Case 1
                        s6 = "(" & s2 & s4 & s0 & ")"
                End Select
            Case 2
                s4 = s4.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s4 & s0 & s2 & ")"
                    Case 1
                        s6 = "(" & s4 & s2 & s0 & ")"
                End Select
        End Select

        Select Case r2
            Case Is < -1
                s1 = r2.ToString & s8
            Case -1
                s1 = "-" & s8
            Case 1
                s1 = "+" & s8
            Case Is > 1
                s1 = "+" & r2.ToString & s8
        End Select
        Select Case r4
            Case Is < -1
                s3 = r4.ToString & s9
            Case -1
                s3 = "-" & s9
            Case 1
                s3 = "+" & s9
            Case Is > 1
                s3 = "+" & r4.ToString & s9
        End Select
        Select Case k1
            Case Is < 0
                s5 = k1.ToString
            Case 0
                s5 = ""
            Case Is > 0
                s5 = "+" & k1.ToString
        End Select
        Select Case rnd.Next(0, 3)
            Case 0
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s1 & s3 & s5 & ")"
                    Case 1
                        s7 = "(" & s1 & s5 & s3 & ")"
                End Select
            Case 1
                s3 = s3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s3 & s1 & s5 & ")"
                    Case 1
                        s7 = "(" & s3 & s5 & s1 & ")"
                End Select
            Case 2
                s5 = s5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s5 & s1 & s3 & ")"
                    Case 1
                        s7 = "(" & s5 & s3 & s1 & ")"
                End Select
        End Select

        monst0 = s6 & "+" & s7
        ' Each coefficient is between ±1 and ±9, so the sums run from -18 to 18 and, unlike the
        ' inputs, can be zero.
        r0 = r1 + r2
        Select Case r0
            Case Is < -1
                s10 = r0.ToString & s8
            Case -1
                s10 = "-" & s8
            Case 0
                s10 = ""
            Case 1
                s10 = s8
            Case Is > 1
                s10 = r0.ToString & s8
        End Select
        r5 = r3 + r4
        ' When the first-variable sum is zero, the y-term becomes the leading term, so it gets no
        ' "+". A zero y-sum then becomes "0", which marks an answer with no variable terms.
        If r0 = 0 Then
            Select Case r5
                Case Is < -1
                    s11 = r5.ToString & s9
                Case -1
                    s11 = "-" & s9
                Case 0
                    s11 = "0"
                Case 1
                    s11 = s9
                Case Is > 1
                    s11 = r5.ToString & s9
            End Select
        Else
            Select Case r5
                Case Is < -1
                    s11 = r5.ToString & s9
                Case -1
                    s11 = "-" & s9
                Case 0
                    s11 = ""
                Case 1
                    s11 = "+" & s9
                Case Is > 1
                    s11 = "+" & r5.ToString & s9
            End Select
        End If
        mkota0 = s10 & s11
        ' Exactly "0" arises only when both variable sums are zero. The constant sum then takes
        ' its place, and a zero constant sum leaves "0". Example: 3x+2y+4 plus -3x-2y+1 gives 5.
        ' Otherwise the constant is appended, with a "+" when positive and nothing when zero.
        If mkota0 = "0" Then
            Select Case k0 + k1
                Case Is < 0
                    mkota0 = (k0 + k1).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (k0 + k1).ToString
            End Select
        Else
            Select Case k0 + k1
                Case Is < 0
                    mkota0 = mkota0 + (k0 + k1).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (k0 + k1).ToString
            End Select
        End If
        ' The first term of the expanded step has no leading sign when positive. Unless the
        ' Replace branch for s0 ran, it still holds "+" here.
        If r1 > 0 And s0.IndexOf("+") >= 0 Then s0 = s0.Substring(1)
        ' The Replace calls above stripped the "+" from whichever term led its bracket. These
        ' lines put it back on positive terms after the first, so stkota0 reads as the sum with
        ' brackets removed, in a fixed order. Example: (2x-y+5) and (-3x+4y-2) give
        ' 2x-3x-y+4y+5-2.
        If r2 > 0 And s1.IndexOf("+") < 0 Then s1 = "+" & s1
        If r3 > 0 And s2.IndexOf("+") < 0 Then s2 = "+" & s2
        If r4 > 0 And s3.IndexOf("+") < 0 Then s3 = "+" & s3
        If k0 > 0 And s4.IndexOf("+") < 0 Then s4 = "+" & s4
        If k1 > 0 And s5.IndexOf("+") < 0 Then s5 = "+" & s5
        stkota2 = ""
        stkota0 = s0 + s1 + s2 + s3 + s4 + s5
        stkota1 = mkota0

    End Sub
    ''' <summary>
    ''' Same shape as Siki6 but subtracts the second bracket. The expanded step in stkota0 shows the
    ''' second bracket's terms with reversed signs.
    ''' </summary>
    Sub Siki7()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"

        Dim r0, r1, r2, r3, r, r4, k0, k1 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9, s10, s11, s12, s13 As String
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s8 = ""
        s9 = ""
        s10 = ""
        s11 = ""
        s12 = ""
        s13 = ""
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s4 = "x"
                s5 = "y"
            Case 8
                s4 = "a"
                s5 = "b"
            Case 9
                s4 = "x^"
                s5 = "x"
        End Select
        r1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r1 = -1 * r1
        End If
        r2 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r2 = -1 * r2
        End If
        r3 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r3 = -1 * r3
        End If
        r4 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r4 = -1 * r4
        End If
        k0 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k0 = -1 * k0
        End If
        k1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k1 = -1 * k1
        End If
        Select Case r1
            Case Is < -1
                s0 = r1.ToString & s4
                s7 = s0
            Case -1
                s0 = "-" & s4
                s7 = s0
            Case 1
                s0 = "+" & s4
                s7 = s4
            Case Is > 1
                s0 = "+" & r1.ToString & s4
                s7 = r1.ToString & s4
        End Select
        Select Case r3
            Case Is < -1
                s1 = r3.ToString & s5
            Case -1
                s1 = "-" & s5
            Case 1
                s1 = "+" & s5
            Case Is > 1
                s1 = "+" & r3.ToString & s5
        End Select
        ' s9 and s11 copy the first bracket's y-term and constant before Replace can strip their
        ' "+", so the expanded step keeps their signs even when one of them led the bracket. s7
        ' holds the x-term and never has a leading "+".
        s9 = s1
        Select Case k0
            Case Is < 0
                s2 = k0.ToString
            Case 0
                s2 = ""
            Case Is > 0
                s2 = "+" & k0.ToString
        End Select
        s11 = s2
        Select Case rnd.Next(0, 3)
            Case 0
                s0 = s0.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s0 & s1 & s2 & ")"
                    Case 1
                        s6 = "(" & s0 & s2 & s1 & ")"
                End Select
            Case 1
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s1 & s0 & s2 & ")"
                    Case 1
                        s6 = "(" & s1 & s2 & s0 & ")"
                End Select
            Case 2
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s2 & s0 & s1 & ")"
                    Case 1
                        s6 = "(" & s2 & s1 & s0 & ")"
                End Select
        End Select
        ' From here s1 and s2 hold the second bracket's terms, since the first bracket is already
        ' stored in s6. s8, s10 and s12 are the same terms with their signs flipped, as they
        ' appear once the subtracted bracket is opened.
        Select Case r2
            Case Is < -1
                s1 = r2.ToString & s4
                s8 = "+" & Math.Abs(r2).ToString & s4
            Case -1
                s1 = "-" & s4
                s8 = "+" & s4
            Case 1
                s1 = "+" & s4
                s8 = "-" & s4
            Case Is > 1
                s1 = "+" & r2.ToString & s4
                s8 = "-" & Math.Abs(r2).ToString & s4
        End Select
        Select Case r4
            Case Is < -1
                s3 = r4.ToString & s5
                s10 = "+" & Math.Abs(r4).ToString & s5
            Case -1
                s3 = "-" & s5
                s10 = "+" & s5
            Case 1
                s3 = "+" & s5
                s10 = "-" & s5
            Case Is > 1
                s3 = "+" & r4.ToString & s5
                s10 = "-" & Math.Abs(r4).ToString & s5
        End Select
        Select Case k1
            Case Is < 0
                s2 = k1.ToString
                s12 = "+" & Math.Abs(k1).ToString
            Case 0
                s2 = ""
                s12 = ""
            Case Is > 0
                s2 = "+" & k1.ToString
                s12 = "-" & Math.Abs(k1).ToString
        End Select
        Select Case rnd.Next(0, 3)
            Case 0
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s1 & s3 & s2 & ")"
                    Case 1
                        s13 = "(" & s1 & s2 & s3 & ")"
                End Select
            Case 1
                s3 = s3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s3 & s1 & s2 & ")"
                    Case 1
                        s13 = "(" & s3 & s2 & s1 & ")"
                End Select
            Case 2
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s2 & s1 & s3 & ")"
                    Case 1
                        s13 = "(" & s2 & s3 & s1 & ")"
                End Select
        End Select
        monst0 = s6 & "-" & s13
        r0 = r1 - r2
        Select Case r0
            Case Is < -1
                s0 = r0.ToString & s4
            Case -1
                s0 = "-" & s4
            Case 0
                s0 = ""
            Case 1
                s0 = s4
            Case Is > 1
                s0 = r0.ToString & s4
        End Select
        ' r1 is reused here for the y-coefficient difference. Its first value is already captured
        ' in s7.
        r1 = r3 - r4
        ' Same rule as in Siki6: with no x-term the y-term leads without "+", and a zero
        ' y-difference becomes "0" so the constant-only case below can be detected.
        If r0 = 0 Then
            Select Case r1
                Case Is < -1
                    s1 = r1.ToString & s5
                Case -1
                    s1 = "-" & s5
                Case 0
                    s1 = "0"
                Case 1
                    s1 = s5
                Case Is > 1
                    s1 = r1.ToString & s5
            End Select
        Else
            Select Case r1
                Case Is < -1
                    s1 = r1.ToString & s5
                Case -1
                    s1 = "-" & s5
                Case 0
                    s1 = ""
                Case 1
                    s1 = "+" & s5
                Case Is > 1
                    s1 = "+" & r1.ToString & s5
            End Select
        End If
        mkota0 = s0 & s1
        If mkota0 = "0" Then
            Select Case k0 - k1
                Case Is < 0
                    mkota0 = (k0 - k1).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (k0 - k1).ToString
            End Select
        Else
            Select Case k0 - k1
                Case Is < 0
                    mkota0 = mkota0 + (k0 - k1).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (k0 - k1).ToString
            End Select
        End If
        stkota2 = ""
        ' This is the expanded step with the second bracket's signs reversed. Example:
        ' (2x-y+5)-(-3x+4y-2) gives 2x-y+5+3x-4y+2 and the answer 5x-5y+7.
        stkota0 = s7 + s8 + s9 + s10 + s11 + s12
        stkota1 = mkota0
    End Sub

    ''' <summary>
    ''' Builds a column-style addition or subtraction of two rows of the form ax+by+c. mkota0 is the
    ''' answer row, padded to line up with the two question rows.
    ''' </summary>
    Sub Siki8()
        syoki()
        miti(1) = 4
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim r0, r1, r2, r3, r4, r5, r6, r7 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9 As String
        Dim t1, t2, t3 As String
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s8 = ""
        s9 = ""
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s0 = "x"
                s9 = "y"
            Case 8
                s0 = "a"
                s9 = "b"
            Case 9
                s0 = "x^"
                s9 = "x"
        End Select
        r1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r1 = -1 * r1
        Else
            r1 = r1
        End If
        Select Case r1
            Case Is < -1
                s1 = r1.ToString & s0
            Case -1
                s1 = "-" & s0
            Case 1
                ' The first term of a row has no "+" when positive, while the second term always
                ' shows its sign.
                s1 = s0
            Case Is > 1
                s1 = r1.ToString & s0
        End Select
        r2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r2 = -1 * r2
        Else
            r2 = r2
        End If
        Select Case r2
            Case Is < -1
                s2 = r2.ToString & s9
            Case -1
                s2 = "-" & s9
            Case 1
                s2 = "+" & s9
            Case Is > 1
                s2 = "+" & r2.ToString & s9
        End Select
        r3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r3 = -1 * r3
        Else
            r3 = r3
        End If
        Select Case r3
            Case Is < -1
                s3 = r3.ToString & s0
            Case -1
                s3 = "-" & s0
            Case 1
                s3 = s0
            Case Is > 1
                s3 = r3.ToString & s0
        End Select
        ' Unlike the other coefficients, r4 ranges from -9 to 9 and can be 0, which leaves the
        ' second row's y column blank. r5 and r6 range from -10 to 9.
        r4 = rnd.Next(1, 20) - 10
        Select Case r4
            Case Is < -1
                s4 = r4.ToString & s9
            Case -1
                s4 = "-" & s9
            Case 0
                s4 = ""
            Case 1
                s4 = "+" & s9
            Case Is > 1
                s4 = "+" & r4.ToString & s9
        End Select
        r5 = rnd.Next(0, 20) - 10
        Select Case r5
            Case Is < 0
                s5 = r5.ToString
            Case 0
                s5 = ""
            Case Is > 0
                s5 = "+" & r5.ToString
        End Select
        r6 = rnd.Next(0, 20) - 10
        Select Case r6
            Case Is < 0
                s6 = r6.ToString
            Case 0
                s6 = ""
            Case Is > 0
                s6 = "+" & r6.ToString
        End Select
        ' Each row is right-aligned in fixed columns: 4 characters for each variable term and 3
        ' for the constant. This keeps the two rows and the answer lined up when shown one under
        ' another. Example: "-3x" becomes " -3x".
        Select Case s1.Length
            Case 1
                s1 = "   " + s1
            Case 2
                s1 = "  " + s1
            Case 3
                s1 = " " + s1
            Case 4
                s1 = s1
        End Select
        Select Case s2.Length
            Case 0
                s2 = "    "
            Case 1
                s2 = "   " + s2
            Case 2
                s2 = "  " + s2
            Case 3
                s2 = " " + s2
            Case 4
                s2 = s2
        End Select
        Select Case s5.Length
            Case 1
                s5 = "  " + s5
            Case 2
                s5 = " " + s5
            Case 3
                s5 = s5
        End Select
        t1 = s1 + s2 + s5
        Select Case s3.Length
            Case 1
                s3 = "   " + s3
            Case 2
                s3 = "  " + s3
            Case 3
                s3 = " " + s3
            Case 4
                s3 = s3
        End Select
        Select Case s4.Length
            Case 0
                s4 = "    "
            Case 1
                s4 = "   " + s4
            Case 2
                s4 = "  " + s4
            Case 3
                s4 = " " + s4
            Case 4
                s4 = s4
        End Select
        Select Case s6.Length
            Case 1
                s6 = "  " + s6
            Case 2
                s6 = " " + s6
            Case 3
                s6 = s6
        End Select
        t2 = s3 + s4 + s6

        If rnd.Next(0, 2) < 1 Then
            t3 = "+)"
            mkota0 = ""
            r7 = r2 + r4
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s9
                Case -1
                    mkota0 = "-" & s9
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & s9
                Case Is > 1
                    mkota0 = "+" & r7.ToString & s9
            End Select
            Select Case mkota0.Length
                Case 1
                    s7 = "   " + mkota0
                Case 2
                    s7 = "  " & mkota0
                Case 3
                    s7 = " " & mkota0
                Case 4
                    s7 = mkota0
            End Select
            ' A zero y-sum gives an empty string, which the length switch does not pad, so the
            ' column is blanked here.
            If r2 + r4 = 0 Then s7 = "    "
            r7 = r1 + r3
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
                Case -1
                    mkota0 = "-" & s0 & mkota0
                    s6 = "-" & s0
                Case 0
                    ' With no x-term the y-term leads the answer row, so it is rebuilt without a
                    ' "+" and padded again.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        s6 = "      0"
                    Else
                        mkota0 = ""
                        Select Case r2 + r4
                            Case Is < -1
                                mkota0 = (r2 + r4).ToString & s9
                            Case -1
                                mkota0 = "-" & s9
                            Case 1
                                mkota0 = s9
                            Case Is > 1
                                mkota0 = (r2 + r4).ToString & s9
                        End Select
                        s6 = "    "
                        s7 = ""
                        Select Case r2 + r4
                            Case Is < -1
                                s7 = (r2 + r4).ToString & s9
                            Case -1
                                s7 = "-" & s9
                            Case 1
                                s7 = s9
                            Case Is > 1
                                s7 = (r2 + r4).ToString & s9
                        End Select
                        Select Case s7.Length
                            Case 0
                                s7 = "    "
                            Case 1
                                s7 = "   " & s7
                            Case 2
                                s7 = "  " & s7
                            Case 3
                                s7 = " " & s7
                            Case 4
                                s7 = s7
                        End Select
                        If r2 + r4 = 0 Then s7 = "    "
                    End If
                Case 1
                    mkota0 = s0 & mkota0
                    s6 = s0
                Case Is > 1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
            End Select
            Select Case s6.Length
                Case 0
                    s6 = "    "
                Case 1
                    s6 = "   " & s6
                Case 2
                    s6 = "  " & s6
                Case 3
                    s6 = " " & s6
                Case 4
                    s6 = s6
            End Select
            mkota0 = s6 + s7
            ' The constant sum lies between -20 and 18, so with its sign it fits the 3-character
            ' column.
            r7 = r5 + r6
            Select Case r7
                Case Is < 0
                    s8 = r7.ToString
                Case 0
                    s8 = ""
                Case Is > 0
                    s8 = "+" & r7.ToString
            End Select
            Select Case s8.Length
                Case 1
                    s8 = "  " & s8
                Case 2
                    s8 = " " & s8
                Case 3
                    s8 = s8
            End Select
            mkota0 = mkota0 + s8
            ' The answer row is 11 characters wide: 4 for the first variable column, 4 for the
            ' second and 3 for the constant. When every column sums to zero, a lone 0 is
            ' right-aligned in that width. When only the constant is left, 8 blanks stand in for
            ' the two variable columns.
            If r1 + r3 = 0 And r2 + r4 = 0 And r5 + r6 = 0 Then mkota0 = "          0"
            If r1 + r3 = 0 And r2 + r4 = 0 And r5 + r6 <> 0 Then mkota0 = "        " & s8
        Else
            s8 = ""
            s6 = ""
            s7 = ""
            t3 = "-)"
            mkota0 = ""
            r7 = r2 - r4
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s9
                Case -1
                    mkota0 = "-" & s9
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & s9
                Case Is > 0
                    mkota0 = "+" & r7.ToString & s9
            End Select
            Select Case mkota0.Length
                Case 0
                    s7 = "    "
                Case 1
                    s7 = "   " + mkota0
                Case 2
                    s7 = "  " & mkota0
                Case 3
                    s7 = " " & mkota0
                Case 4
                    s7 = mkota0
            End Select
            If r2 - r4 = 0 Then s7 = "    "
            ' This mirrors the addition branch with differences in place of sums. The column
            ' widths and the constant-only rules below are the same.
            r7 = r1 - r3
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
                Case -1
                    mkota0 = "-" & s0 & mkota0
                    s6 = "-" & s0
                Case 0
                    If mkota0 = "" Then
                        mkota0 = ""
                        s6 = "      0"
                    Else
                        mkota0 = ""
                        Select Case r2 - r4
                            Case Is < -1
                                mkota0 = (r2 - r4).ToString & s9
                            Case -1
                                mkota0 = "-" & s9
                            Case 1
                                mkota0 = s9
                            Case Is > 1
                                mkota0 = (r2 - r4).ToString & s9
                        End Select
                        s6 = "    "
                        s7 = ""
                        Select Case r2 - r4
                            Case Is < -1
                                s7 = (r2 - r4).ToString & s9
                            Case -1
                                s7 = "-" & s9
                            Case 1
                                s7 = s9
                            Case Is > 1
                                s7 = (r2 - r4).ToString & s9
                        End Select
                        Select Case s7.Length
                            Case 0
                                s7 = "    "
                            Case 1
                                s7 = "   " & s7
                            Case 2
                                s7 = "  " & s7
                            Case 3
                                s7 = " " & s7
                            Case 4
                                s7 = s7
                        End Select
                    End If
                Case 1
                    mkota0 = s0 & mkota0
                    s6 = s0
                Case Is > 1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
            End Select
            Select Case s6.Length
                Case 0
                    s6 = "    "
                Case 1
                    s6 = "   " & s6
                Case 2
                    s6 = "  " & s6
                Case 3
                    s6 = " " & s6
                Case 4
                    s6 = s6
            End Select
            mkota0 = s6 + s7
            ' The constant difference lies between -19 and 19, so it also fits 3 characters.
            r7 = r5 - r6
            Select Case r7
                Case Is < 0
                    s8 = r7.ToString
                Case 0
                    s8 = ""
                Case Is > 0
                    s8 = "+" & r7.ToString
            End Select
            Select Case s8.Length
                Case 1
                    s8 = "  " + s8
                Case 2
                    s8 = " " & s8
                Case 3
                    s8 = s8
            End Select
            mkota0 = mkota0 + s8
            If r1 - r3 = 0 And r2 - r4 = 0 And r5 - r6 = 0 Then mkota0 = "          0"
            If r1 - r3 = 0 And r2 - r4 = 0 And r5 - r6 <> 0 Then mkota0 = "        " & s8
        End If

        ' The question is made of the first row, the operator marker "+)" or "-)", and the second
        ' row, separated by "\".
        monst0 = t1 & "\" & t3 & "\" & t2
    End Sub

End Class
