' Generates random algebra exercises: one routine divides a monomial with a fractional coefficient
' by another, and six routines multiply three monomials. Every routine follows the same sequence.
' It calls syoki, sets miti(1) and the prompt monst(0), picks letter names and nonzero
' coefficients from rnd, then fills five shared fields: monst0 with the problem, mkota0 with the
' simplified answer, and stkota0 to stkota2 with the written steps. Fractions are built as
' "#numerator/denominator#". In the expanded steps, a letter followed by "^" appears as two
' factors and one followed by "~" as three. Each call overwrites all five fields.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Builds the division backwards from its answer, so the quotient always comes out exact. It
    ''' draws the divisor coefficient b/e and the answer coefficient c/f, and makes the dividend
    ''' coefficient a/d their reduced product. Example: 6/4 reduces to b/e = 3/2, and -4/6 reduces
    ''' to c/f = -2/3. Their product is -6/6, which reduces to a/d = -1/1, giving the problem -xy^ ÷
    ''' #3/2#xy with the answer -#2/3#y.
    ''' </summary>
    Sub Siki45()
        ' a/d is the dividend coefficient, b/e the divisor's and c/f the answer's; m, n and gcd
        ' are scratch values reused by each reduction.
        Dim a, b, c, d, e, f, m, n, gcd As Integer
        Dim p1 As String = ""
        Dim p2 As String = ""
        Dim you1 As String = ""
        Dim you2 As String
        you2 = ""
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""


        ' The fields below are assigned after syoki returns, so these values replace anything it
        ' may write to them.
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        ' rnd.Next(0, 9) yields 0 to 8, so x and y are chosen eight times in nine and a and b
        ' once.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                you1 = "x"
                you2 = "y"
            Case 8
                you1 = "a"
                you2 = "b"
        End Select

        '単項式（分子）
        b = rnd.Next(1, 10)
        ' Only the numerator is ever negated and e stays from 1 to 9, so each fraction carries its
        ' sign in the numerator alone.
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        e = rnd.Next(1, 10)
        '通分
        m = b
        n = e
        gcd = 1
        ' Keeps the largest i from 1 to 10 that divides both values; since both are at most 9 in
        ' size, this is their greatest common divisor. VB Mod gives a remainder with the
        ' dividend's sign, so a negative m still tests as zero when divisible.
        For i = 1 To 10
            If ((m Mod i) = 0) And ((n Mod i) = 0) Then gcd = i
        Next
        ' The quotient is exact, so converting it back to Integer loses nothing.
        m = m / gcd
        n = n / gcd
        b = m
        e = n

        '単項式（分母）
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        f = rnd.Next(1, 10)
        '通分
        m = c
        n = f
        gcd = 1
        ' The same reduction, applied to the answer coefficient c/f.
        For i = 1 To 10
            If ((m Mod i) = 0) And ((n Mod i) = 0) Then gcd = i
        Next
        m = m / gcd
        n = n / gcd
        c = m
        f = n
        '最大公約数１
        m = b * c
        n = e * f
        gcd = 1
        For i = 1 To 100
            If ((m Mod i) = 0) And ((n Mod i) = 0) Then gcd = i
        Next
        m = m / gcd
        n = n / gcd
        a = m
        d = n

        ' A whole-number dividend leaves st2 empty, which later selects the stkota1 forms without
        ' a denominator factor. p2 writes the dividend's numerator as factors, without the sign
        ' and with a coefficient of 1 left out.
        If d = 1 Then
            Select Case a
                Case Is < -1
                    st1 = a.ToString + you1 + you2 + "^"
                    p2 = (-a).ToString + "× " + you1 + "× " + you2 + "× " + you2
                ' A coefficient of -1 shows only its minus sign; 1 shows nothing.
                Case -1
                    st1 = "-" + you1 + you2 + "^"
                    p2 = you1 + "× " + you2 + "× " + you2
                Case 1
                    st1 = you1 + you2 + "^"
                    p2 = you1 + "× " + you2 + "× " + you2
                Case Is > 1
                    st1 = a.ToString + you1 + you2 + "^"
                    p2 = a.ToString + "× " + you1 + "× " + you2 + "× " + you2
            End Select
            st2 = ""
        Else
            If a < 0 Then
                ' n still holds the reduced denominator d here. st2 keeps it for the denominator
                ' of stkota1, and p2 carries only |a| because the sign is placed in front of
                ' stkota1.
                st1 = "-#" + Math.Abs(a).ToString + "/" + n.ToString + "#" + you1 + you2 + "^"
                p2 = Math.Abs(a).ToString + "× " + you1 + "× " + you2 + "× " + you2
                st2 = n.ToString
                If Math.Abs(a) = 1 Then p2 = you1 + "× " + you2 + "× " + you2
            Else
                st1 = "#" + Math.Abs(a).ToString + "/" + n.ToString + "#" + you1 + you2 + "^"
                p2 = Math.Abs(a).ToString + "× " + you1 + "× " + you2 + "× " + you2
                st2 = n.ToString
                If Math.Abs(a) = 1 Then p2 = you1 + "× " + you2 + "× " + you2
            End If
        End If


        ' p1 is the divisor as shown in the problem, st5 its reciprocal used in stkota0, st3 its
        ' denominator (empty when whole) and st4 its numerator written as factors. Negative whole
        ' coefficients take ordinary parentheses in p1, while negative fractions are wrapped in Í
        ' and Ì.
        If e = 1 Then
            Select Case b
                Case Is < -1
                    p1 = "(" + b.ToString + you1 + you2 + ")"
                    ' The reciprocal of a whole coefficient b is 1 over |b| times the letters,
                    ' with any minus kept outside the fraction.
                    st5 = "Í-#1/" + Math.Abs(b).ToString + you1 + you2 + "#Ì"
                    st3 = ""
                    st4 = Math.Abs(b).ToString + "× " + you1 + "× " + you2
                Case -1
                    p1 = "(-" + you1 + you2 + ")"
                    st5 = "Í-#1/" + you1 + you2 + "#Ì"
                    st3 = ""
                    st4 = you1 + "× " + you2
                Case 1
                    p1 = you1 + you2
                    st5 = "#1/" + you1 + you2 + "#"
                    st3 = ""
                    st4 = you1 + "× " + you2
                Case Is > 1
                    p1 = b.ToString + you1 + you2
                    st5 = "#1/" + Math.Abs(b).ToString + you1 + you2 + "#"
                    st3 = ""
                    st4 = Math.Abs(b).ToString + "× " + you1 + "× " + you2
            End Select
        Else
            If b < 0 Then
                p1 = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + you1 + you2 + "Ì"
                st5 = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + you1 + you2 + "#Ì"
                st3 = e.ToString
                st4 = Math.Abs(b).ToString + "× " + you1 + "× " + you2
                ' When |b| is 1 the coefficient is dropped, so the reciprocal reads e over the
                ' letters alone.
                If Math.Abs(b) = 1 Then
                    st4 = you1 + "× " + you2
                    st5 = "Í-#" + e.ToString + "/" + you1 + you2 + "#Ì"
                End If
            Else
                p1 = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + you1 + you2
                st5 = "#" + e.ToString + "/" + Math.Abs(b).ToString + you1 + you2 + "#"
                st3 = e.ToString
                st4 = Math.Abs(b).ToString + "× " + you1 + "× " + you2
                If Math.Abs(b) = 1 Then
                    st4 = you1 + "× " + you2
                    st5 = "#" + e.ToString + "/" + you1 + you2 + "#"
                End If
            End If
        End If

        '問題部
        monst0 = st1 + "÷" + p1

        '解答部１
        If f = 1 Then
            ' The answer is c/f times you2 alone, since xy^ divided by xy leaves one you2. Whole
            ' values follow the same ±1 rules as the dividend.
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + you2
                Case -1
                    mkota0 = "-" + you2
                Case 1
                    mkota0 = you2
                Case Is > 1
                    mkota0 = c.ToString + you2
            End Select
        Else
            ' A negative fraction puts the minus before the fraction marker; f is always positive.
            If c < 0 Then
                mkota0 = "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + you2
            Else
                mkota0 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + you2
            End If
        End If


        '解答部２
        stkota0 = st1 + "×" + st5

        '解答部３
        If (a * b) < 0 Then
            ' stkota1 rewrites the product in stkota0 as a single fraction. Its numerator is p2
            ' times e, and its denominator is d times the divisor's numerator factors; an empty
            ' st2 or st3 leaves that factor out. The test a*b < 0 holds exactly when c < 0,
            ' because a has the sign of b*c, so the sign agrees with mkota0. Example: a=-1, d=1,
            ' b=3, e=2 gives -#x× y× y× 2/3× x× y#.
            If st3 = "" Then
                If st2 = "" Then
                    stkota1 = "-#" + p2 + "/" + st4 + "#"
                Else
                    stkota1 = "-#" + p2 + "/" + st2 + "× " + st4 + "#"
                End If
            Else
                If st2 = "" Then
                    stkota1 = "-#" + p2 + "× " + st3 + "/" + st4 + "#"
                Else
                    stkota1 = "-#" + p2 + "× " + st3 + "/" + st2 + "× " + st4 + "#"
                End If
            End If
        Else
            If st3 = "" Then
                If st2 = "" Then
                    stkota1 = "#" + p2 + "/" + st4 + "#"
                Else
                    stkota1 = "#" + p2 + "/" + st2 + "× " + st4 + "#"
                End If
            Else
                If st2 = "" Then
                    stkota1 = "#" + p2 + "× " + st3 + "/" + st4 + "#"
                Else
                    stkota1 = "#" + p2 + "× " + st3 + "/" + st2 + "× " + st4 + "#"
                End If
            End If
        End If

        '解答部４
        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Builds a product of three monomials in three letters, each with a single letter, and shows
    ''' it in one of six orders. The answer is the product of the coefficients followed by the three
    ''' letters.
    ''' </summary>
    Sub Siki46()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        ' Values 0 to 7 pick x, y, z and 8 picks a, b, c, so the Select covers every value
        ' rnd.Next(0, 9) returns.
        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        ' Each coefficient is 1 to 9 in size with a random sign, so none is ever zero. The draw
        ' repeats until the product is below 100 in size; for example, -3, 5, 7 gives 105 and is
        ' drawn again.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        If Math.Abs(a * b * c) >= 100 Then GoTo Jump1

        ' A coefficient of ±1 shows only its sign, and negative terms are wrapped in parentheses.
        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + ")"
            Case -1
                q1 = "(-" + st1 + ")"
            Case 1
                q1 = st1
            Case Is > 1
                q1 = a.ToString + st1
        End Select

        Select Case b
            Case Is < -1
                q2 = "(" + b.ToString + st2 + ")"
            Case -1
                q2 = "(-" + st2 + ")"
            Case 1
                q2 = st2
            Case Is > 1
                q2 = b.ToString + st2
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st3 + ")"
            Case -1
                q3 = "(-" + st3 + ")"
            Case 1
                q3 = st3
            Case Is > 1
                q3 = c.ToString + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            ' rnd.Next(0, 6) picks one of the six orderings of q1, q2, q3 with equal chance; the
            ' answer is the same for every order.
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * b * c

        '解答部１
        Select Case d
            ' d is never 0, so these four cases cover every value; ±1 collapses to a sign or
            ' nothing, as in the problem.
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + st2 + st3

        '解答部２
        If a < 0 Then
            ' stkota0 lists the coefficients as factors, each followed by ×, with negatives in
            ' parentheses, and then the letters. A coefficient of 1 is dropped, but -1 stays as
            ' (-1).
            q1 = "(" + a.ToString + ")×"
        Else
            q1 = a.ToString + "×"
        End If
        If a = 1 Then q1 = ""
        If b < 0 Then
            q2 = "(" + b.ToString + ")×"
        Else
            q2 = b.ToString + "×"
        End If
        If b = 1 Then q2 = ""
        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        stkota0 = q1 + q2 + q3 + st1 + "×" + st2 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same scheme as Siki46, with factors a·xy, b·y and c·xz, so x and y each appear twice in the
    ''' product. Example: a=2, b=-3, c=1 gives d=-6, mkota0 "-6x^y^z" and stkota0
    ''' "2×(-3)×x×x×y×y×z".
    ''' </summary>
    Sub Siki47()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        ' The same retry bound as Siki46 applies to the coefficient product.
        If Math.Abs(a * b * c) >= 100 Then GoTo Jump1

        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + st2 + ")"
            Case -1
                q1 = "(-" + st1 + st2 + ")"
            Case 1
                q1 = st1 + st2
            Case Is > 1
                q1 = a.ToString + st1 + st2
        End Select

        Select Case b
            Case Is < -1
                q2 = "(" + b.ToString + st2 + ")"
            Case -1
                q2 = "(-" + st2 + ")"
            Case 1
                q2 = st2
            Case Is > 1
                q2 = b.ToString + st2
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st1 + st3 + ")"
            Case -1
                q3 = "(-" + st1 + st3 + ")"
            Case 1
                q3 = st1 + st3
            Case Is > 1
                q3 = c.ToString + st1 + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * b * c

        '解答部１
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + "^" + st2 + "^" + st3

        '解答部２
        If a < 0 Then
            q1 = "(" + a.ToString + ")×"
        Else
            q1 = a.ToString + "×"
        End If
        If a = 1 Then q1 = ""
        If b < 0 Then
            q2 = "(" + b.ToString + ")×"
        Else
            q2 = b.ToString + "×"
        End If
        If b = 1 Then q2 = ""
        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        ' The letters are always expanded as x, x, y, y, z, matching the two ^ marks in mkota0.
        stkota0 = q1 + q2 + q3 + st1 + "×" + st1 + "×" + st2 + "×" + st2 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Factors are (a·x)^, b·yz and c·z, so the product is a·a·b·c with x and z squared. Example:
    ''' a=-3, b=2, c=-1 gives "(-3x)^", "2yz" and "(-z)", with d=-18 and answer "-18x^yz^".
    ''' </summary>
    Sub Siki48()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        ' a enters the product squared, so the size test multiplies it in twice.
        If Math.Abs(a * a * b * c) >= 100 Then GoTo Jump1

        ' Except when a = 1, the whole term a·x is parenthesised before ^, because d squares the
        ' coefficient as well as the letter.
        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + ")^"
            Case -1
                q1 = "(-" + st1 + ")^"
            Case 1
                q1 = st1 + "^"
            Case Is > 1
                q1 = "(" + a.ToString + st1 + ")^"
        End Select

        Select Case b
            Case Is < -1
                q2 = "(" + b.ToString + st2 + st3 + ")"
            Case -1
                q2 = "(-" + st2 + st3 + ")"
            Case 1
                q2 = st2 + st3
            Case Is > 1
                q2 = b.ToString + st2 + st3
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st3 + ")"
            Case -1
                q3 = "(-" + st3 + ")"
            Case 1
                q3 = st3
            Case Is > 1
                q3 = c.ToString + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * a * b * c

        '解答部１
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + "^" + st2 + st3 + "^"

        '解答部２
        q1 = (a * a).ToString + "×"
        ' a·a is never negative, so it needs no parentheses; a = 1 removes the factor.
        If a = 1 Then q1 = ""
        If b < 0 Then
            q2 = "(" + b.ToString + ")×"
        Else
            q2 = b.ToString + "×"
        End If
        If b = 1 Then q2 = ""
        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        ' The letter expansion x, x, y, z, z matches the ^ marks after x and z in mkota0.
        stkota0 = q1 + q2 + q3 + st1 + "×" + st1 + "×" + st2 + "×" + st3 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Factors are (a·x)^, b·yz and c·xz, so x appears three times and z twice. mkota0 therefore
    ''' marks x with ~ and z with ^, while the coefficient is still a·a·b·c.
    ''' </summary>
    Sub Siki49()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        ' The same squared-a size test as Siki48.
        If Math.Abs(a * a * b * c) >= 100 Then GoTo Jump1

        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + ")^"
            Case -1
                q1 = "(-" + st1 + ")^"
            Case 1
                q1 = st1 + "^"
            Case Is > 1
                q1 = "(" + a.ToString + st1 + ")^"
        End Select

        Select Case b
            Case Is < -1
                q2 = "(" + b.ToString + st2 + st3 + ")"
            Case -1
                q2 = "(-" + st2 + st3 + ")"
            Case 1
                q2 = st2 + st3
            Case Is > 1
                q2 = b.ToString + st2 + st3
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st1 + st3 + ")"
            Case -1
                q3 = "(-" + st1 + st3 + ")"
            Case 1
                q3 = st1 + st3
            Case Is > 1
                q3 = c.ToString + st1 + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * a * b * c

        '解答部１
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + "~" + st2 + st3 + "^"

        '解答部２
        q1 = (a * a).ToString + "×"
        ' a = -1 is written as (-1)^ instead of its square; the test for 1 runs after it, so a = 1
        ' still ends empty.
        If a = -1 Then q1 = "(-1)^×"
        If a = 1 Then q1 = ""
        If b < 0 Then
            q2 = "(" + b.ToString + ")×"
        Else
            q2 = b.ToString + "×"
        End If
        If b = 1 Then q2 = ""
        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        ' x is expanded three times and z twice, matching the ~ and ^ marks in mkota0.
        stkota0 = q1 + q2 + q3 + st1 + "×" + st1 + "×" + st1 + "×" + st2 + "×" + st3 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Factors are a·x, (b·yz)^ and c·z, so the product is a·b·b·c with y twice and z three times.
    ''' Example: a=2, b=-2, c=3 gives d=24 and answer "24xy^z~".
    ''' </summary>
    Sub Siki50()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        ' b enters squared, so it is counted twice in the size test.
        If Math.Abs(a * b * b * c) >= 100 Then GoTo Jump1

        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + ")"
            Case -1
                q1 = "(-" + st1 + ")"
            Case 1
                q1 = st1
            Case Is > 1
                q1 = a.ToString + st1
        End Select

        Select Case b
            Case Is < -1
                ' Even b = 1 keeps the parentheses here, because the square covers both letters yz
                ' together.
                q2 = "(" + b.ToString + st2 + st3 + ")^"
            Case -1
                q2 = "(-" + st2 + st3 + ")^"
            Case 1
                q2 = "(" + st2 + st3 + ")^"
            Case Is > 1
                q2 = "(" + b.ToString + st2 + st3 + ")^"
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st3 + ")"
            Case -1
                q3 = "(-" + st3 + ")"
            Case 1
                q3 = st3
            Case Is > 1
                q3 = c.ToString + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * b * b * c

        '解答部１
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + st2 + "^" + st3 + "~"

        '解答部２
        If a < 0 Then
            q1 = "(" + a.ToString + ")×"
        Else
            q1 = a.ToString + "×"
        End If
        If a = 1 Then q1 = ""
        ' b·b is printed unsigned. b = 1 drops the factor and b = -1 becomes (-1)^, with the later
        ' assignment taking effect.
        q2 = (b * b).ToString + "×"
        If b = 1 Then q2 = ""
        If b = -1 Then q2 = "(-1)^×"

        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        ' y is expanded twice and z three times, since z comes from both the squared yz and from
        ' c·z.
        stkota0 = q1 + q2 + q3 + st1 + "×" + st2 + "×" + st2 + "×" + st3 + "×" + st3 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Factors are a·x, (b·y)~ and c·z, so b enters cubed and keeps its sign. The answer is
    ''' a·b·b·b·c followed by x, y~ and z.
    ''' </summary>
    Sub Siki51()
        Dim a, b, c, d As Integer  '各数
        Dim m As Integer  '乱数調整
        Dim st1, st2, st3 As String
        Dim st4, q1, q2, q3 As String
        q1 = ""
        q2 = ""
        q3 = ""

        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"


        st2 = ""
        st3 = ""

        m = rnd.Next(0, 9)
        Select Case m
            Case 0 To 7
                st1 = "x"
                st2 = "y"
                st3 = "z"
            Case 8
                st1 = "a"
                st2 = "b"
                st3 = "c"
        End Select

        '各数
Jump1:
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then a = a * (-1)
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then b = b * (-1)
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then c = c * (-1)
        ' With b cubed, |b| of 5 or more always fails (125 ≥ 100), |b| = 4 passes only when |a·c|
        ' = 1, |b| = 3 only when |a·c| ≤ 3 and |b| = 2 when |a·c| ≤ 12. The loop still finishes,
        ' because b = ±1 with any a and c passes.
        If Math.Abs(a * b * b * b * c) >= 100 Then GoTo Jump1

        Select Case a
            Case Is < -1
                q1 = "(" + a.ToString + st1 + ")"
            Case -1
                q1 = "(-" + st1 + ")"
            Case 1
                q1 = st1
            Case Is > 1
                q1 = a.ToString + st1
        End Select

        Select Case b
            Case Is < -1
                ' A negative b stays inside parentheses before ~, because the cube keeps its sign.
                q2 = "(" + b.ToString + st2 + ")~"
            Case -1
                q2 = "(-" + st2 + ")~"
            Case 1
                q2 = st2 + "~"
            Case Is > 1
                q2 = "(" + b.ToString + st2 + ")~"
        End Select

        Select Case c
            Case Is < -1
                q3 = "(" + c.ToString + st3 + ")"
            Case -1
                q3 = "(-" + st3 + ")"
            Case 1
                q3 = st3
            Case Is > 1
                q3 = c.ToString + st3
        End Select

        '問題部
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = q1 + "×" + q2 + "×" + q3
            Case 1
                monst0 = q1 + "×" + q3 + "×" + q2
            Case 2
                monst0 = q2 + "×" + q1 + "×" + q3
            Case 3
                monst0 = q2 + "×" + q3 + "×" + q1
            Case 4
                monst0 = q3 + "×" + q2 + "×" + q1
            Case 5
                monst0 = q3 + "×" + q1 + "×" + q2
        End Select


        '計算
        d = a * b * b * b * c

        '解答部１
        Select Case d
            Case Is < -1
                st4 = d.ToString
            Case -1
                st4 = "-"
            Case 1
                st4 = ""
            Case Is > 1
                st4 = d.ToString
        End Select
        mkota0 = st4 + st1 + st2 + "~" + st3

        '解答部２
        If a < 0 Then
            q1 = "(" + a.ToString + ")×"
        Else
            q1 = a.ToString + "×"
        End If
        If a = 1 Then q1 = ""
        ' stkota0 shows b with ~ rather than its computed cube. b = 1 drops the factor and b = -1
        ' becomes (-1)~, because that test runs last.
        If b < 0 Then
            q2 = "(" + b.ToString + ")~×"
        Else
            q2 = b.ToString + "~×"
        End If
        If b = 1 Then q2 = ""
        If b = -1 Then q2 = "(-1)~×"
        If c < 0 Then
            q3 = "(" + c.ToString + ")×"
        Else
            q3 = c.ToString + "×"
        End If
        If c = 1 Then q3 = ""
        ' y is expanded three times, matching the ~ after y in mkota0.
        stkota0 = q1 + q2 + q3 + st1 + "×" + st2 + "×" + st2 + "×" + st2 + "×" + st3

        '解答部３
        stkota1 = mkota0

        '解答部４
        stkota2 = ""

    End Sub

End Class
