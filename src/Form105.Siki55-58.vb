' Generates random exercises that multiply (and in Siki58 also divide) three terms with letter
' variables, together with their worked answers, one exercise per method. Each method calls syoki
' first, then writes the problem text into monst0, the final answer into mkota0, and the answer
' steps into the stkota fields. Siki55 to Siki57 draw signed coefficients a, b, c over positive
' denominators e, f, h and retry until the reduced product coefficient is small. They then reduce
' each factor on its own, render the factors in one of six random orders, and build an expanded
' fraction step whose pieces are trimmed so no separator dangles. Siki58 accepts a draw only when
' c divides a*b, which keeps its answer coefficient a whole number.
Partial Public Class Form105
    Inherits Form

    Public Sub Siki55()
        syoki()

        miti(1) = 22

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim aa1, aa2, aa3, aa4, mozi, mozi2, mozi3 As String
        aa1 = "" : aa2 = "" : aa3 = "" : mozi = "" : mozi2 = "" : mozi3 = "" : aa4 = ""
        Dim mozi4, mozi5, mozi6, mozi7, mozi8, mozi9 As String
        mozi4 = "" : mozi5 = "" : mozi6 = "" : mozi7 = "" : mozi8 = "" : mozi9 = ""
        ' rnd.Next(0, 9) yields 0 through 8, so the letters x, y, z come up in eight of nine draws
        ' and a, b, c in the remaining one.
        Dim ransuu As Integer = rnd.Next(0, 9)
        Select Case ransuu
            Case 0 To 7
                mozi = "x" : mozi2 = "y" : mozi3 = "z"
            Case 8
                mozi = "a" : mozi2 = "b" : mozi3 = "c"
        End Select
        ' Retries the whole draw until the product coefficient, after the common divisor of its
        ' numerator and denominator is divided out, has a numerator below 100 in size and a
        ' denominator below 100; a is counted twice because its factor carries the ^ marker.
        Do
            ' Each coefficient is 1 to 9 with a coin-flip sign, while e, f and h are 1 to 9 and
            ' stay positive, so the sign of every fraction lives only in a, b and c.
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

            j = a * a * b * c
            k = e * e * f * h

            ' Keeps the largest i up to 1000 that divides both; i = 1 always qualifies, so l is at
            ' least 1 and the divisions below are exact. Mod returns 0 for a divisor even when j
            ' is negative. Example: a=-4, e=6, b=3, f=4, c=-1, h=1 gives j=-48, k=144, l=48,
            ' reduced to -1/3, which ends the loop.
            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next i
            j = CInt(j / l)

            k = CInt(k / l)
        Loop Until Math.Abs(j) < 100 And k < 100

        ' Reduces a/e on its own; a search up to 10 is enough because both values are at most 9 in
        ' size. Continuing the example, a=-4 and e=6 give l=2, so a becomes -2 and e becomes 3.
        j = a
        k = e

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        a = CInt(j / l)

        e = CInt(k / l)

        ' Denominator 1 gives a plain term, dropping the coefficient for ±1 and parenthesising the
        ' others because the ^ marker follows the whole term. Any other denominator gives the
        ' #|a|/e# form, and the negative case is wrapped in extra marker characters.
        Select Case e
            Case 1
                Select Case a
                    Case Is < -1
                        aa1 = "(" + a.ToString + mozi + ")^"
                    Case -1
                        aa1 = "(-" + mozi + ")^"
                    Case 1
                        aa1 = mozi + "^"
                    Case Is > 1
                        aa1 = "(" + a.ToString + mozi + ")^"
                End Select
            Case Else
                If a < 0 Then
                    aa1 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi + "ÌÒ"
                Else
                    aa1 = "Í#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi + "ÌÒ"
                End If

        End Select

        j = b
        k = f

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        b = CInt(j / l)

        f = CInt(k / l)

        ' Unlike the first factor, a b above 1 is written without parentheses here because no
        ' marker follows this term. For the example, b=3 and f=4 share no divisor, so this factor
        ' takes the fraction form.
        Select Case f
            Case 1
                Select Case b
                    Case Is < -1
                        aa2 = "(" + b.ToString + mozi2 + mozi3 + ")"
                    Case -1
                        aa2 = "(-" + mozi2 + mozi3 + ")"
                    Case 1
                        aa2 = mozi2 + mozi3
                    Case Is > 1
                        aa2 = b.ToString + mozi2 + mozi3
                End Select
            Case Else
                If b < 0 Then
                    aa2 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + mozi3 + "Ì"
                Else
                    aa2 = "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + mozi3
                End If

        End Select

        j = c
        k = h

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        c = CInt(j / l)

        h = CInt(k / l)

        Select Case h
            Case 1
                Select Case c
                    Case Is < -1
                        aa3 = "(" + c.ToString + mozi3 + ")"
                    Case -1
                        aa3 = "(-" + mozi3 + ")"
                    Case 1
                        aa3 = mozi3
                    Case Is > 1
                        aa3 = c.ToString + mozi3
                End Select
            Case Else
                If c < 0 Then
                    aa3 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3 + "Ì"
                Else
                    aa3 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3
                End If
        End Select
        ' Picks one of the six orders of the three factors for the problem text only; the answer
        ' computed below does not depend on the order.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = aa1 + "×" + aa2 + "×" + aa3
            Case 1
                monst0 = aa1 + "×" + aa3 + "×" + aa2
            Case 2
                monst0 = aa2 + "×" + aa1 + "×" + aa3
            Case 3
                monst0 = aa2 + "×" + aa3 + "×" + aa1
            Case 4
                monst0 = aa3 + "×" + aa2 + "×" + aa1
            Case 5
                monst0 = aa3 + "×" + aa1 + "×" + aa2
        End Select
        ' Recomputes the coefficient from the reduced factors. In the example, a=-2, e=3, b=3,
        ' f=4, c=-1, h=1 give j=-12 and k=36, and the loop up to k finds l=12.
        j = a * a * b * c
        k = e * e * f * h

        l = 1
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        d = CInt(j / l)

        ' i is reused after serving as the loop counter and now holds the reduced denominator: 3
        ' in the example, with d=-1.
        i = CInt(k / l)

        ' A whole-number result shows -1 as a bare minus and 1 as nothing, so the letters carry
        ' the coefficient. Otherwise the result is #|d|/i# with a leading minus for negatives,
        ' which makes aa4 -#1/3# in the example.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    aa4 = d.ToString
                Case -1
                    aa4 = "-"
                Case 1
                    aa4 = ""
                Case Is > 1
                    aa4 = d.ToString
            End Select
        Else
            If d < 0 Then
                aa4 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                aa4 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' The ^ markers follow x and z, the letters that occur twice across the factors (x from
        ' the raised first factor, z from both the second and third factors); y occurs once.
        mkota0 = aa4 + mozi + "^" + mozi2 + mozi3 + "^"
        ' mozi4, mozi6 and mozi8 hold the numerator pieces from a, b and c, and mozi5, mozi7 and
        ' mozi9 hold the denominator pieces from e, f and h. Each piece except the last ends with
        ' "× ", a value of 1 is left out as an empty piece, and a's and e's pieces carry the ^
        ' marker.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    mozi4 = "(" + a.ToString + ")^× "
                Case -1
                    mozi4 = "(-1)^× "
                Case 1
                    mozi4 = ""
                Case Is > 1
                    mozi4 = a.ToString + "^× "
            End Select
            mozi5 = ""
        Else
            If a < 0 Then
                mozi4 = "(" + a.ToString + ")^× "
            Else
                mozi4 = a.ToString + "^× "
                If a = 1 Then
                    mozi4 = ""
                End If
            End If
            mozi5 = e.ToString + "^× "
        End If
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mozi6 = "(" + b.ToString + ")× "
                Case -1
                    mozi6 = "(-1)× "
                Case 1
                    mozi6 = ""
                Case Is > 1
                    mozi6 = b.ToString + "× "
            End Select
            mozi7 = ""
        Else
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")× "
            Else
                mozi6 = b.ToString + "× "
            End If
            If b = 1 Then
                mozi6 = ""
            End If
            mozi7 = f.ToString + "× "
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mozi8 = "(" + c.ToString + ")"
                Case -1
                    mozi8 = "(-1)"
                Case 1
                    mozi8 = ""
                Case Is > 1
                    mozi8 = c.ToString
            End Select
            mozi9 = ""
        Else
            If c < 0 Then
                mozi8 = "(" + c.ToString + ")"
            Else
                mozi8 = c.ToString
                If c = 1 Then
                    mozi8 = ""
                End If
            End If
            mozi9 = h.ToString
        End If
        ' When h is 1 the denominator has no last piece, so mozi7 is rebuilt without its separator
        ' to end the denominator, or emptied when f is also 1.
        If mozi9 = "" Then
            mozi7 = f.ToString
            If f = 1 Then
                mozi7 = ""
            End If
        End If
        ' mozi8 is empty exactly when c is 1, whichever branch set it, so mozi6 is rebuilt without
        ' its trailing separator to become the end of the numerator.
        If mozi8 = "" Then
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")"
            Else
                mozi6 = b.ToString
            End If
            If b = 1 Then
                mozi6 = ""
            End If
        End If
        ' With mozi6 and mozi8 both empty, mozi4 closes the numerator and drops its "× "; when a
        ' is 1 too, the numerator reads 1.
        If mozi8 = "" And mozi6 = "" Then
            mozi4 = mozi4.Replace("× ", "")
            If a = 1 Then
                mozi4 = "1"
            End If
        End If
        ' If both later denominator pieces are empty, mozi5 keeps its marker but loses its
        ' separator, and for e = 1 it becomes 1 so the fraction still has a denominator.
        If mozi9 = "" And mozi7 = "" Then
            mozi5 = e.ToString + "^"
            If e = 1 Then
                mozi5 = "1"
            End If
        End If
        ' In the example, the numerator pieces are "(-2)^× ", "3× " and "(-1)", and the
        ' denominator pieces are "3^× " and "4". mozi7 was rebuilt because h is 1, so stkota0
        ' becomes #(-2)^× 3× (-1)/3^× 4#×x^yz^.
        stkota0 = "#" + mozi4 + mozi6 + mozi8 + "/" + mozi5 + mozi7 + mozi9 + "#×" + mozi + "^" + mozi2 + mozi3 + "^"
        ' When e, f and h are all 1 there is no denominator, so the # wrapper and the 1 that mozi5
        ' might hold are both dropped.
        If e = 1 And f = 1 And h = 1 Then
            stkota0 = mozi4 + mozi6 + mozi8 + "×" + mozi + "^" + mozi2 + mozi3 + "^"
        End If
        ' The expanded step sits in stkota0, stkota1 repeats the final answer from mkota0, and
        ' stkota2 is left empty.
        stkota1 = mkota0 : stkota2 = ""

    End Sub


    Public Sub Siki56()
        syoki()

        miti(1) = 22

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim aa1, aa2, aa3, aa4, mozi, mozi2, mozi3 As String
        aa1 = "" : aa2 = "" : aa3 = "" : mozi = "" : mozi2 = "" : mozi3 = "" : aa4 = ""
        Dim mozi4, mozi5, mozi6, mozi7, mozi8, mozi9 As String
        mozi4 = "" : mozi5 = "" : mozi6 = "" : mozi7 = "" : mozi8 = "" : mozi9 = ""
        Dim ransuu As Integer = rnd.Next(0, 9)
        Select Case ransuu
            Case 0 To 7
                mozi = "x" : mozi2 = "y" : mozi3 = "z"
            Case 8
                mozi = "a" : mozi2 = "b" : mozi3 = "c"
        End Select
        ' This is the same draw-and-retry as in Siki55, except that b is the coefficient counted
        ' twice because the second factor is the raised one.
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

            j = a * b * b * c
            k = e * f * f * h

            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next i
            j = CInt(j / l)

            k = CInt(k / l)
        Loop Until Math.Abs(j) < 100 And k < 100

        j = a
        k = e

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        a = CInt(j / l)

        e = CInt(k / l)

        ' Here the first factor carries no marker, so a above 1 is written without parentheses and
        ' the fraction form has no closing marker pair.
        Select Case e
            Case 1
                Select Case a
                    Case Is < -1
                        aa1 = "(" + a.ToString + mozi + ")"
                    Case -1
                        aa1 = "(-" + mozi + ")"
                    Case 1
                        aa1 = mozi
                    Case Is > 1
                        aa1 = a.ToString + mozi
                End Select
            Case Else
                If a < 0 Then
                    aa1 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi + "Ì"
                Else
                    aa1 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi
                End If

        End Select

        j = b
        k = f

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        b = CInt(j / l)

        f = CInt(k / l)

        ' Every whole-number case is parenthesised, b = 1 included, because the ^ marker applies
        ' to the whole term. Fractions close with the same marker pair that aa1 uses in Siki55.
        Select Case f
            Case 1
                Select Case b
                    Case Is < -1
                        aa2 = "(" + b.ToString + mozi2 + mozi3 + ")^"
                    Case -1
                        aa2 = "(-" + mozi2 + mozi3 + ")^"
                    Case 1
                        aa2 = "(" + mozi2 + mozi3 + ")^"
                    Case Is > 1
                        aa2 = "(" + b.ToString + mozi2 + mozi3 + ")^"
                End Select
            Case Else
                If b < 0 Then
                    aa2 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + mozi3 + "ÌÒ"
                Else
                    aa2 = "Í#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + mozi3 + "ÌÒ"
                End If

        End Select

        j = c
        k = h

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        c = CInt(j / l)

        h = CInt(k / l)

        Select Case h
            Case 1
                Select Case c
                    Case Is < -1
                        aa3 = "(" + c.ToString + mozi3 + ")"
                    Case -1
                        aa3 = "(-" + mozi3 + ")"
                    Case 1
                        aa3 = mozi3
                    Case Is > 1
                        aa3 = c.ToString + mozi3
                End Select
            Case Else
                If c < 0 Then
                    aa3 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3 + "Ì"
                Else
                    aa3 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3
                End If
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = aa1 + "×" + aa2 + "×" + aa3
            Case 1
                monst0 = aa1 + "×" + aa3 + "×" + aa2
            Case 2
                monst0 = aa2 + "×" + aa1 + "×" + aa3
            Case 3
                monst0 = aa2 + "×" + aa3 + "×" + aa1
            Case 4
                monst0 = aa3 + "×" + aa2 + "×" + aa1
            Case 5
                monst0 = aa3 + "×" + aa1 + "×" + aa2
        End Select
        ' Example: a=3, e=1, b=-2, f=1, c=6, h=5 give j=72 and k=5, which share no divisor but 1,
        ' so d=72, i=5, and aa4 is #72/5#.
        j = a * b * b * c
        k = e * f * f * h

        l = 1
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        d = CInt(j / l)

        i = CInt(k / l)

        If i = 1 Then
            Select Case d
                Case Is < -1
                    aa4 = d.ToString
                Case -1
                    aa4 = "-"
                Case 1
                    aa4 = ""
                Case Is > 1
                    aa4 = d.ToString
            End Select
        Else
            If d < 0 Then
                aa4 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                aa4 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' x occurs once, y twice (from the raised second factor) and z three times (twice in the
        ' raised second factor and once in the third), so y is followed by ^ and z by ~.
        mkota0 = aa4 + mozi + mozi2 + "^" + mozi3 + "~"
        If e = 1 Then
            Select Case a
                Case Is < -1
                    mozi4 = "(" + a.ToString + ")× "
                Case -1
                    mozi4 = "(-1)× "
                Case 1
                    mozi4 = ""
                Case Is > 1
                    mozi4 = a.ToString + "× "
            End Select
            mozi5 = ""
        Else
            If a < 0 Then
                mozi4 = "(" + a.ToString + ")× "
            Else
                mozi4 = a.ToString + "× "
                If a = 1 Then
                    mozi4 = ""
                End If
            End If
            mozi5 = e.ToString + "× "
        End If
        ' b's pieces carry the ^ marker here because b is the repeated coefficient, while a's
        ' pieces carry none.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mozi6 = "(" + b.ToString + ")^× "
                Case -1
                    mozi6 = "(-1)^× "
                Case 1
                    mozi6 = ""
                Case Is > 1
                    mozi6 = b.ToString + "^× "
            End Select
            mozi7 = ""
        Else
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")^× "
            Else
                mozi6 = b.ToString + "^× "
            End If
            If b = 1 Then
                mozi6 = ""
            End If
            mozi7 = f.ToString + "^× "
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mozi8 = "(" + c.ToString + ")"
                Case -1
                    mozi8 = "(-1)"
                Case 1
                    mozi8 = ""
                Case Is > 1
                    mozi8 = c.ToString
            End Select
            mozi9 = ""
        Else
            If c < 0 Then
                mozi8 = "(" + c.ToString + ")"
            Else
                mozi8 = c.ToString
                If c = 1 Then
                    mozi8 = ""
                End If
            End If
            mozi9 = h.ToString
        End If
        ' The rebuilt last denominator piece keeps the ^ marker that belongs to f and drops only
        ' the separator.
        If mozi9 = "" Then
            mozi7 = f.ToString + "^"
            If f = 1 Then
                mozi7 = ""
            End If
        End If
        If mozi8 = "" Then
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")^"
            Else
                mozi6 = b.ToString + "^"
            End If
            If b = 1 Then
                mozi6 = ""
            End If
        End If
        ' With mozi6 and mozi8 both empty, mozi4 closes the numerator and drops its "× "; when a
        ' is 1 too, the numerator reads 1.
        If mozi8 = "" And mozi6 = "" Then
            mozi4 = mozi4.Replace("× ", "")
            If a = 1 Then
                mozi4 = "1"
            End If
        End If
        ' mozi5 has no marker in this method, so when it closes the denominator it is just e, or 1
        ' when e is 1.
        If mozi9 = "" And mozi7 = "" Then
            mozi5 = e.ToString
            If e = 1 Then
                mozi5 = "1"
            End If
        End If
        stkota0 = "#" + mozi4 + mozi6 + mozi8 + "/" + mozi5 + mozi7 + mozi9 + "#×" + mozi + mozi2 + "^" + mozi3 + "~"
        If e = 1 And f = 1 And h = 1 Then
            stkota0 = mozi4 + mozi6 + mozi8 + "×" + mozi + mozi2 + "^" + mozi3 + "~"
        End If
        stkota1 = mkota0 : stkota2 = ""
    End Sub
    Public Sub Siki57()
        syoki()

        miti(1) = 22

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim aa1, aa2, aa3, aa4, mozi, mozi2, mozi3 As String
        aa1 = "" : aa2 = "" : aa3 = "" : mozi = "" : mozi2 = "" : mozi3 = "" : aa4 = ""
        Dim mozi4, mozi5, mozi6, mozi7, mozi8, mozi9 As String
        mozi4 = "" : mozi5 = "" : mozi6 = "" : mozi7 = "" : mozi8 = "" : mozi9 = ""
        Dim ransuu As Integer = rnd.Next(0, 9)
        Select Case ransuu
            Case 0 To 7
                mozi = "x" : mozi2 = "y" : mozi3 = "z"
            Case 8
                mozi = "a" : mozi2 = "b" : mozi3 = "c"
        End Select
        ' This is the same retry loop with b counted three times, matching a second factor that
        ' carries the ~ marker. A larger power makes rejected draws more likely.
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

            j = a * b * b * b * c
            k = e * f * f * f * h

            l = 1
            For i = 1 To 1000
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next i
            j = CInt(j / l)

            k = CInt(k / l)
        Loop Until Math.Abs(j) < 100 And k < 100

        j = a
        k = e

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        a = CInt(j / l)

        e = CInt(k / l)

        Select Case e
            Case 1
                Select Case a
                    Case Is < -1
                        aa1 = "(" + a.ToString + mozi + ")"
                    Case -1
                        aa1 = "(-" + mozi + ")"
                    Case 1
                        aa1 = mozi
                    Case Is > 1
                        aa1 = a.ToString + mozi
                End Select
            Case Else
                If a < 0 Then
                    aa1 = "Í-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi + "Ì"
                Else
                    aa1 = "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + mozi
                End If

        End Select

        j = b
        k = f

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        b = CInt(j / l)

        f = CInt(k / l)

        ' A b of 1 becomes the bare letter followed by ~, while b above 1 stays parenthesised so
        ' the marker covers the coefficient. The fraction form closes with a marker pair that
        ' differs from the one Siki56 uses.
        Select Case f
            Case 1
                Select Case b
                    Case Is < -1
                        aa2 = "(" + b.ToString + mozi2 + ")~"
                    Case -1
                        aa2 = "(-" + mozi2 + ")~"
                    Case 1
                        aa2 = mozi2 + "~"
                    Case Is > 1
                        aa2 = "(" + b.ToString + mozi2 + ")~"
                End Select
            Case Else
                If b < 0 Then
                    aa2 = "Í-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + "ÌÓ"
                Else
                    aa2 = "Í#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + mozi2 + "ÌÓ"
                End If

        End Select

        j = c
        k = h

        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        c = CInt(j / l)

        h = CInt(k / l)

        Select Case h
            Case 1
                Select Case c
                    Case Is < -1
                        aa3 = "(" + c.ToString + mozi3 + ")"
                    Case -1
                        aa3 = "(-" + mozi3 + ")"
                    Case 1
                        aa3 = mozi3
                    Case Is > 1
                        aa3 = c.ToString + mozi3
                End Select
            Case Else
                If c < 0 Then
                    aa3 = "Í-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3 + "Ì"
                Else
                    aa3 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + mozi3
                End If
        End Select
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = aa1 + "×" + aa2 + "×" + aa3
            Case 1
                monst0 = aa1 + "×" + aa3 + "×" + aa2
            Case 2
                monst0 = aa2 + "×" + aa1 + "×" + aa3
            Case 3
                monst0 = aa2 + "×" + aa3 + "×" + aa1
            Case 4
                monst0 = aa3 + "×" + aa2 + "×" + aa1
            Case 5
                monst0 = aa3 + "×" + aa1 + "×" + aa2
        End Select
        ' The product repeats b three times, so its sign follows the signs of a, b and c, and its
        ' size can reach 9*9*9*9*9 before reduction.
        j = a * b * b * b * c
        k = e * f * f * f * h

        l = 1
        For i = 1 To k
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next i
        d = CInt(j / l)

        i = CInt(k / l)

        If i = 1 Then
            Select Case d
                Case Is < -1
                    aa4 = d.ToString
                Case -1
                    aa4 = "-"
                Case 1
                    aa4 = ""
                Case Is > 1
                    aa4 = d.ToString
            End Select
        Else
            If d < 0 Then
                aa4 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                aa4 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' y occurs three times through the ~ factor, while x and z occur once each, so only y is
        ' followed by a marker.
        mkota0 = aa4 + mozi + mozi2 + "~" + mozi3
        If e = 1 Then
            Select Case a
                Case Is < -1
                    mozi4 = "(" + a.ToString + ")× "
                Case -1
                    mozi4 = "(-1)× "
                Case 1
                    mozi4 = ""
                Case Is > 1
                    mozi4 = a.ToString + "× "
            End Select
            mozi5 = ""
        Else
            If a < 0 Then
                mozi4 = "(" + a.ToString + ")× "
            Else
                mozi4 = a.ToString + "× "
                If a = 1 Then
                    mozi4 = ""
                End If
            End If
            mozi5 = e.ToString + "× "
        End If
        ' b's numerator and denominator pieces carry ~ here; the c and h pieces stay unmarked, as
        ' in the other methods.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mozi6 = "(" + b.ToString + ")~× "
                Case -1
                    mozi6 = "(-1)~× "
                Case 1
                    mozi6 = ""
                Case Is > 1
                    mozi6 = b.ToString + "~× "
            End Select
            mozi7 = ""
        Else
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")~× "
            Else
                mozi6 = b.ToString + "~× "
            End If
            If b = 1 Then
                mozi6 = ""
            End If
            mozi7 = f.ToString + "~× "
        End If
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mozi8 = "(" + c.ToString + ")"
                Case -1
                    mozi8 = "(-1)"
                Case 1
                    mozi8 = ""
                Case Is > 1
                    mozi8 = c.ToString
            End Select
            mozi9 = ""
        Else
            If c < 0 Then
                mozi8 = "(" + c.ToString + ")"
            Else
                mozi8 = c.ToString
                If c = 1 Then
                    mozi8 = ""
                End If
            End If
            mozi9 = h.ToString
        End If
        ' This mirrors the trimming in Siki55 but keeps the ~ marker on the rebuilt f piece.
        If mozi9 = "" Then
            mozi7 = f.ToString + "~"
            If f = 1 Then
                mozi7 = ""
            End If
        End If
        If mozi8 = "" Then
            If b < 0 Then
                mozi6 = "(" + b.ToString + ")~"
            Else
                mozi6 = b.ToString + "~"
            End If
            If b = 1 Then
                mozi6 = ""
            End If
        End If
        ' With mozi6 and mozi8 both empty, mozi4 closes the numerator and drops its "× "; when a
        ' is 1 too, the numerator reads 1.
        If mozi8 = "" And mozi6 = "" Then
            mozi4 = mozi4.Replace("× ", "")
            If a = 1 Then
                mozi4 = "1"
            End If
        End If
        If mozi9 = "" And mozi7 = "" Then
            mozi5 = e.ToString
            If e = 1 Then
                mozi5 = "1"
            End If
        End If
        stkota0 = "#" + mozi4 + mozi6 + mozi8 + "/" + mozi5 + mozi7 + mozi9 + "#×" + mozi + mozi2 + "~" + mozi3
        If e = 1 And f = 1 And h = 1 Then
            stkota0 = mozi4 + mozi6 + mozi8 + "×" + mozi + mozi2 + "~" + mozi3
        End If
        stkota1 = mkota0 : stkota2 = ""
    End Sub
    Public Sub Siki58()
        syoki()

        miti(1) = 1

        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d As Integer
        Dim aa1, aa2, aa3, aa4, mozi, mozi2, mozi3 As String
        aa1 = "" : aa2 = "" : aa3 = "" : mozi = "" : mozi2 = "" : mozi3 = ""
        Dim mozi4, mozi5, mozi6, mozi7, mozi8, mozi9 As String
        mozi4 = "" : mozi5 = "" : mozi6 = "" : mozi7 = "" : mozi8 = "" : mozi9 = ""
        ' rnd.Next(0, 10) yields 0 through 9, so each letter set is chosen in half the draws.
        Dim ransuu As Integer = rnd.Next(0, 10)
        Select Case ransuu
            Case 0 To 4
                mozi = "x" : mozi2 = "y" : mozi3 = "z"
            Case 5 To 9
                mozi = "a" : mozi2 = "b" : mozi3 = "c"
        End Select
        Do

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

        Loop Until a * b Mod c = 0 And Math.Abs(a * b / c) < 100

        ' aa1 holds both letters, so the single letter in aa2 and the single letter in aa1 cancel
        ' the squared letter in the divisor.
        Select Case a
            Case Is < -1
                aa1 = a.ToString + mozi + mozi2
            Case -1
                aa1 = "-" + mozi + mozi2
            Case 1
                aa1 = mozi + mozi2
            Case Is > 1
                aa1 = a.ToString + mozi + mozi2
        End Select
        Select Case b
            Case Is < -1
                aa2 = "(" + b.ToString + mozi2 + ")"
            Case -1
                aa2 = "(-" + mozi2 + ")"
            Case 1
                aa2 = mozi2
            Case Is > 1
                aa2 = b.ToString + mozi2
        End Select

        ' mozi4 is the divisor term shown after ÷. In the example, c=4 gives 4y^.
        Select Case c
            Case Is < -1
                mozi4 = "(" + c.ToString + mozi2 + "^)"
            Case -1
                mozi4 = "(-" + mozi2 + "^)"
            Case 1
                mozi4 = mozi2 + "^"
            Case Is > 1
                mozi4 = c.ToString + mozi2 + "^"
        End Select

        ' mozi9 is the reciprocal of the divisor, with any minus sign placed in front of the
        ' fraction. It is used only to turn the division into a multiplication for stkota0.
        Select Case c
            Case Is < -1
                mozi9 = "Í-#1/" + (-1 * c).ToString + mozi2 + "^#Ì"
            Case -1
                mozi9 = "Í-#1/" + mozi2 + "^#Ì"
            Case 1
                mozi9 = "#1/" + mozi2 + "^#"
            Case Is > 1
                mozi9 = "#1/" + c.ToString + mozi2 + "^#"
        End Select
        ' Either the division comes last or it sits between the two factors, and stkota0 follows
        ' whichever order the problem text uses.
        Select Case rnd.Next(0, 2)
            Case 0
                monst0 = aa1 + "×" + aa2 + "÷" + mozi4
                stkota0 = aa1 + "×" + aa2 + "×" + mozi9
            Case 1
                monst0 = aa1 + "÷" + mozi4 + "×" + aa2
                stkota0 = aa1 + "×" + mozi9 + "×" + aa2
        End Select
        ' The division is exact because the loop only accepted c dividing a*b. In the example, d =
        ' -12/4 = -3, so mkota0 is -3x.
        d = CInt(a * b / c)
        Select Case d
            Case Is < -1
                mozi5 = d.ToString
            Case -1
                mozi5 = "-"
            Case 1
                mozi5 = ""
            Case Is > 1
                mozi5 = d.ToString
        End Select
        mkota0 = mozi5 + mozi
        ' The expanded step uses absolute values and leaves out factors of 1, because the sign of
        ' the whole fraction is taken from d afterwards.
        mozi6 = Math.Abs(a).ToString + "× "
        If Math.Abs(a) = 1 Then
            mozi6 = ""
        End If

        mozi7 = Math.Abs(b).ToString + "× "
        If Math.Abs(b) = 1 Then
            mozi7 = ""
        End If


        ' mozi9 is overwritten here with the denominator of the expanded step after its reciprocal
        ' has already been used in stkota0. In the example it becomes 4× y× y.
        mozi9 = Math.Abs(c).ToString + "× " + mozi2 + "× " + mozi2
        If Math.Abs(c) = 1 Then
            mozi9 = mozi2 + "× " + mozi2
        End If
        ' In the example, stkota1 becomes -#6× 2× x× y× y/4× y× y#.
        If d < 0 Then
            stkota1 = "-#" + mozi6 + mozi7 + mozi + "× " + mozi2 + "× " + mozi2 + "/" + mozi9 + "#"
        Else
            stkota1 = "#" + mozi6 + mozi7 + mozi + "× " + mozi2 + "× " + mozi2 + "/" + mozi9 + "#"
        End If
        If mozi9 = "" And mozi7 = "" Then
            If d < 0 Then
                stkota1 = "-#" + mozi + "× " + mozi2 + "× " + mozi2 + "/" + mozi9 + "#"
            Else
                stkota1 = "#" + mozi + "× " + mozi2 + "× " + mozi2 + "/" + mozi9 + "#"
            End If
        End If
        ' This method keeps two answer steps, stkota0 and stkota1, and places the final answer
        ' from mkota0 in stkota2.
        stkota2 = mkota0
    End Sub

End Class
