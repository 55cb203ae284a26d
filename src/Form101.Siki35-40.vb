' Generates six random drill items, each asking the student to divide one monomial by another, and
' stores every item as strings. Each Siki method calls syoki, sets miti(1) and the instruction in
' monst(0), then picks a letter pair and random coefficients. The letter pair is x,y in eight of
' nine draws and a,b otherwise. Each item is built backwards from its quotient: the dividend
' coefficient is the divisor's coefficient times the answer's, so the division always comes out
' exactly. The results go into shared members: monst0 gets "dividend ÷ divisor", mkota0 the
' answer, stkota0 the dividend times the divisor's reciprocal, stkota1 that product written as one
' fraction of factors, and stkota2 a copy of the answer. Siki35 to Siki38 use integer
' coefficients, while Siki39 and Siki40 use fractions in lowest terms.
Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' One-letter item: the dividend is aa·bb followed by "~", the divisor is c1·bb, and the answer
    ''' is c2·bb followed by "^". In the expanded fraction the dividend's letter is written three
    ''' times and the divisor's once.
    ''' </summary>
    Sub Siki35() '　式の値(文字)
        'xをかけるときは？×で
        Call syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2 As Integer
        Dim b1, b2, bb As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim c3 As String
        Dim c4 As String '約分後の単位　～単位　など
        Dim d4 As String
        b1 = "" : b2 = "" : bb = "" : b3 = "" : c1 = 0 : c2 = 0 : aa = 0
        c3 = "" : c4 = "" : d4 = ""
        Dim xy As Integer
        ' rnd.Next(0, 9) returns 0 to 8, so the x/y pair comes from 0 to 7 and the a/b pair only
        ' from 8; every value hits a branch, so bb is never left empty.
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : c3 = "y"
        ElseIf (xy = 8) Then : bb = "a" : c3 = "b"
        End If
        ' Each coefficient is 1 to 9 and is negated when rnd.Next(0, 2) returns 0, giving ±1 to ±9
        ' with no zero.
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c2 = -1 * c2 : End If
        ' Because the dividend coefficient is the product, dividing by c1 always leaves exactly
        ' c2. aa ranges over ±1 to ±81 and is never 0, so one of the four Case branches below
        ' always runs. Example: c1 = -5, c2 = 3 gives aa = -15.
        aa = c1 * c2
        '約分計算
        Select Case aa
            ' A coefficient of ±1 is written as a bare sign or nothing ("-x", "x") rather than
            ' "-1x". c4 holds only the absolute value because stkota1 adds the sign separately.
            Case Is < -1
                b1 = aa.ToString + bb + "~"
                c4 = Math.Abs(aa).ToString + "× " + bb + "× " + bb + "× " + bb
            Case Is = -1
                b1 = "-" + bb + "~"
                c4 = bb + "× " + bb + "× " + bb

            Case Is = 1
                b1 = bb + "~"
                c4 = bb + "× " + bb + "× " + bb
            Case Is > 1
                b1 = aa.ToString + bb + "~"
                c4 = Math.Abs(aa).ToString + "× " + bb + "× " + bb + "× " + bb
        End Select
        Select Case c1
            Case Is < -1
                b2 = "(" + c1.ToString + bb + ")"
                ' Only a negative divisor gets the Í…Ì wrapper and the leading "-" around its
                ' reciprocal; the fraction body inside the "#" marks always uses the absolute
                ' value.
                b3 = "Í-#1/" + (-1 * c1).ToString + bb + "#Ì"
                d4 = Math.Abs(c1).ToString + "× " + bb
            Case Is = -1
                b2 = "(-" + bb + ")"
                b3 = "Í-#1/" + bb + "#Ì"
                d4 = bb
            Case Is = 1
                b2 = bb
                b3 = "#1/" + bb + "#"
                d4 = bb
            Case Is > 1
                b2 = c1.ToString + bb
                b3 = "#1/" + c1.ToString + bb + "#"
                d4 = Math.Abs(c1).ToString + "× " + bb
        End Select
        ' For c1 = -5, c2 = 3 this gives "-15x~÷(-5x)".
        monst0 = b1 + "÷" + b2
        ' The answer follows the same unit-coefficient rule as the dividend, so c2 = -1 gives
        ' "-x^".
        Select Case c2
            Case Is < -1
                mkota0 = c2.ToString + bb + "^"
            Case Is = -1
                mkota0 = "-" + bb + "^"
            Case Is = 1
                mkota0 = bb + "^"
            Case Is > 1
                mkota0 = c2.ToString + bb + "^"
        End Select
        ' This rewrites the division as multiplication by the reciprocal b3.
        stkota0 = b1 + "×" + b3
        ' aa * c1 equals c1² · c2, so it always has the sign of c2, and the combined fraction's
        ' sign matches the answer's. With c1 = -5, c2 = 3 the product is 75, giving "#15× x× x×
        ' x/5× x#".
        If (aa * c1) < 0 Then
            stkota1 = "-#" + c4 + "/" + d4 + "#"
        Else
            stkota1 = "#" + c4 + "/" + d4 + "#"
        End If

        ' The answer is repeated as the last working line.
        stkota2 = mkota0
        'もんだいおわり
    End Sub

    ''' <summary>
    ''' Follows the same flow as Siki35, but the dividend and the divisor each carry both letters
    ''' once, so the letters cancel completely and the answer is a bare number.
    ''' </summary>
    Sub Siki36() '　式の値(2文字)
        'xをかけるときは？×で
        Call syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2 As Integer
        Dim b1, b2, bb As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim d4 As String '約分後約字x
        Dim e4 As String
        Dim c3 As String '約分後のy
        b1 = "" : b2 = "" : bb = "" : b3 = "" : c1 = 0 : c2 = 0 : aa = 0
        c3 = "" : d4 = "" : e4 = ""
        Dim xy As Integer
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : c3 = "y"
        ElseIf (xy = 8) Then : bb = "a" : c3 = "b"
        End If
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c2 = -1 * c2 : End If
        ' Example: c1 = -5, c2 = 3 gives monst0 "-15xy÷(-5xy)", stkota0 "-15xy×Í-#1/5xy#Ì" and
        ' stkota1 "#15× x× y/5× x× y#".
        aa = c1 * c2
        '約分計算
        Select Case aa
            Case Is < -1
                b1 = aa.ToString + bb + c3
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + c3
            Case Is = -1
                b1 = "-" + bb + c3
                d4 = bb + "× " + c3

            Case Is = 1
                b1 = bb + c3
                d4 = bb + "× " + c3

            Case Is > 1
                b1 = aa.ToString + bb + c3
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + c3
        End Select
        Select Case c1
            Case Is < -1
                b2 = "(" + c1.ToString + bb + c3 + ")"
                b3 = "Í-#1/" + (-1 * c1).ToString + bb + c3 + "#Ì"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
            Case Is = -1
                b2 = "(-" + bb + c3 + ")"
                b3 = "Í-#1/" + bb + c3 + "#Ì"
                e4 = bb + "× " + c3
            Case Is = 1
                b2 = bb + c3
                b3 = "#1/" + bb + c3 + "#"
                e4 = bb + "× " + c3
            Case Is > 1
                b2 = c1.ToString + bb + c3
                b3 = "#1/" + c1.ToString + bb + c3 + "#"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
        End Select
        monst0 = b1 + "÷" + b2
        ' No letter survives, so c2.ToString is the whole answer. Unlike the other methods, this
        ' writes "1" or "-1" when c2 is ±1.
        mkota0 = c2.ToString
        stkota0 = b1 + "×" + b3
        ' The sign rule is the same as in Siki35: the fraction is negative exactly when c2 is.
        If (aa * c1) < 0 Then
            stkota1 = "-#" + d4 + "/" + e4 + "#"
        Else
            stkota1 = "#" + d4 + "/" + e4 + "#"
        End If

        stkota2 = mkota0
        'もんだいおわり
    End Sub

    ''' <summary>
    ''' The dividend is aa·bb, then "^", then cc, and its expanded form has bb twice and cc once.
    ''' Dividing by c1·bb·cc leaves c2·bb.
    ''' </summary>
    Sub Siki37() '　式の値(2文字)分数
        'xをかけるときは？×で
        Call syoki()
        miti(1) = 1

        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2 As Integer
        Dim b1, b2, bb As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim d4 As String '約分後約字x
        Dim e4 As String
        Dim c3 As String '約分後のy
        b1 = "" : b2 = "" : bb = "" : b3 = "" : c1 = 0 : c2 = 0 : aa = 0
        c3 = "" : d4 = "" : e4 = ""
        Dim xy As Integer
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : c3 = "y"
        ElseIf (xy = 8) Then : bb = "a" : c3 = "b"
        End If
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c2 = -1 * c2 : End If
        aa = c1 * c2
        '約分計算
        Select Case aa
            ' d4 lists bb twice so that one bb remains after cancelling against e4.
            Case Is < -1
                b1 = aa.ToString + bb + "^" + c3
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + bb + "× " + c3
            Case Is = -1
                b1 = "-" + bb + "^" + c3
                d4 = bb + "× " + bb + "× " + c3
            Case Is = 1
                b1 = bb + "^" + c3
                d4 = bb + "× " + bb + "× " + c3
            Case Is > 1
                b1 = aa.ToString + bb + "^" + c3
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + bb + "× " + c3
        End Select
        Select Case c1
            Case Is < -1
                b2 = "(" + c1.ToString + bb + c3 + ")"
                b3 = "Í-#1/" + (-1 * c1).ToString + bb + c3 + "#Ì"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
            Case Is = -1
                b2 = "(-" + bb + c3 + ")"
                b3 = "Í-#1/" + bb + c3 + "#Ì"
                e4 = bb + "× " + c3
            Case Is = 1
                b2 = bb + c3
                b3 = "#1/" + bb + c3 + "#"
                e4 = bb + "× " + c3
            Case Is > 1
                b2 = c1.ToString + bb + c3
                b3 = "#1/" + c1.ToString + bb + c3 + "#"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
        End Select
        monst0 = b1 + "÷" + b2
        ' The answer keeps bb and drops a unit coefficient, so c2 = 1 gives just "x".
        Select Case c2
            Case Is < -1
                mkota0 = c2.ToString + bb
            Case Is = -1
                mkota0 = "-" + bb
            Case Is = 1
                mkota0 = bb
            Case Is > 1
                mkota0 = c2.ToString + bb
        End Select
        stkota0 = b1 + "×" + b3
        If (aa * c1) < 0 Then
            stkota1 = "-#" + d4 + "/" + e4 + "#"
        Else
            stkota1 = "#" + d4 + "/" + e4 + "#"
        End If
        stkota2 = mkota0
        'もんだいおわり
    End Sub

    ''' <summary>
    ''' The dividend is aa·bb·cc followed by "^", and its expanded form has cc twice. Dividing by
    ''' c1·bb·cc leaves c2·cc.
    ''' </summary>
    Sub Siki38() '　式の値(2文字)分数
        'xをかけるときは？×で
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2 As Integer
        Dim b1, b2, bb As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim d4 As String '約分後約字x
        Dim e4 As String
        Dim c3 As String '約分後のy
        b1 = "" : b2 = "" : bb = "" : b3 = "" : c1 = 0 : c2 = 0 : aa = 0
        c3 = "" : d4 = "" : e4 = ""
        Dim xy As Integer
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : c3 = "y"
        ElseIf (xy = 8) Then : bb = "a" : c3 = "b"
        End If
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c2 = -1 * c2 : End If
        aa = c1 * c2
        '約分計算
        Select Case aa
            ' Here cc is the repeated factor, unlike in Siki37 where bb is repeated.
            Case Is < -1
                b1 = aa.ToString + bb + c3 + "^"
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + c3 + "× " + c3
            Case Is = -1
                b1 = "-" + bb + c3 + "^"
                d4 = bb + "× " + c3 + "× " + c3
            Case Is = 1
                b1 = bb + c3 + "^"
                d4 = bb + "× " + c3 + "× " + c3
            Case Is > 1
                b1 = aa.ToString + bb + c3 + "^"
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + c3 + "× " + c3
        End Select
        Select Case c1
            Case Is < -1
                b2 = "(" + c1.ToString + bb + c3 + ")"
                b3 = "Í-#1/" + (-1 * c1).ToString + bb + c3 + "#Ì"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
            Case Is = -1
                b2 = "(-" + bb + c3 + ")"
                b3 = "Í-#1/" + bb + c3 + "#Ì"
                e4 = bb + "× " + c3
            Case Is = 1
                b2 = bb + c3
                b3 = "#1/" + bb + c3 + "#"
                e4 = bb + "× " + c3
            Case Is > 1
                b2 = c1.ToString + bb + c3
                b3 = "#1/" + c1.ToString + bb + c3 + "#"
                e4 = Math.Abs(c1).ToString + "× " + bb + "× " + c3
        End Select
        monst0 = b1 + "÷" + b2
        ' The answer uses the second letter, c3, because bb cancels completely.
        Select Case c2
            Case Is < -1
                mkota0 = c2.ToString + c3
            Case Is = -1
                mkota0 = "-" + c3
            Case Is = 1
                mkota0 = c3
            Case Is > 1
                mkota0 = c2.ToString + c3
        End Select
        stkota0 = b1 + "×" + b3
        If (aa * c1) < 0 Then
            stkota1 = "-#" + d4 + "/" + e4 + "#"
        Else
            stkota1 = "#" + d4 + "/" + e4 + "#"
        End If
        stkota2 = mkota0
        'もんだいおわり
    End Sub

    ''' <summary>
    ''' Two-letter item with fractional coefficients: the divisor is (c1/c2)·cc and the answer is
    ''' (c3/c4)·bb. The dividend is their product times bb·cc, with each fraction reduced to lowest
    ''' terms before it is written.
    ''' </summary>
    Sub Siki39() '　式の値(2文字)　×
        'xをかけるときは？×で
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2, c3, c4, c5, c6, d1, d2, d3 As Integer
        Dim b1, b2, bb, cc As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim d4 As String '元の式単位
        Dim d5 As String '答えの単位　単位×分数
        Dim ba3, ba4 As String
        bb = "" : b1 = "" : b2 = "" : b3 = "" : cc = ""
        c1 = 0 : c2 = 0 : aa = 0 : c3 = 0 : c4 = 0 : c5 = 0
        d1 = 0 : d2 = 0 : d3 = 0
        ba4 = ""
        ba3 = ""
        d4 = "" : d5 = ""
        Dim xy As Integer
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : cc = "y"
        ElseIf (xy = 8) Then : bb = "a" : cc = "b"
        End If
        ' c2 is never negated, so every denominator below stays positive and the sign is carried
        ' by the numerator.
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)

        c3 = c1
        c4 = c2
        d1 = 1
        ' Trial division from 1 to 10 keeps the largest i that divides both values, which is their
        ' greatest common divisor since both are at most 9 in size. Mod gives 0 for negative
        ' multiples too, so the sign of c1 does not matter. Example: -4 and 6 leave d1 = 2.
        For i = 1 To 10
            If c3 Mod i = 0 And c4 Mod i = 0 Then : d1 = i
            End If
        Next
        ' The quotients are exact, so converting the "/" result back to Integer loses nothing.
        ' Continuing the example, c1/c2 becomes -2/3.
        c3 = c3 / d1 : c4 = c4 / d1
        c1 = c3 : c2 = c4
        'aa(ごうせいすうch)
        c3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c3 = -1 * c3 : End If
        c4 = rnd.Next(1, 10)

        c5 = c3
        c6 = c4
        d2 = 1
        For i = 1 To 10
            If c5 Mod i = 0 And c6 Mod i = 0 Then : d2 = i
            End If
        Next
        c5 = c5 / d2 : c6 = c6 / d2
        c3 = c5 : c4 = c6

        ' The dividend coefficient is the product of the two fractions. Its terms are at most 81
        ' in size, so a loop to 100 reaches their greatest common divisor. Example: -2/3 times 1/3
        ' gives -2/9, with d3 = 1.
        c5 = c1 * c3
        c6 = c2 * c4
        d3 = 1
        For i = 1 To 100
            If c5 Mod i = 0 And c6 Mod i = 0 Then : d3 = i
            End If
        Next
        c5 = c5 / d3 : c6 = c6 / d3
        ' d1 is reused here as the dividend's denominator, which is positive because c2 and c4
        ' are.
        aa = c5 : d1 = c6
        'aa(ごうせいすうfin)

        '約分計算
        If d1 = 1 Then
            ' For a whole-number dividend the unit-coefficient rules match Siki35, and d5 stays
            ' empty so stkota1 gets no denominator factor.
            Select Case aa
                Case Is < -1
                    b1 = aa.ToString + bb + cc
                    d4 = (-1 * aa).ToString + "× " + bb + "× " + cc
                Case Is = -1
                    b1 = "-" + bb + cc
                    d4 = bb + "× " + cc
                Case Is = 1
                    b1 = bb + cc
                    d4 = bb + "× " + cc
                Case Is > 1
                    b1 = aa.ToString + bb + cc
                    d4 = aa.ToString + "× " + bb + "× " + cc
            End Select
            d5 = ""
        Else
            ' For a fractional dividend, the fraction "#|aa|/d1#" comes before the letters, with a
            ' leading "-" when aa is negative. d5 keeps the denominator for stkota1, and a
            ' numerator of 1 is dropped from d4. Example: aa = -2, d1 = 9 gives "-#2/9#xy", d4 "2×
            ' x× y" and d5 "9".
            If aa < 0 Then
                b1 = "-#" + Math.Abs(aa).ToString + "/" + d1.ToString + "#" + bb + cc
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + cc
                d5 = d1.ToString
                If Math.Abs(aa) = 1 Then
                    d4 = bb + "× " + cc
                End If
            Else
                b1 = "#" + Math.Abs(aa).ToString + "/" + d1.ToString + "#" + bb + cc
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + cc
                d5 = d1.ToString
                If Math.Abs(aa) = 1 Then
                    d4 = bb + "× " + cc
                End If
            End If
        End If

        '約分計算
        If c2 = 1 Then
            ' When the divisor's coefficient is whole, ba3 stays empty because there is no
            ' denominator to move into stkota1's numerator. ba4 lists the divisor's factors.
            Select Case c1
                Case Is < -1
                    b2 = "(" + c1.ToString + cc + ")"
                    b3 = "Í-#1/" + Math.Abs(c1).ToString + cc + "#Ì"
                    ba3 = ""
                    ba4 = Math.Abs(c1).ToString + "× " + cc
                Case Is = -1
                    b2 = "(-" + cc + ")"
                    b3 = "Í-#1/" + cc + "#Ì"
                    ba3 = ""
                    ba4 = cc
                Case Is = 1
                    b2 = cc
                    b3 = "#1/" + cc + "#"
                    ba3 = ""
                    ba4 = cc
                Case Is > 1
                    b2 = c1.ToString + cc
                    b3 = "#1/" + Math.Abs(c1).ToString + cc + "#"
                    ba3 = ""
                    ba4 = Math.Abs(c1).ToString + "× " + cc
            End Select
        Else
            ' When the divisor's coefficient is a fraction, its reciprocal has c2 on top and
            ' |c1|·cc below, and ba3 carries c2 into stkota1's numerator. Example: -2/3 gives b2
            ' "Í-#2/3#yÌ", b3 "Í-#3/2y#Ì", ba3 "3" and ba4 "2× y".
            If c1 < 0 Then
                b2 = "Í-#" + Math.Abs(c1).ToString + "/" + c2.ToString + "#" + cc + "Ì"
                b3 = "Í-#" + c2.ToString + "/" + Math.Abs(c1).ToString + cc + "#Ì"
                ba3 = c2.ToString
                ba4 = Math.Abs(c1).ToString + "× " + cc
                ' A numerator of 1 is left out of both ba4 and the reciprocal.
                If Math.Abs(c1) = 1 Then
                    ba4 = cc
                    b3 = "Í-#" + c2.ToString + "/" + cc + "#Ì"
                End If
            Else
                b2 = "#" + Math.Abs(c1).ToString + "/" + c2.ToString + "#" + cc
                b3 = "#" + c2.ToString + "/" + Math.Abs(c1).ToString + cc + "#"
                ba3 = c2.ToString
                ba4 = Math.Abs(c1).ToString + "× " + cc
                If Math.Abs(c1) = 1 Then
                    ba4 = cc
                    b3 = "#" + c2.ToString + "/" + cc + "#"
                End If
            End If
        End If
        monst0 = b1 + "÷" + b2
        ' cc appears once in both the dividend and the divisor and cancels, so the answer is c3/c4
        ' times bb. Example: 1/3 gives "#1/3#x".
        If c4 = 1 Then
            Select Case c3
                Case Is < -1
                    mkota0 = c3.ToString + bb
                Case Is = -1
                    mkota0 = "-" + bb
                Case Is = 1
                    mkota0 = bb
                Case Is > 1
                    mkota0 = c3.ToString + bb
            End Select
        Else
            If c3 < 0 Then
                mkota0 = "-#" + Math.Abs(c3).ToString + "/" + c4.ToString + "#" + bb
            Else
                mkota0 = "#" + Math.Abs(c3).ToString + "/" + c4.ToString + "#" + bb
            End If
        End If
        stkota0 = b1 + "×" + b3

        ' aa has the sign of c1·c3, so aa * c1 has the sign of c3 and the fraction is negative
        ' exactly when the answer is. Which of the four layouts is used depends on whether the
        ' divisor had a denominator (ba3, which moves up) and whether the dividend had one (d5,
        ' which stays below). The example gives "#2× x× y× 3/9× 2× y#", which reduces to x/3.
        If (aa * c1) < 0 Then
            If ba3 = "" Then
                If d5 = "" Then
                    stkota1 = "-#" + d4 + "/" + ba4 + "#"
                Else
                    stkota1 = "-#" + d4 + "/" + d5 + "× " + ba4 + "#"
                End If

            Else
                If d5 = "" Then
                    stkota1 = "-#" + d4 + "× " + ba3 + "/" + ba4 + "#"
                Else
                    stkota1 = "-#" + d4 + "× " + ba3 + "/" + d5 + "× " + ba4 + "#"
                End If

            End If
        Else
            If ba3 = "" Then
                If d5 = "" Then
                    stkota1 = "#" + d4 + "/" + ba4 + "#"
                Else
                    stkota1 = "#" + d4 + "/" + d5 + "× " + ba4 + "#"
                End If

            Else
                If d5 = "" Then
                    stkota1 = "#" + d4 + "× " + ba3 + "/" + ba4 + "#"
                Else
                    stkota1 = "#" + d4 + "× " + ba3 + "/" + d5 + "× " + ba4 + "#"
                End If

            End If
        End If
        ' The answer is repeated as the final working line.
        stkota2 = mkota0
        'もんだいおわり

    End Sub

    ''' <summary>
    ''' The arithmetic is the same as in Siki39, but the divisor carries bb instead of cc, so bb
    ''' cancels and the answer is (c3/c4)·cc.
    ''' </summary>
    Sub Siki40() '　式の値(2文字)　単位が片方だけのとき
        'xをかけるときは？×で
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        'もんだい　－5a^2÷(－5a)
        Dim aa, c1, c2, c3, c4, c5, c6, d1, d2, d3 As Integer
        Dim b1, b2, bb, cc As String
        Dim b3 As String 'わる数の逆数　Í±#a/b#Ì
        Dim d4 As String '元の式単位
        Dim d5 As String '答えの単位　単位×分数
        Dim ba3, ba4 As String
        bb = "" : b1 = "" : b2 = "" : b3 = "" : cc = ""
        c1 = 0 : c2 = 0 : aa = 0 : c3 = 0 : c4 = 0 : c5 = 0
        d1 = 0 : d2 = 0 : d3 = 0
        ba4 = ""
        ba3 = ""
        d4 = "" : d5 = ""
        Dim xy As Integer
        xy = rnd.Next(0, 9)
        If (0 <= xy And xy <= 7) Then : bb = "x" : cc = "y"
        ElseIf (xy = 8) Then : bb = "a" : cc = "b"
        End If
        c1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c1 = -1 * c1 : End If
        c2 = rnd.Next(1, 10)

        c3 = c1
        c4 = c2
        ' This is the same greatest-common-divisor reduction as in Siki39; both values are at most
        ' 9 in size.
        d1 = 1
        For i = 1 To 10
            If c3 Mod i = 0 And c4 Mod i = 0 Then : d1 = i
            End If
        Next
        c3 = c3 / d1 : c4 = c4 / d1
        c1 = c3 : c2 = c4
        'aa(ごうせいすうch)
        c3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then : c3 = -1 * c3 : End If
        c4 = rnd.Next(1, 10)

        c5 = c3
        c6 = c4
        d2 = 1
        For i = 1 To 10
            If c5 Mod i = 0 And c6 Mod i = 0 Then : d2 = i
            End If
        Next
        c5 = c5 / d2 : c6 = c6 / d2
        c3 = c5 : c4 = c6

        ' The dividend coefficient is again the reduced product of the two fractions, and d1 is
        ' reused as its positive denominator.
        c5 = c1 * c3
        c6 = c2 * c4
        d3 = 1
        For i = 1 To 100
            If c5 Mod i = 0 And c6 Mod i = 0 Then : d3 = i
            End If
        Next
        c5 = c5 / d3 : c6 = c6 / d3
        aa = c5 : d1 = c6
        'aa(ごうせいすうfin)

        '約分計算
        If d1 = 1 Then
            ' A whole-number dividend leaves d5 empty, which selects the stkota1 layouts that have
            ' no dividend denominator.
            Select Case aa
                Case Is < -1
                    b1 = aa.ToString + bb + cc
                    d4 = (-1 * aa).ToString + "× " + bb + "× " + cc
                Case Is = -1
                    b1 = "-" + bb + cc
                    d4 = bb + "× " + cc
                Case Is = 1
                    b1 = bb + cc
                    d4 = bb + "× " + cc
                Case Is > 1
                    b1 = aa.ToString + bb + cc
                    d4 = aa.ToString + "× " + bb + "× " + cc
            End Select
            d5 = ""
        Else
            ' A fractional dividend keeps its denominator in d5, and a numerator of 1 is dropped
            ' from d4.
            If aa < 0 Then
                b1 = "-#" + Math.Abs(aa).ToString + "/" + d1.ToString + "#" + bb + cc
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + cc
                d5 = d1.ToString
                If Math.Abs(aa) = 1 Then
                    d4 = bb + "× " + cc
                End If
            Else
                b1 = "#" + Math.Abs(aa).ToString + "/" + d1.ToString + "#" + bb + cc
                d4 = Math.Abs(aa).ToString + "× " + bb + "× " + cc
                d5 = d1.ToString
                If Math.Abs(aa) = 1 Then
                    d4 = bb + "× " + cc
                End If
            End If
        End If

        '約分計算
        If c2 = 1 Then
            ' The divisor's letter is bb in this block, which is the only difference from Siki39.
            Select Case c1
                Case Is < -1
                    b2 = "(" + c1.ToString + bb + ")"
                    b3 = "Í-#1/" + Math.Abs(c1).ToString + bb + "#Ì"
                    ba3 = ""
                    ba4 = Math.Abs(c1).ToString + "× " + bb
                Case Is = -1
                    b2 = "(-" + bb + ")"
                    b3 = "Í-#1/" + bb + "#Ì"
                    ba3 = ""
                    ba4 = bb
                Case Is = 1
                    b2 = bb
                    b3 = "#1/" + bb + "#"
                    ba3 = ""
                    ba4 = bb
                Case Is > 1
                    b2 = c1.ToString + bb
                    b3 = "#1/" + Math.Abs(c1).ToString + bb + "#"
                    ba3 = ""
                    ba4 = Math.Abs(c1).ToString + "× " + bb
            End Select
        Else
            ' Example: -2/3 gives b2 "Í-#2/3#xÌ", b3 "Í-#3/2x#Ì" and ba4 "2× x".
            If c1 < 0 Then
                b2 = "Í-#" + Math.Abs(c1).ToString + "/" + c2.ToString + "#" + bb + "Ì"
                b3 = "Í-#" + c2.ToString + "/" + Math.Abs(c1).ToString + bb + "#Ì"
                ba3 = c2.ToString
                ba4 = Math.Abs(c1).ToString + "× " + bb
                If Math.Abs(c1) = 1 Then
                    ba4 = bb
                    b3 = "Í-#" + c2.ToString + "/" + bb + "#Ì"
                End If
            Else
                b2 = "#" + Math.Abs(c1).ToString + "/" + c2.ToString + "#" + bb
                b3 = "#" + c2.ToString + "/" + Math.Abs(c1).ToString + bb + "#"
                ba3 = c2.ToString
                ba4 = Math.Abs(c1).ToString + "× " + bb
                If Math.Abs(c1) = 1 Then
                    ba4 = bb
                    b3 = "#" + c2.ToString + "/" + bb + "#"
                End If
            End If
        End If
        monst0 = b1 + "÷" + b2
        ' The answer letter is cc because bb is the one that cancels. Example: c3 = 1, c4 = 3
        ' gives "#1/3#y".
        If c4 = 1 Then
            Select Case c3
                Case Is < -1
                    mkota0 = c3.ToString + cc
                Case Is = -1
                    mkota0 = "-" + cc
                Case Is = 1
                    mkota0 = cc
                Case Is > 1
                    mkota0 = c3.ToString + cc
            End Select
        Else
            If c3 < 0 Then
                mkota0 = "-#" + Math.Abs(c3).ToString + "/" + c4.ToString + "#" + cc
            Else
                mkota0 = "#" + Math.Abs(c3).ToString + "/" + c4.ToString + "#" + cc
            End If
        End If
        stkota0 = b1 + "×" + b3

        ' The sign follows c3, as in Siki39. Continuing the example gives "#2× x× y× 3/9× 2× x#",
        ' which reduces to y/3.
        If (aa * c1) < 0 Then
            If ba3 = "" Then
                If d5 = "" Then
                    stkota1 = "-#" + d4 + "/" + ba4 + "#"
                Else
                    stkota1 = "-#" + d4 + "/" + d5 + "× " + ba4 + "#"
                End If

            Else
                If d5 = "" Then
                    stkota1 = "-#" + d4 + "× " + ba3 + "/" + ba4 + "#"
                Else
                    stkota1 = "-#" + d4 + "× " + ba3 + "/" + d5 + "× " + ba4 + "#"
                End If

            End If
        Else
            If ba3 = "" Then
                If d5 = "" Then
                    stkota1 = "#" + d4 + "/" + ba4 + "#"
                Else
                    stkota1 = "#" + d4 + "/" + d5 + "× " + ba4 + "#"
                End If

            Else
                If d5 = "" Then
                    stkota1 = "#" + d4 + "× " + ba3 + "/" + ba4 + "#"
                Else
                    stkota1 = "#" + d4 + "× " + ba3 + "/" + d5 + "× " + ba4 + "#"
                End If

            End If
        End If

        ' The answer is repeated as the final working line.
        stkota2 = mkota0
        'もんだいおわり

    End Sub
End Class
