' Generates algebra drill problems that multiply and divide single terms made of a coefficient and
' letters, one problem type per Siki method. Each method calls syoki, sets miti(1) and the
' Japanese prompt "Do the following calculation" in monst(0), and picks a letter set. It then
' redraws random nonzero coefficients until the division is exact, builds each factor as marked-up
' text, and picks an order for the factors. The question goes to monst0. stkota0 gets the same
' expression with the divisor replaced by its reciprocal and ÷ turned into ×. The simplified
' answer goes to mkota0, which is copied to stkota1 while stkota2 is cleared.
Partial Public Class Form104
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' The dividend carries both letters and the divisor carries only moji2, so moji2 cancels and
    ''' the answer's number is kousuu0*kousuu2/kousuu1.
    ''' </summary>
    Sub Siki59()

        ' syoki runs before any question field is written, so the assignments below override
        ' whatever it leaves in the same fields.
        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        ' rnd.Next(0, 10) returns 0 through 9, so each Case range covers five values and the two
        ' letter sets are equally likely.
        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        ' Redraws all three coefficients until kousuu0*kousuu2 divides evenly by kousuu1, so the
        ' Integer answer computed below is exact.
        Do
            ' rnd.Next(1, 10) yields 1 to 9, and the optional sign flip gives ±1 to ±9. Zero never
            ' occurs, so the Mod and the divisions cannot divide by zero, and every four-branch
            ' Select Case below matches one branch.
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            ' Mod binds more loosely than *, so this tests (kousuu0*kousuu2) Mod kousuu1, and And
            ' evaluates both sides. Example: kousuu0 = 6, kousuu1 = -4, kousuu2 = 2 gives 12 Mod
            ' -4 = 0, so the draw is accepted.
            If kousuu0 * kousuu2 Mod kousuu1 = 0 And Math.Abs(kousuu0 * kousuu2 / kousuu1) < 100 Then '分母がkousuu1の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop


        ' A coefficient of 1 is omitted and -1 becomes a bare minus. A negative term is bracketed
        ' even when it comes first, because the random order below can place any factor after an
        ' operator.
        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & moji3 & "^)"
            Case -1
                moji0 = "(-" & moji2 & moji3 & "^)"
            Case 1
                moji0 = moji2 & moji3 & "^"
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & moji3 & "^"
        End Select

        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji2 & ")"
            Case -1
                moji1 = "(-" & moji2 & ")"
            Case 1
                moji1 = moji2
            Case Is > 1
                moji1 = kousuu1.ToString & moji2
        End Select

        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji3 & ")"
            Case -1
                moji10 = "(-" & moji3 & ")"
            Case 1
                moji10 = moji3
            Case Is > 1
                moji10 = kousuu2.ToString & moji3
        End Select

        ' Reciprocal of the divisor for stkota0. The #1/...# form always holds the magnitude, and
        ' a negative divisor gets a leading minus inside the Í...Ì wrapper. For example, kousuu1 =
        ' -4 with x gives Í-#1/4x#Ì.
        Select Case kousuu1
            Case Is < -1
                moji13 = "Í" & "-#1/" & (-1 * kousuu1).ToString & moji2 & "#" & "Ì"
            Case -1
                moji13 = "Í" & "-#1/" & moji2 & "#" & "Ì"
            Case 1
                moji13 = "#1/" & moji2 & "#"
            Case Is > 1
                moji13 = "#1/" & kousuu1.ToString & moji2 & "#"
        End Select

        ' Picks one of four orders. In each one, stkota0 matches monst0 term for term, except that
        ' the divisor moji1 after ÷ is replaced by moji13 after ×.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji1 & "×" & moji10
                stkota0 = moji0 & "×" & moji13 & "×" & moji10
            Case 1
                monst0 = moji0 & "×" & moji10 & "÷" & moji1
                stkota0 = moji0 & "×" & moji10 & "×" & moji13
            Case 2
                monst0 = moji10 & "÷" & moji1 & "×" & moji0
                stkota0 = moji10 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji10 & "×" & moji0 & "÷" & moji1
                stkota0 = moji10 & "×" & moji0 & "×" & moji13
        End Select


        ' The / operator yields a Double that is converted back to Integer on assignment, and the
        ' loop guarantees it is whole. Example: 6*2/-4 = -3.
        kousuu3 = (kousuu0 * kousuu2) / kousuu1             '文字を除く解答

        ' kousuu3 cannot be 0 because all three factors are nonzero. The values ±1 become "-" and
        ' "" so the answer reads -y rather than -1y.
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-"
            Case 1
                moji5 = ""
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select

        ' The answer keeps only moji3 with the ~ marker, because moji2 appears once in the
        ' dividend and once in the divisor.
        mkota0 = moji5 & moji3 & "~"
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Same scheme as Siki59 with different letters on each factor. The divisor moji1 carries both
    ''' letters, the dividend carries both with the ~ marker, and kousuu2 multiplies moji2 alone.
    ''' </summary>
    Sub Siki60()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            ' The exactness test is the same as in Siki59 because kousuu1 is still the divisor, so
            ' kousuu3 at the end is whole.
            If kousuu0 * kousuu2 Mod kousuu1 = 0 And Math.Abs(kousuu0 * kousuu2 / kousuu1) < 100 Then '分母がkousuu1の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop


        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & moji3 & "~)"
            Case -1
                moji0 = "(-" & moji2 & moji3 & "~)"
            Case 1
                moji0 = moji2 & moji3 & "~"
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & moji3 & "~"
        End Select

        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji2 & moji3 & ")"
            Case -1
                moji1 = "(-" & moji2 & moji3 & ")"
            Case 1
                moji1 = moji2 & moji3
            Case Is > 1
                moji1 = kousuu1.ToString & moji2 & moji3
        End Select

        ' The reciprocal is built from kousuu1 and both letters to match moji1. A magnitude of 1
        ' drops the number, so -1 gives Í-#1/xy#Ì.
        Select Case kousuu1
            Case Is < -1
                moji13 = "Í" & "-#1/" & (-1 * kousuu1).ToString & moji2 & moji3 & "#" & "Ì"
            Case -1
                moji13 = "Í" & "-#1/" & moji2 & moji3 & "#" & "Ì"
            Case 1
                moji13 = "#1/" & moji2 & moji3 & "#"
            Case Is > 1
                moji13 = "#1/" & kousuu1.ToString & moji2 & moji3 & "#"
        End Select

        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji2 & ")"
            Case -1
                moji10 = "(-" & moji2 & ")"
            Case 1
                moji10 = moji2
            Case Is > 1
                moji10 = kousuu2.ToString & moji2
        End Select

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji1 & "×" & moji10
                stkota0 = moji0 & "×" & moji13 & "×" & moji10
            Case 1
                monst0 = moji0 & "×" & moji10 & "÷" & moji1
                stkota0 = moji0 & "×" & moji10 & "×" & moji13
            Case 2
                monst0 = moji10 & "÷" & moji1 & "×" & moji0
                stkota0 = moji10 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji10 & "×" & moji0 & "÷" & moji1
                stkota0 = moji10 & "×" & moji0 & "×" & moji13
        End Select

        ' Example: kousuu0 = -3, kousuu2 = 6, kousuu1 = 9 passes the loop (-18 Mod 9 = 0) and
        ' gives kousuu3 = -2.
        kousuu3 = (kousuu0 * kousuu2) / kousuu1             '文字を除く解答
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-"
            Case 1
                moji5 = ""
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select

        ' moji5 directly precedes both letters, so kousuu3 = -2 with x and y gives the answer
        ' -2xy^.
        mkota0 = moji5 & moji2 & moji3 & "^"
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Unlike Siki59, Siki60 and Siki62, kousuu2 is the divisor here and kousuu1 is a multiplier.
    ''' The exactness test, the reciprocal and the answer therefore all divide by kousuu2.
    ''' </summary>
    Sub Siki61()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""

        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            ' Tests (kousuu0*kousuu1) Mod kousuu2. If a different coefficient is made the divisor,
            ' moji13 and kousuu3 must change to match.
            If kousuu0 * kousuu1 Mod kousuu2 = 0 And Math.Abs(kousuu0 * kousuu1 / kousuu2) < 100 Then '分母がkousuu2の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop

        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & "^" & moji3 & ")"
            Case -1
                moji0 = "(-" & moji2 & "^" & moji3 & ")"
            Case 1
                moji0 = moji2 & "^" & moji3
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & "^" & moji3
        End Select

        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji3 & ")"
            Case -1
                moji1 = "(-" & moji3 & ")"
            Case 1
                moji1 = moji3
            Case Is > 1
                moji1 = kousuu1.ToString & moji3
        End Select

        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji2 & moji3 & ")"
            Case -1
                moji10 = "(-" & moji2 & moji3 & ")"
            Case 1
                moji10 = moji2 & moji3
            Case Is > 1
                moji10 = kousuu2.ToString & moji2 & moji3
        End Select


        ' Reciprocal of moji10, built from kousuu2 and both letters, with the same sign and
        ' magnitude rules as in the other methods.
        Select Case kousuu2
            Case Is < -1
                moji13 = "Í" & "-#1/" & (-1 * kousuu2).ToString & moji2 & moji3 & "#" & "Ì"
            Case -1
                moji13 = "Í" & "-#1/" & moji2 & moji3 & "#" & "Ì"
            Case 1
                moji13 = "#1/" & moji2 & moji3 & "#"
            Case Is > 1
                moji13 = "#1/" & kousuu2.ToString & moji2 & moji3 & "#"
        End Select

        ' moji10 is the divisor here, so stkota0 puts moji13 wherever moji10 follows ÷ in monst0.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji10 & "×" & moji1
                stkota0 = moji0 & "×" & moji13 & "×" & moji1
            Case 1
                monst0 = moji0 & "×" & moji1 & "÷" & moji10
                stkota0 = moji0 & "×" & moji1 & "×" & moji13
            Case 2
                monst0 = moji1 & "÷" & moji10 & "×" & moji0
                stkota0 = moji1 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji1 & "×" & moji0 & "÷" & moji10
                stkota0 = moji1 & "×" & moji0 & "×" & moji13
        End Select
        ' Example: kousuu0 = 4, kousuu1 = -3, kousuu2 = -6 gives -12 Mod -6 = 0 and kousuu3 = 2,
        ' so the answer is 2xy.
        kousuu3 = (kousuu0 * kousuu1) / kousuu2             '文字を除く解答
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-"
            Case 1
                moji5 = ""
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select
        ' In this problem type no marker follows the letters in the answer.
        mkota0 = moji5 & moji2 & moji3
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' The arithmetic is the same as in Siki59, with kousuu1 dividing kousuu0*kousuu2. Only the
    ''' dividend text and the answer's letter part differ: moji0 carries both letters with no
    ''' marker.
    ''' </summary>
    Sub Siki62()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            If kousuu0 * kousuu2 Mod kousuu1 = 0 And Math.Abs(kousuu0 * kousuu2 / kousuu1) < 100 Then '分母がkousuu1の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop


        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & moji3 & ")"
            Case -1
                moji0 = "(-" & moji2 & moji3 & ")"
            Case 1
                moji0 = moji2 & moji3
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & moji3
        End Select

        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji2 & ")"
            Case -1
                moji1 = "(-" & moji2 & ")"
            Case 1
                moji1 = moji2
            Case Is > 1
                moji1 = kousuu1.ToString & moji2
        End Select

        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji3 & ")"
            Case -1
                moji10 = "(-" & moji3 & ")"
            Case 1
                moji10 = moji3
            Case Is > 1
                moji10 = kousuu2.ToString & moji3
        End Select

        Select Case kousuu1
            Case Is < -1
                moji13 = "Í" & "-#1/" & (-1 * kousuu1).ToString & moji2 & "#" & "Ì"
            Case -1
                moji13 = "Í" & "-#1/" & moji2 & "#" & "Ì"
            Case 1
                moji13 = "#1/" & moji2 & "#"
            Case Is > 1
                moji13 = "#1/" & kousuu1.ToString & moji2 & "#"
        End Select

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji1 & "×" & moji10
                stkota0 = moji0 & "×" & moji13 & "×" & moji10
            Case 1
                monst0 = moji0 & "×" & moji10 & "÷" & moji1
                stkota0 = moji0 & "×" & moji10 & "×" & moji13
            Case 2
                monst0 = moji10 & "÷" & moji1 & "×" & moji0
                stkota0 = moji10 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji10 & "×" & moji0 & "÷" & moji1
                stkota0 = moji10 & "×" & moji0 & "×" & moji13
        End Select

        kousuu3 = (kousuu0 * kousuu2) / kousuu1             '文字を除く解答
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-"
            Case 1
                moji5 = ""
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select

        ' The answer is moji5 followed by moji3 and the ^ marker. For example, kousuu3 = -1 gives
        ' -y^.
        mkota0 = moji5 & moji3 & "^"
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' The divisor is the bracketed term (kousuu1 moji2)^. The exactness test, the reciprocal and
    ''' the answer all divide by kousuu1*kousuu1 rather than by kousuu1.
    ''' </summary>
    Sub Siki63()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            ' Both the Mod and the bound use kousuu1*kousuu1, which is one of 1, 4, 9 up to 81.
            ' Example: kousuu0 = -8, kousuu2 = 2, kousuu1 = -2 gives -16 Mod 4 = 0, so the draw is
            ' accepted.
            If kousuu0 * kousuu2 Mod (kousuu1 * kousuu1) = 0 And Math.Abs(kousuu0 * kousuu2 / kousuu1 / kousuu1) < 100 Then '分母がkousuu1の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop

        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & "^" & moji3 & ")"
            Case -1
                moji0 = "(-" & moji2 & "^" & moji3 & ")"
            Case 1
                moji0 = moji2 & "^" & moji3
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & "^" & moji3
        End Select


        ' Unlike the earlier methods, a positive coefficient above 1 is also bracketed here. Only
        ' kousuu1 = 1 leaves the bracket off.
        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji2 & ")^"
            Case -1
                moji1 = "(-" & moji2 & ")^"
            Case 1
                moji1 = moji2 & "^"
            Case Is > 1
                moji1 = "(" & kousuu1.ToString & moji2 & ")^"
        End Select

        ' kousuu1*kousuu1 is positive whatever the sign of kousuu1, so no minus and no Í...Ì
        ' wrapper are needed. A square of 1 is left out, giving #1/x^#.
        If Math.Abs(kousuu1) = 1 Then '-1か1なら
            moji13 = "#1/" & moji2 & "^#"
        Else
            moji13 = "#1/" & (kousuu1 * kousuu1).ToString & moji2 & "^#"
        End If


        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji3 & ")"
            Case -1
                moji10 = "(-" & moji3 & ")"
            Case 1
                moji10 = moji3
            Case Is > 1
                moji10 = kousuu2.ToString & moji3
        End Select


        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji1 & "×" & moji10
                stkota0 = moji0 & "×" & moji13 & "×" & moji10
            Case 1
                monst0 = moji0 & "×" & moji10 & "÷" & moji1
                stkota0 = moji0 & "×" & moji10 & "×" & moji13
            Case 2
                monst0 = moji10 & "÷" & moji1 & "×" & moji0
                stkota0 = moji10 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji10 & "×" & moji0 & "÷" & moji1
                stkota0 = moji10 & "×" & moji0 & "×" & moji13
        End Select
        ' The divisions run left to right, so this equals dividing by the square. With -8, 2 and
        ' -2 it computes -16/-2/-2 = -4.
        kousuu3 = (kousuu0 * kousuu2) / kousuu1 / kousuu1           '文字を除く解答
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-"
            Case 1
                moji5 = ""
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select
        ' The answer keeps moji3 and the ^ marker, so -4 with y gives -4y^.
        mkota0 = moji5 & moji3 & "^"
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Like Siki63, but the squared divisor holds both letters, (kousuu1 moji2 moji3)^, and the
    ''' answer is a bare number with no letters.
    ''' </summary>
    Sub Siki64()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select

        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu2
                kousuu2 *= -1
            End If
            If kousuu0 * kousuu2 Mod (kousuu1 * kousuu1) = 0 And Math.Abs(kousuu0 * kousuu2 / kousuu1 / kousuu1) < 100 Then '分母がkousuu1の倍数か　、　Math.Abs()はカッコ内を取り出す
                Exit Do
            End If
        Loop


        Select Case kousuu0
            Case Is < -1
                moji0 = "(" & kousuu0.ToString & moji2 & "^" & moji3 & ")"
            Case -1
                moji0 = "(-" & moji2 & "^" & moji3 & ")"
            Case 1
                moji0 = moji2 & "^" & moji3
            Case Is > 1
                moji0 = kousuu0.ToString & moji2 & "^" & moji3
        End Select


        ' Every case is bracketed, including kousuu1 = 1, so the ^ marker applies to the whole
        ' term.
        Select Case kousuu1
            Case Is < -1
                moji1 = "(" & kousuu1.ToString & moji2 & moji3 & ")^"
            Case -1
                moji1 = "(-" & moji2 & moji3 & ")^"
            Case 1
                moji1 = "(" & moji2 & moji3 & ")^"
            Case Is > 1
                moji1 = "(" & kousuu1.ToString & moji2 & moji3 & ")^"
        End Select

        ' The squared coefficient needs no sign, and both letters carry the ^ marker inside the
        ' reciprocal. For example, kousuu1 = 3 gives #1/9x^y^#.
        If Math.Abs(kousuu1) = 1 Then '-1か1なら
            moji13 = "#1/" & moji2 & "^" & moji3 & "^#"
        Else
            moji13 = "#1/" & (kousuu1 * kousuu1).ToString & moji2 & "^" & moji3 & "^#"
        End If

        Select Case kousuu2
            Case Is < -1
                moji10 = "(" & kousuu2.ToString & moji3 & ")"
            Case -1
                moji10 = "(-" & moji3 & ")"
            Case 1
                moji10 = moji3
            Case Is > 1
                moji10 = kousuu2.ToString & moji3
        End Select

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = moji0 & "÷" & moji1 & "×" & moji10
                stkota0 = moji0 & "×" & moji13 & "×" & moji10
            Case 1
                monst0 = moji0 & "×" & moji10 & "÷" & moji1
                stkota0 = moji0 & "×" & moji10 & "×" & moji13
            Case 2
                monst0 = moji10 & "÷" & moji1 & "×" & moji0
                stkota0 = moji10 & "×" & moji13 & "×" & moji0
            Case 3
                monst0 = moji10 & "×" & moji0 & "÷" & moji1
                stkota0 = moji10 & "×" & moji0 & "×" & moji13
        End Select

        kousuu3 = (kousuu0 * kousuu2) / kousuu1 / kousuu1             '文字を除く解答

        ' No letters follow the answer, so ±1 are written out as -1 and 1 instead of becoming a
        ' sign or nothing as in the other methods.
        Select Case kousuu3
            Case Is < -1
                moji5 = kousuu3.ToString
            Case -1
                moji5 = "-1"
            Case 1
                moji5 = "1"
            Case Is > 1
                moji5 = kousuu3.ToString
        End Select

        ' mkota0 holds only the number. Example: kousuu0 = 9, kousuu2 = -4, kousuu1 = 3 gives -36
        ' Mod 9 = 0 and -36/3/3 = -4, so the answer is -4.
        mkota0 = moji5
        stkota1 = mkota0
        stkota2 = ""

    End Sub


    ''' <summary>
    ''' Each factor has a fractional coefficient: kousuu0/kousuu3, kousuu1/kousuu4 and
    ''' kousuu2/kousuu5, the last being the divisor. The denominators are drawn from 1 to 9 and
    ''' never negated, while the numerators may be negative.
    ''' </summary>
    Sub Siki65()

        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim kousuu0 As Integer
        Dim kousuu1 As Integer
        Dim kousuu2 As Integer
        Dim kousuu3 As Integer
        Dim kousuu4 As Integer
        Dim kousuu5 As Integer
        Dim kousuu6 As Integer
        Dim kousuu7 As Integer
        Dim kousuu8 As Integer
        Dim kousuu9 As Integer
        Dim kousuu10 As Integer
        Dim moji0 As String = ""
        Dim moji1 As String = ""
        Dim moji2 As String = ""
        Dim moji3, moji4 As String
        Dim moji5 As String = ""

        moji3 = ""
        moji4 = ""
        Dim moji10 As String = ""
        Dim moji11 As String = ""
        Dim moji12 As String = ""
        Dim moji13 As String = ""
        Dim moji20 As String = ""
        Dim moji21 As String = ""
        Dim moji22 As String = ""


        Select Case rnd.Next(0, 10) '1/2の確率で 0=x,y,z  1=a,b,cの文字にする
            Case 0 To 4
                moji2 = "x"
                moji3 = "y"
                moji4 = "z"
            Case 5 To 9
                moji2 = "a"
                moji3 = "b"
                moji4 = "c"
        End Select


        Do
            kousuu0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu0 *= -1
            End If
            kousuu3 = rnd.Next(1, 10)
            kousuu1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then 'kousuu1
                kousuu1 *= -1
            End If
            kousuu4 = rnd.Next(1, 10)
            kousuu2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then '1/2の確率で出題する数を正数にする、負数にする
                kousuu2 *= -1
            End If
            kousuu5 = rnd.Next(1, 10)

            ' Dividing by kousuu2/kousuu5 multiplies by kousuu5/kousuu2, so the answer is
            ' (kousuu0*kousuu1*kousuu5)/(kousuu3*kousuu4*kousuu2).
            kousuu6 = kousuu0 * kousuu1 * kousuu5
            kousuu7 = kousuu3 * kousuu4 * kousuu2

            ' Finds the greatest common divisor by brute force: kousuu8 ends as the largest value
            ' up to 1000 that divides both. Neither product exceeds 729 in size, so the search
            ' covers every draw.
            kousuu8 = 1     '約分して数を少くする
            For kousuu9 = 1 To 1000
                If kousuu6 Mod kousuu9 = 0 And kousuu7 Mod kousuu9 = 0 Then
                    kousuu8 = kousuu9
                End If
            Next kousuu9
            ' /= divides as a Double and stores the result back into the Integer. The quotient is
            ' whole because kousuu8 divides both values.
            kousuu6 /= kousuu8
            kousuu7 /= kousuu8


            ' Redraws all six numbers unless the reduced numerator and denominator are both below
            ' 100 in size. Example: -48 and -108 reduce by 12 to -4 and -9 and pass.
            If Math.Abs(kousuu6) < 100 And Math.Abs(kousuu7) < 100 Then
                Exit Do
            End If
        Loop


        ' The loop's reduced values are dropped here. Each factor's own fraction is then reduced,
        ' with the search running only to 10 because its parts lie within ±9.
        kousuu6 = kousuu0
        kousuu7 = kousuu3

        kousuu8 = 1             '約分して数を少くする
        For kousuu9 = 1 To 10
            If kousuu6 Mod kousuu9 = 0 And kousuu7 Mod kousuu9 = 0 Then
                kousuu8 = kousuu9
            End If
        Next kousuu9

        kousuu0 = kousuu6 / kousuu8
        kousuu3 = kousuu7 / kousuu8


        ' A denominator of 1 prints a plain coefficient. This term is not bracketed when negative,
        ' because moji0 comes first in both orders below.
        If kousuu3 = 1 Then
            Select Case kousuu0
                Case Is < -1
                    moji0 = kousuu0.ToString & moji2 & moji3
                Case -1
                    moji0 = "-" & moji2 & moji3
                Case 1
                    moji0 = moji2 & moji3
                Case Is > 1
                    moji0 = kousuu0.ToString & moji2 & moji3
            End Select
        Else
            ' Otherwise the #numerator/denominator# form holds the magnitude, and a negative value
            ' is wrapped as Í-...Ì. For example, -4/6 reduces to -2/3 and gives Í-#2/3#xyÌ.
            If kousuu0 < 0 Then
                moji0 = "Í-#" & Math.Abs(kousuu0).ToString & "/" & kousuu3.ToString & "#" & moji2 & moji3 & "Ì"
            Else
                moji0 = "#" & Math.Abs(kousuu0).ToString & "/" & kousuu3.ToString & "#" & moji2 & moji3
            End If
        End If

        kousuu6 = kousuu1
        kousuu7 = kousuu4
        kousuu8 = 1             '約分して数を少くする
        For kousuu9 = 1 To 10
            If kousuu6 Mod kousuu9 = 0 And kousuu7 Mod kousuu9 = 0 Then
                kousuu8 = kousuu9
            End If
        Next kousuu9
        kousuu1 = kousuu6 / kousuu8
        kousuu4 = kousuu7 / kousuu8


        ' The second factor is bracketed when it is whole and negative, because it always follows
        ' × or ÷.
        If kousuu4 = 1 Then
            Select Case kousuu1
                Case Is < -1
                    moji1 = "(" & kousuu1.ToString & moji3 & ")"
                Case -1
                    moji1 = "(-" & moji3 & ")"
                Case 1
                    moji1 = moji3
                Case Is > 1
                    moji1 = kousuu1.ToString & moji3
            End Select
        Else
            If kousuu1 < 0 Then
                moji1 = "Í-#" & Math.Abs(kousuu1).ToString & "/" & kousuu4.ToString & "#" & moji3 & "Ì"
            Else
                moji1 = "#" & Math.Abs(kousuu1).ToString & "/" & kousuu4.ToString & "#" & moji3
            End If
        End If


        kousuu6 = kousuu2
        kousuu7 = kousuu5
        kousuu8 = 1             '約分して数を少くする
        For kousuu9 = 1 To 10
            If kousuu6 Mod kousuu9 = 0 And kousuu7 Mod kousuu9 = 0 Then
                kousuu8 = kousuu9
            End If
        Next kousuu9
        kousuu2 = kousuu6 / kousuu8
        kousuu5 = kousuu7 / kousuu8


        ' The divisor text follows the same rules, with moji3 and the ^ marker inside any wrapper.
        If kousuu5 = 1 Then
            Select Case kousuu2
                Case Is < -1
                    moji10 = "(" & kousuu2.ToString & moji3 & "^)"
                Case -1
                    moji10 = "(-" & moji3 & "^)"
                Case 1
                    moji10 = moji3 & "^"
                Case Is > 1
                    moji10 = kousuu2.ToString & moji3 & "^"
            End Select
        Else
            If kousuu2 < 0 Then
                moji10 = "Í-#" & Math.Abs(kousuu2).ToString & "/" & kousuu5.ToString & "#" & moji3 & "^Ì"
            Else
                moji10 = "#" & Math.Abs(kousuu2).ToString & "/" & kousuu5.ToString & "#" & moji3 & "^"
            End If
        End If


        ' Reciprocal for stkota0: kousuu5 moves to the top and the magnitude of kousuu2 to the
        ' bottom, and a bottom of 1 is left out. For example, -1/2 becomes Í-#2/y^#Ì.
        If kousuu5 = 1 Then

            Select Case kousuu2
                Case Is < -1
                    moji12 = "Í" & "-#1/" & (-1 * kousuu2).ToString & moji3 & "^#" & "Ì"
                Case -1
                    moji12 = "Í" & "-#1/" & moji3 & "^#" & "Ì"
                Case 1
                    moji12 = "#1/" & moji3 & "^#"
                Case Is > 1
                    moji12 = "#1/" & kousuu2.ToString & moji3 & "^#"
            End Select

        Else
            If kousuu2 < 0 Then
                moji12 = "Í-#" & kousuu5.ToString & "/" & Math.Abs(kousuu2).ToString & moji3 & "^#Ì"
                ' When the magnitude of kousuu2 is 1, the string is rebuilt without the 1,
                ' replacing the one just assigned.
                If Math.Abs(kousuu2) = 1 Then
                    moji12 = "Í-#" & kousuu5.ToString & "/" & moji3 & "^#Ì"
                End If
            Else
                moji12 = "#" & kousuu5.ToString & "/" & Math.Abs(kousuu2).ToString & moji3 & "^#"
                If Math.Abs(kousuu2) = 1 Then
                    moji12 = "#" & kousuu5.ToString & "/" & moji3 & "^#"
                End If
            End If
        End If


        ' There are only two orders here, and moji0 always leads. stkota0 again swaps the divisor
        ' moji10 for moji12.
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = moji0 & "×" & moji1 & "÷" & moji10
                stkota0 = moji0 & "×" & moji1 & "×" & moji12
            Case 1
                monst0 = moji0 & "÷" & moji10 & "×" & moji1
                stkota0 = moji0 & "×" & moji12 & "×" & moji1
        End Select

        ' Recomputes the answer from the reduced factor fractions. The loop's bound still holds,
        ' because reducing each part does not change the overall fraction.
        kousuu6 = kousuu0 * kousuu1 * kousuu5
        kousuu7 = kousuu4 * kousuu3 * kousuu2
        ' Moves the sign into the numerator so the denominator is positive, since the formatting
        ' below reads the sign only from kousuu3. Example: -4 over -9 becomes 4 over 9.
        If kousuu7 < 0 Then
            kousuu6 = -1 * kousuu6
            kousuu7 = -1 * kousuu7
        End If


        ' Final reduction with the same search. kousuu3 and kousuu4 are then reused to hold the
        ' answer's numerator and denominator.
        kousuu8 = 1             '約分して数を少くする
        For kousuu9 = 1 To 1000
            If kousuu6 Mod kousuu9 = 0 And kousuu7 Mod kousuu9 = 0 Then
                kousuu8 = kousuu9
            End If
        Next kousuu9
        kousuu6 /= kousuu8
        kousuu7 /= kousuu8

        kousuu3 = kousuu6
        kousuu4 = kousuu7


        ' Whole answers follow the ±1 rule used elsewhere. Fractions use #n/d# with any minus
        ' placed outside the markers and no Í...Ì wrapper.
        If kousuu4 = 1 Then
            Select Case kousuu3   '文字を除く解答
                Case Is < -1
                    moji5 = kousuu3.ToString
                Case -1
                    moji5 = "-"
                Case 1
                    moji5 = ""
                Case Is > 1
                    moji5 = kousuu3.ToString
            End Select
        Else
            If kousuu3 < 0 Then
                moji5 = "-#" & Math.Abs(kousuu3).ToString & "/" & kousuu4.ToString & "#"
            Else
                moji5 = "#" & Math.Abs(kousuu3).ToString & "/" & kousuu4.ToString & "#"
            End If
        End If

        ' Only moji2 remains in the answer, so 4/9 with x gives #4/9#x.
        mkota0 = moji5 & moji2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

End Class
