' Generates ten random systems of two linear equations in x and y with coefficients in tenths, and
' solves each one exactly by Cramer's rule. For each problem it stores the equation text, its
' answer and two elimination walkthroughs in the shared arrays monst, mkota and stkota. The
' coefficients are redrawn until the determinant is nonzero and the reduced solution stays small.
' The same a–f values are then scaled to whole-number equations for the worked steps. After all
' ten are built, problems 1 to 6 are drawn in two columns, with solutions added when RadioButton5
' is checked, and the finished image goes to PictureBox1.
Imports System.Math
Partial Public Class Form91
    Inherits Form

    ''' <summary>
    ''' Fills monst(0..10), mkota(1..10) and stkota(1..30) before drawing. For problem n, stkota
    ''' holds the x-elimination at n, the y-elimination at n+10 and the whole-number equations at
    ''' n+20.
    ''' </summary>
    Sub Mon2()

        syoki()

        miti(1) = 7

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' monst(0) holds the instruction line, which is drawn as the heading; indexes 1 to 10 hold
        ' the problems.
        monst(0) = "次の連立方程式を解きなさい。"

        Dim i, j, k, l As Integer
        Dim a, b, c, d, e, f, bunsi, bunsi2, bunsi3, bunsi4 As Integer
        Dim kota As String
        Dim kota2 As String
        Dim mon1awa1kai As String
        Dim mon2awa1kai As String
        Dim moji As String
        Dim ichi As Integer

        Dim monnum As Integer

        ' Each pass builds one problem, and the per-problem strings are reset below so nothing
        ' carries over from the previous pass.
        For monnum = 1 To 10

            Dim mon1 As String
            Dim mon2 As String
            Dim kotax As String
            Dim kotay As String
            Dim mon1kai As String
            Dim mon2kai As String
            Dim montati As String
            Dim montati2 As String
            Dim montati3 As String
            Dim montati4 As String
            Dim montati1kai As String
            Dim montati2kai As String
            Dim mon1awa As String
            Dim mon1awa2 As String
            Dim mon2awa As String
            Dim mon2awa2 As String

            Dim keisan As String
            Dim neko As String
            Dim syouhitu As Integer

            mon1kai = ""
            mon2kai = ""
            montati1kai = ""
            montati2kai = ""
            mon1awa1kai = ""
            mon2awa1kai = ""
            montati = ""
            montati2 = ""
            montati3 = ""
            montati4 = ""

            mon1awa = ""
            mon1awa2 = ""
            mon2awa = ""
            mon2awa2 = ""
            kota = ""
            kota2 = ""
            kotax = ""
            kotay = ""

            keisan = ""
            neko = ""

            mon1 = "x"
            mon2 = "y"

            ' Redraws all six numbers until the system has a unique solution whose reduced
            ' numerators are below 20 in magnitude and whose denominators are below 21, which
            ' keeps the answers readable.
            Do

                Do
                    ' Next(1, 21) yields 1 to 20, and the loop rejects 11, 13, 17 and 19, leaving
                    ' 16 magnitudes; the coin flip below makes the sign negative half the time.
                    a = rnd.Next(1, 21)
                Loop Until a <> 11 And a <> 13 And a <> 17 And a <> 19
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If

                Do
                    b = rnd.Next(1, 21)
                Loop Until b <> 11 And b <> 13 And b <> 17 And b <> 19
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If

                Do
                    c = rnd.Next(1, 21)
                Loop Until c <> 11 And c <> 13 And c <> 17 And c <> 19
                If rnd.Next(0, 2) < 1 Then
                    c = -1 * c
                End If

                Do
                    d = rnd.Next(1, 21)
                Loop Until d <> 11 And d <> 13 And d <> 17 And d <> 19
                If rnd.Next(0, 2) < 1 Then
                    d = -1 * d
                End If

                Do
                    ' e is a nonzero multiple of 10 from -90 to 90, so e/10 is a whole-number
                    ' right side; f may be 0.
                    e = (rnd.Next(1, 20) - 10) * 10
                Loop While e = 0

                f = (rnd.Next(1, 20) - 10) * 10


                ' The system is a·x + b·y = e and d·x + c·y = f, which is both sides of the
                ' displayed equations times ten, so x = (ec - bf)/(ac - bd). For a=2, b=3, c=4,
                ' d=1, e=10, f=20 this gives -20/5.
                bunsi = e * c - b * f
                bunsi2 = a * c - b * d
                ' Moving the sign onto the numerator keeps the denominator positive, which the
                ' divisor loop below needs as its upper bound. A zero determinant leaves that loop
                ' empty and is then rejected by the outer Until.
                If bunsi2 < 0 Then
                    bunsi2 = -1 * bunsi2
                    bunsi = -1 * bunsi
                End If

                ' Takes the largest common divisor, trying divisors up to the denominator, so the
                ' fraction is in lowest terms (220/44 gives 5, where divisors only up to 20 left
                ' 10/2).
                syouhitu = 1
                For kari As Integer = 1 To bunsi2
                    If bunsi Mod kari = 0 And bunsi2 Mod kari = 0 Then
                        syouhitu = kari
                    End If
                Next

                ' The division is exact because syouhitu divides both values, so assigning the
                ' result back to Integer loses nothing; -20/5 becomes -4/1.
                bunsi = bunsi / syouhitu
                bunsi2 = bunsi2 / syouhitu

                ' The second pass then finds nothing more to take out.
                syouhitu = 1
                For kari As Integer = 1 To 20
                    If bunsi Mod kari = 0 And bunsi2 Mod kari = 0 Then
                        syouhitu = kari
                    End If
                Next

                bunsi = bunsi / syouhitu
                bunsi2 = bunsi2 / syouhitu

                ' A denominator of 1 prints a plain integer ("x=-4"). Otherwise the fraction is
                ' written between # marks with any minus sign in front, so -6/4 reduced becomes
                ' "x=-#3/2#". kotax holds the same value without the "x=".
                If bunsi2 = 1 Then
                    kota = "x=" & bunsi.ToString
                    kotax = bunsi.ToString
                Else
                    If bunsi < 0 Then
                        kota = "x=-" & "#" & Math.Abs(bunsi).ToString & "/" & bunsi2.ToString & "#"
                        kotax = "-" & "#" & Math.Abs(bunsi).ToString & "/" & bunsi2.ToString & "#"
                    Else
                        kota = "x=" & "#" & Math.Abs(bunsi).ToString & "/" & bunsi2.ToString & "#"
                        kotax = "#" & Math.Abs(bunsi).ToString & "/" & bunsi2.ToString & "#"
                    End If
                End If

                ' y = (ed - af)/(bd - ac), the same Cramer quotient with numerator and denominator
                ' both negated. In the example it is -30/-5, which the sign step turns into 30/5
                ' and the reduction into 6; check: 0.2·(-4)+0.3·6 = 1.
                bunsi3 = e * d - a * f
                bunsi4 = b * d - a * c
                If bunsi4 < 0 Then
                    bunsi4 = -1 * bunsi4
                    bunsi3 = -1 * bunsi3
                End If

                syouhitu = 1
                For kari As Integer = 1 To bunsi4
                    If bunsi3 Mod kari = 0 And bunsi4 Mod kari = 0 Then
                        syouhitu = kari
                    End If
                Next

                bunsi3 = bunsi3 / syouhitu
                bunsi4 = bunsi4 / syouhitu

                syouhitu = 1
                For kari As Integer = 1 To 20
                    If bunsi3 Mod kari = 0 And bunsi4 Mod kari = 0 Then
                        syouhitu = kari
                    End If
                Next

                bunsi3 = bunsi3 / syouhitu
                bunsi4 = bunsi4 / syouhitu

                If bunsi4 = 1 Then
                    kota2 = "y=" & bunsi3.ToString
                    kotay = bunsi3.ToString
                Else
                    If bunsi3 < 0 Then
                        kota2 = "y=-" & "#" & Math.Abs(bunsi3).ToString & "/" & bunsi4.ToString & "#"
                        kotay = "-" & "#" & Math.Abs(bunsi3).ToString & "/" & bunsi4.ToString & "#"
                    Else
                        kota2 = "y=" & "#" & Math.Abs(bunsi3).ToString & "/" & bunsi4.ToString & "#"
                        kotay = "#" & Math.Abs(bunsi3).ToString & "/" & bunsi4.ToString & "#"
                    End If
                End If

            Loop Until a * c <> b * d And bunsi2 < 21 And bunsi4 < 21 And Math.Abs(bunsi) < 20 And Math.Abs(bunsi3) < 20

            ' a/10 is a Double, so coefficients print as decimals ("0.3x", "-1.5x"). Only a = ±10
            ' gives ±1, which is shown as just "x" or "-x".
            mon1kai = (a / 10).ToString & mon1
            If a / 10 = 1 Then
                mon1kai = mon1
            End If
            If a / 10 = -1 Then
                mon1kai = "-" & mon1
            End If
            ' Positive y-terms get a "+" so the pieces concatenate into a readable equation, while
            ' negative ones already carry "-". For a=-3, b=15, e=40 the first equation reads
            ' "-0.3x+1.5y=4".
            montati1kai = (b / 10).ToString & mon2
            If b > 0 Then
                montati1kai = "+" & montati1kai
            End If
            If b / 10 = 1 Then
                montati1kai = "+" & mon2
            End If
            If b / 10 = -1 Then
                montati1kai = "-" & mon2
            End If
            mon2kai = (d / 10).ToString & mon1
            If d / 10 = 1 Then
                mon2kai = mon1
            End If
            If d / 10 = -1 Then
                mon2kai = "-" & mon1
            End If
            montati2kai = (c / 10).ToString & mon2
            If c > 0 Then
                montati2kai = "+" & montati2kai
            End If
            If c / 10 = 1 Then
                montati2kai = "+" & mon2
            End If
            If c / 10 = -1 Then
                montati2kai = "-" & mon2
            End If
            montati = (e / 10).ToString
            montati2 = (f / 10).ToString
            mon1awa1kai = mon1kai & montati1kai & "=" & montati
            mon2awa1kai = mon2kai & montati2kai & "=" & montati2
            ' The two equations, and below them the two answers, are joined with a backslash,
            ' which the drawing loop splits on.
            monst(monnum) = mon1awa1kai & "\" & mon2awa1kai
            mkota(monnum) = kota & "\" & kota2


            ''''''筆算用

            syouhitu = 1
            ' Dividing a·x+b·y=e by the largest divisor up to 20 common to a, b and e gives the
            ' whole-number equation used for the worked steps. Since a and b are at most 20 in
            ' size, that divisor is their full common factor with e. For a=-4, b=6, e=20 it is 2,
            ' giving -2x+3y=10.
            For kari As Integer = 1 To 20
                If a Mod kari = 0 And b Mod kari = 0 And e Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            a = a / syouhitu
            b = b / syouhitu
            e = e / syouhitu


            syouhitu = 1
            For kari As Integer = 1 To 20
                If a Mod kari = 0 And b Mod kari = 0 And e Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            a = a / syouhitu
            b = b / syouhitu
            e = e / syouhitu
            syouhitu = 1
            For kari As Integer = 1 To 20
                If a Mod kari = 0 And b Mod kari = 0 And e Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            a = a / syouhitu
            b = b / syouhitu
            e = e / syouhitu

            ' The second equation d·x+c·y=f is reduced the same way. f may be 0, which every
            ' divisor divides, so in that case only d and c decide the divisor.
            syouhitu = 1
            For kari As Integer = 1 To 20
                If d Mod kari = 0 And c Mod kari = 0 And f Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            d = d / syouhitu
            c = c / syouhitu
            f = f / syouhitu
            syouhitu = 1
            For kari As Integer = 1 To 20
                If d Mod kari = 0 And c Mod kari = 0 And f Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            d = d / syouhitu
            c = c / syouhitu
            f = f / syouhitu

            syouhitu = 1
            For kari As Integer = 1 To 20
                If d Mod kari = 0 And c Mod kari = 0 And f Mod kari = 0 Then
                    syouhitu = kari
                End If
            Next

            d = d / syouhitu
            c = c / syouhitu
            f = f / syouhitu


            '''''''1行目目標

            i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)

            ' The first equation is multiplied by i, where i is Smallbai(|a|,|d|) divided by |a|.
            ' Each term is built as text, with a coefficient of 1 or -1 printed as just the
            ' variable. mon1awa holds the x-term, mon2awa the signed y-term and montati3 the right
            ' side.
            syouhitu = a * i
            If syouhitu < -1 Then
                mon1awa = a * i & mon1
            ElseIf syouhitu = -1 Then
                mon1awa = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon1awa = mon1
            ElseIf syouhitu > 1 Then
                mon1awa = a * i & mon1
            End If

            syouhitu = b * i
            If syouhitu < -1 Then
                mon2awa = b * i & mon2
            ElseIf syouhitu = -1 Then
                mon2awa = "-" & mon2
            ElseIf syouhitu = 1 Then
                mon2awa = "+" & mon2
            ElseIf syouhitu > 1 Then
                mon2awa = "+" & b * i & mon2
            End If
            montati3 = e * i


            '''1行目目標
            k = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

            ' The second equation is multiplied by k, which is Smallbai(|a|,|d|) divided by |d|,
            ' so d·k and a·i have the same size whenever that value is a multiple of both.
            syouhitu = d * k
            If syouhitu < -1 Then
                mon1awa2 = d * k & mon1
            ElseIf syouhitu = -1 Then
                mon1awa2 = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon1awa2 = mon1
            ElseIf syouhitu > 1 Then
                mon1awa2 = d * k & mon1
            End If

            syouhitu = c * k
            If syouhitu < -1 Then
                mon2awa2 = c * k & mon2
            ElseIf syouhitu = -1 Then
                mon2awa2 = "-" & mon2
            ElseIf syouhitu = 1 Then
                mon2awa2 = "+" & mon2
            ElseIf syouhitu > 1 Then
                mon2awa2 = "+" & c * k & mon2
            End If
            montati4 = f * k

            ' When a and d have the same sign the x-terms match and the equations are subtracted
            ' ("-)"); otherwise they are added ("+)"). For 2x+3y=10 with i=1 and 2x+8y=40 from
            ' k=2, subtraction gives 3-8 = -5 and 10-40 = -30, so the line reads "-5y=-30".
            If a * d > 0 Then
                keisan = "-)"
                syouhitu = i * b - k * c
                If syouhitu < -1 Then
                    neko = i * b - k * c & mon2
                ElseIf syouhitu = -1 Then
                    neko = "-" & mon2
                ElseIf syouhitu = 1 Then
                    neko = mon2
                ElseIf syouhitu > 1 Then
                    neko = i * b - k * c & mon2
                End If
                montati = e * i - f * k
            Else
                keisan = "+)"
                syouhitu = i * b + k * c
                If syouhitu < -1 Then
                    neko = i * b + k * c & mon2
                ElseIf syouhitu = -1 Then
                    neko = "-" & mon2
                ElseIf syouhitu = 1 Then
                    neko = mon2
                ElseIf syouhitu > 1 Then
                    neko = i * b + k * c & mon2
                End If
                montati = e * i + f * k
            End If

            ' Every term is padded to five characters so the x and y columns of the two scaled
            ' equations line up. The five leading spaces on neko put the lone y-term under the y
            ' column.
            mon1awa = mon1awa.PadLeft(5)
            mon2awa = mon2awa.PadLeft(5)
            mon1awa2 = mon1awa2.PadLeft(5)
            mon2awa2 = mon2awa2.PadLeft(5)
            neko = "     " & neko.PadLeft(5)
            ' The record holds the two scaled equations, the operator, the result after
            ' elimination and the y answer, separated by backslashes, and is stored at monnum.
            stkota(monnum) = mon1awa & mon2awa & "=" & montati3 & "\" & mon1awa2 & mon2awa2 & "=" & montati4 & "\" & keisan & "\" & neko & "=" & montati & "\" & kota2

            ''''2行目目標
            j = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)

            ' The same steps now eliminate y: j and l are Smallbai(|b|,|c|) divided by |b| and by
            ' |c|, and the remaining x-term gives the result.
            syouhitu = a * j
            If syouhitu < -1 Then
                mon1awa = a * j & mon1
            ElseIf syouhitu = -1 Then
                mon1awa = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon1awa = mon1
            ElseIf syouhitu > 1 Then
                mon1awa = a * j & mon1
            End If

            syouhitu = b * j
            If syouhitu < -1 Then
                mon2awa = b * j & mon2
            ElseIf syouhitu = -1 Then
                mon2awa = "-" & mon2
            ElseIf syouhitu = 1 Then
                mon2awa = "+" & mon2
            ElseIf syouhitu > 1 Then
                mon2awa = "+" & b * j & mon2
            End If
            montati3 = e * j


            '''2行目目標
            l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

            syouhitu = d * l
            If syouhitu < -1 Then
                mon1awa2 = d * l & mon1
            ElseIf syouhitu = -1 Then
                mon1awa2 = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon1awa2 = mon1
            ElseIf syouhitu > 1 Then
                mon1awa2 = d * l & mon1
            End If

            syouhitu = c * l
            If syouhitu < -1 Then
                mon2awa2 = c * l & mon2
            ElseIf syouhitu = -1 Then
                mon2awa2 = "-" & mon2
            ElseIf syouhitu = 1 Then
                mon2awa2 = "+" & mon2
            ElseIf syouhitu > 1 Then
                mon2awa2 = "+" & c * l & mon2
            End If
            montati4 = f * l


            ' Here the sign test is on b and c, the y coefficients, because those are the terms
            ' being cancelled.
            If b * c > 0 Then
                keisan = "-)"
                syouhitu = j * a - l * d
                If syouhitu < -1 Then
                    neko = j * a - l * d & mon1
                ElseIf syouhitu = -1 Then
                    neko = "-" & mon1
                ElseIf syouhitu = 1 Then
                    neko = mon1
                ElseIf syouhitu > 1 Then
                    neko = j * a - l * d & mon1
                End If
                montati = e * j - f * l

            Else
                keisan = "+)"
                syouhitu = j * a + l * d
                If syouhitu < -1 Then
                    neko = j * a + l * d & mon1
                ElseIf syouhitu = -1 Then
                    neko = "-" & mon1
                ElseIf syouhitu = 1 Then
                    neko = mon1
                ElseIf syouhitu > 1 Then
                    neko = j * a + l * d & mon1
                End If
                montati = e * j + f * l

            End If

            mon1awa = mon1awa.PadLeft(5)
            mon2awa = mon2awa.PadLeft(5)
            mon1awa2 = mon1awa2.PadLeft(5)
            mon2awa2 = mon2awa2.PadLeft(5)
            ' The trailing spaces keep the x-term in the first column. This record ends with the x
            ' answer and is stored ten slots further on.
            neko = neko.PadLeft(5) & "     "
            stkota(monnum + 10) = mon1awa & mon2awa & "=" & montati3 & "\" & mon1awa2 & mon2awa2 & "=" & montati4 & "\" & keisan & "\" & neko & "=" & montati & "\" & kota

            ' Rebuilds the two equations from the reduced whole-number coefficients, using the
            ' same rule for ±1 and for the leading "+", and stores them twenty slots on.
            syouhitu = a
            If syouhitu < -1 Then
                mon1kai = a.ToString & mon1
            ElseIf syouhitu = -1 Then
                mon1kai = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon1kai = mon1
            ElseIf syouhitu > 1 Then
                mon1kai = a.ToString & mon1
            End If

            syouhitu = b
            If syouhitu < -1 Then
                montati1kai = b.ToString & mon2
            ElseIf syouhitu = -1 Then
                montati1kai = "-" & mon2
            ElseIf syouhitu = 1 Then
                montati1kai = "+" & mon2
            ElseIf syouhitu > 1 Then
                montati1kai = "+" & b.ToString & mon2
            End If

            montati = e.ToString

            syouhitu = d
            If syouhitu < -1 Then
                mon2kai = d.ToString & mon1
            ElseIf syouhitu = -1 Then
                mon2kai = "-" & mon1
            ElseIf syouhitu = 1 Then
                mon2kai = mon1
            ElseIf syouhitu > 1 Then
                mon2kai = d.ToString & mon1
            End If

            syouhitu = c
            If syouhitu < -1 Then
                montati2kai = c.ToString & mon2
            ElseIf syouhitu = -1 Then
                montati2kai = "-" & mon2
            ElseIf syouhitu = 1 Then
                montati2kai = "+" & mon2
            ElseIf syouhitu > 1 Then
                montati2kai = "+" & c.ToString & mon2
            End If
            montati2 = f.ToString

            stkota(monnum + 20) = mon1kai & montati1kai & "=" & montati & "\" & mon2kai & montati2kai & "=" & montati2

        Next

        ' Only problems 1 to 6 are drawn here, although ten were built.
        Gyou2(0, 0, monst(0), 25)

        For num As Integer = 1 To 6

            ' Problems 4 to 6 shift 300 to the right and 510 up, so the label of problem 4 sits at
            ' y = 170·4 - 100 - 510 = 70, level with problem 1.
            If num < 4 Then
                a = 0
                b = 0
            Else
                a = 300
                b = -510
            End If
            moji = monst(num)

            ' Splits at the backslash added when the problem was built; the answer pair is split
            ' the same way below.
            ichi = moji.IndexOf("\")
            mon1awa1kai = moji.Substring(0, ichi)
            mon2awa1kai = moji.Substring(ichi + 1)

            moji = mkota(num)

            ichi = moji.IndexOf("\")
            kota = moji.Substring(0, ichi)
            kota2 = moji.Substring(ichi + 1)
            ' Each problem takes 170 units of height: the label at the top, the two equations 55
            ' apart, and the answers 110 below the first equation.
            Gyou2(0 + a, 170 * num - 100 + b, "(" & num.ToString & ")", 20)
            Gkakko(70 + a, 170 * num - 90 + b, 150)
            Gyou2(100 + a - 14, 170 * num - 100 + b, mon1awa1kai, 20)
            Gyou2(100 + a - 14, 170 * num - 100 + 55 + b, mon2awa1kai, 20)
            ' The answers are drawn only when RadioButton5 is checked.
            If RadioButton5.Checked = True Then
                Gyou2(100 + a, 170 * num - 100 + 110 + b, kota & "," & kota2, 30)
            End If

        Next


        ' Assigned after all drawing so the picture box shows the finished image.
        PictureBox1.Image = img


    End Sub
End Class
