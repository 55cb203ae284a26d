' Form105 builds random practice problems that multiply and divide monomials, one kind of problem
' per Siki method. Each method calls syoki, sets miti(1) to 22 and puts a fixed Japanese
' instruction to carry out the calculation into monst(0). It then picks a letter set and random
' signed coefficients, retrying until the answer comes out exact and small. It assembles three
' display strings: monst0 holds the problem, stkota0 holds the same expression with each division
' rewritten as multiplication by a reciprocal, and mkota0 holds the answer, which is copied into
' stkota1 while stkota2 is cleared. The letter part of each answer is written directly into the
' method; only the coefficient is computed from the drawn numbers.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Builds a problem from three terms: a0 with v, x0 and a '^' suffix; a divisor b0 with v; and
    ''' a multiplier c0 with x0. The answer is the coefficient a0·c0/b0 followed by x0 and '~'.
    ''' </summary>
    Sub Siki59()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        ' nt falls in 0..9, so each letter set (x,y or a,b) is chosen with equal odds.
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        ' Each coefficient is drawn from 1..9 and then given a random sign, so none is ever zero.
        ' This keeps b0 usable as a divisor and makes every Select Case below match exactly one
        ' branch.
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * c0) Mod b0 = 0 And Math.Abs((a0 * c0) / b0) < 100)
        ' A negative coefficient is wrapped in parentheses so it can follow × or ÷. For ±1 the
        ' digit is dropped, leaving "-" or nothing before the letters.
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + x0 + "^)"
            Case -1
                e0 = "(-" + v + x0 + "^)"
            Case 1
                e0 = v + x0 + "^"
            Case Is > 1
                e0 = a0.ToString + v + x0 + "^"
        End Select
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + v + ")"
            Case -1
                b1 = "(-" + v + ")"
            Case 1
                b1 = v
            Case Is > 1
                b1 = b0.ToString + v
        End Select
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + x0 + ")"
            Case -1
                c1 = "(-" + x0 + ")"
            Case 1
                c1 = x0
            Case Is > 1
                c1 = c0.ToString + x0
        End Select
        ' y1 is the reciprocal of the divisor term, used only in stkota0. A negative divisor puts
        ' the sign outside and wraps the fraction in the Í…Ì markers around the magnitude; b0=-3
        ' with v="x" gives "Í-#1/3x#Ì".
        Select Case b0
            Case Is < -1
                y1 = "Í-#1/" + (-1 * b0).ToString + v + "#Ì"
            Case -1
                y1 = "Í-#1/" + v + "#Ì"
            Case 1
                y1 = "#1/" + v + "#"
            Case Is > 1
                y1 = "#1/" + b0.ToString + v + "#"
        End Select
        ' Each of the four orders pairs monst0 with a stkota0 that keeps the same term order but
        ' replaces "÷ b1" with "× y1".
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + b1 + "×" + c1
                stkota0 = e0 + "×" + y1 + "×" + c1
            Case 1
                monst0 = e0 + "×" + c1 + "÷" + b1
                stkota0 = e0 + "×" + c1 + "×" + y1
            Case 2
                monst0 = c1 + "÷" + b1 + "×" + e0
                stkota0 = c1 + "×" + y1 + "×" + e0
            Case 3
                monst0 = c1 + "×" + e0 + "÷" + b1
                stkota0 = c1 + "×" + e0 + "×" + y1
        End Select
        ' "/" is floating-point division; storing the result in an Integer is exact because the
        ' loop guaranteed divisibility. ke is never zero, so one of the four cases always applies.
        ke = (a0 * c0) / b0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                ' For ±1 only the sign is kept, because letters always follow in the answer.
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = ke.ToString
        End Select
        ' stkota1 repeats the answer and stkota2 is emptied, the same finishing steps as in every
        ' method here.
        mkota0 = k0 + x0 + "~"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same scheme as Siki59 with different terms: the first term is a0 with v, x0 and '~', the
    ''' divisor is b0 with v and x0, and the multiplier is c0 with v. The answer is the coefficient
    ''' followed by v, x0 and '^'.
    ''' </summary>
    Sub Siki60()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * c0) Mod b0 = 0 And Math.Abs((a0 * c0) / b0) < 100)
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + x0 + "~)"
            Case -1
                e0 = "(-" + v + x0 + "~)"
            Case 1
                e0 = v + x0 + "~"
            Case Is > 1
                e0 = a0.ToString + v + x0 + "~"
        End Select
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + v + x0 + ")"
            Case -1
                b1 = "(-" + v + x0 + ")"
            Case 1
                b1 = v + x0
            Case Is > 1
                b1 = b0.ToString + v + x0
        End Select
        ' The reciprocal carries both letters of the divisor. b0=-2 with letters a,b gives
        ' "Í-#1/2ab#Ì".
        Select Case b0
            Case Is < -1
                y1 = "Í-#1/" + (-1 * b0).ToString + v + x0 + "#Ì"
            Case -1
                y1 = "Í-#1/" + v + x0 + "#Ì"
            Case 1
                y1 = "#1/" + v + x0 + "#"
            Case Is > 1
                y1 = "#1/" + b0.ToString + v + x0 + "#"
        End Select
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + v + ")"
            Case -1
                c1 = "(-" + v + ")"
            Case 1
                c1 = v
            Case Is > 1
                c1 = c0.ToString + v
        End Select
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + b1 + "×" + c1
                stkota0 = e0 + "×" + y1 + "×" + c1
            Case 1
                monst0 = e0 + "×" + c1 + "÷" + b1
                stkota0 = e0 + "×" + c1 + "×" + y1
            Case 2
                monst0 = c1 + "÷" + b1 + "×" + e0
                stkota0 = c1 + "×" + y1 + "×" + e0
            Case 3
                monst0 = c1 + "×" + e0 + "÷" + b1
                stkota0 = c1 + "×" + e0 + "×" + y1
        End Select
        ke = (a0 * c0) / b0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = ke.ToString
        End Select
        ' The letter part v, x0 and '^' is fixed text and is not derived from the terms.
        mkota0 = k0 + v + x0 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Here the divisor is the c0 term (c0 with v and x0), and b0 now multiplies x0. The first term
    ''' writes '^' between v and x0. The answer is a0·b0/c0 followed by v and x0.
    ''' </summary>
    Sub Siki61()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * b0) Mod c0 = 0 And Math.Abs((a0 * b0) / c0) < 100)
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + "^" + x0 + ")"
            Case -1
                e0 = "(-" + v + "^" + x0 + ")"
            Case 1
                e0 = v + "^" + x0
            Case Is > 1
                e0 = a0.ToString + v + "^" + x0
        End Select
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + x0 + ")"
            Case -1
                b1 = "(-" + x0 + ")"
            Case 1
                b1 = x0
            Case Is > 1
                b1 = b0.ToString + x0
        End Select
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + v + x0 + ")"
            Case -1
                c1 = "(-" + v + x0 + ")"
            Case 1
                c1 = v + x0
            Case Is > 1
                c1 = c0.ToString + v + x0
        End Select
        ' z1 plays the role y1 has in the other methods: it is the reciprocal of the c0 divisor
        ' term.
        Select Case c0
            Case Is < -1
                z1 = "Í-#1/" + (-1 * c0).ToString + v + x0 + "#Ì"
            Case -1
                z1 = "Í-#1/" + v + x0 + "#Ì"
            Case 1
                z1 = "#1/" + v + x0 + "#"
            Case Is > 1
                z1 = "#1/" + c0.ToString + v + x0 + "#"
        End Select
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + c1 + "×" + b1
                stkota0 = e0 + "×" + z1 + "×" + b1
            Case 1
                monst0 = e0 + "×" + b1 + "÷" + c1
                stkota0 = e0 + "×" + b1 + "×" + z1
            Case 2
                monst0 = b1 + "÷" + c1 + "×" + e0
                stkota0 = b1 + "×" + z1 + "×" + e0
            Case 3
                monst0 = b1 + "×" + e0 + "÷" + c1
                stkota0 = b1 + "×" + e0 + "×" + z1
        End Select
        ' This must divide by the same coefficient the loop tested; with a0·b0 not divisible by
        ' c0, the Integer assignment would round.
        ke = (a0 * b0) / c0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = ke.ToString
        End Select
        mkota0 = k0 + v + x0
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same layout as Siki59, but the first term is a0 with v and x0 and no suffix. The answer is
    ''' the coefficient followed by x0 and '^'.
    ''' </summary>
    Sub Siki62()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * c0) Mod b0 = 0 And Math.Abs((a0 * c0) / b0) < 100)
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + x0 + ")"
            Case -1
                e0 = "(-" + v + x0 + ")"
            Case 1
                e0 = v + x0
            Case Is > 1
                e0 = a0.ToString + v + x0
        End Select
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + v + ")"
            Case -1
                b1 = "(-" + v + ")"
            Case 1
                b1 = v
            Case Is > 1
                b1 = b0.ToString + v
        End Select
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + x0 + ")"
            Case -1
                c1 = "(-" + x0 + ")"
            Case 1
                c1 = x0
            Case Is > 1
                c1 = c0.ToString + x0
        End Select
        Select Case b0
            Case Is < -1
                y1 = "Í-#1/" + (-1 * b0).ToString + v + "#Ì"
            Case -1
                y1 = "Í-#1/" + v + "#Ì"
            Case 1
                y1 = "#1/" + v + "#"
            Case Is > 1
                y1 = "#1/" + b0.ToString + v + "#"
        End Select

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + b1 + "×" + c1
                stkota0 = e0 + "×" + y1 + "×" + c1
            Case 1
                monst0 = e0 + "×" + c1 + "÷" + b1
                stkota0 = e0 + "×" + c1 + "×" + y1
            Case 2
                monst0 = c1 + "÷" + b1 + "×" + e0
                stkota0 = c1 + "×" + y1 + "×" + e0
            Case 3
                monst0 = c1 + "×" + e0 + "÷" + b1
                stkota0 = c1 + "×" + e0 + "×" + y1
        End Select
        ke = (a0 * c0) / b0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = ke.ToString
        End Select
        ' Only the suffix differs from Siki59's answer; the coefficient comes from the same
        ' a0·c0/b0 rule.
        mkota0 = k0 + x0 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' The divisor is the b0 term with v, placed in parentheses and followed by '^'. Its
    ''' coefficient is therefore divided out twice, so the answer coefficient is a0·c0/(b0·b0).
    ''' </summary>
    Sub Siki63()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * c0) Mod (b0 * b0) = 0 And Math.Abs((a0 * c0) / b0 / b0) < 100)
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + "^" + x0 + ")"
            Case -1
                e0 = "(-" + v + "^" + x0 + ")"
            Case 1
                e0 = v + "^" + x0
            Case Is > 1
                e0 = a0.ToString + v + "^" + x0
        End Select
        ' For |b0|>1, both signs get parentheses so the '^' suffix follows the whole term. b0=1 is
        ' left bare as v followed by '^'.
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + v + ")^"
            Case -1
                b1 = "(-" + v + ")^"
            Case 1
                b1 = v + "^"
            Case Is > 1
                b1 = "(" + b0.ToString + v + ")^"
        End Select
        ' The reciprocal's number is b0·b0, which is positive for either sign, so no minus sign or
        ' Í…Ì markers are needed. For |b0|=1 the number is omitted.
        If Math.Abs(b0) = 1 Then
            y1 = "#1/" + v + "^#"
        Else
            y1 = "#1/" + (b0 * b0).ToString + v + "^#"
        End If
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + x0 + ")"
            Case -1
                c1 = "(-" + x0 + ")"
            Case 1
                c1 = x0
            Case Is > 1
                c1 = c0.ToString + x0
        End Select
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + b1 + "×" + c1
                stkota0 = e0 + "×" + y1 + "×" + c1
            Case 1
                monst0 = e0 + "×" + c1 + "÷" + b1
                stkota0 = e0 + "×" + c1 + "×" + y1
            Case 2
                monst0 = c1 + "÷" + b1 + "×" + e0
                stkota0 = c1 + "×" + y1 + "×" + e0
            Case 3
                monst0 = c1 + "×" + e0 + "÷" + b1
                stkota0 = c1 + "×" + e0 + "×" + y1
        End Select
        ' Dividing by b0 twice cancels its sign, so the answer's sign depends only on a0·c0.
        ke = (a0 * c0) / b0 / b0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                k0 = "-"
            Case 1
                k0 = ""
            Case Is > 1
                k0 = ke.ToString
        End Select
        mkota0 = k0 + x0 + "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Like Siki63, except the divisor is the b0 term with v and x0 in parentheses followed by '^'.
    ''' The letters cancel completely, so the answer is the number a0·c0/(b0·b0) alone.
    ''' </summary>
    Sub Siki64()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a0, b0, c0, ke As Integer
        Dim e0 As String = ""
        Dim b1 As String = ""
        Dim v As String = ""
        Dim k0 As String = ""
        Dim x0, y0, z0 As String
        x0 = ""
        y0 = ""
        z0 = ""
        Dim c1 As String = ""
        Dim z1 As String = ""
        Dim x1 As String = ""
        Dim y2 As String = ""
        Dim y1 As String = ""
        Dim z2 As String = ""
        Dim e As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                x0 = "y"
                y0 = "z"
            Case 5 To 9
                v = "a"
                x0 = "b"
                y0 = "c"
        End Select
        Do
            a0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a0 = -1 * a0
            End If
            b0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b0 = -1 * b0
            End If
            c0 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c0 = -1 * c0
            End If
        Loop While Not ((a0 * c0) Mod (b0 * b0) = 0 And Math.Abs((a0 * c0) / b0 / b0) < 100)
        Select Case a0
            Case Is < -1
                e0 = "(" + a0.ToString + v + "^" + x0 + ")"
            Case -1
                e0 = "(-" + v + "^" + x0 + ")"
            Case 1
                e0 = v + "^" + x0
            Case Is > 1
                e0 = a0.ToString + v + "^" + x0
        End Select
        ' b0=1 is parenthesized here too, unlike Siki63, so the '^' suffix still applies to both
        ' letters.
        Select Case b0
            Case Is < -1
                b1 = "(" + b0.ToString + v + x0 + ")^"
            Case -1
                b1 = "(-" + v + x0 + ")^"
            Case 1
                b1 = "(" + v + x0 + ")^"
            Case Is > 1
                b1 = "(" + b0.ToString + v + x0 + ")^"
        End Select
        ' As in Siki63, the reciprocal uses the positive b0·b0 and drops the number when |b0| is
        ' 1.
        If Math.Abs(b0) = 1 Then
            y1 = "#1/" + v + "^" + x0 + "^#"
        Else
            y1 = "#1/" + (b0 * b0).ToString + v + "^" + x0 + "^#"
        End If
        Select Case c0
            Case Is < -1
                c1 = "(" + c0.ToString + x0 + ")"
            Case -1
                c1 = "(-" + x0 + ")"
            Case 1
                c1 = x0
            Case Is > 1
                c1 = c0.ToString + x0
        End Select
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = e0 + "÷" + b1 + "×" + c1
                stkota0 = e0 + "×" + y1 + "×" + c1
            Case 1
                monst0 = e0 + "×" + c1 + "÷" + b1
                stkota0 = e0 + "×" + c1 + "×" + y1
            Case 2
                monst0 = c1 + "÷" + b1 + "×" + e0
                stkota0 = c1 + "×" + y1 + "×" + e0
            Case 3
                monst0 = c1 + "×" + e0 + "÷" + b1
                stkota0 = c1 + "×" + e0 + "×" + y1
        End Select
        ke = (a0 * c0) / b0 / b0
        Select Case ke
            Case Is < -1
                k0 = ke.ToString
            Case -1
                ' With no letters after the coefficient, ±1 must be written in full; the other
                ' methods write only "-" or nothing.
                k0 = "-1"
            Case 1
                k0 = "1"
            Case Is > 1
                k0 = ke.ToString
        End Select
        mkota0 = k0
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds a problem whose three coefficients are reduced fractions a/e, b/f and c/h. The terms
    ''' are a/e with v and v1, b/f with v1, and c/h with v1 and '^'. The answer is (a·b·h)/(e·f·c)
    ''' followed by v.
    ''' </summary>
    Sub Siki65()
        Call syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim e0 As String = ""
        Dim f0 As String = ""
        Dim v As String = ""
        Dim v0 As String = ""
        Dim v1, v2 As String
        v1 = ""
        v2 = ""
        Dim c0 As String = ""
        Dim c1 As String = ""
        Dim b0 As String = ""
        Dim a0 As String = ""
        Dim a1 As String = ""
        Dim e1 As String = ""
        Dim z As String = ""
        Dim nt As Integer
        nt = rnd.Next(0, 10)
        Select Case nt
            Case 0 To 4
                v = "x"
                v1 = "y"
                v2 = "z"
            Case 5 To 9
                v = "a"
                v1 = "b"
                v2 = "c"
        End Select
        ' a, b and c are signed numerators. e, f and h are positive denominators drawn from 1..9.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)
            ' j and k are the numerator and denominator of the answer's coefficient before any
            ' reduction.
            j = (a * b * h)
            k = (e * f * c)
            l = 1
            ' The largest i up to 1000 that divides both j and k is their greatest common divisor.
            ' The bound covers every case because |j| and |k| are at most 729. VB Mod returns 0
            ' for negative j as well.
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop While Not (Math.Abs(j) < 100 And Math.Abs(k) < 100)
        ' Each fraction is reduced with a divisor search up to 10, which is enough because both of
        ' its parts are at most 9. For example, a=6, e=4 becomes 3/2.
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
        ' When the denominator reduces to 1, the coefficient is written as an integer. Otherwise
        ' it uses the '#' fraction markup, and a negative value gets its sign and the Í…Ì markers
        ' outside.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    c0 = a.ToString + v + v1
                Case -1
                    c0 = "-" + v + v1
                Case 1
                    c0 = v + v1
                Case Is > 1
                    c0 = a.ToString + v + v1
            End Select
        Else
            If a < 0 Then
                c0 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + v + v1 + "Ì"
            Else
                c0 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + v + v1
            End If
        End If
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
        ' Unlike c0, a negative integer here is parenthesized, because this term never comes first
        ' in monst0.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    b0 = "(" + b.ToString + v1 + ")"
                Case -1
                    b0 = "(-" + v1 + ")"
                Case 1
                    b0 = v1
                Case Is > 1
                    b0 = b.ToString + v1
            End Select
        Else
            If b < 0 Then
                b0 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + v1 + "Ì"
            Else
                b0 = "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + v1
            End If
        End If
        ' c/h is reduced the same way. Its sign later decides the sign of z and of the answer's
        ' denominator.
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
        If h = 1 Then
            Select Case c
                Case Is < -1
                    a1 = "(" + c.ToString + v1 + "^)"
                Case -1
                    a1 = "(-" + v1 + "^)"
                Case 1
                    a1 = v1 + "^"
                Case Is > 1
                    a1 = c.ToString + v1 + "^"
            End Select
        Else
            If c < 0 Then
                a1 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + v1 + "^Ì"
            Else
                a1 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + v1 + "^"
            End If
        End If
        ' z is the reciprocal of a1, so h and |c| swap places. When h is 1 the numerator is 1, and
        ' when |c| is 1 the number is dropped from the denominator. For example, c=2, h=1 gives
        ' "#1/2y^#", and c=-3, h=2 gives "Í-#2/3y^#Ì".
        If h = 1 Then
            Select Case c
                Case Is < -1
                    z = "Í-#1/" + (-1 * c).ToString + v1 + "^#Ì"
                Case -1
                    z = "Í-#1/" + v1 + "^#Ì"
                Case 1
                    z = "#1/" + v1 + "^#"
                Case Is > 1
                    z = "#1/" + c.ToString + v1 + "^#"
            End Select
        Else
            If c < 0 Then
                z = "Í-#" + h.ToString + "/" + Math.Abs(c).ToString + v1 + "^#Ì"
                If Math.Abs(c) = 1 Then
                    z = "Í-#" + h.ToString + "/" + v1 + "^#Ì"
                End If
            Else
                z = "#" + h.ToString + "/" + Math.Abs(c).ToString + v1 + "^#"
                If Math.Abs(c) = 1 Then
                    z = "#" + h.ToString + "/" + v1 + "^#"
                End If
            End If
        End If
        ' Only two orders are used, and both divide by the a1 term. stkota0 keeps the same order
        ' with ÷ a1 replaced by × z.
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = c0 + "×" + b0 + "÷" + a1
                stkota0 = c0 + "×" + b0 + "×" + z
            Case 1
                monst0 = c0 + "÷" + a1 + "×" + b0
                stkota0 = c0 + "×" + z + "×" + b0
        End Select
        ' The answer is recomputed from the reduced fractions; it equals the ratio tested in the
        ' loop. For example, a=2/4, b=-3/6, c=4/2 reduce to 1/2, -1/2 and 2/1. This gives j=-1,
        ' k=8 and the answer "-#1/8#x", matching the loop's -12/96.
        j = (a * b * h)
        k = (e * f * c)
        ' Only c can make k negative, because e, f and h are positive. Flipping both signs moves
        ' the sign onto the numerator.
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 1000
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        ' The loop variable i is reused here to hold the reduced denominator.
        d = j / l
        i = k / l
        If i = 1 Then
            Select Case d
                Case Is < -1
                    e1 = d.ToString
                Case -1
                    e1 = "-"
                Case 1
                    e1 = ""
                Case Is > 1
                    e1 = d.ToString
            End Select
        Else
            ' A fractional answer gets a plain leading "-" without the Í…Ì markers that the terms
            ' use.
            If d < 0 Then
                e1 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                e1 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' The answer's letter part is only v; this is fixed text.
        mkota0 = e1 + v
        stkota1 = mkota0
        stkota2 = ""
    End Sub

End Class
