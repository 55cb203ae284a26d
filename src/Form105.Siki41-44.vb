' Builds random division exercises on monomials. Each routine draws two signed, reduced fractions:
' b/e for the divisor's coefficient and c/f for the answer's coefficient. It takes their reduced
' product a/d as the dividend's coefficient, so every problem divides out to exactly c/f. Results
' go into shared form fields: monst0 holds the problem, stkota0 the division rewritten as
' multiplication by the reciprocal, stkota1 one fraction with every factor written out, and mkota0
' and stkota2 the answer. Each routine first calls syoki and then writes monst(0) and entries of
' miti. The four routines differ only in the variable parts of the dividend, divisor and answer.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' Divides a dividend whose m is followed by "^" by a divisor (b/e)m, leaving (c/f)m. Because
    ''' the dividend's coefficient is built as the product of the other two, the answer never needs
    ''' further checking. Worked example used below: b/e = -4/6 reduces to -2/3, c/f = 3/9 reduces
    ''' to 1/3, and a/d = -2/9.
    ''' </summary>
    Sub Siki41()
        ' syoki runs before any field is written, so the assignments that follow are made after
        ' it.
        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim k, l, m, n, o, p, q, r, s, t As String
        k = ""
        l = ""
        m = ""
        o = ""
        n = ""
        p = ""
        r = ""
        q = ""
        s = ""
        t = ""
        ' rnd.Next(0, 9) returns 0 through 8, so x and y are chosen in eight of nine draws and a
        ' and b in the ninth.
        Dim aaa As Integer = rnd.Next(0, 9)
        Select Case aaa
            Case 0, 1, 2, 3, 4, 5, 6, 7
                m = "x"
                n = "y"
            Case 8
                m = "a"
                n = "b"
        End Select
        ' The numerator is 1 to 9 with a random sign; rnd.Next(0, 2) < 1 holds half the time. The
        ' denominator e is 1 to 9 and always positive, so the sign lives only in the numerator.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)
        h = b
        i = e
        j = 1
        ' Keeps the largest x up to 10 that divides both values, which is their greatest common
        ' divisor because |b| and e are at most 9. Mod on a negative h still yields 0 when x
        ' divides it. For -4 and 6 the last match is x = 2.
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        ' j divides both values exactly, so the Double produced by / converts back to Integer
        ' without loss, turning -4/6 into -2/3.
        h = h / j
        i = i / j
        b = h
        e = i

        ' The answer's coefficient c/f is drawn and reduced the same way; 3/9 becomes 1/3.
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)
        h = c
        i = f
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        ' The dividend's coefficient is the product of the two reduced fractions, reduced once
        ' more. The loop runs to 100 because |h| and i can reach 81. For -2/3 times 1/3, h = -2
        ' and i = 9 share only 1, so a = -2 and d = 9.
        h = b * c
        i = e * f
        j = 1
        For x = 1 To 100
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i


        ' a is never 0 because b and c are nonzero, so one inner case always matches. When d = 1,
        ' k drops a coefficient of 1 and writes -1 as a bare minus. p is the expanded numerator,
        ' |a| and then m twice. r stays empty, so stkota1 gets no denominator factor from the
        ' dividend.
        Select Case d
            Case 1
                Select Case a
                    Case Is < -1
                        k = a.ToString + m + "^"
                        p = (-1 * a).ToString + "× " + m + "× " + m
                    Case -1
                        k = "-" + m + "^"
                        p = m + "× " + m
                    Case 1
                        k = m + "^"
                        p = m + "× " + m
                    Case Is > 1
                        k = a.ToString + m + "^"
                        p = a.ToString + "× " + m + "× " + m
                End Select
                r = ""
            ' For a fractional coefficient, k uses the #|a|/d# markup with a leading minus for
            ' negative a, p omits a coefficient of 1, and r keeps the denominator (i equals d at
            ' this point). For a = -2, d = 9 this gives k = "-#2/9#x^", p = "2× x× x" and r = "9".
            Case Else
                If a < 0 Then
                    k = "-#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "^"
                    p = Math.Abs(a).ToString + "× " + m + "× " + m
                    r = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m
                    End If
                Else
                    k = "#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "^"
                    p = Math.Abs(a).ToString + "× " + m + "× " + m
                    r = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m
                    End If
                End If
        End Select

        ' Builds the divisor l and its reciprocal q. s is the divisor's denominator, which moves
        ' into stkota1's numerator, and t is the expanded |b| and m, which moves into its
        ' denominator. A negative whole-number divisor is wrapped in plain parentheses.
        Select Case e
            Case 1
                Select Case b
                    Case Is < -1
                        l = "(" + b.ToString + m + ")"
                        q = "Í-#1/" + Math.Abs(b).ToString + m + "#Ì"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m
                    Case -1
                        l = "(-" + m + ")"
                        q = "Í-#1/" + m + "#Ì"
                        s = ""
                        t = m
                    Case 1
                        l = m
                        q = "#1/" + m + "#"
                        s = ""
                        t = m
                    Case Is > 1
                        l = b.ToString + m
                        q = "#1/" + Math.Abs(b).ToString + m + "#"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m
                End Select
            ' A negative fractional divisor is wrapped in the Í…Ì pair, and its reciprocal swaps e
            ' and |b|. For b = -2, e = 3: l = "Í-#2/3#xÌ", q = "Í-#3/2x#Ì", s = "3", t = "2× x".
            Case Else
                If b < 0 Then
                    l = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + "Ì"
                    q = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + m + "#Ì"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m
                    ' A coefficient of 1 is left out of t and of the reciprocal's denominator,
                    ' leaving e over m alone.
                    If Math.Abs(b) = 1 Then
                        t = m
                        q = "Í-#" + e.ToString + "/" + m + "#Ì"
                    End If
                Else
                    l = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m
                    q = "#" + e.ToString + "/" + Math.Abs(b).ToString + m + "#"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m
                    If Math.Abs(b) = 1 Then
                        t = m
                        q = "#" + e.ToString + "/" + m + "#"
                    End If
                End If
        End Select
        ' The problem text; in the example "-#2/9#x^÷Í-#2/3#xÌ".
        monst0 = k + "÷" + l
        Select Case c
            Case Is < -1
                mkota0 = c.ToString + m
            Case -1
                mkota0 = "-" + m
            Case 1
                mkota0 = m
            Case Is > 1
                mkota0 = c.ToString + m
        End Select
        ' The answer is settled here from c and f. A whole coefficient drops 1 and writes -1 as a
        ' minus; otherwise a signed #|c|/f# fraction precedes m. For 1/3 this is "#1/3#x".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + m
                Case -1
                    mkota0 = "-" + m
                Case 1
                    mkota0 = m
                Case Is > 1
                    mkota0 = c.ToString + m
            End Select

        Else
            If c < 0 Then
                mkota0 = "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m
            Else
                mkota0 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m
            End If

        End If
        ' The division rewritten as the dividend times the reciprocal q.
        stkota0 = k + "×" + q
        ' stkota1 is one fraction: p times s over r times t, with each empty part and its × left
        ' out. p and t carry absolute values, so the sign is placed in front, and a*b < 0 exactly
        ' when the quotient is negative. In the example a*b = 4, giving "#2× x× x× 3/9× 2× x#".
        If a * b < 0 Then
            If s = "" Then
                If r = "" Then
                    stkota1 = "-#" + p + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "/" + r + "× " + t + "#"
                End If

            Else
                If r = "" Then
                    stkota1 = "-#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "× " + s + "/" + r + "× " + t + "#"
                End If
            End If
        Else
            If s = "" Then
                If r = "" Then
                    stkota1 = "#" + p + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "/" + r + "× " + t + "#"
                End If

            Else
                If r = "" Then
                    stkota1 = "#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "× " + s + "/" + r + "× " + t + "#"
                End If
            End If
        End If
        ' stkota2 holds the same answer string as mkota0.
        stkota2 = mkota0
    End Sub

    ''' <summary>
    ''' Same construction as Siki41, but the dividend's m is followed by "~" and p writes m three
    ''' times, while the answer's m is followed by "^". Two locals swap roles compared with Siki41:
    ''' q keeps the dividend's denominator and r the divisor's reciprocal.
    ''' </summary>
    Sub Siki42()
        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim k, l, m, n, o, p, q, r, s, t As String
        k = ""
        l = ""
        m = ""
        o = ""
        n = ""
        p = ""
        q = ""
        r = ""
        s = ""
        t = ""
        Dim aaa As Integer = rnd.Next(0, 9)
        Select Case aaa
            Case 0, 1, 2, 3, 4, 5, 6, 7
                m = "x"
                n = "y"
            Case 8
                m = "a"
                n = "b"
        End Select
        ' The reduction steps match Siki41, so the dividend's coefficient is always exactly the
        ' product of b/e and c/f.
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)
        h = b
        i = e
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)
        h = c
        i = f
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        h = b * c
        i = e * f
        j = 1
        For x = 1 To 100
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i


        ' Worked case: b/e = 6/4 becomes 3/2 and c/f = -2/5. Their product -6/10 reduces by 2 to
        ' a/d = -3/5, so k = "-#3/5#x~", p = "3× x× x× x" and q = "5".
        Select Case d
            Case 1
                Select Case a
                    Case Is < -1
                        k = a.ToString + m + "~"
                        p = (-1 * a).ToString + "× " + m + "× " + m + "× " + m
                    Case -1
                        k = "-" + m + "~"
                        p = m + "× " + m + "× " + m
                    Case 1
                        k = m + "~"
                        p = m + "× " + m + "× " + m
                    Case Is > 1
                        k = a.ToString + m + "~"
                        p = a.ToString + "× " + m + "× " + m + "× " + m
                End Select
                ' An empty q marks a whole-number dividend coefficient, so stkota1 gets no extra
                ' denominator factor.
                q = ""
            Case Else
                If a < 0 Then
                    k = "-#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "~"
                    p = Math.Abs(a).ToString + "× " + m + "× " + m + "× " + m
                    q = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m + "× " + m
                    End If
                Else
                    k = "#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "~"
                    p = Math.Abs(a).ToString + "× " + m + "× " + m + "× " + m
                    q = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m + "× " + m
                    End If
                End If
        End Select

        ' For the example's 3/2: l = "#3/2#x", r = "#2/3x#", s = "2" and t = "3× x".
        Select Case e
            Case 1
                Select Case b
                    Case Is < -1
                        l = "(" + b.ToString + m + ")"
                        r = "Í-#1/" + Math.Abs(b).ToString + m + "#Ì"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m
                    Case -1
                        l = "(-" + m + ")"
                        r = "Í-#1/" + m + "#Ì"
                        s = ""
                        t = m
                    Case 1
                        l = m
                        r = "#1/" + m + "#"
                        s = ""
                        t = m
                    Case Is > 1
                        l = b.ToString + m
                        r = "#1/" + Math.Abs(b).ToString + m + "#"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m
                End Select
            Case Else
                If b < 0 Then
                    l = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + "Ì"
                    r = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + m + "#Ì"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m
                    If Math.Abs(b) = 1 Then
                        t = m
                        r = "Í-#" + e.ToString + "/" + m + "#Ì"
                    End If
                Else
                    l = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m
                    r = "#" + e.ToString + "/" + Math.Abs(b).ToString + m + "#"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m
                    If Math.Abs(b) = 1 Then
                        t = m
                        r = "#" + e.ToString + "/" + m + "#"
                    End If
                End If
        End Select
        monst0 = k + "÷" + l
        ' The answer carries "^" after m. For c/f = -2/5 it is "-#2/5#x^".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + m + "^"
                Case -1
                    mkota0 = "-" + m + "^"
                Case 1
                    mkota0 = m + "^"
                Case Is > 1
                    mkota0 = c.ToString + m + "^"
            End Select
        Else
            If c < 0 Then
                mkota0 = "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m + "^"
            Else
                mkota0 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m + "^"
            End If

        End If
        ' The dividend times the reciprocal r.
        stkota0 = k + "×" + r
        ' Same sign and omission rules as Siki41, with q as the dividend's denominator. The
        ' example has a*b = -9, giving "-#3× x× x× x× 2/5× 3× x#".
        If a * b < 0 Then
            If s = "" Then
                If q = "" Then
                    stkota1 = "-#" + p + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "/" + q + "× " + t + "#"
                End If

            Else
                If q = "" Then
                    stkota1 = "-#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "× " + s + "/" + q + "× " + t + "#"
                End If
            End If
        Else
            If s = "" Then
                If q = "" Then
                    stkota1 = "#" + p + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "/" + q + "× " + t + "#"
                End If

            Else
                If q = "" Then
                    stkota1 = "#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "× " + s + "/" + q + "× " + t + "#"
                End If
            End If
        End If
        stkota2 = mkota0
    End Sub
    ''' <summary>
    ''' Divides an mn term by an mn term, so both letters cancel and the answer is a plain number.
    ''' The dividend's coefficient is again the reduced product of the divisor's b/e and the
    ''' answer's c/f.
    ''' </summary>
    Sub Siki43()
        syoki()
        miti(1) = 1
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim k, l, m, n, o, p, q, r, s, t As String
        k = ""
        l = ""
        m = ""
        o = ""
        n = ""
        p = ""
        r = ""
        q = ""
        s = ""
        t = ""
        Dim aaa As Integer = rnd.Next(0, 9)
        Select Case aaa
            Case 0, 1, 2, 3, 4, 5, 6, 7
                m = "x"
                n = "y"
            Case 8
                m = "a"
                n = "b"
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)
        h = b
        i = e
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)
        h = c
        i = f
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        h = b * c
        i = e * f
        j = 1
        For x = 1 To 100
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i


        ' p expands the dividend as |a|× m× n, omitting a coefficient of 1; r keeps d when d is
        ' not 1. Worked case: b/e = -1/1 and c/f = 5/2 give a/d = -5/2, so k = "-#5/2#xy", p = "5×
        ' x× y" and r = "2".
        Select Case d
            Case 1
                Select Case a
                    Case Is < -1
                        k = a.ToString + m + n
                        p = (-1 * a).ToString + "× " + m + "× " + n
                    Case -1
                        k = "-" + m + n
                        p = m + "× " + n
                    Case 1
                        k = m + n
                        p = m + "× " + n
                    Case Is > 1
                        k = a.ToString + m + n
                        p = a.ToString + "× " + m + "× " + n
                End Select
                r = ""
            Case Else
                If a < 0 Then
                    k = "-#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + n
                    p = Math.Abs(a).ToString + "× " + m + "× " + n
                    r = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + n
                    End If
                Else
                    k = "#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + n
                    p = Math.Abs(a).ToString + "× " + m + "× " + n
                    r = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + n
                    End If
                End If
        End Select

        ' The divisor keeps both letters: t expands it as |b|× m× n and q puts mn in the
        ' reciprocal's denominator. For b = -1, e = 1: l = "(-xy)", q = "Í-#1/xy#Ì", s = "", t =
        ' "x× y".
        Select Case e
            Case 1
                Select Case b
                    Case Is < -1
                        l = "(" + b.ToString + m + n + ")"
                        q = "Í-#1/" + Math.Abs(b).ToString + m + n + "#Ì"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m + "× " + n
                    Case -1
                        l = "(-" + m + n + ")"
                        q = "Í-#1/" + m + n + "#Ì"
                        s = ""
                        t = m + "× " + n
                    Case 1
                        l = m + n
                        q = "#1/" + m + n + "#"
                        s = ""
                        t = m + "× " + n
                    Case Is > 1
                        l = b.ToString + m + n
                        q = "#1/" + Math.Abs(b).ToString + m + n + "#"
                        s = ""
                        t = Math.Abs(b).ToString + "× " + m + "× " + n
                End Select
            Case Else
                If b < 0 Then
                    l = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + n + "Ì"
                    q = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + m + n + "#Ì"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m + "× " + n
                    If Math.Abs(b) = 1 Then
                        t = m + "× " + n
                        q = "Í-#" + e.ToString + "/" + m + n + "#Ì"
                    End If
                Else
                    l = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + n
                    q = "#" + e.ToString + "/" + Math.Abs(b).ToString + m + n + "#"
                    s = e.ToString
                    t = Math.Abs(b).ToString + "× " + m + "× " + n
                    If Math.Abs(b) = 1 Then
                        t = m + "× " + n
                        q = "#" + e.ToString + "/" + m + n + "#"
                    End If
                End If
        End Select
        monst0 = k + "÷" + l
        ' With no variable left, f = 1 gives c.ToString directly, so a quotient of 1 or -1 shows
        ' as "1" or "-1" rather than being dropped. The example gives "#5/2#".
        If f = 1 Then
            mkota0 = c.ToString
        Else
            If c < 0 Then
                mkota0 = "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#"
            Else
                mkota0 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#"
            End If

        End If
        stkota0 = k + "×" + q
        ' Same assembly as Siki41. The example has a*b = 5 and an empty s, giving "#5× x× y/2× x×
        ' y#".
        If a * b < 0 Then
            If s = "" Then
                If r = "" Then
                    stkota1 = "-#" + p + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "/" + r + "× " + t + "#"
                End If

            Else
                If r = "" Then
                    stkota1 = "-#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "-#" + p + "× " + s + "/" + r + "× " + t + "#"
                End If
            End If
        Else
            If s = "" Then
                If r = "" Then
                    stkota1 = "#" + p + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "/" + r + "× " + t + "#"
                End If

            Else
                If r = "" Then
                    stkota1 = "#" + p + "× " + s + "/" + t + "#"
                Else
                    stkota1 = "#" + p + "× " + s + "/" + r + "× " + t + "#"
                End If
            End If
        End If
        stkota2 = mkota0
    End Sub


    ''' <summary>
    ''' Divides a dividend written m, "^", n by an mn divisor, leaving m in the answer. Unlike the
    ''' other three routines it sets miti(1) only, not miti(10). The locals change roles again: t
    ''' holds the dividend's denominator, r the divisor's denominator and s the expanded divisor.
    ''' </summary>
    Sub Siki44()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i, j As Integer
        Dim k, l, m, n, o, p, q, r, s, t As String
        k = ""
        l = ""
        m = ""
        o = ""
        n = ""
        p = ""
        t = ""
        q = ""
        r = ""
        s = ""
        Dim aaa As Integer = rnd.Next(0, 9)
        Select Case aaa
            Case 0, 1, 2, 3, 4, 5, 6, 7
                m = "x"
                n = "y"
            Case 8
                m = "a"
                n = "b"
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        e = rnd.Next(1, 10)
        h = b
        i = e
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        b = h
        e = i

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        f = rnd.Next(1, 10)
        h = c
        i = f
        j = 1
        For x = 1 To 10
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        c = h
        f = i

        h = b * c
        i = e * f
        j = 1
        For x = 1 To 100
            If h Mod x = 0 And i Mod x = 0 Then
                j = x
            End If
        Next
        h = h / j
        i = i / j
        a = h
        d = i


        ' p expands the dividend as |a|× m× m× n, and t is empty when d = 1. Worked case: b/e =
        ' 2/9 and c/f = -3/1 multiply to -6/9, which reduces by 3 to a/d = -2/3, so k =
        ' "-#2/3#x^y", p = "2× x× x× y" and t = "3".
        Select Case d
            Case 1
                Select Case a
                    Case Is < -1
                        k = a.ToString + m + "^" + n
                        p = (-1 * a).ToString + "× " + m + "× " + m + "× " + n
                    Case -1
                        k = "-" + m + "^" + n
                        p = m + "× " + m + "× " + n
                    Case 1
                        k = m + "^" + n
                        p = m + "× " + m + "× " + n
                    Case Is > 1
                        k = a.ToString + m + "^" + n
                        p = a.ToString + "× " + m + "× " + m + "× " + n
                End Select
                t = ""
            Case Else
                If a < 0 Then
                    k = "-#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "^" + n
                    p = Math.Abs(a).ToString + "× " + m + "× " + m + "× " + n
                    t = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m + "× " + n
                    End If
                Else
                    k = "#" + Math.Abs(a).ToString + "/" + i.ToString + "#" + m + "^" + n
                    p = Math.Abs(a).ToString + "× " + m + "× " + m + "× " + n
                    t = i.ToString
                    If Math.Abs(a) = 1 Then
                        p = m + "× " + m + "× " + n
                    End If
                End If
        End Select

        ' For 2/9: l = "#2/9#xy", q = "#9/2xy#", r = "9" and s = "2× x× y".
        Select Case e
            Case 1
                Select Case b
                    Case Is < -1
                        l = "(" + b.ToString + m + n + ")"

                        q = "Í-#1/" + Math.Abs(b).ToString + m + n + "#Ì"
                        r = ""
                        s = Math.Abs(b).ToString + "× " + m + "× " + n
                    Case -1
                        l = "(-" + m + n + ")"
                        q = "Í-#1/" + m + n + "#Ì"
                        r = ""
                        s = m + "× " + n
                    Case 1
                        l = m + n
                        q = "#1/" + m + n + "#"
                        r = ""
                        s = m + "× " + n
                    Case Is > 1
                        l = b.ToString + m + n
                        q = "#1/" + Math.Abs(b).ToString + m + n + "#"
                        r = ""
                        s = Math.Abs(b).ToString + "× " + m + "× " + n
                End Select
            Case Else
                If b < 0 Then
                    l = "Í-#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + n + "Ì"
                    q = "Í-#" + e.ToString + "/" + Math.Abs(b).ToString + m + n + "#Ì"
                    r = e.ToString
                    s = Math.Abs(b).ToString + "× " + m + "× " + n
                    If Math.Abs(b) = 1 Then
                        s = m + "× " + n
                        q = "Í-#" + e.ToString + "/" + m + n + "#Ì"
                    End If

                Else
                    l = "#" + Math.Abs(b).ToString + "/" + e.ToString + "#" + m + n
                    q = "#" + e.ToString + "/" + Math.Abs(b).ToString + m + n + "#"
                    r = e.ToString
                    s = Math.Abs(b).ToString + "× " + m + "× " + n
                    If Math.Abs(b) = 1 Then
                        s = m + "× " + n
                        q = "#" + e.ToString + "/" + m + n + "#"
                    End If
                End If
        End Select
        monst0 = k + "÷" + l
        ' The answer keeps m; c = -3, f = 1 gives "-3x".
        If f = 1 Then
            Select Case c
                Case Is < -1
                    mkota0 = c.ToString + m
                Case -1
                    mkota0 = "-" + m
                Case 1
                    mkota0 = m
                Case Is > 1
                    mkota0 = c.ToString + m
            End Select

        Else
            If c < 0 Then
                mkota0 = "-#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m
            Else
                mkota0 = "#" + Math.Abs(c).ToString + "/" + f.ToString + "#" + m
            End If

        End If
        stkota0 = k + "×" + q
        ' The numerator is p times r and the denominator t times s. In the example a*b = -4,
        ' giving "-#2× x× x× y× 9/3× 2× x× y#".
        If a * b < 0 Then
            If r = "" Then
                If t = "" Then
                    stkota1 = "-#" + p + "/" + s + "#"
                Else
                    stkota1 = "-#" + p + "/" + t + "× " + s + "#"
                End If

            Else
                If t = "" Then
                    stkota1 = "-#" + p + "× " + r + "/" + s + "#"
                Else
                    stkota1 = "-#" + p + "× " + r + "/" + t + "× " + s + "#"
                End If
            End If
        Else
            If r = "" Then
                If t = "" Then
                    stkota1 = "#" + p + "/" + s + "#"
                Else
                    stkota1 = "#" + p + "/" + t + "× " + s + "#"
                End If

            Else
                If t = "" Then
                    stkota1 = "#" + p + "× " + r + "/" + s + "#"
                Else
                    stkota1 = "#" + p + "× " + r + "/" + t + "× " + s + "#"
                End If
            End If
        End If
        ' stkota2 holds the same answer string as mkota0.
        stkota2 = mkota0
    End Sub

End Class
