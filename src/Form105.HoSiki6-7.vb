' Generates two kinds of random two-unknown simultaneous equation problems and writes the
' question, answer and worked steps into the form's shared text fields (monst, monst0, mkota0,
' stkota0, stkota1, stkota2). HoSiki6 chooses integer answers first and derives the constants from
' them, then shows solving by substitution. HoSiki7 chooses coefficients first, finds fractional
' answers by Cramer's rule, and shows elimination of x and then of y. Each method calls syoki
' before writing any field and stores its own number in miti(1). Lines within one text are joined
' by a backslash, and a coefficient of ±1 is written as a bare or negated variable.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

#Region "多項式"
#Region "方程式"
    ''' <summary>
    ''' Works backwards from the answer: x = h and y = i are drawn first, so the answer is always an
    ''' integer pair. The first equation is shown already solved for x, as x = −b·y + e, and the
    ''' second as d·x + c·y = f.
    ''' </summary>
    Sub HoSiki6() '連立2,定数項が空白

        syoki()
        ' Stores 6, this method's number, in miti(1); HoSiki7 stores 7 in the same slot.
        miti(1) = 6

        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f, h, i As Integer

        Dim Pri As Double = 0
        Dim Saimax As Integer = 0
        Dim s As String = ""
        Dim Max As Integer = 0
        Dim oku As Integer = 0

        Dim kotae As Double

        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String
        Dim st4 As String = ""
        Dim stxi As String = ""
        Dim stx2 As String
        Dim stx1 As String = ""
        Dim stx3 As String = ""

        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        Dim st8 As String = ""

        Dim st16 As String = ""
        Dim st17 As String = ""

        Dim st18 As String = ""

        Dim st21 As String = ""

        Dim st22 As String = ""
        Dim st23 As String = ""

        Dim st31 As String = ""
        Dim st32 As String = ""
        Dim st33 As String = ""
        Dim st34 As String = ""

        Dim st28 As String = ""

        Dim Bunsi As Integer
        Dim Bunbo As Integer

        st1 = ""
        st3 = ""
        st2 = ""
        st4 = ""
        stxi = "x"
        st17 = "y"

        Dim Bunsimax As Integer
        Dim Bunsiaru As Boolean
        Dim Bunbomax As Integer
        Dim Bunboaru As Boolean
        ' Retries until the system has exactly one solution and both constants stay within ±29.
        ' Because a is 1, the determinant a·c − b·d is nonzero exactly when c ≠ b·d.
        Do
            ' a is fixed at 1 so the first equation can be displayed solved for x.
            a = 1
            ' If rnd is a System.Random, b, c and d each get a magnitude of 1 to 9 and a random
            ' sign, so none is ever zero.
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

            ' h and i are the answers x and y, each in −9..9, and zero is allowed.
            h = rnd.Next(1, 20) - 10
            i = rnd.Next(1, 20) - 10


            Select Case h
                Case Is < 0
                    st28 = "(" + h.ToString + ")"
                Case 0
                    st28 = "0"
                Case Is > 0
                    st28 = h.ToString
            End Select
            ' st31 puts parentheses around a negative y for the back-substitution line x = (−b)×y
            ' + e built at the end.
            Select Case i
                Case Is < 0
                    st31 = "(" + i.ToString + ")"
                Case 0
                    st31 = "0"
                Case Is > 0
                    st31 = i.ToString
            End Select

            ' With a = 1, x = h satisfies h = e − b·i, which is why the equation is displayed as x
            ' = −b·y + e. For example, h = 1, i = 2, b = 2 gives e = 5.
            e = a * h + b * i

            ' f is the second equation's right side at the chosen answer. With d = 3, c = 1, h = 1
            ' and i = 2 it is 5.
            f = d * h + c * i

        Loop Until (a * c <> b * d) And (Math.Abs(e) < 30) And (Math.Abs(f) < 30)

        Select Case a
            Case Is < -1
                st1 = a.ToString + stxi
            Case -1 '－1
                st1 = "-" + stxi
            Case 1
                st1 = stxi
            Case Is > 1
                st1 = a.ToString + stxi
        End Select

        ' st3 holds −b·y because b has moved to the right-hand side. For example, b = 2 gives
        ' "-2y" and b = −1 gives "y".
        Select Case b
            Case Is < -1
                st3 = (-1 * b).ToString + st17
            Case -1
                st3 = st17
            Case 1
                st3 = "-" + st17
            Case Is > 1
                st3 = (-1 * b).ToString + st17
        End Select


        ' st2 is the d·x term. st33 is the same coefficient followed by "(", which opens the
        ' substitution d(−b·y + e).
        Select Case d
            Case Is < -1
                st2 = d.ToString + stxi
                st33 = d.ToString + "("
            Case -1 '－1
                st2 = "-" + stxi
                st33 = "-" + "("
            Case 1
                st2 = stxi
                st33 = "("
            Case Is > 1
                st2 = d.ToString + stxi
                st33 = d.ToString + "("
        End Select


        ' st4 carries its own sign because it follows the x term.
        Select Case c
            Case Is < -1
                st4 = c.ToString + st17
            Case -1
                st4 = "-" + st17
            Case 1
                st4 = "+" + st17
            Case Is > 1
                st4 = "+" + c.ToString + st17
        End Select

        ' A zero constant becomes an empty string, so the equation reads x = −b·y.
        Select Case e
            Case Is < 0
                stx1 = e.ToString
            Case 0
                stx1 = ""
            Case Is > 0
                stx1 = "+" + e.ToString
        End Select

        ' f needs no sign handling because it stands alone after "=".
        stx2 = f.ToString
        st7 = st1 + "=" + st3 + stx1
        st8 = st2 + st4 + "=" + stx2

        monst0 = st7 + "\" + st8
        st16 = "x=" + h.ToString
        st18 = "y=" + i.ToString
        mkota0 = st16 + "\" + st18

        ' stx3 is the expanded −b·d·y term. b and d are never zero, so one of the four cases
        ' always matches.
        Select Case -b * d
            Case Is < -1
                stx3 = (-1 * b * d).ToString + st17
            Case -1 '－1
                stx3 = "-" + st17
            Case 1
                stx3 = st17
            Case Is > 1
                stx3 = (-1 * b * d).ToString + st17
        End Select

        ' A product d·e that is not negative gets an explicit "+", which gives "+0" when e is 0.
        ' That case is why stkota0 is rebuilt when e = 0.
        Select Case d * e
            Case Is < 0
                st23 = (d * e).ToString
            Case Else
                st23 = "+" + (d * e).ToString
        End Select
        ' st22 is the combined y coefficient c − b·d. It is never zero because the loop rejected c
        ' = b·d.
        Select Case -1 * d * b + c
            Case Is < -1
                st22 = (-1 * d * b + c) & st17
            Case -1 '－1
                st22 = "-" + st17
            Case 1
                st22 = st17
            Case Is > 1
                st22 = (-1 * d * b + c).ToString + st17
        End Select

        ' The steps are d(−b·y + e) + c·y = f, then the expanded form, then (c − b·d)·y = f − d·e.
        ' With b = 2, c = 1, d = 3, h = 1 and i = 2 this reads "3(-2y+5)+y=5\-6y+15+y=5\-5y=-10".
        stkota0 = st33 + st3 + stx1 + ")" + st4 + "=" + stx2 + "\" + stx3 + st23 + st4 + "=" + stx2 + "\" + st22 + "=" + (f - (e * d)).ToString

        ' With e = 0 there is no constant to substitute, so the steps drop the parentheses and end
        ' with y. The right side (c − b·d)·i equals f here, because f = d·h + c·i and h = −b·i.
        If e = 0 Then

            Select Case -1 * d * b
                Case Is < -1
                    st33 = (-1 * b * d).ToString + st17
                Case -1 '－1
                    st33 = "-" + st17
                Case 1
                    st33 = st17
                Case Is > 1
                    st33 = (-1 * b * d).ToString + st17
            End Select
            Select Case -1 * d * b + c
                Case Is < -1
                    st32 = (-1 * b * d + c).ToString + st17
                Case -1 '－1
                    st32 = "-" + st17
                Case 1
                    st32 = st17
                Case Is > 1
                    st32 = (-1 * b * d + c).ToString + st17
            End Select
            stkota0 = st33 + st4 + "=" + stx2 + "\" + st32 + "=" + ((-1 * b * d + c) * i).ToString + "\" + st18
        End If

        ' stkota1 substitutes y back into the first equation, for example "x=-2×2+5", and stkota2
        ' then gives x.
        stkota1 = stxi + "=" + (-1 * b).ToString + "×" + st31 + stx1
        stkota2 = st16

    End Sub
    ''' <summary>
    ''' Coefficients are chosen first and the answers found by Cramer's rule. Only systems whose x
    ''' and y are both non-integer fractions with small terms are kept.
    ''' </summary>
    Sub HoSiki7() '連立2,係数＝分数、解＝分数

        syoki()
        miti(1) = 7

        monst(0) = "次の連立方程式を解きなさい。"

        Dim a, b, c, d, e, f As Integer

        Dim Pri As Double = 0
        Dim Saimax As Integer = 0
        Dim s As String = ""
        Dim Max As Integer = 0
        Dim oku As Integer = 0

        Dim dai As Integer
        Dim sei As Integer
        Dim situ As Integer
        Dim situ1 As Integer
        Dim situ2 As Integer
        Dim situ3 As Integer
        Dim i As Integer
        Dim kotae1 As Integer
        Dim kotae2 As Integer
        Dim kotae1max As Integer
        Dim kotae2max As Integer

        Dim kotae As Double

        Dim st1 As String = ""
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim stxi As String = ""
        Dim stx2 As String
        Dim stx1 As String
        Dim stx3 As String = ""

        Dim st5 As String = ""
        Dim st6 As String = ""
        Dim st7 As String = ""
        Dim st8 As String = ""
        Dim st9 As String = ""
        Dim st10 As String = ""
        Dim st11 As String = ""

        Dim st16 As String
        Dim st17 As String
        Dim st18 As String

        Dim st20 As String = ""
        Dim st29 As String = ""

        Dim st31 As String = ""
        Dim st32 As String = ""
        Dim st33 As String = ""
        Dim st34 As String = ""
        Dim st35 As String = ""
        Dim st36 As String = ""
        Dim st37 As String = ""
        Dim st38 As String = ""
        Dim st39 As String = ""
        Dim st40 As String = ""
        Dim st41 As String = ""
        Dim st42 As String = ""
        Dim st43 As String = ""
        Dim st44 As String = ""

        Dim yaku As Integer = 0
        Dim max2 As Integer
        Dim min As Integer

        Dim st2a As String
        Dim st3a As String
        Dim ren1 As String
        Dim ren2 As String

        st2a = ""
        st3a = ""

        st1 = ""
        st2 = ""
        st3 = ""
        stxi = "x"
        st17 = "y"
        st16 = ""
        st18 = ""

        ' Each pass draws a new system and recomputes both answers. Passes repeat until the
        ' condition after the loop holds.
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

            d = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                d = -1 * d
            End If

            ' e and f fall in −29..29, and zero is allowed.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30

            ' Divides the first equation by the largest i ≤ 10 that divides a, b and e, so it is
            ' shown in lowest terms. For example, a = 2, b = 4, e = 6 becomes 1, 2, 3. Since a is
            ' nonzero with |a| ≤ 9, the divisor is at most 9 and each division is exact.
            yaku = 1
            For i = 1 To 10
                If (a Mod i = 0) And (b Mod i = 0) And (e Mod i = 0) Then
                    yaku = i
                End If
            Next
            a = (a / yaku)
            b = (b / yaku)
            e = (e / yaku)


            ' Reduces the second equation in the same way, using d, c and f.
            yaku = 1
            For i = 1 To 10
                If (d Mod i = 0) And (c Mod i = 0) And (f Mod i = 0) Then
                    yaku = i
                End If
            Next
            d = (d / yaku)
            c = (c / yaku)
            f = (f / yaku)

            ' x = (e·c − b·f) / (a·c − b·d). Example: 2x + y = 1 and x + 3y = 1 give 2/5.
            situ1 = (e * c - b * f)
            situ2 = (a * c - b * d)

            ' The sign moves to the numerator so the denominator is positive and any minus is
            ' written in front of the fraction.
            If situ2 < 0 Then
                situ2 = -1 * situ2
                situ1 = -1 * situ1
            End If

            ' Divides by the largest common divisor up to 200. Since |a·c − b·d| ≤ 162, this is
            ' the full greatest common divisor whenever the determinant is nonzero, and a zero
            ' determinant is rejected by the loop anyway.
            yaku = 1
            For i = 1 To 200
                If (situ1 Mod i = 0) And (situ2 Mod i = 0) Then
                    yaku = i
                End If
            Next
            situ1 = situ1 / yaku
            situ2 = situ2 / yaku

            ' A denominator of 1 gives plain integer text. Otherwise the text is "#num/den#", with
            ' any minus written before the first "#". The loop rejects denominators of 1, so the
            ' integer form never reaches the output.
            If situ2 = 1 Then
                stx2 = "x=" + (situ1).ToString
                st3a = situ1.ToString
            Else
                If situ1 < 0 Then
                    stx2 = "x=" + "-#" + Math.Abs(situ1).ToString + "/" + (situ2).ToString + "#"
                    st3a = "-#" + Math.Abs(situ1).ToString + "/" + (situ2).ToString + "#"
                Else
                    stx2 = "x=" + "#" + Math.Abs(situ1).ToString + "/" + (situ2).ToString + "#"
                    st3a = "#" + Math.Abs(situ1).ToString + "/" + (situ2).ToString + "#"

                End If
            End If
            ' y = (e·d − a·f) / (b·d − a·c), which equals (a·f − e·d) / (a·c − b·d). In the
            ' example, −1 over −5 is flipped to 1/5.
            situ = (e * d - a * f)
            situ3 = (b * d - a * c)

            If situ3 < 0 Then
                situ3 = -1 * situ3
                situ = -1 * situ
            End If

            yaku = 1
            For i = 1 To 200
                If (situ Mod i = 0) And (situ3 Mod i = 0) Then
                    yaku = i
                End If
            Next
            situ = situ / yaku
            situ3 = situ3 / yaku

            If situ3 = 1 Then
                stx3 = "y=" + (situ).ToString
                st2a = situ.ToString
            Else
                If situ < 0 Then
                    stx3 = "y=" + "-#" + Math.Abs(situ).ToString + "/" + (situ3).ToString + "#"
                    st2a = "-#" + Math.Abs(situ).ToString + "/" + (situ3).ToString + "#"
                Else
                    stx3 = "y=" + "#" + Math.Abs(situ).ToString + "/" + (situ3).ToString + "#"
                    st2a = "#" + Math.Abs(situ).ToString + "/" + (situ3).ToString + "#"
                End If
            End If

        Loop Until a * c <> b * d And situ2 < 21 And situ3 < 21 And Math.Abs(situ1) < 20 And Math.Abs(situ) < 20 And situ2 <> 1 And situ3 <> 1


        ' The first equation is displayed as a·x + b·y = e and the second as d·x + c·y = f, with
        ' each y term carrying its own sign.
        Select Case a
            Case Is < -1
                st5 = a.ToString + stxi
            Case -1
                st5 = "-" + stxi
            Case 1
                st5 = stxi
            Case Is > 1
                st5 = a.ToString + stxi
        End Select

        Select Case b
            Case Is < -1
                st6 = b.ToString + st17
            Case -1
                st6 = "-" + st17
            Case 1
                st6 = "+" + st17
            Case Is > 1
                st6 = "+" + b.ToString + st17
        End Select

        Select Case d
            Case Is < -1
                st8 = d.ToString + stxi
            Case -1
                st8 = "-" + stxi
            Case 1
                st8 = stxi
            Case Is > 1
                st8 = d.ToString + stxi
        End Select

        Select Case c
            Case Is < -1
                st7 = c.ToString + st17
            Case -1
                st7 = "-" + st17
            Case 1
                st7 = "+" + st17
            Case Is > 1
                st7 = "+" + c.ToString + st17
        End Select

        st9 = e.ToString
        st10 = f.ToString

        st11 = st5 + st6 + "=" + st9
        st44 = st8 + st7 + "=" + st10

        monst0 = st11 + "\" + st44

        mkota0 = stx2 + "\" + stx3


        'f1

        dai = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)


        ' dai and sei scale the first and second equations by the Smallbai result divided by |a|
        ' and by |d|. When that result divides evenly by both, the scaled x coefficients have
        ' equal magnitude.
        Select Case a * dai
            Case Is < -1
                st31 = (a * dai).ToString + stxi
            Case -1 '－1
                st31 = "-" + stxi
            Case 1
                st31 = stxi
            Case Is > 1
                st31 = (a * dai).ToString + stxi
        End Select

        Select Case b * dai
            Case Is < -1
                st32 = (b * dai).ToString + st17
            Case -1
                st32 = "-" + st17
            Case 1
                st32 = "+" + st17
            Case Is > 1
                st32 = "+" + (b * dai).ToString + st17
        End Select

        ' st5 and st7 are reused here to hold the scaled constants e·dai and f·sei.
        st5 = (e * dai).ToString

        sei = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)

        Select Case d * sei
            Case Is < -1
                st33 = (d * sei).ToString + stxi
            Case -1 '－1
                st33 = "-" + stxi
            Case 1
                st33 = stxi
            Case Is > 1
                st33 = (d * sei).ToString + stxi
        End Select

        Select Case c * sei
            Case Is < -1
                st34 = (c * sei).ToString + st17
            Case -1
                st34 = "-" + st17
            Case 1
                st34 = "+" + st17
            Case Is > 1
                st34 = "+" + (c * sei).ToString + st17
        End Select
        st7 = (f * sei).ToString

        ' When the x coefficients have the same sign the equations are subtracted; otherwise they
        ' are added. In both cases x cancels and the remaining y coefficient is nonzero because
        ' the determinant is. Example: if Smallbai(2, 1) gives 2, then dai = 1 and sei = 2, and
        ' the result line is "-5y=-1".
        If a * d > 0 Then
            st29 = "-)"
            Select Case dai * b - sei * c
                Case Is < -1
                    st20 = (dai * b - sei * c).ToString + st17
                Case -1
                    st20 = "-" + st17
                Case 1
                    st20 = st17
                Case Is > 1
                    st20 = (dai * b - sei * c).ToString + st17
            End Select
            st9 = (e * dai - f * sei).ToString
        Else
            st29 = "+)"
            Select Case dai * b + sei * c
                Case Is < -1
                    st20 = (dai * b + sei * c).ToString + st17
                Case -1
                    st20 = "-" + st17
                Case 1
                    st20 = st17
                Case Is > 1
                    st20 = (dai * b + sei * c).ToString + st17
            End Select
            st9 = (e * dai + f * sei).ToString
        End If

        ' PadLeft(5) lines up the terms in columns. The five leading spaces on st20 place the lone
        ' y term under the y column.
        st31 = st31.PadLeft(5)
        st32 = st32.PadLeft(5)
        st33 = st33.PadLeft(5)
        st34 = st34.PadLeft(5)
        st20 = "     " + st20.PadLeft(5)

        ' The layout is: scaled first equation, scaled second equation, the operator line, the
        ' result line, then y's answer.
        stkota0 = st31 + st32 + "=" + st5 + "\" + st33 + st34 + "=" + st7 + "\" + st29 + "\" + st20 + "=" + st9 + "\" + stx3

        'f2

        situ = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)


        ' situ and situ1 are reused as multipliers for eliminating y. Their earlier fraction
        ' values are no longer needed because stx2 and stx3 already hold the answers.
        Select Case a * situ
            Case Is < -1
                st31 = (a * situ).ToString + stxi
            Case -1 '－1
                st31 = "-" + stxi
            Case 1
                st31 = stxi
            Case Is > 1
                st31 = (a * situ).ToString + stxi
        End Select

        Select Case b * situ
            Case Is < -1
                st32 = (b * situ).ToString + st17
            Case -1
                st32 = "-" + st17
            Case 1
                st32 = "+" + st17
            Case Is > 1
                st32 = "+" + (b * situ).ToString + st17
        End Select

        st5 = (e * situ).ToString

        situ1 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)

        Select Case d * situ1
            Case Is < -1
                st33 = (d * situ1).ToString + stxi
            Case -1 '－1
                st33 = "-" + stxi
            Case 1
                st33 = stxi
            Case Is > 1
                st33 = (d * situ1).ToString + stxi
        End Select

        Select Case c * situ1
            Case Is < -1
                st34 = (c * situ1).ToString + st17
            Case -1
                st34 = "-" + st17
            Case 1
                st34 = "+" + st17
            Case Is > 1
                st34 = "+" + (c * situ1).ToString + st17
        End Select
        st7 = (f * situ1).ToString

        ' When the y coefficients have the same sign the equations are subtracted; otherwise they
        ' are added, leaving only x.
        If b * c > 0 Then
            st29 = "-)"
            Select Case situ * a - situ1 * d
                Case Is < -1
                    st20 = (situ * a - situ1 * d).ToString + stxi
                Case -1
                    st20 = "-" + stxi
                Case 1
                    st20 = stxi
                Case Is > 1
                    st20 = (situ * a - situ1 * d).ToString + stxi
            End Select
            st9 = (e * situ - f * situ1).ToString
        Else
            st29 = "+)"
            Select Case situ * a + situ1 * d
                Case Is < -1
                    st20 = (situ * a + situ1 * d).ToString + stxi
                Case -1
                    st20 = "-" + stxi
                Case 1
                    st20 = stxi
                Case Is > 1
                    st20 = (situ * a + situ1 * d).ToString + stxi
            End Select
            st9 = (e * situ + f * situ1).ToString
        End If

        st31 = st31.PadLeft(5)
        st32 = st32.PadLeft(5)
        st33 = st33.PadLeft(5)
        st34 = st34.PadLeft(5)
        ' The trailing spaces keep the lone x term under the x column.
        st20 = st20.PadLeft(5) + "     "

        ' Ends with x's answer, because this elimination removes y.
        stkota1 = st31 + st32 + "=" + st5 + "\" + st33 + st34 + "=" + st7 + "\" + st29 + "\" + st20 + "=" + st9 + "\" + stx2
        ' stkota2 is left empty because both elimination steps already fit in stkota0 and stkota1.
        stkota2 = ""
    End Sub



#End Region
#End Region

End Class
