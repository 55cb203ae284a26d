' Builds ten random simultaneous linear equation problems whose equations contain brackets, and
' draws the first three on the form's picture. Each problem draws coefficients from rnd, uses
' Cramer's rule to check that the system is solvable with small fractional answers, and divides
' common factors out of each equation. It then stores the problem text in monst, the answer text
' in mkota, and worked elimination steps in stkota at offsets 0, 10 and 20. Items in these arrays
' are joined with "\" so that later steps can split them apart again. The drawing goes through
' Gyou2 and Gkakko, and the finished img is handed to PictureBox1 at the end.
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' The method fills monst, mkota and stkota for problems 1 to 10 before drawing anything, so it
    ''' reads these arrays only after all ten problems are built.
    ''' </summary>
    Public Sub Mon6()
        Dim ip As Integer
        Dim A As Integer
        Dim B As Integer
        Dim C As Integer
        Dim D As Integer
        Dim E As Integer
        Dim F As Integer
        Dim H As Integer
        Dim I As Integer
        Dim J As Integer
        Dim K As Integer
        Dim L As Integer
        Dim M As Integer
        Dim N As Integer
        Dim O As Integer
        Dim P As Integer
        Dim Q As Integer
        Dim R As Integer
        Dim S As Integer
        Dim T As Integer
        Dim U As Integer
        Dim U2 As Integer
        Dim V As Integer
        Dim W As Integer
        Dim X As Integer
        Dim Y As Integer
        Dim bangou As Integer
        Dim basyo As Integer
        Dim Z As String
        Dim Za As String
        Dim Zb As String
        Dim Zc As String
        Dim Zd As String
        Dim Ze As String
        Dim Zf As String
        Dim Zg As String
        Dim Zh As String
        Dim Zi As String
        Dim Zj As String
        Dim Zl As String
        Dim Zm As String
        Dim Zn As String
        Dim Zo As String
        Dim Zp As String
        Dim Zq As String
        Dim Zr As String
        Dim Zs As String
        Dim Zt As String
        Dim Zu As String
        Dim Zy As String
        Dim Zz As String
        Dim ZZA As String
        Dim ZZB As String
        Dim ZZC As String
        Dim ZZD As String
        Dim ZZE As String
        Dim ZZF As String
        Dim ZZG As String
        Dim ZZH As String
        Dim ZZI As String

        syoki()

        miti(1) = 7

        ' Whites out a 600 by 610 area through g so that nothing from an earlier set of problems
        ' stays visible.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        ' Slot 0 holds the instruction heading, and problems use slots 1 to 10.
        monst(0) = "次の連立方程式を解きなさい。"

        For bangou = 1 To 10
            ' Every piece of text is cleared so that nothing from the previous problem carries
            ' over. Zd and Ze are then set to the letters appended to x and y coefficients.
            Y = 0
            Zp = ""
            Zq = ""
            Zr = ""
            Zd = ""
            Zl = ""
            Ze = ""
            Zf = ""
            Zm = ""
            Zn = ""
            Z = ""
            Za = ""
            Zb = ""
            Zc = ""
            Zs = ""
            Zo = ""
            Zy = ""
            Zt = ""
            Zu = ""
            Zg = ""
            Zh = ""
            ZZH = ""
            Zi = ""
            ZZI = ""
            ZZA = ""
            ZZB = ""
            ZZD = ""
            Zz = ""
            ZZC = ""
            ZZG = ""
            ZZE = ""
            ZZF = ""
            Zd = "x"
            Ze = "y"
            ' Repeats until the system has a single solution, with reduced denominators of 10 or
            ' less and numerators below 10 in absolute value.
            Do
                ' The first equation has the form U(Xx+Wy)+Vy=E, which expands to Ax+By=E with
                ' A=U*X and B=U*W+V. The draw is retried if A or B comes out zero, which can
                ' happen when U*W cancels V.
                Do
                    U = rnd.Next(1, 10)
                    ' rnd.Next(1, 10) gives 1 to 9, and this test flips the sign about half the
                    ' time, so each coefficient is a nonzero value from -9 to 9.
                    If rnd.Next(0, 2) < 1 Then
                        U = -1 * U
                    End If
                    X = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        X = -1 * X
                    End If

                    W = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        W = -1 * W
                    End If

                    V = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        V = -1 * V
                    End If

                    A = U * X
                    B = U * W + V
                Loop Until A <> 0 And B <> 0
                ' The second equation has the form Sx+R(U2x+Ty)=F, which expands to Dx+Cy=F with
                ' D=S+R*U2 and C=R*T. Both must be nonzero.
                Do
                    S = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        S = -1 * S
                    End If
                    R = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        R = -1 * R
                    End If

                    U2 = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        U2 = -1 * U2
                    End If
                    T = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then
                        T = -1 * T
                    End If

                    D = S + R * U2
                    C = R * T
                Loop Until D <> 0 And C <> 0

                ' The right-hand constants range from -29 to 29, and zero is allowed.
                E = rnd.Next(1, 60) - 30
                F = rnd.Next(1, 60) - 30

                ' Cramer's rule gives x=O/N. For example, A=2, B=1, D=1, C=1, E=5 and F=3 give N=1
                ' and O=2, so x=2 (check: 2*2+1=5 and 2+1=3).
                O = E * C - B * F
                N = A * C - B * D

                ' Keeps the denominator positive so that any minus sign ends up on the numerator.
                If N < 0 Then
                    N = -1 * N
                    O = -1 * O
                End If
                M = 1
                For I = 1 To N
                    If O Mod I = 0 And N Mod I = 0 Then
                        M = I
                    End If
                Next
                O = O / M
                N = N / M
                ' Whole answers are written plainly. Fractions put the sign before the first # and
                ' the reduced numerator/denominator between # marks.
                If N = 1 Then
                    Zh = "x=" + O.ToString
                Else
                    If O < 0 Then
                        Zh = "x=-#" + Math.Abs(O).ToString + "/" + N.ToString + "#"
                    Else
                        Zh = "x=#" + Math.Abs(O).ToString + "/" + N.ToString + "#"
                    End If

                End If

                ' The same rule gives y=Q/P, with the denominator B*D-A*C. With the example above,
                ' P=-1 and Q=-1 flip to y=1.
                Q = E * D - A * F
                P = B * D - A * C

                If P < 0 Then
                    P = -1 * P
                    Q = -1 * Q
                End If
                M = 1
                For I = 1 To P
                    If Q Mod I = 0 And P Mod I = 0 Then
                        M = I
                    End If
                Next
                Q = Q / M
                P = P / M
                If P = 1 Then
                    Zi = "y=" + Q.ToString
                Else
                    If Q < 0 Then
                        Zi = "y=-#" + Math.Abs(Q).ToString + "/" + P.ToString + "#"
                    Else
                        Zi = "y=#" + Math.Abs(Q).ToString + "/" + P.ToString + "#"
                    End If

                End If
            Loop Until A * C <> B * D And N < 11 And P < 11 And Math.Abs(O) < 10 And Math.Abs(Q) < 10

            ' Divides the first equation by the largest common factor up to 10 of U, V and E. For
            ' example, U=2, V=4 and E=6 become 1, 2 and 3. The whole equation is scaled, so the
            ' solution does not change. Because M divides each value, the Integer results stay
            ' exact.
            M = 1

            For I = 1 To 10
                If U Mod I = 0 And V Mod I = 0 And E Mod I = 0 Then
                    M = I
                End If
            Next
            U = U / M : V = V / M : E = E / M


            ' A second reduction divides out a factor common to the bracket terms X, W, V and E,
            ' which also scales the whole first equation.
            M = 1
            For I = 1 To 10
                If X Mod I = 0 And W Mod I = 0 And V Mod I = 0 And E Mod I = 0 Then
                    M = I
                End If
            Next
            X = X / M : W = W / M : V = V / M : E = E / M

            ' The same two reductions are applied to the second equation: first S, R and F, then
            ' S, U2, T and F.
            M = 1
            For I = 1 To 10
                If S Mod I = 0 And R Mod I = 0 And F Mod I = 0 Then
                    M = I
                End If
            Next
            S = S / M : R = R / M : F = F / M


            M = 1
            For I = 1 To 10
                If S Mod I = 0 And U2 Mod I = 0 And T Mod I = 0 And F Mod I = 0 Then
                    M = I
                End If
            Next
            S = S / M : U2 = U2 / M : T = T / M : F = F / M


            ' Coefficient 1 is written as nothing and -1 as "-". The leading term gets no "+".
            ' Because every coefficient here is nonzero, one branch always matches. For example,
            ' U=-1, X=2, W=-3, V=1 and E=4 produce "-(2x-3y)+y=4".
            Select Case U
                Case Is < -1
                    ZZC = U.ToString
                Case -1
                    ZZC = "-"
                Case 1
                    ZZC = ""
                Case Is > 1
                    ZZC = U.ToString
            End Select

            Select Case X
                Case Is < -1
                    ZZF = X.ToString + Zd
                Case -1
                    ZZF = "-" + Zd
                Case 1
                    ZZF = Zd
                Case Is > 1
                    ZZF = X.ToString + Zd
            End Select

            ' Terms that follow another term carry an explicit "+" when they are positive.
            Select Case W
                Case Is < -1
                    ZZE = W.ToString + Ze
                Case -1
                    ZZE = "-" + Ze
                Case 1
                    ZZE = "+" + Ze
                Case Is > 1
                    ZZE = "+" + W.ToString + Ze
            End Select
            Select Case V
                Case Is < -1
                    ZZG = V.ToString + Ze
                Case -1
                    ZZG = "-" + Ze
                Case 1
                    ZZG = "+" + Ze
                Case Is > 1
                    ZZG = "+" + V.ToString + Ze
            End Select
            Select Case S
                Case Is < -1
                    ZZA = S.ToString + Zd
                Case -1
                    ZZA = "-" + Zd
                Case 1
                    ZZA = Zd
                Case Is > 1
                    ZZA = S.ToString + Zd
            End Select
            ' R is the factor in front of the bracket but comes after Sx, so a positive R needs a
            ' leading "+".
            Select Case R
                Case Is < -1
                    ZZB = R.ToString
                Case -1
                    ZZB = "-"
                Case 1
                    ZZB = "+"
                Case Is > 1
                    ZZB = "+" + R.ToString
            End Select

            Select Case U2
                Case Is < -1
                    ZZD = U2.ToString + Zd
                Case -1
                    ZZD = "-" + Zd
                Case 1
                    ZZD = Zd
                Case Is > 1
                    ZZD = U2.ToString + Zd
            End Select
            Select Case T
                Case Is < -1
                    Zz = T.ToString + Ze
                Case -1
                    Zz = "-" + Ze
                Case 1
                    Zz = "+" + Ze
                Case Is > 1
                    Zz = "+" + T.ToString + Ze
            End Select

            Zl = E.ToString
            Zm = F.ToString
            ' Which equation is shown first is chosen at random. The answer and worked steps do
            ' not depend on this order.
            If rnd.Next(0, 2) < 1 Then
                '連立方程式の問題文をランダムに成立させる
                ZZH = ZZC + "(" + ZZF + ZZE + ")" + ZZG + "=" + Zl
                ZZI = ZZA + ZZB + "(" + ZZD + Zz + ")=" + Zm
            Else
                ZZI = ZZC + "(" + ZZF + ZZE + ")" + ZZG + "=" + Zl
                ZZH = ZZA + ZZB + "(" + ZZD + Zz + ")=" + Zm
            End If

            '連立方程式の作成
            monst(bangou) = ZZH + "\" + ZZI
            '出題上の最下部の答え
            mkota(bangou) = Zh + "\" + Zi


            ' A, B, D and C are recomputed from the reduced coefficients, because the values
            ' checked in the loop above belong to the unreduced equations.
            A = U * X
            B = U * W + V
            D = S + R * U2
            C = R * T


            '消去上の各項目の掛ける数を求める為
            H = Smallbai(Math.Abs(A), Math.Abs(D)) / Math.Abs(A)
            ' H, computed just above, multiplies the first equation in the steps that eliminate x.
            ' Z, Za and Zy hold its scaled terms.
            Select Case A * H
                Case Is < -1
                    Z = (A * H).ToString + Zd
                Case -1
                    Z = "-" + Zd
                Case 1
                    Z = Zd
                Case Is > 1
                    Z = (A * H).ToString + Zd
            End Select

            Select Case B * H
                Case Is < -1
                    Za = (B * H).ToString + Ze
                Case -1
                    Za = "-" + Ze
                Case 1
                    Za = "+" + Ze
                Case Is > 1
                    Za = "+" + (B * H).ToString + Ze
            End Select

            Zy = (E * H).ToString

            '消去上の各項目の掛ける数を求める為
            K = Smallbai(Math.Abs(A), Math.Abs(D)) / Math.Abs(D)
            ' K multiplies the second equation, which gives the terms Zb and Zc and the constant
            ' Zo.
            Select Case D * K
                Case Is < -1
                    Zb = (D * K).ToString + Zd
                Case -1
                    Zb = "-" + Zd
                Case 1
                    Zb = Zd
                Case Is > 1
                    Zb = (D * K).ToString + Zd
            End Select
            Select Case C * K
                Case Is < -1
                    Zc = (C * K).ToString + Ze
                Case -1
                    Zc = "-" + Ze
                Case 1
                    Zc = "+" + Ze
                Case Is > 1
                    Zc = "+" + (C * K).ToString + Ze
            End Select
            Zo = (F * K).ToString

            ' When A and D have the same sign, the scaled equations are subtracted ("-)").
            ' Otherwise they are added ("+)"). The y coefficient and constant are combined to
            ' match.
            If A * D > 0 Then
                Zn = "-)"
                Select Case H * B - K * C
                    Case Is < -1
                        Zg = (H * B - K * C).ToString + Ze
                    Case -1
                        Zg = "-" + Ze
                    Case 1
                        Zg = Ze
                    Case Is > 1
                        Zg = (H * B - K * C).ToString + Ze
                End Select
                Zl = ((E * H - F * K)).ToString
            Else
                Zn = "+)"
                Select Case H * B + K * C
                    Case Is < -1
                        Zg = (H * B + K * C).ToString + Ze
                    Case -1
                        Zg = "-" + Ze
                    Case 1
                        Zg = Ze
                    Case Is > 1
                        Zg = (H * B + K * C).ToString + Ze
                End Select
                Zl = ((E * H + F * K)).ToString
            End If


            ' Padding to width 5 lines the columns up. The five extra spaces in front of Zg put
            ' the remaining y term under the y column.
            Z = Z.PadLeft(5) : Za = Za.PadLeft(5) : Zb = Zb.PadLeft(5) : Zc = Zc.PadLeft(5) : Zg = "     " + Zg.PadLeft(5)
            ' The x-elimination steps are stored as the two scaled equations, the operation mark
            ' and the combined equation, followed by the y answer Zi.
            stkota(bangou) = Z + Za + "=" + Zy + "\" + Zb + Zc + "=" + Zo + "\" + Zn + "\" + Zg + "=" + Zl + "\" + Zi

            '消去上の各項目の掛ける数を求める為
            J = Smallbai(Math.Abs(B), Math.Abs(C)) / Math.Abs(B)
            ' The y-elimination mirrors the steps above, with J scaling the first equation and L
            ' the second.
            Select Case A * J
                Case Is < -1
                    Z = (A * J).ToString + Zd
                Case -1
                    Z = "-" + Zd
                Case 1
                    Z = Zd
                Case Is > 1
                    Z = (A * J).ToString + Zd
            End Select

            Select Case B * J
                Case Is < -1
                    Za = (B * J).ToString + Ze
                Case -1
                    Za = "-" + Ze
                Case 1
                    Za = "+" + Ze
                Case Is > 1
                    Za = "+" + (B * J).ToString + Ze
            End Select

            Zy = (E * J).ToString

            '消去上の各項目の掛ける数を求める為
            L = Smallbai(Math.Abs(B), Math.Abs(C)) / Math.Abs(C)
            Select Case D * L
                Case Is < -1
                    Zb = (D * L).ToString + Zd
                Case -1
                    Zb = "-" + Zd
                Case 1
                    Zb = Zd
                Case Is > 1
                    Zb = (D * L).ToString + Zd
            End Select
            Select Case C * L
                Case Is < -1
                    Zc = (C * L).ToString + Ze
                Case -1
                    Zc = "-" + Ze
                Case 1
                    Zc = "+" + Ze
                Case Is > 1
                    Zc = "+" + (C * L).ToString + Ze
            End Select
            Zo = (F * L).ToString

            ' Equal signs of B and C mean subtraction, as in the x case. The remaining term here
            ' is in x.
            If B * C > 0 Then
                Zn = "-)"
                Select Case J * A - L * D
                    Case Is < -1
                        Zg = (J * A - L * D).ToString + Zd
                    Case -1
                        Zg = "-" + Zd
                    Case 1
                        Zg = Zd
                    Case Is > 1
                        Zg = (J * A - L * D).ToString + Zd
                End Select
                Zl = ((E * J - F * L)).ToString
            Else
                Zn = "+)"
                Select Case J * A + L * D
                    Case Is < -1
                        Zg = (J * A + L * D).ToString + Zd
                    Case -1
                        Zg = "-" + Zd
                    Case 1
                        Zg = Zd
                    Case Is > 1
                        Zg = (J * A + L * D).ToString + Zd
                End Select
                Zl = ((E * J + F * L)).ToString
            End If

            ' Zg is padded on the right this time, which keeps the x term in the x column.
            Z = Z.PadLeft(5) : Za = Za.PadLeft(5) : Zb = Zb.PadLeft(5) : Zc = Zc.PadLeft(5) : Zg = Zg.PadLeft(5) + "     "
            ' The y-elimination steps go in slots 11 to 20 and end with the x answer Zh.
            stkota(bangou + 10) = Z + Za + "=" + Zy + "\" + Zb + Zc + "=" + Zo + "\" + Zn + "\" + Zg + "=" + Zl + "\" + Zh
            ' Builds the expanded form Ax+By=E and Dx+Cy=F, without brackets, for slots 21 to 30.
            ' Zl is reset to E here because the elimination steps overwrote it.
            Select Case A
                Case Is < -1
                    Zp = A.ToString + Zd
                Case -1
                    Zp = "-" + Zd
                Case 1
                    Zp = Zd
                Case Is > 1
                    Zp = A.ToString + Zd
            End Select
            Select Case B
                Case Is < -1
                    Zq = B.ToString + Ze
                Case -1
                    Zq = "-" + Ze
                Case 1
                    Zq = "+" + Ze
                Case Is > 1
                    Zq = "+" + B.ToString + Ze
            End Select
            Zl = E.ToString
            Select Case D
                Case Is < -1
                    Zr = D.ToString + Zd
                Case -1
                    Zr = "-" + Zd
                Case 1
                    Zr = Zd
                Case Is > 1
                    Zr = D.ToString + Zd
            End Select
            Select Case C
                Case Is < -1
                    Zf = C.ToString + Ze
                Case -1
                    Zf = "-" + Ze
                Case 1
                    Zf = "+" + Ze
                Case Is > 1
                    Zf = "+" + C.ToString + Ze
            End Select
            Zm = F.ToString
            stkota(bangou + 20) = Zp + Zq + "=" + Zl + "\" + Zr + Zf + "=" + Zm
        Next


        ' Draws the heading at the top left.
        Gyou2(0, 0, monst(0), 25)

        ' Only problems 1 to 3 are drawn. For these, the offsets A and B are zero.
        For ip = 1 To 3

            If ip < 4 Then
                A = 0
                B = 0
            Else
                A = 300
                B = -510
            End If

            ' IndexOf finds the first "\", which separates the two equations. The equation text
            ' itself contains no backslash.
            Zj = monst(ip)
            basyo = Zj.IndexOf("\")
            ZZH = Zj.Substring(0, basyo)
            ZZI = Zj.Substring(basyo + 1)

            Zj = mkota(ip)
            basyo = Zj.IndexOf("\")
            Zh = Zj.Substring(0, basyo)
            Zi = Zj.Substring(basyo + 1)

            ' Each problem takes a 170-pixel band, so the labels sit at y=70, 240 and 410. The
            ' second equation is drawn 55 pixels below the first, after Gkakko draws the brace.
            Gyou2(0 + A, 170 * ip - 100 + B, "(" + ip.ToString + ")", 20)
            Gkakko(70 + A, 170 * ip - 90 + B, 150)
            Gyou2(100 + A - 14, 170 * ip - 100 + B, ZZH, 20)
            Gyou2(100 + A - 14, 170 * ip - 100 + 55 + B, ZZI, 20)
            ' The answers are drawn 110 pixels down only when RadioButton5 is selected.
            If RadioButton5.Checked = True Then
                Gyou2(100 + A, 170 * ip - 100 + 110 + B, Zh + "," + Zi, 30)
            End If

        Next

        ' Displays img in the picture box once every drawing call has finished.
        PictureBox1.Image = img

    End Sub




End Class
