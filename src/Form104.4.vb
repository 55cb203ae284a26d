Partial Public Class Form104
    Inherits Form

    Dim rnd As System.Random
    Public monst() As String
    Public miti() As Integer
    ''' <summary>
    ''' Results are left in these fields: monst0 is the question, stkota0 the expanded intermediate
    ''' form and stkota1 the simplified answer, with mkota0 holding the answer while it is built.
    ''' Siki8 sets only monst0 and mkota0.
    ''' </summary>
    Public monst0 As String
    Public mkota0 As String
    Public stkota0 As String
    Public stkota1 As String
    Public stkota2 As String
    ''' <summary>
    ''' Siki6 builds an addition problem (A)+(B). Each bracket has an x-type term, a y-type term and
    ''' a constant, each coefficient in -9..-1 or 1..9. Example: seki1=3, seki3=-4, seki7=2,
    ''' seki2=-5, seki4=4, seki8=5 can give "(3x-4y+2)+(-5x+4y+5)", expanded "3x-5x-4y+4y+2+5" and
    ''' answer "-2x+7".
    ''' </summary>
    Public Sub Siki6()
        ' miti(10) is written right after this call, so miti must already hold at least 11
        ' elements and monst at least one.
        Call syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim seki1 As Integer
        Dim seki2 As Integer
        Dim seki3 As Integer
        Dim seki4 As Integer
        Dim seki5 As Integer
        Dim seki6 As Integer
        Dim seki7 As Integer
        Dim seki8 As Integer
        Dim mpor1$ = ""
        Dim mpor2$ = ""
        Dim multi7$ = 22
        Dim mmti1$ = ""
        Dim mpor1X$ = ""
        Dim mmti1X$ = ""
        Dim mpor2X$ = ""
        Dim mmti2X$ = ""
        Dim enz1$ = ""
        Dim enz2$ = ""
        Dim enz5$ = ""
        Dim enz6$ = ""
        Dim mx As Integer
        ' Values 0..7 (eight in ten) give x and y, 8 gives a and b, and 9 gives "x^" and "x".
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        ' Next(1, 10) returns 1..9 and the coin flip below negates it half the time, so none of
        ' these six coefficients is ever 0.
        seki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki1 = -1 * seki1
        End If
        seki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki2 = -1 * seki2
        End If
        seki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki3 = -1 * seki3
        End If
        seki4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki4 = -1 * seki4
        End If
        seki7 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki7 = -1 * seki7
        End If
        seki8 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki8 = -1 * seki8
        End If
        ' Each term carries its own sign. A coefficient of 1 or -1 shows only the sign and letter,
        ' so -1 gives "-x" and 4 gives "+4x".
        Select Case seki1
            Case Is < -1
                mpor1 = seki1.ToString & mpor1X
            Case -1
                mpor1 = "-" & mpor1X
            Case 1
                mpor1 = "+" & mpor1X
            Case Is > 1
                mpor1 = "+" & seki1.ToString & mpor1X
        End Select
        Select Case seki3
            Case Is < -1
                mpor2 = seki3.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & seki3.ToString & mpor2X
        End Select
        Select Case seki7
            Case Is < 0
                enz5 = seki7.ToString
            Case 0
                enz5 = ""
            Case Is > 0
                enz5 = "+" & seki7.ToString
        End Select
        ' Picks which of the three terms opens the first bracket and the order of the other two,
        ' six arrangements in all. The opening term loses its "+" so the bracket never starts with
        ' "(+"; a negative term keeps its "-".
        Select Case rnd.Next(0, 3)
            Case 0
                mpor1 = mpor1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor1 & mpor2 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor1 & enz5 & mpor2 & ")"
                End Select
            Case 1
                mpor2 = mpor2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor2 & mpor1 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor2 & enz5 & mpor1 & ")"
                End Select
            Case 2
                enz5 = enz5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & enz5 & mpor1 & mpor2 & ")"
                    Case 1
                        enz1 = "(" & enz5 & mpor2 & mpor1 & ")"
                End Select
        End Select
        Select Case seki2
            Case Is < -1
                multi7 = seki2.ToString & mpor1X
            Case -1
                multi7 = "-" & mpor1X
            Case 1
                multi7 = "+" & mpor1X
            Case Is > 1
                multi7 = "+" & seki2.ToString & mpor1X
        End Select
        Select Case seki4
            Case Is < -1
                mmti1 = seki4.ToString & mpor2X
            Case -1
                mmti1 = "-" & mpor2X
            Case 1
                mmti1 = "+" & mpor2X
            Case Is > 1
                mmti1 = "+" & seki4.ToString & mpor2X
        End Select
        Select Case seki8
            Case Is < 0
                enz6 = seki8.ToString
            Case 0
                enz6 = ""
            Case Is > 0
                enz6 = "+" & seki8.ToString
        End Select
        ' Same shuffle for the second bracket, drawn independently of the first.
        Select Case rnd.Next(0, 3)
            Case 0
                multi7 = multi7.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & multi7 & mmti1 & enz6 & ")"
                    Case 1
                        enz2 = "(" & multi7 & enz6 & mmti1 & ")"
                End Select
            Case 1
                mmti1 = mmti1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & mmti1 & multi7 & enz6 & ")"
                    Case 1
                        enz2 = "(" & mmti1 & enz6 & multi7 & ")"
                End Select
            Case 2
                enz6 = enz6.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & enz6 & multi7 & mmti1 & ")"
                    Case 1
                        enz2 = "(" & enz6 & mmti1 & multi7 & ")"
                End Select
        End Select
        monst0 = enz1 & "+" & enz2
        ' Answer x coefficient, in -18..18. A sum of 0 drops the term, and a positive leading term
        ' gets no "+".
        seki5 = seki1 + seki2
        Select Case seki5
            Case Is < -1
                mmti1X = seki5.ToString & mpor1X
            Case -1
                mmti1X = "-" & mpor1X
            Case 0
                mmti1X = ""
            Case 1
                mmti1X = mpor1X
            Case Is > 1
                mmti1X = seki5.ToString & mpor1X
        End Select
        seki6 = seki3 + seki4
        ' With no x term, the y term leads and takes no "+". If the y sum is 0 as well, "0" marks
        ' that both letter terms vanished; the check below then replaces it with the constant
        ' alone.
        If seki5 = 0 Then
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = "0"
                Case 1
                    mmti2X = mpor2X
                Case Is > 1
                    mmti2X = seki6.ToString & mpor2X
            End Select
        Else
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = ""
                Case 1
                    mmti2X = "+" & mpor2X
                Case Is > 1
                    mmti2X = "+" & seki6.ToString & mpor2X
            End Select
        End If
        mkota0 = mmti1X & mmti2X
        ' "0" arises only when seki5 and seki6 are both 0. A constant sum of 0 is dropped unless
        ' nothing else remains, in which case the answer is "0".
        If mkota0 = "0" Then
            Select Case seki7 + seki8
                Case Is < 0
                    mkota0 = (seki7 + seki8).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (seki7 + seki8).ToString
            End Select
        Else
            Select Case seki7 + seki8
                Case Is < 0
                    mkota0 = mkota0 & (seki7 + seki8).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (seki7 + seki8).ToString
            End Select
        End If
        ' The expanded form starts with the first x term, so its leading "+" is stripped. If the
        ' shuffle already removed it, nothing changes.
        If seki1 > 0 And mpor1.IndexOf("+") >= 0 Then
            mpor1 = mpor1.Substring(1)
        End If
        ' These terms may have lost their "+" when they opened a bracket. It is put back because
        ' in the expanded form they follow other terms.
        If seki2 > 0 And multi7.IndexOf("+") < 0 Then
            multi7 = "+" & multi7
        End If
        If seki3 > 0 And mpor2.IndexOf("+") < 0 Then
            mpor2 = "+" & mpor2
        End If
        If seki4 > 0 And mmti1.IndexOf("+") < 0 Then
            mmti1 = "+" & mmti1
        End If
        If seki7 > 0 And enz5.IndexOf("+") < 0 Then
            enz5 = "+" & enz5
        End If
        If seki8 > 0 And enz6.IndexOf("+") < 0 Then
            enz6 = "+" & enz6
        End If
        stkota2 = ""
        ' Grouped by like terms rather than in question order: x terms, then y terms, then
        ' constants.
        stkota0 = mpor1 & multi7 & mpor2 & mmti1 & enz5 & enz6
        stkota1 = mkota0
    End Sub
    ''' <summary>
    ''' Siki7 builds the subtraction (A)-(B) with the same ranges and bracket layout as Siki6. The
    ''' expanded form uses the second bracket's terms with their signs flipped. Example: seki1=3,
    ''' seki2=-5, seki3=2, seki4=2, seki7=4, seki8=-3 gives expanded "3x+5x+2y-2y+4+3" and answer
    ''' "8x+7".
    ''' </summary>
    Public Sub Siki7()
        Call syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim seki1 As Integer
        Dim seki2 As Integer
        Dim seki3 As Integer
        Dim seki4 As Integer
        Dim seki5 As Integer
        Dim seki6 As Integer
        Dim seki7 As Integer
        Dim seki8 As Integer
        Dim mpor1$ = ""
        Dim mpor2$ = ""
        Dim multi7$ = ""
        Dim mmti1$ = ""
        Dim mpor1X$ = ""
        Dim mmti1X$ = ""
        Dim mpor2X$ = ""
        Dim mmti2X$ = ""
        Dim enz1$ = ""
        Dim enz2$ = ""
        Dim enz5$ = ""
        Dim enz6$ = ""
        Dim mpor12z$ = ""
        Dim multi72z$ = ""
        Dim mpor22z$ = ""
        Dim mmti12z$ = ""
        Dim enz52z$ = ""
        Dim enz62z$ = ""
        Dim mx As Integer
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        seki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki1 = -1 * seki1
        End If
        seki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki2 = -1 * seki2
        End If
        seki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki3 = -1 * seki3
        End If
        seki4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki4 = -1 * seki4
        End If
        seki7 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki7 = -1 * seki7
        End If
        seki8 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki8 = -1 * seki8
        End If
        Select Case seki1
            Case Is < -1
                mpor1 = seki1.ToString & mpor1X
                ' mpor12z is the first term of the expanded form, so a positive value is stored
                ' without "+" (3 gives "3x").
                mpor12z = mpor1
            Case -1
                mpor1 = "-" & mpor1X
                mpor12z = mpor1
            Case 1
                mpor1 = "+" & mpor1X
                mpor12z = mpor1X
            Case Is > 1
                mpor1 = "+" & seki1.ToString & mpor1X
                mpor12z = seki1.ToString & mpor1X
        End Select
        Select Case seki3
            Case Is < -1
                mpor2 = seki3.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & seki3.ToString & mpor2X
        End Select
        ' Copied before the shuffle below can strip the "+". This lets the expanded form keep the
        ' sign even when this term opens the bracket.
        mpor22z = mpor2
        Select Case seki7
            Case Is < 0
                enz5 = seki7.ToString
            Case 0
                enz5 = ""
            Case Is > 0
                enz5 = "+" & seki7.ToString
        End Select
        ' Copied here for the same reason, before the shuffle can remove the "+".
        enz52z = enz5
        Select Case rnd.Next(0, 3)
            Case 0
                mpor1 = mpor1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor1 & mpor2 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor1 & enz5 & mpor2 & ")"
                End Select
            Case 1
                mpor2 = mpor2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor2 & mpor1 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor2 & enz5 & mpor1 & ")"
                End Select
            Case 2
                enz5 = enz5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & enz5 & mpor1 & mpor2 & ")"
                    Case 1
                        enz1 = "(" & enz5 & mpor2 & mpor1 & ")"
                End Select
        End Select
        ' The *2z strings are the negated terms used once the minus bracket is removed: -5 becomes
        ' "+5x" and 1 becomes "-x".
        Select Case seki2
            Case Is < -1
                multi7 = seki2.ToString & mpor1X
                multi72z = "+" & Math.Abs(seki2).ToString & mpor1X
            Case -1
                multi7 = "-" & mpor1X
                multi72z = "+" & mpor1X
            Case 1
                multi7 = "+" & mpor1X
                multi72z = "-" & mpor1X
            Case Is > 1
                multi7 = "+" & seki2.ToString & mpor1X
                multi72z = "-" & Math.Abs(seki2).ToString & mpor1X
        End Select
        Select Case seki4
            Case Is < -1
                mmti1 = seki4.ToString & mpor2X
                mmti12z = "+" & Math.Abs(seki4).ToString & mpor2X
            Case -1
                mmti1 = "-" & mpor2X
                mmti12z = "+" & mpor2X
            Case 1
                mmti1 = "+" & mpor2X
                mmti12z = "-" & mpor2X
            Case Is > 1
                mmti1 = "+" & seki4.ToString & mpor2X
                mmti12z = "-" & Math.Abs(seki4).ToString & mpor2X
        End Select
        Select Case seki8
            Case Is < 0
                enz6 = seki8.ToString
                enz62z = "+" & Math.Abs(seki8).ToString
            Case 0
                enz6 = ""
                enz62z = ""
            Case Is > 0
                enz6 = "+" & seki8.ToString
                enz62z = "-" & Math.Abs(seki8).ToString
        End Select
        Select Case rnd.Next(0, 3)
            Case 0
                multi7 = multi7.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & multi7 & mmti1 & enz6 & ")"
                    Case 1
                        enz2 = "(" & multi7 & enz6 & mmti1 & ")"
                End Select
            Case 1
                mmti1 = mmti1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & mmti1 & multi7 & enz6 & ")"
                    Case 1
                        enz2 = "(" & mmti1 & enz6 & multi7 & ")"
                End Select
            Case 2
                enz6 = enz6.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & enz6 & multi7 & mmti1 & ")"
                    Case 1
                        enz2 = "(" & enz6 & mmti1 & multi7 & ")"
                End Select
        End Select
        monst0 = enz1 & "-" & enz2
        ' Here the coefficients are subtracted. The range is again -18..18, with the same
        ' formatting rules as in Siki6.
        seki5 = seki1 - seki2
        Select Case seki5
            Case Is < -1
                mmti1X = seki5.ToString & mpor1X
            Case -1
                mmti1X = "-" & mpor1X
            Case 0
                mmti1X = ""
            Case 1
                mmti1X = mpor1X
            Case Is > 1
                mmti1X = seki5.ToString & mpor1X
        End Select
        seki6 = seki3 - seki4
        If seki5 = 0 Then
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = "0"
                Case 1
                    mmti2X = mpor2X
                Case Is > 1
                    mmti2X = seki6.ToString & mpor2X
            End Select
        Else
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = ""
                Case 1
                    mmti2X = "+" & mpor2X
                Case Is > 1
                    mmti2X = "+" & seki6.ToString & mpor2X
            End Select
        End If
        mkota0 = mmti1X & mmti2X
        If mkota0 = "0" Then
            Select Case seki7 - seki8
                Case Is < 0
                    mkota0 = (seki7 - seki8).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (seki7 - seki8).ToString
            End Select
        Else
            Select Case seki7 - seki8
                Case Is < 0
                    mkota0 = mkota0 & (seki7 - seki8).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (seki7 - seki8).ToString
            End Select
        End If
        stkota2 = ""
        stkota0 = mpor12z & multi72z & mpor22z & mmti12z & enz52z & enz62z
        stkota1 = mkota0
    End Sub
    ''' <summary>
    ''' Siki8 builds a column problem. Two rows of x term, y term and constant are joined by a "+)"
    ''' or "-)" mark, and the answer is column-aligned. Letter terms are left-padded to four
    ''' characters and constants to three, so a full row is 11 characters. Example: 3, -4, 5 gives "
    ''' 3x -4y +5".
    ''' </summary>
    Public Sub Siki8()
        Call syoki()
        miti(1) = 4
        monst(0) = "次の計算をしなさい。"
        Dim nseki1, nseki2, nseki3, nseki4, nseki5, nseki6, nseki7 As Integer
        Dim mpor1, mpor2, mmti1, mmti2 As String
        Dim mpor1X, mpor2X, mmti1X, mmti2X As String
        Dim mx As Integer
        Dim nEnz1, nEnz2, nEnz3 As String
        Dim nEnzL, nEnzL1, nEnzL2 As String
        mpor1X = "" : mpor1 = "" : mpor2 = "" : mmti1 = "" : mmti2 = "" : mmti1X = "" : mmti2X = "" : mpor2X = ""
        nEnz1 = "" : nEnz2 = "" : nEnz3 = ""
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        nseki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki1 = -1 * nseki1
        Else
            nseki1 = nseki1
        End If
        Select Case nseki1
            Case Is < -1
                mpor1 = nseki1.ToString & mpor1X
            Case -1
                mpor1 = "-" & mpor1X
            Case 1
                ' The x term opens its row, so a positive coefficient shows no "+".
                mpor1 = mpor1X
            Case Is > 1
                mpor1 = nseki1.ToString & mpor1X
        End Select
        nseki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki2 = -1 * nseki2
        Else
            nseki2 = nseki2
        End If
        Select Case nseki2
            Case Is < -1
                mpor2 = nseki2.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & nseki2.ToString & mpor2X
        End Select
        nseki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki3 = -1 * nseki3
        Else
            nseki3 = nseki3
        End If
        Select Case nseki3
            Case Is < -1
                mmti1 = nseki3.ToString & mpor1X
            Case -1
                mmti1 = "-" & mpor1X
            Case 1
                mmti1 = mpor1X
            Case Is > 1
                mmti1 = nseki3.ToString & mpor1X
        End Select
        ' Unlike the other letter coefficients, nseki7 lies in -9..9 and may be 0. The second row
        ' then has no y term, and four spaces hold its column.
        nseki7 = rnd.Next(1, 20) - 10
        Select Case nseki7
            Case Is < -1
                mmti2 = nseki7.ToString & mpor2X
            Case -1
                mmti2 = "-" & mpor2X
            Case 0
                mmti2 = ""
            Case 1
                mmti2 = "+" & mpor2X
            Case Is > 1
                mmti2 = "+" & nseki7.ToString & mpor2X
        End Select
        ' Constants lie in -10..9 and may be 0. "-10" is the widest at three characters.
        nseki4 = rnd.Next(0, 20) - 10
        Select Case nseki4
            Case Is < 0
                nEnz1 = nseki4.ToString
            Case 0
                nEnz1 = ""
            Case Is > 0
                nEnz1 = "+" & nseki4.ToString
        End Select
        nseki5 = rnd.Next(0, 20) - 10
        Select Case nseki5
            Case Is < 0
                nEnz2 = nseki5.ToString
            Case 0
                nEnz2 = ""
            Case Is > 0
                nEnz2 = "+" & nseki5.ToString
        End Select
        ' There is no Case 0 because nseki1 is never 0, so mpor1 is never empty.
        Select Case mpor1.Length
            Case 1
                mpor1 = "   " & mpor1
            Case 2
                mpor1 = "  " & mpor1
            Case 3
                mpor1 = " " & mpor1
            Case 4
                mpor1 = mpor1
        End Select
        Select Case mpor2.Length
            Case 0
                mpor2 = "    "
            Case 1
                mpor2 = "   " & mpor2
            Case 2
                mpor2 = "  " & mpor2
            Case 3
                mpor2 = " " & mpor2
            Case 4
                mpor2 = mpor2
        End Select
        ' An empty constant (value 0) gets no padding, so the row simply ends after the y column.
        Select Case nEnz1.Length
            Case 1
                nEnz1 = "  " & nEnz1
            Case 2
                nEnz1 = " " & nEnz1
            Case 3
                nEnz1 = nEnz1
        End Select
        nEnzL1 = mpor1 & mpor2 & nEnz1
        Select Case mmti1.Length
            Case 1
                mmti1 = "   " & mmti1
            Case 2
                mmti1 = "  " & mmti1
            Case 3
                mmti1 = " " & mmti1
            Case 4
                mmti1 = mmti1
        End Select
        Select Case mmti2.Length
            Case 0
                mmti2 = "    "
            Case 1
                mmti2 = "   " & mmti2
            Case 2
                mmti2 = "  " & mmti2
            Case 3
                mmti2 = " " & mmti2
            Case 4
                mmti2 = mmti2
        End Select
        Select Case nEnz2.Length
            Case 1
                nEnz2 = "  " & nEnz2
            Case 2
                nEnz2 = " " & nEnz2
            Case 3
                nEnz2 = nEnz2
        End Select
        nEnzL2 = mmti1 & mmti2 & nEnz2
        ' Half the problems add and half subtract. The branch sets the operator mark and builds
        ' the answer row.
        If rnd.Next(0, 2) < 1 Then
            nEnzL = "+)"
            mkota0 = ""
            nseki6 = nseki2 + nseki7
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor2X
                Case -1
                    mkota0 = "-" & mpor2X
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & mpor2X
                Case Is > 1
                    mkota0 = "+" & nseki6.ToString & mpor2X
            End Select
            ' A y sum of 0 leaves mkota0 empty, and that falls through every Case here. The line
            ' after this Select then sets the blank column.
            Select Case mkota0.Length
                Case 1
                    mmti2X = "   " & mkota0
                Case 2
                    mmti2X = "  " & mkota0
                Case 3
                    mmti2X = " " & mkota0
                Case 4
                    mmti2X = mkota0
            End Select
            ' Four spaces keep the constant in its column when the y terms cancel.
            If nseki2 + nseki7 = 0 Then mmti2X = "    "
            ' The y part is built first and the x part is then put in front of it, because the x
            ' sum decides whether the y term needs its "+".
            nseki6 = nseki1 + nseki3
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
                Case -1
                    mkota0 = "-" & mpor1X & mkota0
                    mmti1X = "-" & mpor1X
                Case 0
                    ' Both letter sums are 0 here. When only the x sum is 0 (the Else), the y term
                    ' leads and is rebuilt without "+", and the x column is filled with four
                    ' spaces.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        mmti1X = "      0"
                    Else
                        mkota0 = ""
                        Select Case nseki2 + nseki7
                            Case Is < -1
                                mkota0 = (nseki2 + nseki7).ToString & mpor2X
                            Case -1
                                mkota0 = "-" & mpor2X
                            Case 1
                                mkota0 = mpor2X
                            Case Is > 1
                                mkota0 = (nseki2 + nseki7).ToString & mpor2X
                        End Select
                        mmti1X = "    "
                        mmti2X = ""
                        Select Case nseki2 + nseki7
                            Case Is < -1
                                mmti2X = (nseki2 + nseki7).ToString & mpor2X
                            Case -1
                                mmti2X = "-" & mpor2X
                            Case 1
                                mmti2X = mpor2X
                            Case Is > 1
                                mmti2X = (nseki2 + nseki7).ToString & mpor2X
                        End Select
                        Select Case mmti2X.Length
                            Case 0
                                mmti2X = "    "
                            Case 1
                                mmti2X = "   " & mmti2X
                            Case 2
                                mmti2X = "  " & mmti2X
                            Case 3
                                mmti2X = " " & mmti2X
                            Case 4
                                mmti2X = mmti2X
                        End Select
                        If nseki2 + nseki7 = 0 Then mmti2X = "    "
                    End If
                Case 1
                    mkota0 = mpor1X & mkota0
                    mmti1X = mpor1X
                Case Is > 1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
            End Select
            Select Case mmti1X.Length
                Case 0
                    mmti1X = "    "
                Case 1
                    mmti1X = "   " & mmti1X
                Case 2
                    mmti1X = "  " & mmti1X
                Case 3
                    mmti1X = " " & mmti1X
                Case 4
                    mmti1X = mmti1X
            End Select
            ' mkota0 is rebuilt from the padded column pieces, replacing the unpadded string made
            ' above.
            mkota0 = mmti1X & mmti2X
            nseki6 = nseki4 + nseki5
            Select Case nseki6
                Case Is < 0
                    nEnz3 = nseki6.ToString
                Case 0
                    nEnz3 = ""
                Case Is > 0
                    nEnz3 = "+" & nseki6.ToString
            End Select
            Select Case nEnz3.Length
                Case 1
                    nEnz3 = "  " & nEnz3
                Case 2
                    nEnz3 = " " & nEnz3
                Case 3
                    nEnz3 = nEnz3
            End Select
            mkota0 = mkota0 & nEnz3
            ' These two cases override the columns. All sums 0 gives ten spaces and "0"; only a
            ' constant left gives eight spaces and the padded constant. Both results are 11
            ' characters wide.
            If nseki1 + nseki3 = 0 And nseki2 + nseki7 = 0 And nseki4 + nseki5 = 0 Then mkota0 = "          0"
            If nseki1 + nseki3 = 0 And nseki2 + nseki7 = 0 And nseki4 + nseki5 <> 0 Then mkota0 = "        " & nEnz3
        Else
            ' The minus branch mirrors the plus branch, using the differences nseki2-nseki7,
            ' nseki1-nseki3 and nseki4-nseki5.
            nEnz3 = "" : mmti1X = "" : mmti2X = "" : nEnzL = "-)"
            mkota0 = ""
            nseki6 = nseki2 - nseki7
            Select Case nseki6
                Case Is < -1
                    mkota0 = (nseki6).ToString & mpor2X
                Case -1
                    mkota0 = "-" & mpor2X
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & mpor2X
                Case Is > 0
                    mkota0 = "+" & nseki6.ToString & mpor2X
            End Select
            Select Case mkota0.Length
                Case 0
                    mmti2X = "    "
                Case 1
                    mmti2X = "   " & mkota0
                Case 2
                    mmti2X = "  " & mkota0
                Case 3
                    mmti2X = " " & mkota0
                Case 4
                    mmti2X = mkota0
            End Select
            If nseki2 - nseki7 = 0 Then mmti2X = "    "
            nseki6 = nseki1 - nseki3
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
                Case -1
                    mkota0 = "-" & mpor1X & mkota0
                    mmti1X = "-" & mpor1X
                Case 0
                    If mkota0 = "" Then
                        mkota0 = ""
                        mmti1X = "      0"
                    Else
                        mkota0 = ""
                        Select Case nseki2 - nseki7
                            Case Is < -1
                                mkota0 = (nseki2 - nseki7).ToString & mpor2X
                            Case -1
                                mkota0 = "-" & mpor2X
                            Case 1
                                mkota0 = mpor2X
                            Case Is > 1
                                mkota0 = (nseki2 - nseki7).ToString & mpor2X
                        End Select
                        mmti1X = "    "
                        mmti2X = ""
                        Select Case nseki2 - nseki7
                            Case Is < -1
                                mmti2X = (nseki2 - nseki7).ToString & mpor2X
                            Case -1
                                mmti2X = "-" & mpor2X
                            Case 1
                                mmti2X = mpor2X
                            Case Is > 1
                                mmti2X = (nseki2 - nseki7).ToString & mpor2X
                        End Select
                        Select Case mmti2X.Length
                            Case 0
                                mmti2X = "    "
                            Case 1
                                mmti2X = "   " & mmti2X
                            Case 2
                                mmti2X = "  " & mmti2X
                            Case 3
                                mmti2X = " " & mmti2X
                            Case 4
                                mmti2X = mmti2X
                        End Select
                    End If
                Case 1
                    mkota0 = mpor1X & mkota0
                    mmti1X = mpor1X
                Case Is > 1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
            End Select
            Select Case mmti1X.Length
                Case 0
                    mmti1X = "    "
                Case 1
                    mmti1X = "   " & mmti1X
                Case 2
                    mmti1X = "  " & mmti1X
                Case 3
                    mmti1X = " " & mmti1X
                Case 4
                    mmti1X = mmti1X
            End Select
            mkota0 = mmti1X & mmti2X
            nseki6 = nseki4 - nseki5
            Select Case nseki6
                Case Is < 0
                    nEnz3 = nseki6.ToString
                Case 0
                    nEnz3 = ""
                Case Is > 0
                    nEnz3 = "+" & nseki6.ToString
            End Select
            Select Case nEnz3.Length
                Case 1
                    nEnz3 = "  " & nEnz3
                Case 2
                    nEnz3 = " " & nEnz3
                Case 3
                    nEnz3 = nEnz3
            End Select
            mkota0 = mkota0 & nEnz3
            If nseki1 - nseki3 = 0 And nseki2 - nseki7 = 0 And nseki4 - nseki5 = 0 Then mkota0 = "          0"
            If nseki1 - nseki3 = 0 And nseki2 - nseki7 = 0 And nseki4 - nseki5 <> 0 Then mkota0 = "        " & nEnz3
        End If
        ' The parts are joined with "\" between them: first row, then the operator mark, then the
        ' second row.
        monst0 = nEnzL1 & "\" & nEnzL & "\" & nEnzL2
    End Sub
End Class
