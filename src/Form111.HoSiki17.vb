' Builds one random exercise with two unknowns through HoSiki17 and stores its text in the form's
' shared strings. It draws integer coefficients until Cramer's rule gives nonzero integer
' solutions below 10 in magnitude. It then writes the first equation as C0(D0x+B0y)+A0y=E and the
' second as Zx+Y(Wx+Xy)=F. Terms outside each bracket are divided by a random factor V, so they
' may print as decimals or #num/den# fractions. monst0 receives the two equations and mkota0 the
' answers. stkota0 and stkota1 receive elimination working for y and for x, and stkota2 receives
' the plain integer system.
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    '問題_解答------------------------

    Sub HoSiki17()
        syoki()

        miti(1) = 8

        monst(0) = "次の連立方程式を解きなさい。"

        ' Equation one is A·x + B·y = E and equation two is D·x + C·y = F. A and B come from C0,
        ' D0, B0 and A0, and D and C come from Z, Y, W and X, so each pair matches the bracketed
        ' form shown to the user.
        Dim A As Integer
        Dim B As Integer
        Dim C As Integer
        Dim D As Integer
        Dim E As Integer
        Dim F As Integer
        Dim G As Integer = 0
        Dim H As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim M As Integer
        Dim Q As Integer
        Dim R As Integer
        Dim S As Integer
        Dim T As Integer
        Dim U As Integer
        Dim V As Integer
        Dim W As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim Z As Integer
        Dim A0 As Integer
        Dim B0 As Integer
        Dim C0 As Integer
        Dim D0 As Integer
        Dim Bai1 As Integer
        Dim Bai2 As Integer
        Dim Bai3 As Integer
        Dim Bai4 As Integer

        Dim Ax As String = ""
        Dim Bx As String = ""
        Dim Ex As String = ""
        Dim Fx As String = ""
        Dim Gx As String = ""
        Dim Hx As String = ""
        Dim Ix As String = ""
        Dim Jx As String = ""
        Dim X2 As String = ""
        Dim K2 As String = ""
        Dim K22 As String
        Dim L2 As String = ""
        Dim M2 As String = ""
        Dim O2 As String = ""
        Dim Q2 As String = ""

        Dim U1 As String = ""
        Dim V1 As String = ""
        Dim W1 As String = ""

        Dim A1 As String = ""
        Dim C1 As String = ""
        Dim E1 As String = ""
        Dim E22 As String = ""
        Dim F1 As String = ""
        Dim G1 As String = ""
        Dim H1 As String = ""
        Dim I1 As String = ""

        Dim A11 As String = ""
        Dim B11 As String = ""
        Dim C11 As String = ""
        Dim D11 As String = ""

        Dim E11 As String = ""
        Dim F11 As String = ""
        Dim G11 As String = ""

        ' X2 and K22 are the variable letters appended to every coefficient string below; the
        ' answer strings U1 and V1 spell x and y directly instead.
        X2 = "x"
        K22 = "y"

        ' Regenerates the whole system until all of these hold: the determinant A*C - B*D is
        ' nonzero, both reduced solutions are integers (Q and S equal 1), each lies strictly
        ' between -10 and 10, and neither is zero.
        Do
            Do
                '2x+y=4　…①
                '3x-y=1　…②

                C0 = rnd.Next(1, 10)
                ' Each value is drawn from 1 to 9 and negated with even odds, so it is never zero;
                ' the same idiom is used for every random number in this method.
                If rnd.Next(0, 2) < 1 Then C0 = -1 * C0
                D0 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then D0 = -1 * D0
                B0 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then B0 = -1 * B0
                A0 = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then A0 = -1 * A0

                ' Expanding C0(D0x+B0y)+A0y gives A as the x coefficient and B as the y
                ' coefficient. The loop retries while either is zero, which only B can be, since
                ' C0 and D0 are nonzero.
                A = C0 * D0
                B = C0 * B0 + A0

            Loop Until A <> 0 And B <> 0

            Do
                Z = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then Z = -1 * Z
                Y = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then Y = -1 * Y
                W = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then W = -1 * W
                X = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then X = -1 * X

                ' D collects the x terms of Zx+Y(Wx+Xy) and C the y term. D is zero when Z = -Y*W,
                ' and new values are then drawn; C can never be zero.
                D = Z + Y * W
                C = Y * X

            Loop Until D <> 0 And C <> 0

            '①、②の連立方程式を解き、x、yの値を求めなさい。

            E = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then E = -1 * E
            F = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then F = -1 * F

            ' Cramer's rule gives x = (E*C - B*F)/(A*C - B*D). With the sample system A=2, B=1,
            ' E=4, D=3, C=-1, F=1, R=-5 and Q=-5, which are flipped to 5 and 5 and reduce to x=1.
            R = E * C - B * F
            Q = A * C - B * D

            ' Keeps the denominator positive so any minus sign sits on the numerator, which the
            ' sign tests in the formatting below rely on.
            If Q < 0 Then
                Q = -1 * Q
                R = -1 * R
            End If

            ' Brute-force greatest common divisor: M ends as the largest J up to 2000 that divides
            ' both. If R is zero and Q is at most 2000, M becomes Q and the result prints as
            ' "x=0", which the loop condition rejects. If Q needs a divisor above 2000, Q stays
            ' above 1 and the system is retried.
            M = 1
            For J = 1 To 2000
                If R Mod J = 0 And Q Mod J = 0 Then
                    M = J
                End If
            Next

            ' M divides both values exactly, so converting the Double quotient back to Integer
            ' loses nothing.
            R = R / M
            Q = Q / M

            ' Only the Q = 1 branch can pass the loop condition; a fraction string built here is
            ' replaced on the next pass.
            If Q = 1 Then
                U1 = "x=" + R.ToString
            Else
                If R < 0 Then
                    U1 = "x=" + "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
                Else
                    U1 = "x=" + "#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
                End If
            End If

            ' y = (E*D - A*F)/(B*D - A*C), whose denominator is the negated determinant. With the
            ' sample system, T = 12 - 2 = 10 and S = 3 + 2 = 5, which reduce to y=2.
            T = E * D - A * F
            S = B * D - A * C

            If S < 0 Then
                S = -1 * S
                T = -1 * T
            End If

            M = 1
            For K = 1 To 2000
                If T Mod K = 0 And S Mod K = 0 Then
                    M = K
                End If
            Next

            T = T / M
            S = S / M

            If S = 1 Then
                V1 = "y=" + T.ToString
            Else
                If T < 0 Then
                    V1 = "y=" + "-#" + Math.Abs(T).ToString + "/" + S.ToString + "#"
                Else
                    V1 = "y=" + "#" + Math.Abs(T).ToString + "/" + S.ToString + "#"
                End If
            End If

        Loop Until A * C <> B * D And Q = 1 And S = 1 And Math.Abs(R) < 10 And Math.Abs(T) < 10 And U1 <> "x=0" And V1 <> "y=0"

        ' Divides C0, A0 and E by their largest common divisor up to 10; all three are at most 9
        ' in size. This scales C0(D0x+B0y)+A0y=E by 1/M, so x and y are unchanged. For example,
        ' C0=2, A0=4, E=6 become 1, 2, 3.
        R = C0
        T = A0
        Q = E
        M = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        C0 = R / M
        A0 = T / M
        E = Q / M

        ' This second pass divides the terms inside and outside the bracket by the same factor,
        ' again scaling the whole equation without changing its solution.
        R = D0
        T = B0
        Q = A0
        S = E
        M = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 And Q Mod L = 0 And S Mod L = 0 Then
                M = L
            End If
        Next

        D0 = R / M
        B0 = T / M
        A0 = Q / M
        E = S / M

        ' The second equation gets the same two passes, first over Z, Y and F, then over Z, W, X
        ' and F. Each term of Zx+Y(Wx+Xy)=F contains exactly one of the divided values, so every
        ' pass scales the whole equation.
        R = Z
        T = Y
        Q = F
        M = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next
        Z = R / M
        Y = T / M
        F = Q / M

        R = Z
        T = W
        Q = X
        S = F

        M = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 And Q Mod L = 0 And S Mod L = 0 Then
                M = L
            End If
        Next
        Z = R / M
        W = T / M
        X = Q / M
        F = S / M

        R = C0
        U = A0
        T = E
        M = 1
        For L = 1 To 10
            If R Mod L = 0 And U Mod L = 0 And T Mod L = 0 Then
                M = L
            End If
        Next
        R = R / M
        U = U / M
        T = T / M

        G = 1
        For L = 1 To 10
            If R Mod L = 0 And U Mod L = 0 Then
                G = L
            End If
        Next
        R = R / G
        U = U / G

        H = 1
        For L = 1 To 10
            If U Mod L = 0 And T Mod L = 0 Then
                H = L
            End If
        Next

        U = U / H

        T = T / H

        I = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 Then
                I = L
            End If
        Next

        R = R / I
        T = T / I

        ' V is a random product of these factors and is never zero, since R, U and T are nonzero
        ' and the rest are at least 1. It divides every term outside the bracket. In the example
        ' above, case 0 gives V = 1*2*1*1*2*1*3 = 12.
        Select Case rnd.Next(0, 7)
            Case 0
                V = R * U * T * M * G * H * I
            Case 1
                V = R * M * G * H * I
            Case 2
                V = U * M * G * H * I
            Case 3
                V = T * M * G * H * I
            Case 4
                V = R * U * M * G * H * I
            Case 5
                V = R * T * M * G * H * I
            Case 6
                V = U * T * M * G * H * I

        End Select

        ' Writes C0/V in lowest terms with a positive denominator; in the example 6/12 reduces to
        ' 1/2.
        R = C0
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If


        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M
        ' A denominator of 1 prints an integer coefficient, omitting 1 and showing -1 as a bare
        ' minus sign.
        If Q = 1 Then
            Select Case R
                Case Is < -1
                    W1 = R.ToString
                Case -1
                    W1 = "-"
                Case 1
                    W1 = ""
                Case Is > 1
                    W1 = R.ToString
            End Select

        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            ' Every listed denominator has no prime factors other than 2 and 5, so the Double
            ' quotient terminates and is printed as a decimal, e.g. 1/2 as 0.5.
            W1 = (R / Q).ToString
        Else
            ' Any other denominator becomes a #num/den# string, with the sign written before the
            ' first #.
            If R < 0 Then
                W1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            Else
                W1 = "#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            End If
        End If

        ' I1 and G1 are the bracket contents D0·x and B0·y; only the second term carries a leading
        ' plus sign.
        Select Case D0
            Case Is < -1
                I1 = D0.ToString + X2
            Case -1
                I1 = "-" + X2
            Case 1
                I1 = X2
            Case Is > 1
                I1 = D0.ToString + X2
        End Select

        Select Case B0
            Case Is < -1
                G1 = B0.ToString + K22
            Case -1
                G1 = "-" + K22
            Case 1
                G1 = "+" + K22
            Case Is > 1
                G1 = "+" + B0.ToString + K22
        End Select

        ' A0/V follows the bracket, so it takes a leading plus when positive; in the example 4/12
        ' becomes +#1/3#y.
        R = A0
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If

        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M

        If Q = 1 Then
            Select Case R
                Case Is < -1
                    H1 = R.ToString + K22
                Case -1
                    H1 = "-" + K22
                Case 1
                    H1 = "+" + K22
                Case Is > 1
                    H1 = "+" + R.ToString + K22
            End Select

        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            If R < 0 Then
                H1 = (R / Q).ToString + K22
            Else
                H1 = "+" + (R / Q).ToString + K22
            End If
        Else
            If R < 0 Then
                H1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#" + K22
            Else
                H1 = "+#" + Math.Abs(R).ToString + "/" + Q.ToString + "#" + K22
            End If
        End If

        ' E/V is the right-hand side. E is never zero, so one of the two Q = 1 cases always
        ' matches. In the example 3/12 prints as 0.25.
        R = E
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If

        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M

        If Q = 1 Then
            Select Case R
                Case Is < 0
                    E1 = R.ToString
                Case Is > 0
                    E1 = R.ToString
            End Select

        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            E1 = (R / Q).ToString
        Else
            If R < 0 Then
                E1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            Else
                E1 = "#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            End If
        End If

        ' Repeats the factor split and the random divisor V for Z, Y and F of the second equation.
        R = Z
        U = Y
        T = F
        M = 1
        For L = 1 To 10
            If R Mod L = 0 And U Mod L = 0 And T Mod L = 0 Then
                M = L
            End If
        Next
        R = R / M
        U = U / M
        T = T / M

        G = 1
        For L = 1 To 10
            If R Mod L = 0 And U Mod L = 0 Then
                G = L
            End If
        Next
        R = R / G
        U = U / G

        H = 1
        For L = 1 To 10
            If U Mod L = 0 And T Mod L = 0 Then
                H = L
            End If
        Next

        U = U / H

        T = T / H

        I = 1
        For L = 1 To 10
            If R Mod L = 0 And T Mod L = 0 Then
                I = L
            End If
        Next

        R = R / I
        T = T / I

        Select Case rnd.Next(0, 7)
            Case 0
                V = R * U * T * M * G * H * I
            Case 1
                V = R * M * G * H * I
            Case 2
                V = U * M * G * H * I
            Case 3
                V = T * M * G * H * I
            Case 4
                V = R * U * M * G * H * I
            Case 5
                V = R * T * M * G * H * I
            Case 6
                V = U * T * M * G * H * I

        End Select

        ' Z/V is the leading x term, Y/V the factor before the bracket and F/V the right-hand
        ' side, each formatted by the same three-way rule as the first equation.
        R = Z
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If

        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M
        If Q = 1 Then
            Select Case R
                Case Is < -1
                    A1 = R.ToString + X2
                Case -1
                    A1 = "-" + X2
                Case 1
                    A1 = X2
                Case Is > 1
                    A1 = R.ToString + X2
            End Select


        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            A1 = (R / Q).ToString + X2
        Else
            If R < 0 Then
                A1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#" + X2
            Else
                A1 = "#" + Math.Abs(R).ToString + "/" + Q.ToString + "#" + X2

            End If
        End If


        R = Y
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If

        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M

        If Q = 1 Then
            Select Case R
                Case Is < -1
                    C1 = R.ToString
                Case -1
                    C1 = "-"
                Case 1
                    C1 = "+"
                Case Is > 1
                    C1 = "+" + R.ToString
            End Select

        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            If R < 0 Then
                C1 = (R / Q).ToString
            Else
                C1 = "+" + (R / Q).ToString
            End If
        Else
            If R < 0 Then
                C1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            Else
                C1 = "+#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            End If
        End If


        ' W and X stay whole numbers inside the bracket, because dividing Z, Y and F by V already
        ' scales every term.
        Select Case W
            Case Is < -1
                E22 = W.ToString + X2
            Case -1
                E22 = "-" + X2
            Case 1
                E22 = X2
            Case Is > 1
                E22 = W.ToString + X2
        End Select


        Select Case X
            Case Is < -1
                O2 = X.ToString + K22
            Case -1
                O2 = "-" + K22
            Case 1
                O2 = "+" + K22
            Case Is > 1
                O2 = "+" + X.ToString + K22

        End Select

        R = F
        Q = V

        If Q < 0 Then
            R = -1 * R
            Q = -1 * Q
        End If


        M = 1
        For L = 1 To 1000
            If R Mod L = 0 And Q Mod L = 0 Then
                M = L
            End If
        Next

        R = R / M
        Q = Q / M
        If Q = 1 Then
            Select Case R
                Case Is < 0
                    F1 = R.ToString
                Case Is > 0
                    F1 = R.ToString
            End Select
        ElseIf Q = 2 Or Q = 4 Or Q = 5 Or Q = 8 Or Q = 10 Or Q = 20 Or Q = 25 Or Q = 40 Or Q = 50 Then
            F1 = (R / Q).ToString
        Else
            If R < 0 Then
                F1 = "-#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            Else
                F1 = "#" + Math.Abs(R).ToString + "/" + Q.ToString + "#"
            End If
        End If
        ' Assembles the displayed equations as W1(I1G1)H1=E1 and A1C1(E22O2)=F1.
        Hx = W1 + "(" + I1 + G1 + ")" + H1 + "=" + E1
        Ex = A1 + C1 + "(" + E22 + O2 + ")=" + F1
        ' A backslash separates the parts of each stored string, here the two equations and the
        ' two answers.
        monst0 = Hx + "\" + Ex
        mkota0 = U1 + "\" + V1

        ' Recomputes the integer coefficients from the reduced values, because the passes above
        ' changed C0, D0, A0, B0, Z, W, X and Y; E and F were reduced in those same passes.
        A = C0 * D0
        B = C0 * B0 + A0
        D = Z + Y * W
        C = Y * X

        ' Bai1 and Bai2 are Smallbai(|A|,|D|) divided by |A| and by |D|. When that value is a
        ' multiple of both, A*Bai1 and D*Bai2 have equal magnitude, so x cancels. With A=2, D=3
        ' and a result of 6, Bai1=3 and Bai2=2.
        Bai1 = Smallbai(Math.Abs(A), Math.Abs(D)) / Math.Abs(A)
        Select Case A * Bai1
            Case Is < -1
                A11 = (A * Bai1).ToString + X2
            Case -1
                A11 = "-" + X2
            Case 1
                A11 = X2
            Case Is > 1
                A11 = (A * Bai1).ToString + X2
        End Select



        Select Case B * Bai1
            Case Is < -1
                B11 = (B * Bai1).ToString + K22
            Case -1
                B11 = "-" + K22
            Case 1
                B11 = "+" + K22
            Case Is > 1
                B11 = "+" + (B * Bai1).ToString + K22

        End Select

        E11 = (E * Bai1).ToString

        Bai2 = Smallbai(Math.Abs(A), Math.Abs(D)) / Math.Abs(D)

        Select Case D * Bai2
            Case Is < -1
                C11 = (D * Bai2).ToString + X2
            Case -1
                C11 = "-" + X2
            Case 1
                C11 = X2
            Case Is > 1
                C11 = (D * Bai2).ToString + X2

        End Select

        Select Case C * Bai2
            Case Is < -1
                D11 = (C * Bai2).ToString + K22
            Case -1
                D11 = "-" + K22
            Case 1
                D11 = "+" + K22
            Case Is > 1
                D11 = "+" + (C * Bai2).ToString + K22

        End Select

        G11 = (F * Bai2).ToString

        ' Same-sign x terms are removed by subtracting the scaled equations, and opposite signs by
        ' adding; Q2 holds the operator shown. Continuing the example with B=1, C=-1, E=4, F=1:
        ' 3y-(-2y) gives 5y=12-2=10.
        If A * D > 0 Then
            Q2 = "-)"
            Select Case Bai1 * B - Bai2 * C

                Case Is < -1
                    F11 = ((Bai1 * B - Bai2 * C)).ToString + K22
                Case -1
                    F11 = "-" + K22
                Case 1
                    F11 = K22
                Case Is > 1
                    F11 = ((Bai1 * B - Bai2 * C)).ToString + K22

            End Select
            E1 = (E * Bai1 - F * Bai2).ToString

        Else
            Q2 = "+)"
            Select Case Bai1 * B + Bai2 * C
                Case Is < -1
                    F11 = ((Bai1 * B + Bai2 * C)).ToString + K22
                Case -1
                    F11 = "-" + K22
                Case 1
                    F11 = K22
                Case Is > 1
                    F11 = ((Bai1 * B + Bai2 * C)).ToString + K22

            End Select
            E1 = (E * Bai1 + F * Bai2).ToString
        End If

        ' Each term is right-aligned to five characters so the two scaled equations line up in
        ' columns.
        A11 = A11.PadLeft(5)
        B11 = B11.PadLeft(5)
        C11 = C11.PadLeft(5)
        D11 = D11.PadLeft(5)
        ' Five leading spaces fill the emptied x column, so the remaining y term sits under the y
        ' terms above.
        F11 = "     " + F11.PadLeft(5)
        ' Stores the working for eliminating x: scaled equation one, scaled equation two, the
        ' operator, the resulting y equation and the y answer.
        stkota0 = A11 & B11 + "=" + E11 + "\" + C11 + D11 & "=" + G11 + "\" + Q2 + "\" + F11 & "=" + E1 + "\" + V1


        ' Same elimination for y, using multipliers built from |B| and |C| so that the y terms can
        ' match in magnitude.
        Bai3 = Smallbai(Math.Abs(B), Math.Abs(C)) / Math.Abs(B)
        Select Case A * Bai3
            Case Is < -1
                A11 = (A * Bai3).ToString + X2
            Case -1
                A11 = "-" + X2
            Case 1
                A11 = X2
            Case Is > 1
                A11 = (A * Bai3).ToString + X2
        End Select

        Select Case B * Bai3
            Case Is < -1
                B11 = (B * Bai3).ToString + K22
            Case -1
                B11 = "-" + K22
            Case 1
                B11 = "+" + K22
            Case Is > 1
                B11 = "+" + (B * Bai3).ToString + K22

        End Select

        E11 = (E * Bai3).ToString

        Bai4 = Smallbai(Math.Abs(B), Math.Abs(C)) / Math.Abs(C)

        Select Case D * Bai4
            Case Is < -1
                C11 = (D * Bai4).ToString + X2
            Case -1
                C11 = "-" + X2
            Case 1
                C11 = X2
            Case Is > 1
                C11 = (D * Bai4).ToString + X2

        End Select

        Select Case C * Bai4
            Case Is < -1
                D11 = (C * Bai4).ToString + K22
            Case -1
                D11 = "-" + K22
            Case 1
                D11 = "+" + K22
            Case Is > 1
                D11 = "+" + (C * Bai4).ToString + K22

        End Select

        G11 = (F * Bai4).ToString


        ' B*C > 0 means the y terms share a sign, so subtracting removes them.
        If B * C > 0 Then
            Q2 = "-)"
            Select Case Bai3 * A - Bai4 * D

                Case Is < -1
                    F11 = ((Bai3 * A - Bai4 * D)).ToString + X2
                Case -1
                    F11 = "-" + X2
                Case 1
                    F11 = X2
                Case Is > 1
                    F11 = ((Bai3 * A - Bai4 * D)).ToString + X2

            End Select
            E1 = (E * Bai3 - F * Bai4).ToString

        Else
            Q2 = "+)"
            Select Case Bai3 * A + Bai4 * D
                Case Is < -1
                    F11 = ((Bai3 * A + Bai4 * D)).ToString + X2
                Case -1
                    F11 = "-" + X2
                Case 1
                    F11 = X2
                Case Is > 1
                    F11 = ((Bai3 * A + Bai4 * D)).ToString + X2

            End Select
            E1 = (E * Bai3 + F * Bai4).ToString
        End If

        A11 = A11.PadLeft(5)
        B11 = B11.PadLeft(5)
        C11 = C11.PadLeft(5)
        D11 = D11.PadLeft(5)
        ' Trailing spaces fill the emptied y column, leaving the x term under the x terms above.
        F11 = F11.PadLeft(5) + "     "

        ' Stores the working for eliminating y, ending with the x answer.
        stkota1 = A11 & B11 + "=" + E11 + "\" + C11 + D11 & "=" + G11 + "\" + Q2 + "\" + F11 & "=" + E1 + "\" + U1

        ' Builds the plain integer form Ax+By=E and Dx+Cy=F from the recomputed coefficients.
        Select Case A
            Case Is < -1
                Ax = A.ToString + X2
            Case -1
                Ax = "-" + X2
            Case 1
                Ax = X2
            Case Is > 1
                Ax = A.ToString + X2
        End Select

        Select Case B
            Case Is < -1
                Bx = B.ToString + K22
            Case -1
                Bx = "-" + K22
            Case 1
                Bx = "+" + K22
            Case Is > 1
                Bx = "+" + B.ToString + K22
        End Select

        ' E1 is reused here, after its displayed-equation and elimination values have already been
        ' copied into Hx, stkota0 and stkota1.
        E1 = E.ToString

        Select Case D
            Case Is < -1
                Ix = D.ToString + X2
            Case -1
                Ix = "-" + X2
            Case 1
                Ix = X2
            Case Is > 1
                Ix = D.ToString + X2
        End Select

        Select Case C
            Case Is < -1
                Jx = C.ToString + K22
            Case -1
                Jx = "-" + K22
            Case 1
                Jx = "+" + K22
            Case Is > 1
                Jx = "+" + C.ToString + K22
        End Select

        F1 = F.ToString

        stkota2 = Ax + Bx + "=" + E1 + "\" + Ix + Jx + "=" + F1

    End Sub

End Class
