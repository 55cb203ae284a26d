' Builds randomly generated practice problems that ask the learner to expand and simplify linear
' expressions, one kind of problem per Siki method. Every method first calls syoki, sets entries
' of miti and the prompt in monst(0) ("Compute the following."), then picks a pair of letters and
' random nonzero coefficients from the form's rnd. The problem text goes to monst0, the simplified
' answer to mkota0, and the intermediate working plus the answer to stkota0, stkota1 and stkota2,
' which are form-level fields read after the call. In the fraction problems the multiplier is the
' least common multiple of the denominators, optionally scaled, so every coefficient in the answer
' is a whole number.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Produces a problem of the form e(a/b·dn + c/d·en), where the two reduced fractions have
    ''' different denominators of at least 2 and e is a signed multiple of lcm(b, d).
    ''' </summary>
    Public Sub Siki15()
        Call syoki()
        miti(1) = 1 '整式：複雑な計算
        miti(10) = 3 '整式：複雑な計算
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i As Integer
        Dim kx As String = ""
        Dim ky As String
        Dim a0 As String = ""
        Dim c0 As String
        Dim en As String = ""
        Dim e0 As String
        Dim dn As String = ""
        Dim d0 As String
        Dim str1 As String = ""
        Dim str2 As String = ""
        Dim str3 As String = ""

        ' Picks the letter pair: values 0 to 7 (eight in ten) give x and y, 8 gives a and b, 9
        ' gives x^ and x.
        Dim u As Integer = rnd.Next(0, 10)

        Select Case u
            Case 0 To 7
                dn = "x"
                en = "y"
            Case Is = 8
                dn = "a"
                en = "b"
            Case Is = 9
                dn = "x^"
                en = "x"
        End Select

        ' The outer loop regenerates both fractions until their reduced denominators differ.
        Do
            Do
                ' The numerator is 1 to 9 in size with a random sign, and the denominator 1 to 9.
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a

                b = rnd.Next(1, 10)

                'aとbを約分する
                f = a : h = b
                i = 1
                ' Keeps the largest j up to 10 that divides both; since both values are below 10
                ' this is their greatest common divisor, and Mod returns 0 for a negative multiple
                ' too, so the sign of a does not matter.
                For j As Integer = 1 To 10
                    If (f Mod j = 0) And (h Mod j = 0) Then i = j
                Next
                ' The / gives a Double that is stored back into an Integer; the result is exact
                ' because i divides both values.
                f = f / i : h = h / i
            Loop Until h <> 1

            ' Only fractions whose reduced denominator is not 1 get past the inner loop, so the
            ' coefficient is always a true fraction such as -2/3, never a whole number.
            a = f : b = h

            '(2)の分数
            Do
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c

                d = rnd.Next(1, 10)

                'cとdを約分する
                f = c : h = d
                i = 1
                For j As Integer = 1 To 10
                    If (f Mod j = 0) And (h Mod j = 0) Then i = j
                Next
                f = f / i : h = h / i
            Loop Until h <> 1

            c = f : d = h

            '分母をそろえる
            'bとdが異なるときのみ
        Loop Until b <> d

        ' Computes lcm(b, d) as (b/g)·(d/g)·g with g = gcd(b, d); for b = 4 and d = 6, g = 2 and e
        ' = 2·3·2 = 12.
        f = b : h = d
        i = 1
        For j As Integer = 1 To 10
            If (f Mod j = 0) And (h Mod j = 0) Then i = j
        Next
        f = f / i : h = h / i

        e = f * h * i

        ' The sign of e is chosen independently of the fractions, so the multiplier can be
        ' negative.
        If rnd.Next(0, 2) < 1 Then e = -1 * e

        ' Scales e by a random factor whose range shrinks as |e| grows, keeping the numbers
        ' moderate; a magnitude of exactly 4 or above 30 matches no case and leaves e as it is.
        Select Case Math.Abs(e)
            Case Is < 4
                e = e * rnd.Next(1, 20)
            Case 5 To 9
                e = e * rnd.Next(1, 9)
            Case 10 To 20
                e = e * rnd.Next(1, 5)
            Case 21 To 30
                e = e * rnd.Next(1, 4)
        End Select

        ' e0 is the plain multiplier for the problem text, while c0 puts a negative multiplier in
        ' parentheses for the step string where it follows a plus sign.
        e0 = e.ToString

        If e < 0 Then
            c0 = "(" & e.ToString & ")"
        Else
            c0 = e0
        End If

        'ここから
        If a < 0 Then
            ' A fraction coefficient is written as #numerator/denominator# with the sign outside;
            ' for a coefficient of ±1 the letter moves into the numerator, as in -#x/3#.
            kx = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = -1 Then kx = "-#" & dn & "/" & b.ToString & "#"
        Else
            kx = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = 1 Then kx = "#" & dn & "/" & b.ToString & "#"
        End If

        ' The second term carries an explicit + when positive because it is appended straight
        ' after the first term in the problem text.
        If c < 0 Then
            ky = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = -1 Then ky = "-#" & en & "/" & d.ToString & "#"
        Else
            ky = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = 1 Then ky = "+#" & en & "/" & d.ToString & "#"
        End If

        ' For the step string a negative first term is wrapped in the Í and Ì markers, and a
        ' positive second term loses its + because it follows an explicit ×.
        If a < 0 Then
            str2 = "Í" & kx & "Ì"
        Else
            str2 = kx
        End If

        If c < 0 Then
            str3 = "Í" & ky & "Ì"
        Else
            str3 = ky.Replace("+", "")
        End If

        monst0 = e0 & "Í" & kx & ky & "Ì"

        ' Because e is a multiple of b, a·e/b is whole; for a = 1, b = 2 and e = 6 this gives 3
        ' and the term 3x.
        f = (a * e) / b

        ' f can never be 0 since a and e are nonzero, so exactly one branch assigns mkota0; a
        ' coefficient of ±1 is written as the bare letter.
        Select Case f
            Case Is < -1
                mkota0 = f.ToString & dn
            Case Is = -1
                mkota0 = "-" & dn
            Case Is = 1
                mkota0 = dn
            Case Is > 1
                mkota0 = f.ToString & dn
        End Select

        ' The second term is appended with its sign; with c = -1, d = 3 and e = 6 it adds -2y,
        ' giving the answer 3x-2y.
        f = (c * e) / d

        Select Case f
            Case Is < -1
                mkota0 &= f.ToString & en
            Case Is = -1
                mkota0 &= "-" & en
            Case Is = 1
                mkota0 &= "+" & en
            Case Is > 1
                mkota0 &= "+" & f.ToString & en
        End Select

        ' The step shows the multiplier distributed over both terms, as in 6×#x/2#+6×Í-#y/3#Ì.
        str1 = e0 & "×" & str2 & "+" & c0 & "×" & str3

        stkota0 = str1
        stkota1 = mkota0
        stkota2 = ""
    End Sub
    ''' <summary>
    ''' Same problem generation as Siki15, but the multiplier is written after the bracket, as
    ''' (a/b·dn + c/d·en)×e, and the step string differs.
    ''' </summary>
    Public Sub Siki16()
        Call syoki()
        miti(1) = 1 '整式：複雑な計算
        miti(10) = 6
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i As Integer
        Dim kx As String = ""
        Dim ky As String
        Dim a0 As String = ""
        Dim c0 As String
        Dim en As String = ""
        Dim e0 As String
        Dim dn As String = ""
        Dim d0 As String
        Dim temp1 As String = ""
        Dim ene As String = ""
        Dim dnd As String = ""
        Dim str2 As String = ""

        Dim u As Integer = rnd.Next(0, 10)

        Select Case u
            Case 0 To 7
                dn = "x"
                en = "y"
            Case Is = 8
                dn = "a"
                en = "b"
            Case Is = 9
                dn = "x^"
                en = "x"
        End Select

        Do
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a

                b = rnd.Next(1, 10)

                'aとbを約分する
                f = a : h = b
                i = 1
                For j As Integer = 1 To 10
                    If (f Mod j = 0) And (h Mod j = 0) Then i = j
                Next
                f = f / i : h = h / i
            Loop Until h <> 1

            a = f : b = h

            '(2)の分数
            Do
                c = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then c = -1 * c

                d = rnd.Next(1, 10)

                'cとdを約分する
                f = c : h = d
                i = 1
                For j As Integer = 1 To 10
                    If (f Mod j = 0) And (h Mod j = 0) Then i = j
                Next
                f = f / i : h = h / i
            Loop Until h <> 1

            c = f : d = h

            '分母をそろえる
            'bとdが異なるときのみ
        Loop Until b <> d

        f = b : h = d
        i = 1
        For j As Integer = 1 To 10
            If (f Mod j = 0) And (h Mod j = 0) Then i = j
        Next
        f = f / i : h = h / i

        ' e is again lcm(b, d), given a random sign and scaled by a factor chosen by its size, so
        ' both answer coefficients come out whole.
        e = f * h * i

        If rnd.Next(0, 2) < 1 Then e = -1 * e

        Select Case Math.Abs(e)
            Case Is < 4
                e = e * rnd.Next(1, 20)
            Case 5 To 9
                e = e * rnd.Next(1, 9)
            Case 10 To 20
                e = e * rnd.Next(1, 5)
            Case 21 To 30
                e = e * rnd.Next(1, 4)
        End Select

        ' A negative multiplier is parenthesized because it always follows a × sign in both the
        ' problem and the step.
        If e < 0 Then
            c0 = "(" & e.ToString & ")"
        Else
            c0 = e.ToString
        End If

        'ここから
        If a < 0 Then
            kx = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = -1 Then kx = "-#" & dn & "/" & b.ToString & "#"
        Else
            kx = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = 1 Then kx = "#" & dn & "/" & b.ToString & "#"
        End If

        If c < 0 Then
            ky = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = -1 Then ky = "-#" & en & "/" & d.ToString & "#"
        Else
            ky = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = 1 Then ky = "+#" & en & "/" & d.ToString & "#"
        End If

        ' The multiplier follows the closing marker, so the problem reads like Í#x/2#-#y/3#Ì×6.
        monst0 = "Í" & kx & ky & "Ì×" & c0
        ' ky keeps its own leading sign, so the step reads kx×c0 followed directly by ±ky×c0
        ' without an added plus.
        stkota0 = kx & "×" & c0 & ky & "×" & c0

        ' The answer is built the same way as in Siki15, with the first term unsigned and the
        ' second signed.
        f = (a * e) / b

        Select Case f
            Case Is < -1
                mkota0 = f.ToString & dn
            Case Is = -1
                mkota0 = "-" & dn
            Case Is = 1
                mkota0 = dn
            Case Is > 1
                mkota0 = f.ToString & dn
        End Select

        f = (c * e) / d

        Select Case f
            Case Is < -1
                mkota0 &= f.ToString & en
            Case Is = -1
                mkota0 &= "-" & en
            Case Is = 1
                mkota0 &= "+" & en
            Case Is > 1
                mkota0 &= "+" & f.ToString & en
        End Select

        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Produces an integer distribution problem c(ax + by + d) and its answer ac·x + bc·y + cd,
    ''' with a step string showing the product of c with each term.
    ''' </summary>
    Public Sub Siki17()
        Call syoki()
        miti(1) = 1 '整式：複雑な計算
        miti(10) = 6
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e As Integer
        Dim kx As String = ""
        Dim ky As String = ""
        Dim kz As String = ""
        Dim a0 As String = ""
        Dim b0 As String = ""
        Dim d0 As String = ""
        Dim konkon As String = ""

        '文字の種類
        Dim u As Integer = rnd.Next(0, 10)

        Select Case u
            Case 0 To 7
                a0 = "x"
                b0 = "y"
            Case Is = 8
                a0 = "a"
                b0 = "b"
            Case Is = 9
                a0 = "x^"
                b0 = "x"
        End Select
        ' a, b and c are each 1 to 9 in size with a random sign, so none of them is ever 0.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        ' A leading factor of +1 is turned into -1, so c is never 1 and a bare bracket without a
        ' multiplier never appears.
        If c = 1 Then
            c = -1
        End If

        'ここから
        If a < -1 Then
            kx = a.ToString & a0
        Else
            If a = -1 Then
                kx = "-" & a0
            Else
                If a = 1 Then
                    kx = a0
                Else
                    If a > 1 Then
                        kx = a.ToString & a0
                    End If
                End If
            End If
        End If

        If b < -1 Then
            ky = b.ToString & b0
        Else
            If b = -1 Then
                ky = "-" & b0
            Else
                If b = 1 Then
                    ky = "+" & b0
                Else
                    If b > 1 Then
                        ky = "+" & b.ToString & b0
                    End If
                End If
            End If
        End If

        ' For c = -1 the multiplier is written as a lone minus sign in front of the bracket, as in
        ' -(3x+2y-5).
        If c < -1 Then
            kz = c.ToString
        Else
            If c = -1 Then
                kz = "-"
            Else
                If c = 1 Then
                    kz = ""
                Else
                    If c > 1 Then
                        kz = c.ToString
                    End If
                End If
            End If
        End If

        'd（考えている定数）は、正にも負にも変化する
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If

        ' The constant is 1 to 9 in size and always carries its sign, because it follows the other
        ' terms inside the bracket.
        If d < 0 Then
            d0 = d.ToString
        Else
            d0 = "+" & d.ToString
        End If

        monst0 = kz & "(" & kx & ky & d0 & ")"

        Dim str0 As String = ""
        ' e = a·c is never 0 since both factors are nonzero, so the answer always starts with a
        ' letter term.
        e = a * c
        'ここから
        If e < -1 Then
            str0 = e.ToString & a0
        Else
            If e = -1 Then
                str0 = "-" & a0
            Else
                If e = 0 Then
                    str0 = ""
                Else
                    If e = 1 Then
                        str0 = a0
                    Else
                        If e > 1 Then
                            str0 = e.ToString & a0
                        End If
                    End If
                End If
            End If
        End If
        Dim f, g As Integer

        ' The y coefficient is appended with its sign; it is never 0 either, because b and c are
        ' nonzero.
        f = c * b
        'ここから
        If f < -1 Then
            mkota0 = str0 & f.ToString & b0
        Else
            If f = -1 Then
                mkota0 = str0 & "-" & b0
            Else
                If f = 0 Then
                    mkota0 = str0
                Else
                    If f = 1 Then
                        mkota0 = str0 & "+" & b0
                    Else
                        If f > 0 Then
                            mkota0 = str0 & "+" & f.ToString & b0
                        End If
                    End If
                End If
            End If
        End If
        ' The constant c·d is appended last and always carries a sign; for c = -3 and d = 5 it
        ' adds -15.
        g = c * d
        If g < 0 Then
            mkota0 &= g.ToString
        Else
            mkota0 &= "+" & g.ToString
        End If

        ' For the step string, negative terms are parenthesized and a leading + is dropped,
        ' because each term follows a × sign.
        If a < 0 Then
            kx = "(" & kx & ")"
        Else
            kx = kx.Replace("+", "")
        End If

        If b < 0 Then
            ky = "(" & ky & ")"
        Else
            ky = ky.Replace("+", "")
        End If

        If c < 0 Then
            konkon = "(" & kz & ")"
        Else
            konkon = kz
        End If

        ' A lone minus cannot stand as a factor, so c = -1 is rewritten as -1 at the front and
        ' (-1) in the later products.
        If c = -1 Then
            kz = "-1"
            konkon = "(-1)"
        End If

        If d < 0 Then
            d0 = "(" & d0 & ")"
        Else
            d0 = d0.Replace("+", "")
        End If

        ' For c = -3, a = 2, b = -4 and d = 5 this gives -3×2x+(-3)×(-4y)+(-3)×5, with the answer
        ' -6x+12y-15.
        stkota0 = kz & "×" & kx & "+" & konkon & "×" & ky & "+" & konkon & "×" & d0
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Produces e(a/b·dn + c/d·en + f/h), two fraction coefficients plus a fractional or whole
    ''' constant, where e is lcm(b, d, h) with a random sign.
    ''' </summary>
    Public Sub Siki18()
        Call syoki()
        miti(1) = 1 '整式：複雑な計算
        miti(10) = 6
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l, m, n, o, p As Integer
        Dim str1 As String = ""
        Dim str2 As String
        Dim str3 As String = ""
        Dim str4 As String
        Dim dn As String = ""
        Dim dnn As String
        Dim en As String = ""
        Dim enn As String
        Dim fn As String = ""
        Dim fnn As String
        Dim konkon As String = ""
        Dim konkon2 As String = ""
        Dim stk As String = ""

        Dim u As Integer = rnd.Next(0, 10)

        Select Case u
            Case 0 To 7
                dn = "x"
                en = "y"
            Case Is = 8
                dn = "a"
                en = "b"
            Case Is = 9
                dn = "x^"
                en = "x"
        End Select

        ' The outer loop repeats all of the generation until the least common multiple of the
        ' three denominators is below 100.
        Do
            Do
                Do
                    a = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then a = -1 * a

                    b = rnd.Next(1, 10)

                    'aとbを約分する
                    i = a : j = b
                    l = 1
                    For h = 1 To 10
                        If (i Mod h = 0) And (j Mod h = 0) Then l = h
                    Next
                    i = i / l : j = j / l
                Loop Until j <> 1

                a = i : b = j

                '(2)の分数
                Do
                    c = rnd.Next(1, 10)
                    If rnd.Next(0, 2) < 1 Then c = -1 * c

                    d = rnd.Next(1, 10)

                    'cとdを約分する
                    i = c : j = d
                    l = 1
                    For h = 1 To 10
                        If (i Mod h = 0) And (j Mod h = 0) Then l = h
                    Next
                    i = i / l : j = j / l
                Loop Until j <> 1

                c = i : d = j

                '分母をそろえる
                'bとdが異なるときのみ
            Loop Until b <> d

            '(3)の分数
            '約分が必要
            f = rnd.Next(1, 10)
            ' Unlike the two letter terms, the constant may reduce to a whole number, since there
            ' is no loop forcing h to differ from 1.
            If rnd.Next(0, 2) < 1 Then f = -1 * f

            h = rnd.Next(1, 10)

            'fとhを約分する
            'ここから
            i = f : j = h
            l = 1
            For k = 1 To 10
                If (i Mod k = 0) And (j Mod k = 0) Then l = k
            Next
            f = i / l : h = j / l

            'ここから
            If h = 1 Then
                ' When the constant is whole it is written as a plain signed integer; stk is its
                ' form for the step, parenthesized when negative.
                If f < 0 Then
                    fnn = f.ToString
                    stk = "(" & f.ToString & ")"
                Else
                    fnn = "+" & f.ToString
                    stk = f.ToString
                End If
            Else
                ' Otherwise it is written as a signed #f/h# fraction; for the step a negative
                ' fraction is wrapped in the Í and Ì markers and a positive one loses its +.
                If f < 0 Then
                    fnn = "-#" & Math.Abs(f).ToString & "/" & h.ToString & "#"
                    stk = "Í" & fnn & "Ì"
                Else
                    fnn = "+#" & Math.Abs(f).ToString & "/" & h.ToString & "#"
                    stk = "#" & Math.Abs(f).ToString & "/" & h.ToString & "#"
                End If
            End If

            '分母をそろえる
            i = b : j = d : k = h
            ' m is the greatest common divisor of all three denominators, which are divided by it
            ' first.
            m = 1
            For l = 1 To 10
                If (i Mod l = 0) And (j Mod l = 0) And (k Mod l = 0) Then m = l
            Next

            i = i / m : j = j / m : k = k / m

            ' n, o and p then take out the remaining common factor of each pair in turn, so
            ' i·j·k·m·n·o·p is lcm(b, d, h).
            n = 1
            For l = 1 To 10
                If (i Mod l = 0) And (j Mod l = 0) Then n = l
            Next

            i = i / n : j = j / n

            o = 1
            For l = 1 To 10
                If (i Mod l = 0) And (k Mod l = 0) Then o = l
            Next

            i = i / o : k = k / o

            p = 1
            For l = 1 To 10
                If (k Mod l = 0) And (j Mod l = 0) Then p = l
            Next

            k = k / p : j = j / p

            ' For b = 4, d = 6 and h = 3: m = 1, n = 2, o = 1, p = 3, leaving i = 2, j = 1, k = 1,
            ' so e = 12, which all three denominators divide.
            e = i * j * k * m * n * o * p
        Loop Until e < 100

        ' Unlike Siki15 and Siki16, e is not scaled further; only its sign is chosen here.
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If

        str2 = e.ToString

        'ここから
        If a < 0 Then
            str1 = "-#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = -1 Then str1 = "-#" & dn & "/" & b.ToString & "#"
        Else
            str1 = "#" & Math.Abs(a).ToString & "/" & b.ToString & "#" & dn
            If a = 1 Then str1 = "#" & dn & "/" & b.ToString & "#"
        End If

        If c < 0 Then
            str3 = "-#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = -1 Then str3 = "-#" & en & "/" & d.ToString & "#"
        Else
            str3 = "+#" & Math.Abs(c).ToString & "/" & d.ToString & "#" & en
            If c = 1 Then str3 = "+#" & en & "/" & d.ToString & "#"
        End If

        monst0 = str2 & "Í" & str1 & str3 & fnn & "Ì"

        ' Each product is exact because e is a multiple of the matching denominator, so the
        ' whole-number division stored in i loses nothing.
        i = (a * e) / b

        Select Case i
            Case Is < -1
                mkota0 = i.ToString & dn
            Case Is = -1
                mkota0 = "-" & dn
            Case Is = 1
                mkota0 = dn
            Case Is > 1
                mkota0 = i.ToString & dn
        End Select

        i = (c * e) / d

        Select Case i
            Case Is < -1
                mkota0 &= i.ToString & en
            Case Is = -1
                mkota0 &= "-" & en
            Case Is = 1
                mkota0 &= "+" & en
            Case Is > 1
                mkota0 &= "+" & i.ToString & en
        End Select

        ' The constant term of the answer is always appended with a sign, even when it is the only
        ' whole-number part.
        i = (f * e) / h

        If i < 0 Then
            mkota0 &= i.ToString
        Else
            mkota0 &= "+" & i.ToString
        End If

        ' konkon is the multiplier as written inside the step after a plus sign, so a negative e
        ' is parenthesized there.
        If e < 0 Then
            konkon = "(" & str2 & ")"
        Else
            konkon = str2
        End If

        If e = -1 Then
            str2 = "-1"
            konkon = "(-1)"
        End If

        If a < 0 Then
            str1 = "Í" & str1 & "Ì"
        Else
            str1 = str1.Replace("+", "")
        End If

        If c < 0 Then
            str3 = "Í" & str3 & "Ì"
        Else
            str3 = str3.Replace("+", "")
        End If

        ' The step distributes e over all three terms, using the plain multiplier first and the
        ' parenthesized form for the second and third products.
        stkota0 = str2 & "×" & str1 & "+" & konkon & "×" & str3 & "+" & konkon & "×" & stk
        stkota1 = mkota0
        stkota2 = ""

    End Sub
    ''' <summary>
    ''' Produces c(ax + by) + f(dx + ey) and its answer (ac + df)x + (bc + ef)y, with an expanded
    ''' step and a step with like terms grouped.
    ''' </summary>
    Public Sub Siki19()
        Call syoki()
        miti(1) = 2 '連立(2元)１次方程式：代入法/整式：複雑な計算
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i As Integer
        Dim kx As String = ""
        Dim ky As String = ""
        Dim kz As String = ""
        Dim avx, bvy, evz, cvx, dvy, fvz As String
        Dim a0 As String = ""
        Dim b0 As String = ""
        Dim c0 As String = ""
        Dim d0 As String = ""
        Dim str As String = ""

        '文字の種類
        Dim u As Integer = rnd.Next(0, 10)

        Select Case u
            Case 0 To 7
                a0 = "x"
                b0 = "y"
            Case Is = 8
                a0 = "a"
                b0 = "b"
            Case Is = 9
                a0 = "x^"
                b0 = "x"
        End Select
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        ' The leading factor c and the second factor f are each rewritten from 1 to -1, so neither
        ' bracket appears without a multiplier.
        If c = 1 Then
            c = -1
        End If

        'ここから
        If a < -1 Then
            kx = a.ToString & a0
        Else
            If a = -1 Then
                kx = "-" & a0
            Else
                If a = 1 Then
                    kx = a0
                Else
                    If a > 1 Then
                        kx = a.ToString & a0
                    End If
                End If
            End If
        End If

        If b < -1 Then
            ky = b.ToString & b0
        Else
            If b = -1 Then
                ky = "-" & b0
            Else
                If b = 1 Then
                    ky = "+" & b0
                Else
                    If b > 1 Then
                        ky = "+" & b.ToString & b0
                    End If
                End If
            End If
        End If

        If c < -1 Then
            kz = c.ToString
        Else
            If c = -1 Then
                kz = "-"
            Else
                If c = 1 Then
                    kz = ""
                Else
                    If c > 1 Then
                        kz = c.ToString
                    End If
                End If
            End If
        End If
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        e = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            e = -1 * e
        End If
        f = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            f = -1 * f
        End If
        If f = 1 Then
            f = -1
        End If

        If d < -1 Then
            cvx = d.ToString & a0
        Else
            If d = -1 Then
                cvx = "-" & a0
            Else
                If d = 1 Then
                    cvx = a0
                Else
                    If d > 1 Then
                        cvx = d.ToString & a0
                    End If
                End If
            End If
        End If

        If e < -1 Then
            dvy = e.ToString & b0
        Else
            If e = -1 Then
                dvy = "-" & b0
            Else
                If e = 1 Then
                    dvy = "+" & b0
                Else
                    If e > 1 Then
                        dvy = "+" & e.ToString & b0
                    End If
                End If
            End If
        End If

        ' fvz always carries a sign because it joins the two bracketed parts; f = -1 becomes a
        ' bare minus, as in 2(3x-y)-(4x+5y).
        If f < -1 Then
            fvz = f.ToString
        Else
            If f = -1 Then
                fvz = "-"
            Else
                If f = 1 Then
                    fvz = "+"
                Else
                    If f > 1 Then
                        fvz = "+" & f.ToString
                    End If
                End If
            End If
        End If

        ' cvx and dvy here hold the second bracket as shown in the problem; they are overwritten
        ' below with the expanded products.
        monst0 = kz & "(" & kx & ky & ")" & fvz & "(" & cvx & dvy & ")"

        Dim str0 As String = ""
        ' h and i are the combined x and y coefficients; unlike in Siki17 either can be 0, since
        ' the two products may cancel.
        h = a * c + d * f

        If h < -1 Then
            str0 = h.ToString & a0
        Else
            If h = -1 Then
                str0 = "-" & a0
            Else
                If h = 0 Then
                    str0 = ""
                Else
                    If h = 1 Then
                        str0 = a0
                    Else
                        If h > 1 Then
                            str0 = h.ToString & a0
                        End If
                    End If
                End If
            End If
        End If

        'ここから
        i = c * b + f * e

        ' When the x coefficient cancels, the y term starts the answer and so takes no leading +;
        ' if both cancel the answer is 0.
        If h = 0 Then
            If i < -1 Then
                mkota0 = i.ToString & b0
            Else
                If i = -1 Then
                    mkota0 = "-" & b0
                Else
                    If i = 0 Then
                        mkota0 = "0"
                    Else
                        If i = 1 Then
                            mkota0 = b0
                        Else
                            If i > 0 Then
                                mkota0 = i.ToString & b0
                            End If
                        End If
                    End If
                End If
            End If
        Else
            ' Otherwise the y term is appended to the x term with its sign, or left out when i is
            ' 0.
            If i < -1 Then
                mkota0 = str0 & i.ToString & b0
            Else
                If i = -1 Then
                    mkota0 = str0 & "-" & b0
                Else
                    If i = 0 Then
                        mkota0 = str0
                    Else
                        If i = 1 Then
                            mkota0 = str0 & "+" & b0
                        Else
                            If i > 0 Then
                                mkota0 = str0 & "+" & i.ToString & b0
                            End If
                        End If
                    End If
                End If
            End If
        End If

        ' Both coefficients at zero always reach the first branch and already give 0, so this
        ' assignment leaves the same value.
        If h = 0 And i = 0 Then
            mkota0 = "0"
        End If

        ' From here i is reused for each expanded product; mkota0 has already been built from the
        ' y coefficient it held before.
        i = c * a
        If i < -1 Then
            avx = (c * a).ToString & a0
        Else
            If i = -1 Then
                avx = "-" & a0
            Else
                If i = 1 Then
                    avx = a0
                Else
                    If i > 1 Then
                        avx = (c * a).ToString & a0
                    End If
                End If
            End If
        End If

        i = c * b
        If i < -1 Then
            bvy = (c * b).ToString & b0
        Else
            If i = -1 Then
                bvy = "-" & b0
            Else
                If i = 1 Then
                    bvy = "+" & b0
                Else
                    If i > 1 Then
                        bvy = "+" & (c * b).ToString & b0
                    End If
                End If
            End If
        End If

        ' Only the first expanded term goes without a sign, because cvx and dvy now follow other
        ' terms in both step strings.
        i = f * d
        If i < -1 Then
            cvx = (f * d).ToString & a0
        Else
            If i = -1 Then
                cvx = "-" & a0
            Else
                If i = 1 Then
                    cvx = "+" & a0
                Else
                    If i > 1 Then
                        cvx = "+" & (f * d).ToString & a0
                    End If
                End If
            End If
        End If

        i = f * e
        If i < -1 Then
            dvy = (f * e).ToString & b0
        Else
            If i = -1 Then
                dvy = "-" & b0
            Else
                If i = 1 Then
                    dvy = "+" & b0
                Else
                    If i > 1 Then
                        dvy = "+" & (f * e).ToString & b0
                    End If
                End If
            End If
        End If

        ' With c = 2, a = 3, b = -1, f = -1, d = 4 and e = 5 the expansion is 6x-2y-4x-5y.
        stkota0 = avx & bvy & cvx & dvy
        ' The same four terms reordered to put the x terms together, 6x-4x-2y-5y, before the
        ' answer 2x-7y stored in stkota2.
        stkota1 = avx & cvx & bvy & dvy
        stkota2 = mkota0

    End Sub
End Class
