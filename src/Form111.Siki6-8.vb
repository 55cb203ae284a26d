' Builds random practice problems on collecting like terms in two-variable polynomials. Each of
' the three generators calls syoki first, sets miti(1) and the prompt in monst(0), and then draws
' every coefficient from the shared rnd. It writes the problem text to monst0 and the answer to
' mkota0. Siki6 and Siki7 produce one-line sums and differences of two bracketed trinomials. They
' also fill stkota0 with the regrouped middle step and copy the answer into stkota1. Siki8 builds
' a vertical, column-aligned sum or difference of two trinomials and writes no stkota fields.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Adds two random trinomials of the form (px+qy+r)+(sx+ty+u). The terms inside each bracket
    ''' appear in a random order. The answer is built by summing like coefficients.
    ''' </summary>
    Public Sub Siki6() '多項式の足し引き
        Dim a, b, c, d, e, f, g, h, i As Integer
        Dim a1, b1, d1, f1 As String, huho As String, huho0 As String
        Dim b2, d2 As String, xy As String
        Dim b3, d3 As String, xy2 As String
        Const ky As Integer = 22
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        b1 = ""
        b2 = CStr(ky)
        d1 = ""
        d2 = ""
        huho = ""
        a1 = ""
        f1 = ""
        huho0 = ""
        b3 = ""
        d3 = ""
        xy = ""
        xy2 = ""
        ' Picks the variable pair: 8 of the 10 draws give x and y, one gives a and b, and one
        ' gives "x^" paired with "x". All later terms are built by appending these strings to a
        ' coefficient.
        g = rnd.Next(0, 10)
        Select Case g
            Case 0 To 7
                huho = "x"
                huho0 = "y"
            Case 8
                huho = "a"
                huho0 = "b"
            Case 9
                huho = "x^"
                huho0 = "x"
        End Select
        ' rnd.Next(1, 10) gives 1..9 and a coin flip negates it, so a, b, c, d, h and i each lie
        ' in -9..-1 or 1..9 and are never zero.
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
        h = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            h = -1 * h
        End If
        i = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            i = -1 * i
        End If
        ' Formats a term with an explicit sign and drops a unit coefficient: a=-3 gives "-3x", -1
        ' gives "-x", 1 gives "+x", and 4 gives "+4x". A term can then be appended after any other
        ' term without extra sign handling.
        Select Case a
            Case Is < -1
                b1 = a.ToString + huho
            Case -1
                b1 = "-" + huho
            Case 1
                b1 = "+" + huho
            Case Is > 1
                b1 = "+" + a.ToString + huho
        End Select
        Select Case c
            Case Is < -1
                d1 = c.ToString + huho0
            Case -1
                d1 = "-" + huho0
            Case 1
                d1 = "+" + huho0
            Case Is > 1
                d1 = "+" + c.ToString + huho0
        End Select
        ' Constants keep their digits and carry an explicit sign, so h=5 gives "+5" and h=-5 gives
        ' "-5".
        Select Case h
            Case Is < 0
                b3 = h.ToString
            Case 0
                b3 = ""
            Case Is > 0
                b3 = "+" + h.ToString
        End Select
        ' Chooses which term opens the first bracket, then orders the other two at random, giving
        ' six layouts. Only the leading term has its "+" removed, so "+4x" becomes "(4x-2y+5)"
        ' rather than "(+4x-2y+5)". This Replace changes b1, d1 or b3 in place, which the sign
        ' repair further down relies on.
        Select Case rnd.Next(0, 3) 'b3の値の表示位置をランダムに決める。
            Case 0
                b1 = b1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + b1 + d1 + b3 + ")"
                    Case 1
                        xy = "(" + b1 + b3 + d1 + ")"
                End Select
            Case 1
                d1 = d1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + d1 + b1 + b3 + ")"
                    Case 1
                        xy = "(" + d1 + b3 + b1 + ")"
                End Select
            Case 2
                b3 = b3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + b3 + b1 + d1 + ")"
                    Case 1
                        xy = "(" + b3 + d1 + b1 + ")"
                End Select
        End Select
        ' Same term formatting for the second bracket, using b, d and i.
        Select Case b
            Case Is < -1
                b2 = b.ToString + huho
            Case -1
                b2 = "-" + huho
            Case 1
                b2 = "+" + huho
            Case Is > 1
                b2 = "+" + b.ToString + huho
        End Select
        Select Case d
            Case Is < -1
                d2 = d.ToString + huho0
            Case -1
                d2 = "-" + huho0
            Case 1
                d2 = "+" + huho0
            Case Is > 1
                d2 = "+" + d.ToString + huho0
        End Select
        Select Case i
            Case Is < 0
                d3 = i.ToString
            Case 0
                d3 = ""
            Case Is > 0
                d3 = "+" + i.ToString
        End Select
        ' The second bracket is laid out the same way. Its leading term loses its "+" in place,
        ' just as in the first bracket.
        Select Case rnd.Next(0, 3) 'd3の値の表示位置をランダムに決める。
            Case 0
                b2 = b2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + b2 + d2 + d3 + ")"
                    Case 1
                        xy2 = "(" + b2 + d3 + d2 + ")"
                End Select
            Case 1
                d2 = d2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + d2 + b2 + d3 + ")"
                    Case 1
                        xy2 = "(" + d2 + d3 + b2 + ")"
                End Select
            Case 2
                d3 = d3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + d3 + b2 + d2 + ")"
                    Case 1
                        xy2 = "(" + d3 + d2 + b2 + ")"
                End Select
        End Select
        ' The problem text is the two brackets joined by "+", for example "(4x-2y+5)+(-x+3+7y)".
        monst0 = "" + xy + "+" + xy2
        ' Combined x coefficient. A zero sum gives an empty string, and 1 gives a bare variable
        ' with no "+" because this term leads the answer.
        e = a + b
        Select Case e
            Case Is < -1
                a1 = e.ToString + huho
            Case -1
                a1 = "-" + huho
            Case 0
                a1 = ""
            Case 1
                a1 = huho
            Case Is > 1
                a1 = e.ToString + huho
        End Select
        f = c + d
        ' When the x term vanished, the y term leads, so it gets no "+" and a zero y sum is
        ' written "0". Otherwise the y term carries its sign and a zero sum is omitted. For
        ' example, e=5 and f=-1 give "5x-y".
        If e = 0 Then
            Select Case f
                Case Is < -1
                    f1 = f.ToString + huho0
                Case -1
                    f1 = "-" + huho0
                Case 0
                    f1 = "0"
                Case 1
                    f1 = "" + huho0
                Case Is > 1
                    f1 = f.ToString + huho0
            End Select
        Else
            Select Case f
                Case Is < -1
                    f1 = f.ToString + huho0
                Case -1
                    f1 = "-" + huho0
                Case 0
                    f1 = ""
                Case 1
                    f1 = "+" + huho0
                Case Is > 1
                    f1 = "+" + f.ToString + huho0
            End Select
        End If
        ' mkota0 is "0" only when both variable sums are zero. In that case the constant sum
        ' replaces it entirely: a+b=0, c+d=0 and h+i=4 give "4".
        mkota0 = a1 + f1
        If mkota0 = "0" Then
            Select Case h + i
                Case Is < 0
                    mkota0 = (h + i).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (h + i).ToString
            End Select
        Else
            ' Appends the constant sum with its sign, for example "5x-y" plus h+i=-3 gives
            ' "5x-y-3". A zero sum leaves the answer unchanged.
            Select Case h + i
                Case Is < 0
                    mkota0 += (h + i).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (h + i).ToString
            End Select
        End If
        ' Undoes the layout step for the regrouped line. The first term b1 must have no leading
        ' "+", and every later positive term must regain the "+" that Replace may have removed.
        ' For example, b=1 stripped to "x" becomes "+x" again.
        If a > 0 And b1.IndexOf("+") >= 0 Then b1 = b1.Substring(1)
        If b > 0 And b2.IndexOf("+") < 0 Then b2 = "+" + b2
        If c > 0 And d1.IndexOf("+") < 0 Then d1 = "+" + d1
        If d > 0 And d2.IndexOf("+") < 0 Then d2 = "+" + d2
        If h > 0 And b3.IndexOf("+") < 0 Then b3 = "+" + b3
        If i > 0 And d3.IndexOf("+") < 0 Then d3 = "+" + d3


        stkota2 = ""
        ' Regroups all six terms by kind (x terms, then y terms, then constants) as the
        ' intermediate step. The collected result goes to stkota1.
        stkota0 = b1 + b2 + d1 + d2 + b3 + d3
        stkota1 = mkota0

    End Sub
    ''' <summary>
    ''' Subtracts two random trinomials, (px+qy+r)-(sx+ty+u). It uses the same term formatting and
    ''' random layout as Siki6. The intermediate line shows the second bracket with every sign
    ''' flipped.
    ''' </summary>
    Public Sub Siki7() '多項式の足し引き
        Dim a, b, c, d, e, f, g, h, i As Integer
        Dim a1, b1, d1, f1, b4, d4 As String, huho As String, huho0 As String
        Dim b2, d2, b5, d5 As String, xy As String
        Dim b3, d3, b6, d6 As String, xy2 As String
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        b1 = ""
        b2 = ""
        d1 = ""
        d2 = ""
        huho = ""
        a1 = ""
        f1 = ""
        huho0 = ""
        b3 = ""
        d3 = ""
        xy = ""
        xy2 = ""
        b4 = ""
        b5 = ""
        b6 = ""
        d5 = ""
        d6 = ""
        d4 = ""
        g = rnd.Next(0, 10)
        Select Case g
            Case 0 To 7
                huho = "x"
                huho0 = "y"
            Case 8
                huho = "a"
                huho0 = "b"
            Case 9
                huho = "x^"
                huho0 = "x"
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
        d = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            d = -1 * d
        End If
        h = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            h = -1 * h
        End If
        i = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            i = -1 * i
        End If
        ' b4 is the first x term written as the leading term of the regrouped line: no "+" when
        ' positive, and a bare variable for a=1.
        Select Case a
            Case Is < -1
                b1 = a.ToString + huho
                b4 = b1
            Case -1
                b1 = "-" + huho
                b4 = b1
            Case 1
                b1 = "+" + huho
                b4 = huho
            Case Is > 1
                b1 = "+" + a.ToString + huho
                b4 = a.ToString + huho
        End Select
        Select Case c
            Case Is < -1
                d1 = c.ToString + huho0
            Case -1
                d1 = "-" + huho0
            Case 1
                d1 = "+" + huho0
            Case Is > 1
                d1 = "+" + c.ToString + huho0
        End Select
        ' b6 and d6 copy the y term and the constant before the layout step below can remove their
        ' "+" in place. This keeps their signs intact for the regrouped line. Moving these copies
        ' after that Select would lose the sign.
        b6 = d1
        Select Case h
            Case Is < 0
                b3 = h.ToString
            Case 0
                b3 = ""
            Case Is > 0
                b3 = "+" + h.ToString
        End Select
        d6 = b3
        Select Case rnd.Next(0, 3) 'b3の値の表示位置をランダムに決める。
            Case 0
                b1 = b1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + b1 + d1 + b3 + ")"
                    Case 1
                        xy = "(" + b1 + b3 + d1 + ")"
                End Select
            Case 1
                d1 = d1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + d1 + b1 + b3 + ")"
                    Case 1
                        xy = "(" + d1 + b3 + b1 + ")"
                End Select
            Case 2
                b3 = b3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy = "(" + b3 + b1 + d1 + ")"
                    Case 1
                        xy = "(" + b3 + d1 + b1 + ")"
                End Select
        End Select
        ' b5 is the second bracket's x term with its sign reversed, as it appears once the minus
        ' is distributed: b=-4 gives "+4x", and b=1 gives "-x".
        Select Case b
            Case Is < -1
                b2 = b.ToString + huho
                b5 = "+" + Math.Abs(b).ToString + huho
            Case -1
                b2 = "-" + huho
                b5 = "+" + huho
            Case 1
                b2 = "+" + huho
                b5 = "-" + huho
            Case Is > 1
                b2 = "+" + b.ToString + huho
                b5 = "-" + Math.Abs(b).ToString + huho
        End Select

        ' d5 is the y term of the second bracket with its sign reversed, formatted the same way as
        ' b5.
        Select Case d
            Case Is < -1
                d2 = d.ToString + huho0
                d5 = "+" + Math.Abs(d).ToString + huho0
            Case -1
                d2 = "-" + huho0
                d5 = "+" + huho0
            Case 1
                d2 = "+" + huho0
                d5 = "-" + huho0
            Case Is > 1
                d2 = "+" + d.ToString + huho0
                d5 = "-" + Math.Abs(d).ToString + huho0
        End Select
        ' d4 is the second constant negated, so i=6 gives "-6" and i=-6 gives "+6". Math.Abs keeps
        ' the digits unsigned so the sign is written only once.
        Select Case i
            Case Is < 0
                d3 = i.ToString
                d4 = "+" + Math.Abs(i).ToString
            Case 0
                d3 = ""
                d4 = ""
            Case Is > 0
                d3 = "+" + i.ToString
                d4 = "-" + Math.Abs(i).ToString
        End Select
        Select Case rnd.Next(0, 3) 'd3の値の表示位置をランダムに決める。
            Case 0
                b2 = b2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + b2 + d2 + d3 + ")"
                    Case 1
                        xy2 = "(" + b2 + d3 + d2 + ")"
                End Select
            Case 1
                d2 = d2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + d2 + b2 + d3 + ")"
                    Case 1
                        xy2 = "(" + d2 + d3 + b2 + ")"
                End Select
            Case 2
                d3 = d3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        xy2 = "(" + d3 + b2 + d2 + ")"
                    Case 1
                        xy2 = "(" + d3 + d2 + b2 + ")"
                End Select
        End Select
        ' The problem text joins the brackets with "-", for example "(3x+y-2)-(5x-4y+6)".
        monst0 = "" + xy + "-" + xy2

        ' The answer uses differences of the coefficients. With a=3 and b=5, e=-2 gives "-2x". The
        ' sign and zero rules for the x and y terms match Siki6.
        e = a - b
        Select Case e
            Case Is < -1
                a1 = e.ToString + huho
            Case -1
                a1 = "-" + huho
            Case 0
                a1 = ""
            Case 1
                a1 = huho
            Case Is > 1
                a1 = e.ToString + huho
        End Select
        f = c - d
        If e = 0 Then
            Select Case f
                Case Is < -1
                    f1 = f.ToString + huho0
                Case -1
                    f1 = "-" + huho0
                Case 0
                    f1 = "0"
                Case 1
                    f1 = "" + huho0
                Case Is > 1
                    f1 = f.ToString + huho0
            End Select
        Else
            Select Case f
                Case Is < -1
                    f1 = f.ToString + huho0
                Case -1
                    f1 = "-" + huho0
                Case 0
                    f1 = ""
                Case 1
                    f1 = "+" + huho0
                Case Is > 1
                    f1 = "+" + f.ToString + huho0
            End Select
        End If
        ' As in Siki6, "0" arises only when both variable differences are zero, and then the
        ' constant difference h-i replaces it.
        mkota0 = a1 + f1
        If mkota0 = "0" Then
            Select Case h - i
                Case Is < 0
                    mkota0 = (h - i).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (h - i).ToString
            End Select
        Else
            Select Case h - i
                Case Is < 0
                    mkota0 += (h - i).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (h - i).ToString
            End Select
        End If
        stkota2 = ""
        ' The regrouped line is ax - bx + cy - dy + h - i, built from the pre-layout copies and
        ' the negated terms. It is not affected by the "+" removal inside the brackets.
        stkota0 = b4 + b5 + b6 + d5 + d6 + d4
        stkota1 = mkota0
    End Sub
    ''' <summary>
    ''' Writes two trinomials one above the other in fixed-width columns, then adds or subtracts
    ''' them column by column. The x column is 4 characters wide, the y column is 4 and the constant
    ''' column is 3.
    ''' </summary>
    Public Sub Siki8() '多項式の掛け算
        Dim a, b, c, d, e, h, i As Integer
        Dim a1, b1, c1, d1, f1 As String, huho As String, huho0 As String
        Dim a2, d2 As String, xy As String
        Dim a3, b3, e3 As String, xy2 As String
        Call syoki()
        miti(1) = 4

        monst(0) = "次の計算をしなさい。"
        huho = ""
        a1 = ""
        b1 = ""
        c1 = ""
        d1 = ""
        a2 = ""
        d2 = ""
        huho0 = ""
        a3 = ""
        b3 = ""
        e3 = ""
        ' Chooses the variable pair with the same 8/1/1 split as Siki6.
        Dim g As Integer = rnd.Next(0, 10)
        Select Case g
            Case 0 To 7
                huho = "x"
                huho0 = "y"
            Case 8
                huho = "a"
                huho0 = "b"
            Case 9
                huho = "x^"
                huho0 = "x"
        End Select
        ' a, b and c are nonzero in -9..9. The x terms a1 and c1 lead their rows, so they carry no
        ' "+" and drop a unit coefficient.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        Else
            a = a
        End If
        Select Case a
            Case Is < -1
                a1 = a.ToString + huho
            Case -1
                a1 = "-" + huho
            Case 1
                a1 = huho
            Case Is > 1
                a1 = a.ToString + huho
        End Select
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        Else
            b = b
        End If

        Select Case b
            Case Is < -1
                b1 = b.ToString + huho0
            Case -1
                b1 = "-" + huho0
            Case 1
                b1 = "+" + huho0
            Case Is > 1
                b1 = "+" + b.ToString + huho0
        End Select
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        Else
            c = c
        End If
        Select Case c
            Case Is < -1
                c1 = c.ToString + huho
            Case -1
                c1 = "-" + huho
            Case 1
                c1 = huho
            Case Is > 1
                c1 = c.ToString + huho
        End Select
        ' rnd.Next(1, 20)-10 gives e in -9..9 including 0. A zero y coefficient leaves d1 empty,
        ' and the padding below turns that into a blank y column.
        e = rnd.Next(1, 20) - 10
        Select Case e
            Case Is < -1
                d1 = e.ToString + huho0
            Case -1
                d1 = "-" + huho0
            Case 0
                d1 = ""
            Case 1
                d1 = "+" + huho0
            Case Is > 1
                d1 = "+" + e.ToString + huho0
        End Select
        ' The constants h and i range over -10..9, and zero gives an empty string.
        h = rnd.Next(0, 20) - 10
        Select Case h
            Case Is < 0
                a3 = h.ToString
            Case 0
                a3 = ""
            Case Is > 0
                a3 = "+" + h.ToString
        End Select
        i = rnd.Next(0, 20) - 10
        Select Case i
            Case Is < 0
                b3 = i.ToString
            Case 0
                b3 = ""
            Case Is > 0
                b3 = "+" + i.ToString
        End Select
        ' Right-aligns each term in its column by left-padding with spaces. For example, "-3x"
        ' (length 3) becomes " -3x" in the 4-wide x column.
        Select Case a1.Length 'ここからレイアウト調整
            Case 1
                a1 = "   " + a1
            Case 2
                a1 = "  " + a1
            Case 3
                a1 = " " + a1
            Case 4
                a1 = a1
        End Select
        ' An empty y term becomes four spaces so the constant stays under the constant column of
        ' the other row.
        Select Case b1.Length
            Case 0
                b1 = "    "
            Case 1
                b1 = "   " + b1
            Case 2
                b1 = "  " + b1
            Case 3
                b1 = " " + b1
            Case 4
                b1 = b1
        End Select
        ' The constant column is 3 wide, enough for "-10". For example, "+5" becomes " +5".
        Select Case a3.Length
            Case 1
                a3 = "  " + a3
            Case 2
                a3 = " " + a3
            Case 3
                a3 = a3
        End Select
        ' Each row is x column + y column + constant column, 11 characters once all three columns
        ' are filled.
        xy = a1 + b1 + a3
        Select Case c1.Length
            Case 1
                c1 = "   " + c1
            Case 2
                c1 = "  " + c1
            Case 3
                c1 = " " + c1
            Case 4
                c1 = c1
        End Select
        Select Case d1.Length
            Case 0
                d1 = "    "
            Case 1
                d1 = "   " + d1
            Case 2
                d1 = "  " + d1
            Case 3
                d1 = " " + d1
            Case 4
                d1 = d1
        End Select
        Select Case b3.Length
            Case 1
                b3 = "  " + b3
            Case 2
                b3 = " " + b3
            Case 3
                b3 = b3
        End Select
        xy2 = c1 + d1 + b3

        ' A coin flip chooses addition, marked "+)", or subtraction, marked "-)". Each branch
        ' builds its answer row with the same column widths.
        If rnd.Next(0, 2) < 1 Then
            f1 = "+)" '標準の出題
            mkota0 = ""
            ' First formats the y sum with its sign and pads it to 4, for example b+e=3 gives "
            ' +3y". A zero sum is forced to four spaces.
            d = b + e
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString + huho0
                Case -1
                    mkota0 = "-" + huho0
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" + huho0
                Case Is > 1
                    mkota0 = "+" + d.ToString + huho0
            End Select
            Select Case mkota0.Length
                Case 1
                    d2 = "   " + mkota0
                Case 2
                    d2 = "  " + mkota0
                Case 3
                    d2 = " " + mkota0
                Case 4
                    d2 = mkota0
            End Select
            If (b + e) = 0 Then
                d2 = "    "
            End If
            ' Formats the x sum into a2. The mkota0 strings built here are overwritten by mkota0 =
            ' a2 + d2 below, so a2 and d2 carry the result.
            d = a + c
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString + huho + mkota0
                    a2 = d.ToString + huho
                Case -1
                    mkota0 = "-" + huho + mkota0
                    a2 = "-" + huho
                ' When the x sum is zero, the y term leads the answer row. It is rebuilt without a
                ' "+" (for example "3y", padded to "  3y") under a blank x column.
                Case 0
                    ' Both variable sums are zero here. a2 becomes six spaces and "0", which is 7
                    ' characters long and so passes the padding below unchanged. The override
                    ' checks further down settle the final row.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        a2 = "      0"
                    Else
                        mkota0 = ""
                        Select Case b + e
                            Case Is < -1
                                mkota0 = (b + e).ToString + huho0
                            Case -1
                                mkota0 = "-" + huho0
                            Case 1
                                mkota0 = huho0
                            Case Is > 1
                                mkota0 = (b + e).ToString + huho0
                        End Select
                        a2 = "    "
                        d2 = ""
                        Select Case b + e
                            Case Is < -1
                                d2 = (b + e).ToString + huho0
                            Case -1
                                d2 = "-" + huho0
                            Case 1
                                d2 = huho0
                            Case Is > 1
                                d2 = (b + e).ToString + huho0
                        End Select
                        Select Case d2.Length
                            Case 0
                                d2 = "    "
                            Case 1
                                d2 = "   " + d2
                            Case 2
                                d2 = "  " + d2
                            Case 3
                                d2 = " " + d2
                            Case 4
                                d2 = d2
                        End Select
                        If (b + e) = 0 Then
                            d2 = "    "
                        End If
                    End If
                Case 1
                    mkota0 = huho + mkota0
                    a2 = huho
                Case Is > 1
                    mkota0 = d.ToString + huho + mkota0
                    a2 = d.ToString + huho
            End Select
            ' Pads the x sum to the 4-wide column, so "2x" becomes "  2x".
            Select Case a2.Length
                Case 0
                    a2 = "    "
                Case 1
                    a2 = "   " + a2
                Case 2
                    a2 = "  " + a2
                Case 3
                    a2 = " " + a2
                Case 4
                    a2 = a2
            End Select
            ' Sums the constants, then formats the sum with a sign and pads it to 3 so it lines up
            ' with the constant column.
            mkota0 = a2 + d2
            d = h + i
            Select Case d
                Case Is < 0
                    e3 = d.ToString
                Case 0
                    e3 = ""
                Case Is > 0
                    e3 = "+" + d.ToString
            End Select
            Select Case e3.Length '多項式のレイアウト
                Case 1
                    e3 = "  " + e3
                Case 2
                    e3 = " " + e3
                Case 3
                    e3 = e3
            End Select
            mkota0 = mkota0 + e3
            ' When every column sums to zero, the row is ten spaces and "0", which puts the 0 at
            ' the right edge of the 11-wide row.
            If (a + c = 0 And b + e = 0 And h + i = 0) Then
                mkota0 = "          0"
            End If
            ' When only the constant survives, eight spaces fill the two variable columns, and e3
            ' (already 3 wide) sits under the constant column.
            If (a + c = 0 And b + e = 0 And h + i <> 0) Then
                mkota0 = "        " + e3
            End If
        Else
            ' The subtraction branch mirrors the addition branch, using differences b-e, a-c and
            ' h-i in place of the sums.
            e3 = ""
            a2 = ""
            d2 = ""
            f1 = "-)"
            mkota0 = ""
            ' Formats the y difference. A zero difference is padded to four spaces, which the
            ' check after this Select also enforces.
            d = b - e
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString + huho0
                Case -1
                    mkota0 = "-" + huho0
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" + huho0
                Case Is > 0
                    mkota0 = "+" + d.ToString + huho0
            End Select
            Select Case mkota0.Length
                Case 0
                    d2 = "    "
                Case 1
                    d2 = "   " + mkota0
                Case 2
                    d2 = "  " + mkota0
                Case 3
                    d2 = " " + mkota0
                Case 4
                    d2 = mkota0
            End Select
            If (b - e) = 0 Then
                d2 = "    "
            End If
            ' The x difference goes into a2 with the same leading-term rules. When it is zero and
            ' the y difference is not, the y term is rebuilt without a "+" and padded under a
            ' blank x column.
            d = a - c
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString + huho + mkota0
                    a2 = d.ToString + huho
                Case -1
                    mkota0 = "-" + huho + mkota0
                    a2 = "-" + huho
                Case 0
                    If mkota0 = "" Then
                        mkota0 = ""
                        a2 = "      0"
                    Else
                        mkota0 = ""
                        Select Case b - e
                            Case Is < -1
                                mkota0 = (b - e).ToString + huho0
                            Case -1
                                mkota0 = "-" + huho0
                            Case 1
                                mkota0 = huho0
                            Case Is > 1
                                mkota0 = (b - e).ToString + huho0
                        End Select
                        a2 = "    "
                        d2 = ""
                        Select Case b - e
                            Case Is < -1
                                d2 = (b - e).ToString + huho0
                            Case -1
                                d2 = "-" + huho0
                            Case 1
                                d2 = huho0
                            Case Is > 1
                                d2 = (b - e).ToString + huho0
                        End Select
                        Select Case d2.Length
                            Case 0
                                d2 = "    "
                            Case 1
                                d2 = "   " + d2
                            Case 2
                                d2 = "  " + d2
                            Case 3
                                d2 = " " + d2
                            Case 4
                                d2 = d2
                        End Select
                    End If
                Case 1
                    mkota0 = huho + mkota0
                    a2 = huho
                Case Is > 1
                    mkota0 = d.ToString + huho + mkota0
                    a2 = d.ToString + huho
            End Select
            Select Case a2.Length
                Case 0
                    a2 = "    "
                Case 1
                    a2 = "   " + a2
                Case 2
                    a2 = "  " + a2
                Case 3
                    a2 = " " + a2
                Case 4
                    a2 = a2
            End Select
            ' As in the addition branch, the answer row is rebuilt from a2 and d2, then the padded
            ' constant difference is appended.
            mkota0 = a2 + d2
            d = h - i
            Select Case d
                Case Is < 0
                    e3 = d.ToString
                Case 0
                    e3 = ""
                Case Is > 0
                    e3 = "+" + d.ToString
            End Select
            Select Case e3.Length '多項式のレイアウト
                Case 1
                    e3 = "  " + e3
                Case 2
                    e3 = " " + e3
                Case 3
                    e3 = e3
            End Select
            mkota0 = mkota0 + e3
            ' The all-zero and constant-only overrides use the same 11-character alignment as the
            ' addition branch.
            If (a - c = 0 And b - e = 0 And h - i = 0) Then
                mkota0 = "          0"
            End If
            If (a - c = 0 And b - e = 0 And h - i <> 0) Then
                mkota0 = "        " + e3
            End If
        End If 'たし算かひき算か
        ' The problem text joins the first row, the operator marker and the second row with "\"
        ' separators, in that order.
        monst0 = xy + "\" + f1 + "\" + xy2
    End Sub
End Class
