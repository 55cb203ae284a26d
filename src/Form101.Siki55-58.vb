' Generates random exercises that multiply, or in Siki58 multiply and divide, three monomials with
' integer or fractional coefficients. Each method fills the form's shared fields with the problem
' text, an intermediate step and the simplified product. Every method first calls syoki and sets
' monst(0) and miti(1). It then draws letters and coefficients from rnd, retrying until the
' combined coefficient stays small. Siki55–57 reduce each factor's fraction, write the three
' factors to monst0 in one of six random orders, put the reduced product in mkota0, and put one
' fraction holding all the coefficients in stkota0. Siki58 rewrites the division as multiplication
' by a reciprocal, and fractions appear as "#numerator/denominator#", with "^" and "~" after the
' letters or numbers that carry the second and third powers.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds (x/y·X)² × (a/b·YZ) × (c/d·Z), where X, Y, Z are the chosen letters, so the product
    ''' is x²·a·c/(y²·b·d)·X²YZ². Example: x=-2, y=3, a=3, b=4, c=-1, d=1 gives -12/36, which
    ''' reduces to -1/3, and mkota0 becomes "-#1/3#x^yz^".
    ''' </summary>
    Public Sub Siki55() '式
        syoki()
        miti(1) = 1
        ' The prompt tells the learner to carry out the calculation that follows.
        monst(0) = "次の計算をしなさい。"
        'ここから
        Dim x, y As Integer
        Dim a, b, c, d As Integer
        Dim mx, my, mz As String
        Dim m, i As Integer
        Dim s, t, u As Integer
        Dim g As Integer
        Dim kxy, kxz, kyx, kyz As String
        Dim kzx, kzz, kx As String
        Dim mx0, my0, mz0 As String
        ' Every piece starts as "" so that later concatenations stay defined wherever a branch
        ' assigns nothing.
        mx = "" : my = "" : mz = ""
        mx0 = "" : my0 = "" : mz0 = ""
        kx = ""
        kxy = "" : kxz = "" : kyx = "" : kyz = ""
        kzx = "" : kzz = ""
        '計算用パラメータの信乱数割り当て
        x = rnd.Next(0, 9)
        ' rnd.Next(0, 9) yields 0 to 8, so the letters x, y, z are used eight times in nine and a,
        ' b, c once in nine.
        Select Case x '設定（ここから）
            Case 0 To 7
                mx = "x"
                my = "y"
                mz = "z"
            Case 8
                mx = "a"
                my = "b"
                mz = "c"
        End Select
        ' Draws signed numerators x, a, c in ±1..9 and positive denominators y, b, d in 1..9. It
        ' retries until the product's reduced numerator is below 100 in magnitude and its
        ' denominator is below 100. Only this test uses the reduced s and t; they are recomputed
        ' later from the reduced factors.
        Do
            x = rnd.Next(1, 10)
            ' rnd.Next(0, 2) returns 0 or 1, so each sign flip happens with probability one half.
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            y = rnd.Next(1, 10)
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            s = x * x * a * c : t = y * y * b * d : u = 1
            ' u ends as the largest i up to 1000 that divides both s and t, because later matches
            ' overwrite earlier ones. This is the greatest common divisor whenever that divisor is
            ' at most 1000. Mod gives zero for exact multiples of either sign, so a negative s
            ' works.
            For i = 1 To 1000
                If s Mod i = 0 And t Mod i = 0 Then u = i
            Next
            s = s / u : t = t / u
        Loop Until Math.Abs(s) < 100 And t < 100
        'Do until end
        s = x : t = y : u = 1
        ' Reduces x/y by their common divisor. A limit of 10 is enough because both values are at
        ' most 9 in magnitude. Example: x=-6, y=4 gives u=2 and the factor -3/2.
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        x = s / u : y = t / u
        ' With a whole coefficient (y=1), the squared factor is a parenthesized term followed by
        ' "^". A 1 is dropped, and -1 becomes a bare minus. A fractional coefficient is wrapped in
        ' Í…Ì and then followed by Ò.
        Select Case y 'm1
            Case 1
                Select Case x '係数
                    Case Is < -1
                        mx0 = "(" & x.ToString & mx & ")^"
                    Case -1
                        mx0 = "(-" & mx & ")^"
                    Case 1
                        mx0 = mx & "^"
                    Case Is > 1
                        mx0 = "(" & x.ToString & mx & ")^"
                End Select
            Case Else
                If x < 0 Then
                    mx0 = "Í-#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx & "ÌÒ"
                Else
                    mx0 = "Í#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx & "ÌÒ"
                End If
        End Select
        'm1
        s = a : t = b : u = 1
        ' Same reduction for a/b; for example, a=-6, b=8 becomes -3/4.
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        a = s / u : b = t / u
        'm2
        Select Case b '係数
            Case 1
                Select Case a '係数
                    Case Is < -1
                        my0 = "(" & a.ToString & my & mz & ")"
                    Case -1
                        my0 = "(-" & my & mz & ")"
                    Case 1
                        my0 = my & mz
                    Case Is > 1
                        my0 = a.ToString & my & mz
                End Select
            Case Else
                If a < 0 Then
                    my0 = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & mz & "Ì"
                Else
                    my0 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & mz
                End If
        End Select
        'm2
        s = c : t = d : u = 1
        ' Same reduction for c/d.
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        c = s / u : d = t / u
        'm3
        Select Case d
            Case 1
                Select Case c
                    Case Is < -1
                        mz0 = "(" & c.ToString & mz & ")"
                    Case -1
                        mz0 = "(-" & mz & ")"
                    Case 1
                        mz0 = mz
                    Case Is > 1
                        mz0 = c.ToString & mz
                End Select
            Case Else
                If c < 0 Then
                    mz0 = "Í-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz & "Ì"
                Else
                    mz0 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz
                End If
        End Select
        ' Picks one of the six orders of the three factors with equal chance; the product is the
        ' same in every order.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = mx0 & "×" & my0 & "×" & mz0
            Case 1
                monst0 = mx0 & "×" & mz0 & "×" & my0
            Case 2
                monst0 = my0 & "×" & mx0 & "×" & mz0
            Case 3
                monst0 = my0 & "×" & mz0 & "×" & mx0
            Case 4
                monst0 = mz0 & "×" & my0 & "×" & mx0
            Case 5
                monst0 = mz0 & "×" & mx0 & "×" & my0
        End Select
        ' Recomputes the coefficient from the reduced factors, so it equals the fraction the retry
        ' loop accepted. The divisor search runs up to t, which is positive and therefore bounds
        ' any common divisor.
        s = x * x * a * c : t = y * y * b * d : u = 1
        For i = 1 To t
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        g = s / u : m = t / u
        'minst
        Select Case m
            Case 1
                Select Case g
                    Case Is < -1
                        kx = g.ToString
                    Case -1
                        kx = "-"
                    Case 1
                        kx = ""
                    Case Is > 1
                        kx = g.ToString
                End Select
            Case Else
                If g < 0 Then
                    kx = "-#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                Else
                    kx = "#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                End If
        End Select
        ' X is squared and Y appears once. Z appears once from the second factor and once from the
        ' third, which gives X^, then Y, then Z^.
        mkota0 = kx & mx & "^" & my & mz & "^"
        ' kxy, kyx and kxz are the numerator pieces (x with its square mark, then a, then c). kyz,
        ' kzx and kzz are the denominator pieces (y, b, d). Each piece carries a trailing "× "
        ' unless it closes its row, and a coefficient of 1 is left empty.
        Select Case y
            Case 1
                Select Case x '係数
                    Case Is < -1
                        kxy = "(" & x.ToString & ")^× "
                    Case -1
                        kxy = "(-1)^× "
                    Case 1
                        kxy = ""
                    Case Is > 1
                        kxy = x.ToString & "^× "
                End Select
                ' A whole first coefficient contributes nothing to the denominator.
                kyz = ""
            Case Else
                If x < 0 Then
                    kxy = "(" & x.ToString & ")^× "
                Else
                    kxy = x.ToString & "^× "
                    If x = 1 Then
                        kxy = ""
                    End If
                End If
                kyz = y.ToString & "^× "
        End Select
        Select Case b '係数
            Case 1
                Select Case a '係数
                    Case Is < -1
                        kyx = "(" & a.ToString & ")× "
                    Case -1
                        kyx = "(-1)× "
                    Case 1
                        kyx = ""
                    Case Is > 1
                        kyx = a.ToString & "× "
                End Select
                kzx = ""
            Case Else
                If a < 0 Then
                    kyx = "(" & a.ToString & ")× "
                Else
                    kyx = a.ToString & "× "
                End If
                ' A numerator of 1 over b is left out of the numerator, while b still goes into
                ' the denominator.
                If a = 1 Then
                    kyx = ""
                End If
                kzx = b.ToString & "× "
        End Select
        Select Case d '係数
            Case 1
                Select Case c '係数
                    Case Is < -1
                        kxz = "(" & c.ToString & ")"
                    Case -1
                        kxz = "(-1)"
                    Case 1
                        kxz = ""
                    Case Is > 1
                        kxz = c.ToString
                End Select
                kzz = ""
            Case Else
                If c < 0 Then
                    kxz = "(" & c.ToString & ")"
                Else
                    kxz = c.ToString
                    If c = 1 Then
                        kxz = ""
                    End If
                End If
                kzz = d.ToString
        End Select
        ' When d is 1, the last denominator piece is empty, so b closes the denominator and is
        ' rebuilt without the "× " separator.
        If kzz = "" Then
            kzx = b.ToString
            If b = 1 Then
                kzx = ""
            End If
        End If
        ' Likewise, when c is 1 the numerator ends with a, so a is rebuilt without its separator.
        If kxz = "" Then
            If a < 0 Then
                kyx = "(" & a.ToString & ")"
            Else
                kyx = a.ToString
            End If
            If a = 1 Then
                kyx = ""
            End If
        End If
        ' With kyx and kxz both empty, kxy closes the numerator and drops its "× "; when x is 1
        ' too, the numerator reads 1.
        If kxz = "" And kyx = "" Then
            kxy = kxy.Replace("× ", "")
            If x = 1 Then kxy = "1"
        End If
        ' If both later denominator pieces are empty, y alone forms the denominator. It is written
        ' as 1 when y is 1, so the fraction still has a denominator.
        If kzz = "" And kzx = "" Then
            kyz = y.ToString & "^"
            If y = 1 Then : kyz = "1" : End If
        End If
        ' Example with x=-2, y=3, a=3, b=4, c=-1, d=1: the pieces are "(-2)^× ", "3× ", "(-1)"
        ' over "3^× ", "4", "". The result is "#(-2)^× 3× (-1)/3^× 4#×x^yz^".
        stkota0 = "#" & kxy & kyx & kxz & "/" & kyz & kzx & kzz & "#×" & mx & "^" & my & mz & "^"
        ' When all three denominators are 1, the fraction marks are dropped and only the numerator
        ' product is kept.
        If y = 1 And b = 1 And d = 1 Then
            stkota0 = kxy & kyx & kxz & "×" & mx & "^" & my & mz & "^"
        End If
        ' The final step is the simplified product itself, and stkota2 is cleared.
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same scheme as Siki55, but the square sits on the second factor: (x/y·X) × (a/b·YZ)² ×
    ''' (c/d·Z). The coefficient is x·a²·c/(y·b²·d), and the letters become X Y² Z³ because Z comes
    ''' twice from the squared factor and once from the third.
    ''' </summary>
    Public Sub Siki56() '式
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'ここから
        Dim x, y As Integer
        Dim a, b, c, d As Integer
        Dim mx, my, mz As String
        Dim m, i As Integer
        Dim s, t, u As Integer
        Dim g As Integer
        Dim kxy, kxz, kyx, kyz As String
        Dim kzx, kzz, kx As String
        Dim mx0, my0, mz0 As String
        mx = "" : my = "" : mz = ""
        mx0 = "" : my0 = "" : mz0 = ""
        kx = ""
        kxy = "" : kxz = "" : kyx = "" : kyz = ""
        kzx = "" : kzz = ""
        '計算用パラメータの信乱数割り当て
        x = rnd.Next(0, 9)
        ' Same letter choice as Siki55: x, y, z eight times in nine.
        Select Case x '設定（ここから）
            Case 0 To 7
                mx = "x"
                my = "y"
                mz = "z"
            Case 8
                mx = "a"
                my = "b"
                mz = "c"
        End Select
        Do
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            y = rnd.Next(1, 10)
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            ' The retry test squares a and b here, matching the squared second factor.
            s = x * a * a * c : t = y * b * b * d : u = 1
            For i = 1 To 1000
                If s Mod i = 0 And t Mod i = 0 Then u = i
            Next
            s = s / u : t = t / u
        Loop Until Math.Abs(s) < 100 And t < 100
        'Do until end
        s = x : t = y : u = 1
        ' Reduces x/y; with both values within ±9, a limit of 10 covers every common divisor.
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        x = s / u : y = t / u
        ' The first factor is not raised to a power, so only a negative whole coefficient or a
        ' negative fraction gets brackets or Í…Ì marks.
        Select Case y 'm1
            Case 1
                Select Case x '係数
                    Case Is < -1
                        mx0 = "(" & x.ToString & mx & ")"
                    Case -1
                        mx0 = "(-" & mx & ")"
                    Case 1
                        mx0 = mx
                    Case Is > 1
                        mx0 = x.ToString & mx
                End Select
            Case Else
                If x < 0 Then
                    mx0 = "Í-#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx & "Ì"
                Else
                    mx0 = "#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx
                End If
        End Select
        'm1
        s = a : t = b : u = 1
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        a = s / u : b = t / u
        'm2
        Select Case b '係数
            ' Because this factor is squared, every whole coefficient is parenthesized, including
            ' 1, so the "^" covers both letters. A fraction is wrapped in Í…Ì and followed by Ò.
            Case 1
                Select Case a '係数
                    Case Is < -1
                        my0 = "(" & a.ToString & my & mz & ")^"
                    Case -1
                        my0 = "(-" & my & mz & ")^"
                    Case 1
                        my0 = "(" & my & mz & ")^"
                    Case Is > 1
                        my0 = "(" & a.ToString & my & mz & ")^"
                End Select
            Case Else
                If a < 0 Then
                    my0 = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & mz & "ÌÒ"
                Else
                    my0 = "Í#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & mz & "ÌÒ"
                End If
        End Select
        'm2
        s = c : t = d : u = 1
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        c = s / u : d = t / u
        'm3
        Select Case d
            Case 1
                Select Case c
                    Case Is < -1
                        mz0 = "(" & c.ToString & mz & ")"
                    Case -1
                        mz0 = "(-" & mz & ")"
                    Case 1
                        mz0 = mz
                    Case Is > 1
                        mz0 = c.ToString & mz
                End Select
            Case Else
                If c < 0 Then
                    mz0 = "Í-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz & "Ì"
                Else
                    mz0 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz
                End If
        End Select
        ' The six orders are equally likely, as in Siki55.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = mx0 & "×" & my0 & "×" & mz0
            Case 1
                monst0 = mx0 & "×" & mz0 & "×" & my0
            Case 2
                monst0 = my0 & "×" & mx0 & "×" & mz0
            Case 3
                monst0 = my0 & "×" & mz0 & "×" & mx0
            Case 4
                monst0 = mz0 & "×" & my0 & "×" & mx0
            Case 5
                monst0 = mz0 & "×" & mx0 & "×" & my0
        End Select
        ' Example: x=3, y=1, a=-2, b=1, c=1, d=2 gives s=12, t=2 and u=2. So g=6, m=1, and mkota0
        ' becomes "6xy^z~".
        s = x * a * a * c : t = y * b * b * d : u = 1
        For i = 1 To t
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        g = s / u : m = t / u
        'minst
        Select Case m
            Case 1
                Select Case g
                    Case Is < -1
                        kx = g.ToString
                    Case -1
                        kx = "-"
                    Case 1
                        kx = ""
                    Case Is > 1
                        kx = g.ToString
                End Select
            Case Else
                If g < 0 Then
                    kx = "-#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                Else
                    kx = "#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                End If
        End Select
        ' Y is squared and Z is cubed, so the letters come out as X, Y^, Z~.
        mkota0 = kx & mx & my & "^" & mz & "~"
        Select Case y
            Case 1
                Select Case x '係数
                    Case Is < -1
                        kxy = "(" & x.ToString & ")× "
                    Case -1
                        kxy = "(-1)× "
                    Case 1
                        kxy = ""
                    Case Is > 1
                        kxy = x.ToString & "× "
                End Select
                kyz = ""
            Case Else
                If x < 0 Then
                    kxy = "(" & x.ToString & ")× "
                Else
                    kxy = x.ToString & "× "
                    If x = 1 Then
                        kxy = ""
                    End If
                End If
                kyz = y.ToString & "× "
        End Select
        ' Here the a and b pieces carry the square mark, because a and b are the squared
        ' coefficients.
        Select Case b '係数
            Case 1
                Select Case a '係数
                    Case Is < -1
                        kyx = "(" & a.ToString & ")^× "
                    Case -1
                        kyx = "(-1)^× "
                    Case 1
                        kyx = ""
                    Case Is > 1
                        kyx = a.ToString & "^× "
                End Select
                kzx = ""
            Case Else
                If a < 0 Then
                    kyx = "(" & a.ToString & ")^× "
                Else
                    kyx = a.ToString & "^× "
                End If
                If a = 1 Then
                    kyx = ""
                End If
                kzx = b.ToString & "^× "
        End Select
        Select Case d '係数
            Case 1
                Select Case c '係数
                    Case Is < -1
                        kxz = "(" & c.ToString & ")"
                    Case -1
                        kxz = "(-1)"
                    Case 1
                        kxz = ""
                    Case Is > 1
                        kxz = c.ToString
                End Select
                kzz = ""
            Case Else
                If c < 0 Then
                    kxz = "(" & c.ToString & ")"
                Else
                    kxz = c.ToString
                    If c = 1 Then
                        kxz = ""
                    End If
                End If
                kzz = d.ToString
        End Select
        If kzz = "" Then
            kzx = b.ToString & "^"
            If b = 1 Then
                kzx = ""
            End If
        End If
        ' With c equal to 1, a closes the numerator and keeps only its square mark.
        If kxz = "" Then
            If a < 0 Then
                kyx = "(" & a.ToString & ")^"
            Else
                kyx = a.ToString & "^"
            End If
            If a = 1 Then
                kyx = ""
            End If
        End If
        ' With kyx and kxz both empty, kxy closes the numerator and drops its "× "; when x is 1
        ' too, the numerator reads 1.
        If kxz = "" And kyx = "" Then
            kxy = kxy.Replace("× ", "")
            If x = 1 Then kxy = "1"
        End If

        ' Unlike Siki55, y is not squared here, so kyz gets no mark.
        If kzz = "" And kzx = "" Then
            kyz = y.ToString
            If y = 1 Then : kyz = "1" : End If
        End If
        ' With the example above (x=3, y=1, a=-2, b=1, c=1, d=2), stkota0 becomes "#3×
        ' (-2)^/2#×xy^z~". Because d is 2, the fraction form is kept.
        stkota0 = "#" & kxy & kyx & kxz & "/" & kyz & kzx & kzz & "#×" & mx & my & "^" & mz & "~"
        If y = 1 And b = 1 And d = 1 Then
            stkota0 = kxy & kyx & kxz & "×" & mx & my & "^" & mz & "~"
        End If
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same scheme with a cube on the second factor: (x/y·X) × (a/b·Y)³ × (c/d·Z). The coefficient
    ''' is x·a³·c/(y·b³·d) and the letters are X Y³ Z. The cube is marked with "~", and a cubed
    ''' fraction closes with Ó where a squared one closes with Ò.
    ''' </summary>
    Public Sub Siki57() '式
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'ここから
        Dim x, y As Integer
        Dim a, b, c, d As Integer
        Dim mx, my, mz As String
        Dim m, i As Integer
        Dim s, t, u As Integer
        Dim g As Integer
        Dim kxy, kxz, kyx, kyz As String
        Dim kzx, kzz, kx As String
        Dim mx0, my0, mz0 As String
        mx = "" : my = "" : mz = ""
        mx0 = "" : my0 = "" : mz0 = ""
        kx = ""
        kxy = "" : kxz = "" : kyx = "" : kyz = ""
        kzx = "" : kzz = ""
        x = rnd.Next(0, 9)
        ' rnd.Next(0, 9) yields 0 to 8; a, b, c are used only for 8.
        Select Case x '設定（ここから）
            Case 0 To 7
                mx = "x"
                my = "y"
                mz = "z"
            Case 8
                mx = "a"
                my = "b"
                mz = "c"
        End Select
        Do
            x = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then x = -1 * x
            y = rnd.Next(1, 10)
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            d = rnd.Next(1, 10)
            ' With a³ and b³, the raw values reach 59049 in magnitude, so the loop keeps drawing
            ' until the reduced numerator and denominator both fall below 100.
            s = x * a * a * a * c : t = y * b * b * b * d : u = 1
            For i = 1 To 1000
                If s Mod i = 0 And t Mod i = 0 Then u = i
            Next
            s = s / u : t = t / u
        Loop Until Math.Abs(s) < 100 And t < 100
        'Do until end
        s = x : t = y : u = 1
        ' Reduces x/y before rendering; the limit of 10 suffices for values within ±9.
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        x = s / u : y = t / u
        Select Case y 'm1
            Case 1
                Select Case x '係数
                    Case Is < -1
                        mx0 = "(" & x.ToString & mx & ")"
                    Case -1
                        mx0 = "(-" & mx & ")"
                    Case 1
                        mx0 = mx
                    Case Is > 1
                        mx0 = x.ToString & mx
                End Select
            Case Else
                If x < 0 Then
                    mx0 = "Í-#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx & "Ì"
                Else
                    mx0 = "#" & Math.Abs(x).ToString & "/" & y.ToString & "#" & mx
                End If
        End Select
        'm1
        s = a : t = b : u = 1
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        a = s / u : b = t / u
        'm2
        Select Case b '係数
            ' A whole coefficient of 1 leaves the single letter bare before "~". Any other whole
            ' coefficient is parenthesized so the cube covers it too.
            Case 1
                Select Case a '係数
                    Case Is < -1
                        my0 = "(" & a.ToString & my & ")~"
                    Case -1
                        my0 = "(-" & my & ")~"
                    Case 1
                        my0 = my & "~"
                    Case Is > 1
                        my0 = "(" & a.ToString & my & ")~"
                End Select
            Case Else
                If a < 0 Then
                    my0 = "Í-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & "ÌÓ"
                Else
                    my0 = "Í#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & my & "ÌÓ"
                End If
        End Select
        'm2
        s = c : t = d : u = 1
        For i = 1 To 10
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        c = s / u : d = t / u
        'm3
        Select Case d
            Case 1
                Select Case c
                    Case Is < -1
                        mz0 = "(" & c.ToString & mz & ")"
                    Case -1
                        mz0 = "(-" & mz & ")"
                    Case 1
                        mz0 = mz
                    Case Is > 1
                        mz0 = c.ToString & mz
                End Select
            Case Else
                If c < 0 Then
                    mz0 = "Í-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz & "Ì"
                Else
                    mz0 = "#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & mz
                End If
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = mx0 & "×" & my0 & "×" & mz0
            Case 1
                monst0 = mx0 & "×" & mz0 & "×" & my0
            Case 2
                monst0 = my0 & "×" & mx0 & "×" & mz0
            Case 3
                monst0 = my0 & "×" & mz0 & "×" & mx0
            Case 4
                monst0 = mz0 & "×" & my0 & "×" & mx0
            Case 5
                monst0 = mz0 & "×" & mx0 & "×" & my0
        End Select
        ' Example: x=-1, y=1, a=2, b=3, c=3, d=1 gives s=-24, t=27 and u=3. So g=-8, m=9, and
        ' mkota0 becomes "-#8/9#xy~z".
        s = x * a * a * a * c : t = y * b * b * b * d : u = 1
        For i = 1 To t
            If s Mod i = 0 And t Mod i = 0 Then u = i
        Next
        g = s / u : m = t / u
        'minst
        Select Case m
            Case 1
                Select Case g
                    Case Is < -1
                        kx = g.ToString
                    Case -1
                        kx = "-"
                    Case 1
                        kx = ""
                    Case Is > 1
                        kx = g.ToString
                End Select
            Case Else
                If g < 0 Then
                    kx = "-#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                Else
                    kx = "#" & Math.Abs(g).ToString & "/" & m.ToString & "#"
                End If
        End Select
        ' Y is the only cubed letter, so only it carries "~".
        mkota0 = kx & mx & my & "~" & mz
        Select Case y
            Case 1
                Select Case x '係数
                    Case Is < -1
                        kxy = "(" & x.ToString & ")× "
                    Case -1
                        kxy = "(-1)× "
                    Case 1
                        kxy = ""
                    Case Is > 1
                        kxy = x.ToString & "× "
                End Select
                kyz = ""
            Case Else
                If x < 0 Then
                    kxy = "(" & x.ToString & ")× "
                Else
                    kxy = x.ToString & "× "
                    If x = 1 Then
                        kxy = ""
                    End If
                End If
                kyz = y.ToString & "× "
        End Select
        ' The a and b pieces carry "~", because these are the cubed coefficients.
        Select Case b '係数
            Case 1
                Select Case a '係数
                    Case Is < -1
                        kyx = "(" & a.ToString & ")~× "
                    Case -1
                        kyx = "(-1)~× "
                    Case 1
                        kyx = ""
                    Case Is > 1
                        kyx = a.ToString & "~× "
                End Select
                kzx = ""
            Case Else
                If a < 0 Then
                    kyx = "(" & a.ToString & ")~× "
                Else
                    kyx = a.ToString & "~× "
                End If
                If a = 1 Then
                    kyx = ""
                End If
                kzx = b.ToString & "~× "
        End Select
        Select Case d '係数
            Case 1
                Select Case c '係数
                    Case Is < -1
                        kxz = "(" & c.ToString & ")"
                    Case -1
                        kxz = "(-1)"
                    Case 1
                        kxz = ""
                    Case Is > 1
                        kxz = c.ToString
                End Select
                kzz = ""
            Case Else
                If c < 0 Then
                    kxz = "(" & c.ToString & ")"
                Else
                    kxz = c.ToString
                    If c = 1 Then
                        kxz = ""
                    End If
                End If
                kzz = d.ToString
        End Select
        If kzz = "" Then
            kzx = b.ToString & "~"
            If b = 1 Then
                kzx = ""
            End If
        End If
        ' With c equal to 1, a closes the numerator, keeping "~" but dropping the separator.
        If kxz = "" Then
            If a < 0 Then
                kyx = "(" & a.ToString & ")~"
            Else
                kyx = a.ToString & "~"
            End If
            If a = 1 Then
                kyx = ""
            End If
        End If
        ' With kyx and kxz both empty, kxy closes the numerator and drops its "× "; when x is 1
        ' too, the numerator reads 1.
        If kxz = "" And kyx = "" Then
            kxy = kxy.Replace("× ", "")
            If x = 1 Then kxy = "1"
        End If

        If kzz = "" And kzx = "" Then
            kyz = y.ToString
            If y = 1 Then : kyz = "1" : End If
        End If
        ' As in the other methods, the fraction of coefficients is followed by the letters with
        ' their power marks. The fraction marks are dropped below when y, b and d are all 1.
        stkota0 = "#" & kxy & kyx & kxz & "/" & kyz & kzx & kzz & "#×" & mx & my & "~" & mz
        If y = 1 And b = 1 And d = 1 Then
            stkota0 = kxy & kyx & kxz & "×" & mx & my & "~" & mz
        End If
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Builds a·XY × b·Y ÷ c·Y², with the division term placed either last or in the middle. The Y
    ''' factors cancel, so the result is (a·b/c)·X. Example: a=-4, b=3, c=6 gives d=-2 and an mkota0
    ''' of "-2" followed by X.
    ''' </summary>
    Public Sub Siki58() '式
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'ここから
        Dim x, d As Integer
        Dim a, b, c As Integer
        Dim mx, my, mz As String
        Dim ms0, ns0 As String
        Dim mx0, my0, mz0, mx1, mz1 As String
        mx = "" : my = "" : mz = ""
        ms0 = "" : ns0 = ""
        mx0 = "" : my0 = "" : mz0 = "" : mx1 = "" : mz1 = ""
        '計算用パラメータの信乱数割り当て
        x = rnd.Next(0, 10)
        ' rnd.Next(0, 10) yields 0 to 9, so here the two letter sets are equally likely.
        Select Case x '設定（ここから）
            Case 0 To 4
                mx = "x"
                my = "y"
                mz = "z"
            Case 5 To 9
                mx = "a"
                my = "b"
                mz = "c"
        End Select
        ' Retries until c divides a·b exactly, so the result coefficient is an integer below 100
        ' in magnitude. Because * binds tighter than Mod, the test is (a*b) Mod c.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
        Loop Until a * b Mod c = 0 And Math.Abs(a * b / c) < 100
        ' The first factor always leads the expression, so a negative coefficient is written
        ' without parentheses.
        Select Case a '係数
            Case Is < -1
                mx0 = a.ToString & mx & my
            Case -1
                mx0 = "-" & mx & my
            Case 1
                mx0 = mx & my
            Case Is > 1
                mx0 = a.ToString & mx & my
        End Select
        Select Case b '係数
            Case Is < -1
                my0 = "(" & b.ToString & my & ")"
            Case -1
                my0 = "(-" & my & ")"
            Case 1
                my0 = my
            Case Is > 1
                my0 = b.ToString & my
        End Select
        ' The divisor pairs c with the square of the shared middle letter, so it cancels both Y's.
        Select Case c '係数
            Case Is < -1
                mz0 = "(" & c.ToString & my & "^)"
            Case -1
                mz0 = "(-" & my & "^)"
            Case 1
                mz0 = my & "^"
            Case Is > 1
                mz0 = c.ToString & my & "^"
        End Select
        ' mz1 is the reciprocal of the divisor and is used to rewrite ÷ as ×. A negative one is
        ' wrapped in Í…Ì, with the minus ahead of the fraction.
        Select Case c
            Case Is < -1
                mz1 = "Í-#1/" & (-1 * c).ToString & my & "^#Ì"
            Case -1
                mz1 = "Í-#1/" & my & "^#Ì"
            Case 1
                mz1 = "#1/" & my & "^#"
            Case Is > 1
                mz1 = "#1/" & c.ToString & my & "^#"
        End Select
        ' The two placements are equally likely, and stkota0 mirrors the chosen order with the
        ' reciprocal in place of the divisor.
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = mx0 & "×" & my0 & "÷" & mz0
                stkota0 = mx0 & "×" & my0 & "×" & mz1
            Case 1
                monst0 = mx0 & "÷" & mz0 & "×" & my0
                stkota0 = mx0 & "×" & mz1 & "×" & my0
        End Select
        ' Exact, because the retry loop made c divide a·b.
        d = a * b / c
        '係数
        Select Case d
            Case Is < -1
                mx1 = d.ToString
            Case -1
                mx1 = "-"
            Case 1
                mx1 = ""
            Case Is > 1
                mx1 = d.ToString
        End Select
        ' Only the coefficient and X remain once the Y factors cancel.
        mkota0 = mx1 & mx
        ' stkota1 writes out the product of magnitudes. The |a| and |b| pieces vanish when they
        ' equal 1, and mz1 is reused as the denominator |c|× Y× Y.
        If Math.Abs(a) = 1 Then
            ns0 = ""
        Else
            ns0 = Math.Abs(a).ToString & "× "
        End If
        If Math.Abs(b) = 1 Then
            ms0 = ""
        Else
            ms0 = Math.Abs(b).ToString & "× "
        End If
        If Math.Abs(c) = 1 Then
            mz1 = my & "× " & my
        Else
            mz1 = Math.Abs(c).ToString & "× " & my & "× " & my
        End If
        ' The overall sign is taken from d and placed in front. Example: a=-4, b=3, c=6 gives
        ' "-#4× 3× x× y× y/6× y× y#".
        If d < 0 Then
            stkota1 = "-#" & ns0 & ms0 & mx & "× " & my & "× " & my & "/" & mz1 & "#"
        Else
            stkota1 = "#" & ns0 & ms0 & mx & "× " & my & "× " & my & "/" & mz1 & "#"
        End If
        If mz1 = "" And ms0 = "" Then
            If d < 0 Then
                stkota1 = "-#" & mx & "× " & my & "× " & my & "/" & mz1 & "#"
            Else
                stkota1 = "#" & mx & "× " & my & "× " & my & "/" & mz1 & "#"
            End If
        End If
        ' The final step is the simplified product.
        stkota2 = mkota0
    End Sub
End Class
