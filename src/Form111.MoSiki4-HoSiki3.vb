' Generates randomized algebra exercises with Japanese instructions. Five methods build literal
' equations to be rearranged for the letter shown in brackets, and three build 2×2 linear systems
' solved by elimination. Each method first calls syoki, then sets the miti entries and the
' instruction in monst(0). It then writes the problem to monst0, the final answer to mkota0 and
' the worked steps to stkota0, stkota1 and stkota2, assigning all five strings on every path. In
' these strings '#p/q#' is p over q and '\' separates lines.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Builds k4 = (coefficient)·k5·k6, to be solved for k6 by dividing both sides by everything
    ''' else. Only two steps are shown, the swapped equation and then the answer, so stkota2 is left
    ''' empty.
    ''' </summary>
    Public Sub MoSiki4()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim k0 As Integer
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        ' rnd.Next(0, 16) gives 0 to 15, so each of the four letter sets below covers four values
        ' and is equally likely.
        k0 = rnd.Next(0, 16)
        Select Case k0
            Case 0 To 3
                k4 = "ℓ" : k6 = "r" : k5 = "π"
            Case 4 To 7
                k4 = "S" : k5 = "a" : k6 = "b"
            Case 8 To 11
                k4 = "V" : k5 = "a" : k6 = "S"
            Case 12 To 15
                k4 = "V" : k5 = "r^" : k6 = "x"
        End Select
        ' The coefficient is 1 to 9, and 1 is written as nothing. Example: k0 = 5 with the set S,
        ' a, b gives the problem 'S=5ab    [b]' and the answer 'b=#S/5a#'.
        k0 = rnd.Next(1, 10)
        k1 = k0.ToString
        If k0 = 1 Then k1 = ""
        monst0 = k4 & "=" & k1 & k5 & k6 & "    [" & k6 & "]"
        ' Every factor except the target letter moves into the denominator.
        mkota0 = k6 & "=#" & k4 & "/" & k1 & k5 & "#"
        stkota0 = k1 & k5 & k6 & "=" & k4
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds k4 = k5(k8 + k7·k6), to be solved for k6. The solution divides by k5, moves the
    ''' constant k8 across, then divides by k7, showing k8/k7 in lowest terms.
    ''' </summary>
    Public Sub MoSiki5()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim k0, k7, k8, k9, k10 As Integer
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        Dim k11 As String = ""
        Dim k12 As String = ""
        k0 = rnd.Next(0, 12)
        Select Case k0
            Case 0 To 3
                k4 = "a" : k5 = "b" : k6 = "x"
            Case 4 To 7
                k4 = "S" : k5 = "a" : k6 = "r"
            Case 8 To 11
                k4 = "a" : k5 = "b" : k6 = "c"
        End Select
        ' Both the inner coefficient k7 and the constant k8 are 1 to 9.
        k7 = rnd.Next(1, 10)
        k8 = rnd.Next(1, 10)
        ' k1 is the variable term with its sign, because it follows the constant inside the
        ' parentheses. k11 is the same term without a leading '+', for the steps where it starts
        ' the expression. A coefficient of 1 is dropped.
        Select Case k7
            Case Is < -1
                k1 = k7.ToString & k6
                k11 = k1
            Case -1
                k1 = "-" & k6
                k11 = k1
            Case 1
                k1 = "+" & k6
                k11 = k6
            Case Is > 1
                k1 = "+" & k7.ToString & k6
                k11 = k7.ToString & k6
        End Select
        k3 = k8.ToString
        k12 = k3
        monst0 = k4 & "=" & k5 & "(" & k3 & k1 & ")    [" & k6 & "]"
        ' With a coefficient of 1 nothing needs reducing: k8 = 4 gives the answer 'x=#a/b#-4'.
        If k7 = 1 Then
            k1 = "#" & k4 & "/" & k5 & "#"
            k3 = (-1 * k8).ToString
        Else
            k1 = "#" & k4 & "/" & k7.ToString & k5 & "#"
            k9 = k8
            k10 = k7
            k0 = 1
            ' Keeps the largest n up to 10 that divides both values. Since both are 1 to 9, this
            ' is their greatest common divisor.
            For n As Integer = 1 To 10
                If k9 Mod n = 0 And k10 Mod n = 0 Then
                    k0 = n
                Else
                End If
            Next
            ' The division is exact, so the Double result of '/' converts back to Integer without
            ' rounding. Example: k8 = 4 and k7 = 6 share divisor 2, giving 2 and 3, so the answer
            ' is 'x=#a/6b#-#2/3#'.
            k9 = k9 / k0
            k10 = k10 / k0
            ' When k7 divides k8 the constant is whole: k7 = 3 and k8 = 6 give '-2'.
            If k10 = 1 Then
                k3 = "-" & k9.ToString
            Else
                k3 = "-#" & k9.ToString & "/" & k10.ToString & "#"
            End If
        End If
        mkota0 = k6 & "=" & k1 & k3
        ' The steps are the equation expanded and divided by k5 (e.g. '3x+4=#a/b#'), then the
        ' constant moved ('3x=#a/b#-4'), then the final answer.
        stkota0 = k11 & "+" & k12 & "=#" & k4 & "/" & k5 & "#"
        stkota1 = k11 & "=#" & k4 & "/" & k5 & "#-" & k12
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Builds #k0(k5+k6)/k1·k11# = k7, to be solved for k5. The solution cross-multiplies, divides
    ''' by k0 with the ratio reduced, then subtracts k6.
    ''' </summary>
    Public Sub MoSiki6()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim k0, k1, k7, k8, k9, k10 As Integer
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        Dim k11 As String = ""
        k0 = rnd.Next(0, 12)
        Select Case k0
            Case 0 To 3
                k5 = "x" : k6 = "y" : k11 = "a"
            Case 4 To 7
                k5 = "a" : k6 = "b" : k11 = "c"
            Case 8 To 11
                k5 = "x" : k6 = "y" : k11 = "r"
        End Select
        ' Draws numerator and denominator coefficients from 1 to 9 and reduces them by their
        ' common divisor. It repeats until the reduced denominator is not 1, so the left side
        ' stays a fraction. Example: 4 and 6 reduce to 2 and 3.
        Do
            k0 = rnd.Next(1, 10)
            k1 = rnd.Next(1, 10)
            k8 = k0
            k9 = k1
            k10 = 1
            For n As Integer = 1 To 10
                If k8 Mod n = 0 And k9 Mod n = 0 Then
                    k10 = n
                Else
                End If
            Next
            k0 = k8 / k10
            k1 = k9 / k10
        Loop Until k1 <> 1
        k7 = rnd.Next(1, 10)
        ' A numerator coefficient of 1 drops both the number and the parentheses.
        If k0 = 1 Then
            k2 = k5 & "+" & k6
        Else
            k2 = k0.ToString & "(" & k5 & "+" & k6 & ")"
        End If
        monst0 = "#" & k2 & "/" & k1.ToString & k11 & "#=" & k7.ToString & "    [" & k5 & "]"
        ' The first step cross-multiplies, which moves k1 from the denominator to the right side
        ' as the coefficient (k7·k1) of k11.
        If k7 * k1 = 1 Then
            stkota0 = k2 & "=" & k11
        Else
            stkota0 = k2 & "=" & (k7 * k1).ToString & k11
        End If
        ' Reduces (k7·k1)/k0 for the step that divides by k0. k0 is at most 9, so checking
        ' divisors up to 10 finds the greatest common one even though k7·k1 can reach 81.
        k8 = k7 * k1
        k9 = k0
        k10 = 1
        For n As Integer = 1 To 10
            If k8 Mod n = 0 And k9 Mod n = 0 Then
                k10 = n
            Else
            End If
        Next
        k8 = k8 / k10
        k9 = k9 / k10
        ' The result is a whole coefficient when k0 divides out, otherwise a fraction in front of
        ' k11. Example: k0 = 2, k1 = 3, k7 = 4 gives 12/2, so '6a' and the answer 'x=6a-y'. With
        ' k7 = 1 it gives '#3/2#a'.
        If k9 = 1 Then
            Select Case k8
                Case 1
                    k4 = k11
                Case Is > 1
                    k4 = k8.ToString & k11
            End Select
        Else
            k4 = "#" & k8.ToString & "/" & k9.ToString & "#" & k11
        End If
        mkota0 = k5 & "=" & k4 & "-" & k6
        stkota1 = k5 & "+" & k6 & "=" & k4

        ' When k0 is 1 nothing is divided, so the first two steps are the same string. The
        ' duplicate is dropped and the answer moves up into stkota1.
        If stkota0 = stkota1 Then
            stkota1 = mkota0
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If
    End Sub

    ''' <summary>
    ''' Builds k4 = (1/k3)·h·(k5 + k0·k6), to be solved for h: multiply both sides by k3, then
    ''' divide by the bracket.
    ''' </summary>
    Public Sub MoSiki7()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim k0, k7 As Integer
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        k0 = rnd.Next(0, 12)
        Select Case k0
            Case 0 To 3
                k4 = "S" : k5 = "x" : k6 = "y"
            Case 4 To 7
                k4 = "a" : k5 = "b" : k6 = "c"
            Case 8 To 11
                k4 = "S" : k5 = "a" : k6 = "b"
        End Select
        ' k3 is 2 to 9, so the leading fraction 1/k3 never reduces to 1.
        k7 = rnd.Next(2, 10)
        k3 = k7.ToString
        ' The inner coefficient is 1 to 9 with a random sign, and k1 always carries its sign
        ' because it follows k5. Example: k3 = 3, k0 = -2 with S, x, y gives 'S=#1/3#h(x-2y)
        ' [h]' and the answer 'h=#3S/x-2y#'.
        k0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then k0 = -1 * k0
        Select Case k0
            Case Is < -1
                k1 = k0.ToString & k6
            Case -1
                k1 = "-" & k6
            Case 1
                k1 = "+" & k6
            Case Is > 1
                k1 = "+" & k0.ToString & k6
        End Select
        monst0 = k4 & "=#1/" & k3 & "#h(" & k5 & k1 & ")    [h]"
        mkota0 = "h=#" & k3 & k4 & "/" & k5 & k1 & "#"
        stkota0 = "h(" & k5 & k1 & ")=" & k3 & k4
        ' Built exactly like mkota0, so the second step and the answer are the same string.
        stkota1 = "h=#" & k3 & k4 & "/" & k5 & k1 & "#"
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Same construction as MoSiki7, except that π is joined to the numeric denominator and '^'
    ''' follows the bracket. Solving for h puts k3π·k4 over the bracket, keeping its '^'.
    ''' </summary>
    Public Sub MoSiki8()
        syoki()
        miti(1) = 3
        miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"
        Dim k0, k7 As Integer
        Dim k1 As String = ""
        Dim k2 As String = ""
        Dim k3 As String = ""
        Dim k4 As String = ""
        Dim k5 As String = ""
        Dim k6 As String = ""
        k0 = rnd.Next(0, 12)
        Select Case k0
            Case 0 To 3
                k4 = "S" : k5 = "x" : k6 = "y"
            Case 4 To 7
                k4 = "a" : k5 = "b" : k6 = "c"
            Case 8 To 11
                k4 = "S" : k5 = "a" : k6 = "b"
        End Select
        k7 = rnd.Next(2, 10)
        k3 = k7.ToString
        k0 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then k0 = -1 * k0
        Select Case k0
            Case Is < -1
                k1 = k0.ToString & k6
            Case -1
                k1 = "-" & k6
            Case 1
                k1 = "+" & k6
            Case Is > 1
                k1 = "+" & k0.ToString & k6
        End Select
        monst0 = k4 & "=#1/" & k3 & "π#h(" & k5 & k1 & ")^    [h]"
        ' Unlike the first step in stkota0, this string puts a space between 'π' and k4.
        mkota0 = "h=#" & k3 & "π " & k4 & "/(" & k5 & k1 & ")^#"
        stkota0 = "h(" & k5 & k1 & ")^=" & k3 & "π" & k4
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds a system whose x coefficients are 1 and ±1, so adding or subtracting the equations
    ''' removes x. The steps show that elimination and the y value, then substitute y back into the
    ''' first equation to get x.
    ''' </summary>
    Public Sub HoSiki1() '連立方程式
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a1, b1, a2, b2, k1, k2, k3, k4 As Integer
        Dim k5, un, vn As String
        Dim kk1, kk2 As String
        Dim s1t, s1a, s2t, s2a As String
        Dim yy As String
        Dim j2a As String
        Dim x1t, x1a, y1t, y1a As String
        Dim xx As String
        Dim X, Y, k6, k7 As String
        '*** 初期化 ***
        s1a = ""
        s1t = ""
        s2a = ""
        s2t = ""

        un = "x" : vn = "y"

        ' Draws coefficients and an integer solution (k1, k2), then computes the right sides k3
        ' and k4 from them, so the system always has that solution.
        Do
            a1 = 1
            b1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b1 = -1 * b1
            b2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b2 = -1 * b2
            If rnd.Next(0, 2) < 1 Then
                a2 = 1
            Else
                a2 = -1
            End If
            ' rnd.Next(1, 20) - 10 gives -9 to 9, zero included.
            k1 = rnd.Next(1, 20) - 10
            k2 = rnd.Next(1, 20) - 10
            ' k7 and k6 are the solution values as written after '×' in the substitution step.
            ' Negative values get parentheses, so -3 becomes '(-3)'.
            Select Case k1
                Case Is < 0
                    k7 = "(" & k1.ToString & ")"
                Case 0
                    k7 = "0"
                Case Is > 0
                    k7 = k1.ToString
            End Select
            Select Case k2
                Case Is < 0
                    k6 = "(" & k2.ToString & ")"
                Case 0
                    k6 = "0"
                Case Is > 0
                    k6 = k2.ToString
            End Select
            k3 = a1 * k1 + b1 * k2
            k4 = a2 * k1 + b2 * k2
        Loop Until a1 * b2 <> b1 * a2 And Math.Abs(k3) < 30 And Math.Abs(k4) < 30

        ' The leading term has no '+', and a coefficient of ±1 is written as the bare letter or
        ' '-'. Terms that follow always carry their sign.
        Select Case a1
            Case Is < -1
                Y = a1.ToString & un
            Case -1
                Y = "-" & un
            Case 1
                Y = un
            Case Is > 1
                Y = a1.ToString & un
        End Select
        ' Each term is padded to 4 characters so that the x terms and y terms of both equations
        ' stack in columns in stkota0.
        x1a = Y.PadLeft(4) '幅調整
        Select Case b1
            Case Is < -1
                kk1 = b1.ToString & vn
            Case -1
                kk1 = "-" & vn
            Case 1
                kk1 = "+" & vn
            Case Is > 1
                kk1 = "+" & b1.ToString & vn
        End Select
        y1a = kk1.PadLeft(4) '幅調整
        Select Case a2
            Case Is < -1
                k5 = a2.ToString & un
            Case -1
                k5 = "-" & un
            Case 1
                k5 = un
            Case Is > 1
                k5 = a2.ToString & un
        End Select
        x1t = k5.PadLeft(4) '幅調整 
        Select Case b2
            Case Is < -1
                kk2 = b2.ToString & vn
            Case -1
                kk2 = "-" & vn
            Case 1
                kk2 = "+" & vn
            Case Is > 1
                kk2 = "+" & b2.ToString & vn
        End Select
        y1t = kk2.PadLeft(4) '幅調整 
        ' From here yy and xx hold the right sides of the first and second equations.
        yy = k3.ToString
        xx = k4.ToString
        s1t = Y & kk1 & "=" & yy
        s2t = k5 & kk2 & "=" & xx
        ' Here '\' separates the two equations in the problem and the two values in the answer.
        monst0 = s1t & "\" & s2t
        s1a = "x=" & k1.ToString
        s2a = "y=" & k2.ToString
        mkota0 = s1a & "\" & s2a
        ' a2 = 1 matches a1 = 1, so subtracting removes x; a2 = -1 means adding does. Y is reused
        ' as the '-)' or '+)' operator line.
        If a2 > 0 Then
            Y = "-)"
            Select Case b1 - b2
                Case Is < -1
                    kk2 = (b1 - b2).ToString & vn
                Case -1
                    kk2 = "-" & vn
                Case 1
                    ' A coefficient of 1 leaves only the letter, and zero cannot occur because of
                    ' the determinant check.
                    kk2 = "" & vn
                Case Is > 1
                    kk2 = (b1 - b2).ToString & vn
            End Select
            ' Padding to 8 places the y term under the y column, because it follows the 4-wide x
            ' column that has been eliminated.
            j2a = kk2.PadLeft(8) '幅調整 
            X = (k3 - k4)
            ' Lines: first equation, operator, second equation, result, y value. Example: x+2y=2
            ' and x-3y=7 with a2 = 1 give '5y' on the left, 2 - 7 = -5 on the right, then 'y=-1'.
            stkota0 = x1a & y1a & "=" & yy & "\" & Y & "\" & x1t & y1t & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s2a
            ' Substitutes the y value into the first equation, e.g. 'x+2×(-1)=2', and stkota2 then
            ' gives the x value.
            Select Case b1
                Case Is < -1
                    y1a = b1.ToString & "×" & k6
                Case -1
                    y1a = "-1×" & k6
                Case 1
                    y1a = "+1×" & k6
                Case Is > 1
                    y1a = "+" & b1.ToString & "×" & k6
            End Select
            stkota1 = un & y1a & "=" & yy
            stkota2 = s1a
        Else
            ' Same layout as the subtraction branch, but the equations are added because a2 = -1
            ' cancels a1 = 1.
            Y = "+)"
            Select Case b1 + b2
                Case Is < -1
                    kk2 = (b1 + b2).ToString & vn
                Case -1
                    kk2 = "-" & vn
                Case 1
                    kk2 = "" & vn
                Case Is > 1
                    kk2 = (b1 + b2).ToString & vn
            End Select
            j2a = kk2.PadLeft(8) '幅調整 
            X = (k3 + k4)
            stkota0 = x1a & y1a & "=" & yy & "\" & Y & "\" & x1t & y1t & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s2a
            Select Case b1
                Case Is < -1
                    y1a = b1.ToString & "×" & k6
                Case -1
                    y1a = "-1×" & k6
                Case 1
                    y1a = "+1×" & k6
                Case Is > 1
                    y1a = "+" & b1.ToString & "×" & k6
            End Select
            stkota1 = un & y1a & "=" & yy
            stkota2 = s1a
        End If

    End Sub

    ''' <summary>
    ''' Mirrors HoSiki1 with the roles swapped. The y coefficients are ±1 and the x coefficients ±1
    ''' to 9, so y is eliminated and the x value is substituted back into the first equation.
    ''' </summary>
    Public Sub HoSiki2() '連立方程式
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a1, b1, a2, b2, k1, k2, k3, k4 As Integer
        Dim un As String
        Dim kk1, kk2, kk3, kk4, kk5 As String
        Dim s1t, s1a, s2t, s2a As String
        Dim yy As String
        Dim j1a, j2a As String
        Dim x1t, x1a, y1t, y1a As String
        Dim xx As String
        Dim X, Y, k6, k7 As String
        '*** 初期化 ***
        s1a = ""
        s1t = ""
        s2a = ""
        s2t = ""

        ' yy first names the variable y. After the term strings are built, it is overwritten with
        ' the first right side.
        un = "x" : yy = "y"

        Do
            a1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a1 = -1 * a1
            If rnd.Next(0, 2) < 1 Then
                b1 = 1
            Else
                b1 = -1
            End If
            If rnd.Next(0, 2) < 1 Then
                b2 = -1
            Else
                b2 = 1
            End If
            a2 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a2 = -1 * a2
            k1 = rnd.Next(1, 20) - 10
            k2 = rnd.Next(1, 20) - 10
            Select Case k1
                Case Is < 0
                    k7 = "(" & k1.ToString & ")"
                Case 0
                    k7 = "0"
                Case Is > 0
                    k7 = k1.ToString
            End Select
            Select Case k2
                Case Is < 0
                    k6 = "(" & k2.ToString & ")"
                Case 0
                    k6 = "0"
                Case Is > 0
                    k6 = k2.ToString
            End Select
            k3 = a1 * k1 + b1 * k2
            k4 = a2 * k1 + b2 * k2
        Loop Until a1 * b2 <> b1 * a2 And Math.Abs(k3) < 30 And Math.Abs(k4) < 30

        Select Case a1
            Case Is < -1
                kk1 = a1.ToString & un
            Case -1
                kk1 = "-" & un
            Case 1
                kk1 = un
            Case Is > 1
                kk1 = a1.ToString & un
        End Select
        Select Case b1
            Case Is < -1
                kk2 = b1.ToString & yy
            Case -1
                kk2 = "-" & yy
            Case 1
                kk2 = "+" & yy
            Case Is > 1
                kk2 = "+" & b1.ToString & yy
        End Select
        Select Case a2
            Case Is < -1
                kk3 = a2.ToString & un
            Case -1
                kk3 = "-" & un
            Case 1
                kk3 = un
            Case Is > 1
                kk3 = a2.ToString & un
        End Select
        Select Case b2
            Case Is < -1
                kk4 = b2.ToString & yy
            Case -1
                kk4 = "-" & yy
            Case 1
                kk4 = "+" & yy
            Case Is > 1
                kk4 = "+" & b2.ToString & yy
        End Select
        yy = k3.ToString
        xx = k4.ToString
        s1t = kk1 & kk2 & "=" & yy
        s2t = kk3 & kk4 & "=" & xx
        monst0 = s1t & "\" & s2t
        s1a = "x=" & k1.ToString
        s2a = "y=" & k2.ToString
        mkota0 = s1a & "\" & s2a

        x1t = kk1.PadLeft(4) '幅調整   
        y1t = kk2.PadLeft(4) '幅調整  
        x1a = kk3.PadLeft(4) '幅調整   
        y1a = kk4.PadLeft(4) '幅調整    

        ' Same-signed y coefficients cancel by subtraction.
        If b1 * b2 > 0 Then
            Y = "-)"
            Select Case a1 - a2
                Case Is < -1
                    kk5 = (a1 - a2).ToString & un
                Case -1
                    kk5 = "-" & un
                Case 1
                    kk5 = "" & un
                Case Is > 1
                    kk5 = (a1 - a2).ToString & un
            End Select
            ' The x result is padded to the x column and followed by four spaces that fill the
            ' now-empty y column.
            j1a = kk5.PadLeft(4) & "    " '幅調整 
            X = (k3 - k4)
            ' Example: 3x+y=5 and 2x+y=3 subtract to 'x' = 5 - 3 = 2, ending with 'x=2'.
            stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j1a & "=" & (X).ToString & "\" & s1a
            ' The substitution line starts with the x term, so it has no '+', e.g. '3×2+y=5'. A
            ' negative x value keeps the parentheses from k7.
            Select Case a1
                Case Is < -1
                    x1t = a1.ToString & "×" & k7
                Case -1
                    x1t = "-1×" & k7
                Case 1
                    x1t = "1×" & k7
                Case Is > 1
                    x1t = a1.ToString & "×" & k7
            End Select
            stkota1 = x1t & kk2 & "=" & yy
            stkota2 = s2a
        Else
            ' Opposite-signed y coefficients cancel by adding the equations.
            Y = "+)"
            Select Case a1 + a2
                Case Is < -1
                    kk5 = (a1 + a2).ToString & un
                Case -1
                    kk5 = "-" & un
                Case 1
                    kk5 = "" & un
                Case Is > 1
                    kk5 = (a1 + a2).ToString & un
            End Select
            j2a = kk5.PadLeft(4) & "    " '幅調整 
            X = (k3 + k4)
            stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s1a
            Select Case a1
                Case Is < -1
                    x1t = a1.ToString & "×" & k7
                Case -1
                    x1t = "-1×" & k7
                Case 1
                    x1t = "1×" & k7
                Case Is > 1
                    x1t = a1.ToString & "×" & k7
            End Select
            stkota1 = x1t & kk2 & "=" & yy
            stkota2 = s2a
        End If

    End Sub

    ''' <summary>
    ''' Builds a general system in which one variable's two coefficients are given equal size, so
    ''' the equations can be added or subtracted directly. m1 records which variable that is. The
    ''' worked steps find that variable's partner first, then substitute it back.
    ''' </summary>
    Public Sub HoSiki3() '連立方程式
        syoki()
        miti(1) = 5
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a1, b1, a2, b2, k1, k2, k3, k4 As Integer
        Dim un, vn As String
        Dim kk1, kk2, kk3, kk4, kk5 As String
        Dim s1t, s1a, s2t, s2a As String
        Dim yy, xx As String
        Dim j2a As String
        Dim x1t, x1a, y1t, y1a As String
        Dim X, Y, k6, k7 As String
        '*** 初期化 ***
        s1a = ""
        s1t = ""
        s2a = ""
        s2t = ""

        un = "x" : vn = "y"
        Dim m1 As Integer '消去変数の選択1:x 2:y

        Do
            a1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a1 = -1 * a1
            b1 = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b1 = -1 * b1
            ' m1 = 1 sets a2 = ±a1, so x is eliminated; m1 = 2 sets b2 = ±b1, so y is eliminated.
            If rnd.Next(0, 2) < 1 Then
                b2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b2 = -1 * b2
                a2 = a1
                If rnd.Next(0, 2) < 1 Then a2 = -1 * a2
                m1 = 1
            Else
                b2 = b1
                If rnd.Next(0, 2) < 1 Then b2 = -1 * b2
                a2 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a2 = -1 * a2
                m1 = 2
            End If

            k1 = rnd.Next(1, 20) - 10
            k2 = rnd.Next(1, 20) - 10
            Select Case k1
                Case Is < 0
                    k7 = "(" & k1.ToString & ")"
                Case 0
                    k7 = "0"
                Case Is > 0
                    k7 = k1.ToString
            End Select
            Select Case k2
                Case Is < 0
                    k6 = "(" & k2.ToString & ")"
                Case 0
                    k6 = "0"
                Case Is > 0
                    k6 = k2.ToString
            End Select
            k3 = a1 * k1 + b1 * k2
            k4 = a2 * k1 + b2 * k2
        Loop Until a1 * b2 <> b1 * a2 And Math.Abs(k3) < 30 And Math.Abs(k4) < 30

        Select Case a1
            Case Is < -1
                kk1 = a1.ToString & un
            Case -1
                kk1 = "-" & un
            Case 1
                kk1 = un
            Case Is > 1
                kk1 = a1.ToString & un
        End Select
        Select Case b1
            Case Is < -1
                kk2 = b1.ToString & vn
            Case -1
                kk2 = "-" & vn
            Case 1
                kk2 = "+" & vn
            Case Is > 1
                kk2 = "+" & b1.ToString & vn
        End Select
        Select Case a2
            Case Is < -1
                kk3 = a2.ToString & un
            Case -1
                kk3 = "-" & un
            Case 1
                kk3 = un
            Case Is > 1
                kk3 = a2.ToString & un
        End Select
        Select Case b2
            Case Is < -1
                kk4 = b2.ToString & vn
            Case -1
                kk4 = "-" & vn
            Case 1
                kk4 = "+" & vn
            Case Is > 1
                kk4 = "+" & b2.ToString & vn
        End Select
        yy = k3.ToString
        xx = k4.ToString
        s1t = kk1 & kk2 & "=" & yy
        s2t = kk3 & kk4 & "=" & xx
        monst0 = s1t & "\" & s2t
        s1a = "x=" & k1.ToString
        s2a = "y=" & k2.ToString
        mkota0 = s1a & "\" & s2a

        x1t = kk1.PadLeft(4) '幅調整   
        y1t = kk2.PadLeft(4) '幅調整   
        x1a = kk3.PadLeft(4) '幅調整    
        y1a = kk4.PadLeft(4) '幅調整 
        ' Eliminating x leaves a y result, padded to 8, and the elimination steps end with the y
        ' value.
        If m1 = 1 Then
            If a1 * a2 > 0 Then     ' 同符号
                Y = "-)"
                Select Case b1 - b2
                    Case Is < -1
                        kk5 = (b1 - b2).ToString & vn
                    Case -1
                        kk5 = "-" & vn
                    Case 1
                        kk5 = "" & vn
                    Case Is > 1
                        kk5 = (b1 - b2).ToString & vn
                End Select
                j2a = kk5.PadLeft(8) '幅調整 
                X = (k3 - k4)
                stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s2a
                Select Case b1
                    Case Is < -1
                        y1t = b1.ToString & "×" & k6
                    Case -1
                        y1t = "-1×" & k6
                    Case 1
                        y1t = "+1×" & k6
                    Case Is > 1
                        y1t = "+" & b1.ToString & "×" & k6
                End Select
                ' After substituting y, stkota2 shows the isolated x term with a1·k1 on the right,
                ' e.g. '3x=6', rather than the final x value, which stays in mkota0.
                stkota1 = kk1 & y1t & "=" & yy
                stkota2 = kk1 & "=" & (a1 * k1).ToString
            Else     '異符号
                Y = "+)"
                Select Case b1 + b2
                    Case Is < -1
                        kk5 = (b1 + b2).ToString & vn
                    Case -1
                        kk5 = "-" & vn
                    Case 1
                        kk5 = "" & vn
                    Case Is > 1
                        kk5 = (b1 + b2).ToString & vn
                End Select
                j2a = kk5.PadLeft(8) '幅調整 
                X = (k3 + k4)
                stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s2a
                Select Case b1
                    Case Is < -1
                        y1t = b1.ToString & "×" & k6
                    Case -1
                        y1t = "-1×" & k6
                    Case 1
                        y1t = "+1×" & k6
                    Case Is > 1
                        y1t = "+" & b1.ToString & "×" & k6
                End Select
                stkota1 = kk1 & y1t & "=" & yy
                stkota2 = kk1 & "=" & (a1 * k1).ToString
            End If
        End If
        ' This block and the one above are exclusive, because m1 is set to either 1 or 2.
        If m1 = 2 Then
            If b1 * b2 > 0 Then
                Y = "-)"
                Select Case a1 - a2
                    Case Is < -1
                        kk5 = (a1 - a2).ToString & un
                    Case -1
                        kk5 = "-" & un
                    Case 1
                        kk5 = "" & un
                    Case Is > 1
                        kk5 = (a1 - a2).ToString & un
                End Select
                j2a = kk5.PadLeft(4) & "    " '幅調整 
                X = (k3 - k4)
                ' Example: 3x+2y=0 and x+2y=-4 subtract to '2x' = 4, giving 'x=2'. Then stkota1 is
                ' '3×2+2y=0' and stkota2 is '2y=-6'.
                stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s1a
                Select Case a1
                    Case Is < -1
                        x1t = a1.ToString & "×" & k7
                    Case -1
                        x1t = "-1×" & k7
                    Case 1
                        x1t = "1×" & k7
                    Case Is > 1
                        x1t = a1.ToString & "×" & k7
                End Select
                stkota1 = x1t & kk2 & "=" & yy
                ' k6 is no longer needed as the substituted y value, so it is reused for the y
                ' term. Its '+' is removed because the term now begins the line.
                k6 = kk2.Replace("+", "")
                stkota2 = k6 & "=" & (b1 * k2).ToString
            Else
                Y = "+)"
                Select Case a1 + a2
                    Case Is < -1
                        kk5 = (a1 + a2).ToString & un
                    Case -1
                        kk5 = "-" & un
                    Case 1
                        kk5 = "" & un
                    Case Is > 1
                        kk5 = (a1 + a2).ToString & un
                End Select
                j2a = kk5.PadLeft(4) & "    " '幅調整 
                X = (k3 + k4)
                stkota0 = x1t & y1t & "=" & yy & "\" & Y & "\" & x1a & y1a & "=" & xx & "\" & j2a & "=" & (X).ToString & "\" & s1a
                Select Case a1
                    Case Is < -1
                        x1t = a1.ToString & "×" & k7
                    Case -1
                        x1t = "-1×" & k7
                    Case 1
                        x1t = "1×" & k7
                    Case Is > 1
                        x1t = a1.ToString & "×" & k7
                End Select
                stkota1 = x1t & kk2 & "=" & yy
                k6 = kk2.Replace("+", "")
                stkota2 = k6 & "=" & (b1 * k2).ToString
            End If
        End If
    End Sub
End Class
