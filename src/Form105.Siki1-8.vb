' Generates random practice problems on collecting like terms in two variables, and writes each
' question and its worked answer into shared form fields. Each Siki method calls syoki, puts a
' fixed instruction string in monst(0) and values in miti, then draws signed coefficients from the
' shared rnd. It turns each coefficient into a term string, so a coefficient of 1 loses its digit
' and positive non-leading terms get a "+". Siki1 to Siki4 and Siki6 to Siki7 build inline
' expressions: monst0 holds the question, mkota0 the simplified answer, and stkota0 to stkota2 the
' working steps, with slot meanings that differ by method. Siki5 and Siki8 build column problems:
' each term is right-aligned in a fixed-width column, and the rows are joined with backslashes in
' monst0. Each call overwrites monst0 and mkota0, so a caller should read these fields after one
' call and before the next.
Partial Public Class Form105
    Inherits Form

    ''' <summary>
    ''' One generator shared by every Siki method, so successive calls continue a single random
    ''' sequence instead of creating a new one each time.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' Only slot 0 is written in this class: every Siki method stores the same instruction string
    ''' there.
    ''' </summary>
    Public monst(20) As String
    ''' <summary>
    ''' Siki1 to Siki4, Siki6 and Siki7 set miti(1) to 1, while the column problems in Siki5 and
    ''' Siki8 set it to 4. Siki6, Siki7 and Siki8 also set miti(10), to 2, 2 and 3.
    ''' </summary>
    Public miti(20) As Integer
    ''' <summary>
    ''' After a Siki call, monst0 is the question and mkota0 the final answer. The stkota fields
    ''' hold intermediate steps in Siki1 to Siki4 and Siki6 to Siki7, and Siki5 and Siki8 leave them
    ''' holding whatever an earlier call wrote.
    ''' </summary>
    Public monst0, mkota0, stkota0, stkota1, stkota2 As String

    ''' <summary>
    ''' Every Siki method calls this first, but its body is empty, so each method sets up every
    ''' local and field it uses by itself.
    ''' </summary>
    Sub syoki()

    End Sub

    ''' <summary>
    ''' Builds a four-term sum of two X terms and two Y terms, written in interleaved order so the
    ''' student must gather like terms. The method also writes a reordered step, a coefficient-sum
    ''' step and the simplified answer.
    ''' </summary>
    Public Sub Siki1()   '式の生成
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim a6 As Integer

        Dim tkota1 As String = ""
        ' The integer literal converts implicitly to the string "22". The value never reaches
        ' output, because a2 is always nonzero and one of the four cases at the Select below
        ' overwrites it.
        Dim tkota2 As String = 22
        Dim tkota3 As String = ""
        Dim tkota4 As String = ""
        Dim tkota5 As String
        Dim tkota6 As String = ""
        tkota5 = ""

        Dim ckota1 As String
        Dim ckota2 As String
        Dim ckota3 As String
        Dim ckota4 As String
        Dim ckota5 As String
        Dim ckota6 As String = ""

        ckota1 = ""
        ckota2 = ""
        ckota3 = ""
        ckota4 = ""
        ckota5 = ""


        ' The draw is 0 to 9, so the method uses "x" and "y" 80% of the time, "a" and "b" 10%, and
        ' "x^" with "x" 10%. tkota6 is the first variable and ckota2 the second.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                tkota6 = "x"
                ckota2 = "y"
            Case 8
                tkota6 = "a"
                ckota2 = "b"
            Case 9
                tkota6 = "x^"
                ckota2 = "x"
        End Select

        ' rnd.Next(1, 10) yields 1 to 9, and a fair coin flip from rnd.Next(0, 2) negates the
        ' value half the time. Every coefficient therefore lies in ±1 to ±9 and is never zero,
        ' which is why the Select blocks below have no Case 0.
        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If
        a4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a4 = -1 * a4
        End If


        ' The first term of the expression gets no sign when positive, drops a coefficient of 1
        ' and shows -1 as a bare minus. For example, a1 = 1 gives "x", a1 = -1 gives "-x" and a1 =
        ' 4 gives "4x".
        Select Case a1
            Case -9 To -2
                tkota1 = a1.ToString + tkota6
            Case -1
                tkota1 = "-" + tkota6
            Case 1
                tkota1 = tkota6
            Case 2 To 9
                tkota1 = a1.ToString + tkota6
        End Select

        ' Keeps the plain number for the first slot inside the X parentheses of stkota1.
        ckota3 = a1.ToString

        ' Terms after the first carry an explicit "+" when positive, so they can be concatenated
        ' directly. For example, a2 = 1 gives "+x" and a2 = -5 gives "-5x".
        Select Case a2
            Case -9 To -2
                tkota2 = a2.ToString + tkota6
            Case -1
                tkota2 = "-" + tkota6
            Case 1
                tkota2 = "+" + tkota6
            Case 2 To 9
                tkota2 = "+" + a2.ToString + tkota6
        End Select

        ' Always signed, so "(" + "3" + "-5" + ")" reads (3-5) and "(" + "3" + "+5" + ")" reads
        ' (3+5).
        If a2 < 0 Then
            ckota6 = a2.ToString
        Else
            ckota6 = "+" + a2.ToString
        End If


        ' The third and fourth terms use the second variable. Their formatting matches the
        ' non-leading rule used for a2.
        Select Case a3
            Case -9 To -2
                tkota3 = a3.ToString + ckota2
            Case -1
                tkota3 = "-" + ckota2
            Case 1
                tkota3 = "+" + ckota2
            Case 2 To 9
                tkota3 = "+" + a3.ToString + ckota2
        End Select

        ckota4 = a3.ToString

        Select Case a4
            Case -9 To -2
                tkota4 = a4.ToString + ckota2
            Case -1
                tkota4 = "-" + ckota2
            Case 1
                tkota4 = "+" + ckota2
            Case 2 To 9
                tkota4 = "+" + a4.ToString + ckota2
        End Select

        ' Always signed, for the second slot inside the Y parentheses of stkota1.
        If a4 < 0 Then
            ckota5 = a4.ToString
        Else
            ckota5 = "+" + a4.ToString
        End If

        ' monst0 alternates X, Y, X, Y; stkota0 puts like terms side by side; stkota1 shows each
        ' coefficient sum in parentheses. With a1=3, a2=-5, a3=-2, a4=4 and x, y: monst0 =
        ' "3x-2y-5x+4y", stkota0 = "3x-5x-2y+4y", stkota1 = "(3-5)x+(-2+4)y".
        monst0 = tkota1 + tkota3 + tkota2 + tkota4
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4
        stkota1 = "(" + ckota3 + ckota6 + ")" + tkota6 + "+(" + ckota4 + ckota5 + ")" + ckota2

        ' a5 ranges from -18 to 18. A zero sum gives an empty X part, which makes the Y part the
        ' leading term of the answer.
        a5 = a1 + a2
        Select Case a5
            Case Is < -1
                ckota1 = a5.ToString + tkota6
            Case -1
                ckota1 = "-" + tkota6
            Case 0
                ckota1 = ""
            Case 1
                ckota1 = tkota6
            Case Is > 1
                ckota1 = a5.ToString + tkota6
        End Select

        a6 = a3 + a4


        ' When the X part vanished, the Y term leads: it gets no "+", and a zero Y sum writes "0"
        ' so the answer is never empty. Otherwise the Y term gets "+" when positive, and a zero Y
        ' sum adds nothing. In the example, a5 = -2 gives "-2x", a6 = 2 gives "+2y", and the
        ' answer is "-2x+2y".
        If a5 = 0 Then
            Select Case a6
                Case Is < -1
                    tkota5 = a6.ToString + ckota2
                Case -1
                    tkota5 = "-" + ckota2
                Case 0
                    tkota5 = "0"
                Case 1
                    tkota5 = ckota2
                Case Is > 1
                    tkota5 = a6.ToString + ckota2
            End Select
        Else
            Select Case a6
                Case Is < -1
                    tkota5 = a6.ToString + ckota2
                Case -1
                    tkota5 = "-" + ckota2
                Case 0
                    tkota5 = ""
                Case 1
                    tkota5 = "+" + ckota2
                Case Is > 1
                    tkota5 = "+" + a6.ToString + ckota2
            End Select
        End If


        mkota0 = ckota1 + tkota5


        ' Here the final answer is stored both in mkota0 and in stkota2.
        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Extends the Siki1 pattern with one constant in each half. The question reads X term, Y term,
    ''' constant, X term, Y term, constant, and the answer collects all three kinds of terms.
    ''' </summary>
    Public Sub Siki2()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim a6 As Integer
        Dim a7 As Integer
        Dim a8 As Integer
        Dim tkota1 As String = ""
        Dim tkota2 As String = 22
        Dim tkota3 As String = ""
        Dim tkota4 As String = ""
        Dim tkota5 As String = ""
        Dim tkota6 As String = ""
        Dim ckota1 As String = ""
        Dim ckota2 As String = ""
        Dim ckota3 As String = ""
        Dim ckota4 As String = ""
        Dim ckota5 As String = ""
        Dim ckota6 As String = ""
        Dim ckota7 As String = ""
        Dim ckota8 As String = ""
        Dim ckota9 As String = ""
        Dim ckota10 As String = ""

        ' In this method ckota1 is the first variable and ckota2 the second, which is the reverse
        ' of how Siki1 uses its ckota names.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                ckota1 = "x"
                ckota2 = "y"
            Case 8
                ckota1 = "a"
                ckota2 = "b"
            Case 9
                ckota1 = "x^"
                ckota2 = "x"
        End Select
        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        End If
        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        End If
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        End If
        a4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a4 = -1 * a4
        End If
        ' rnd.Next(0, 20) - 10 gives -10 to 9. Unlike the coefficients, a constant can therefore
        ' be zero.
        a5 = rnd.Next(0, 20) - 10
        a6 = rnd.Next(0, 20) - 10

        Select Case a1
            Case -9 To -2
                tkota1 = a1.ToString + ckota1
            Case -1
                tkota1 = "-" + ckota1
            Case 1
                tkota1 = ckota1
            Case 2 To 9
                tkota1 = a1.ToString + ckota1
        End Select
        ckota7 = a1.ToString

        Select Case a2
            Case -9 To -2
                tkota2 = a2.ToString + ckota1
            Case -1
                tkota2 = "-" + ckota1
            Case 1
                tkota2 = "+" + ckota1
            Case 2 To 9
                tkota2 = "+" + a2.ToString + ckota1
        End Select

        If a2 < 0 Then
            ckota8 = a2.ToString
        Else
            ckota8 = "+" + a2.ToString
        End If

        Select Case a3
            Case -9 To -2
                tkota3 = a3.ToString + ckota2
            Case -1
                tkota3 = "-" + ckota2
            Case 1
                tkota3 = "+" + ckota2
            Case 2 To 9
                tkota3 = "+" + a3.ToString + ckota2
        End Select
        ckota9 = a3.ToString

        Select Case a4
            Case -9 To -2
                tkota4 = a4.ToString + ckota2
            Case -1
                tkota4 = "-" + ckota2
            Case 1
                tkota4 = "+" + ckota2
            Case 2 To 9
                tkota4 = "+" + a4.ToString + ckota2
        End Select
        If a4 < 0 Then
            ckota10 = a4.ToString
        Else
            ckota10 = "+" + a4.ToString
        End If

        ' A negative constant is written as is, zero is dropped, and a positive value gets "+".
        ' Case 1 To 9 covers every positive value because the maximum is 9.
        Select Case a5
            Case Is < 0
                tkota5 = a5.ToString
            Case 0
                tkota5 = ""
            Case 1 To 9
                tkota5 = "+" + a5.ToString
        End Select


        Select Case a6
            Case Is < 0
                tkota6 = a6.ToString
            Case 0
                tkota6 = ""
            Case 1 To 9
                tkota6 = "+" + a6.ToString
        End Select


        ' The constant sum ranges from -20 to 18, so Case 1 To 18 covers every positive sum.
        Select Case a5 + a6
            Case Is < 0
                ckota5 = (a5 + a6).ToString
            Case 0
                ckota5 = ""
            Case 1 To 18
                ckota5 = "+" + (a5 + a6).ToString

        End Select

        ' monst0 reads x, y, k, x, y, k; stkota0 reads x, x, y, y, k, k; stkota1 puts the
        ' coefficient sums in parentheses and adds the combined constant. With a1=2, a2=-3, a3=1,
        ' a4=4, a5=-5, a6=6: monst0 = "2x+y-5-3x+4y+6", stkota0 = "2x-3x+y+4y-5+6", stkota1 =
        ' "(2-3)x+(1+4)y+1".
        monst0 = tkota1 + tkota3 + tkota5 + tkota2 + tkota4 + tkota6
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4 + tkota5 + tkota6
        stkota1 = "(" + ckota7 + ckota8 + ")" + ckota1 + "+(" + ckota9 + ckota10 + ")" + ckota2 + ckota5

        ' The X and Y parts are formatted as in Siki1, with the Y part's leading form chosen by
        ' whether a7 is zero.
        a7 = a1 + a2
        Select Case a7
            Case Is < -1
                ckota3 = a7.ToString + ckota1
            Case -1
                ckota3 = "-" + ckota1
            Case 0
                ckota3 = ""
            Case 1
                ckota3 = ckota1
            Case Is > 1
                ckota3 = a7.ToString + ckota1
        End Select

        a8 = a3 + a4
        If a7 = 0 Then
            Select Case a8
                Case Is < -1
                    ckota4 = a8.ToString + ckota2
                Case -1
                    ckota4 = "-" + ckota2
                Case 0
                    ckota4 = "0"
                Case 1
                    ckota4 = ckota2
                Case Is > 1
                    ckota4 = a8.ToString + ckota2
            End Select
        Else
            Select Case a8
                Case Is < -1
                    ckota4 = a8.ToString + ckota2
                Case -1
                    ckota4 = "-" + ckota2
                Case 0
                    ckota4 = ""
                Case 1
                    ckota4 = "+" + ckota2
                Case Is > 1
                    ckota4 = "+" + a8.ToString + ckota2
            End Select
        End If

        mkota0 = ckota3 + ckota4

        ' mkota0 equals "0" only when both coefficient sums are zero. In that case the constant
        ' sum stands alone and unsigned, or "0" if it is also zero. Otherwise the constant is
        ' appended with its sign. In the example, "-x" + "+5y" + "+1" gives "-x+5y+1".
        If mkota0 = "0" Then
            Select Case a5 + a6
                Case Is < 0
                    mkota0 = (a5 + a6).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (a5 + a6).ToString
            End Select
        Else
            Select Case a5 + a6
                Case Is < 0
                    mkota0 = mkota0 + (a5 + a6).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (a5 + a6).ToString

            End Select
        End If

        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Adds two binomials, (a1X+a2Y)+(a3X+a4Y). stkota0 is the expression with brackets removed,
    ''' stkota1 is the same terms with like terms side by side, and stkota2 is the simplified
    ''' answer.
    ''' </summary>
    Public Sub Siki3()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim a6 As Integer
        Dim tkota1 As String = ""
        Dim tkota2, tkota3, tkota4, tkota5 As String

        tkota2 = ""
        tkota3 = ""
        tkota4 = ""
        tkota5 = ""


        Dim ckota1 As String = ""
        Dim ckota2 As String = ""
        Dim ckota3 As String = ""
        Dim ckota4 As String = ""
        Dim ckota5 As String = ""

        ' Here tkota1 holds the first variable and ckota2 the second.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                tkota1 = "x"
                ckota2 = "y"
            Case 8
                tkota1 = "a"
                ckota2 = "b"
            Case 9
                tkota1 = "x^"
                ckota2 = "x"
        End Select


        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        Else
            a1 = a1
        End If

        Select Case a1
            Case -9 To -2
                tkota2 = a1.ToString + tkota1
            Case -1
                tkota2 = "-" + tkota1
            Case 1
                tkota2 = tkota1
            Case 2 To 9
                tkota2 = a1.ToString + tkota1

        End Select
        ' Copies the leading term so the bracket-free steps can reuse it after tkota2 is placed
        ' inside the question's brackets.
        ckota4 = tkota2

        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        Else
            a2 = a2
        End If

        Select Case a2
            Case -9 To -2
                tkota3 = a2.ToString + ckota2
            Case -1
                tkota3 = "-" + ckota2
            Case 1
                tkota3 = "+" + ckota2
            Case 2 To 9
                tkota3 = "+" + a2.ToString + ckota2
        End Select
        ckota5 = tkota3

        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        Else
            a3 = a3
        End If

        ' a3 leads the second bracket, so tkota4 is written without "+". ckota1 is the same term
        ' with an explicit "+" when positive, because after the brackets are removed it follows
        ' other terms.
        Select Case a3
            Case -9 To -2
                tkota4 = a3.ToString + tkota1
                ckota1 = tkota4
            Case -1
                tkota4 = "-" + tkota1
                ckota1 = tkota4
            Case 1
                tkota4 = tkota1
                ckota1 = "+" + tkota4
            Case 2 To 9
                tkota4 = a3.ToString + tkota1
                ckota1 = "+" + tkota4
        End Select


        a4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a4 = -1 * a4
        Else
            a4 = a4
        End If
        Select Case a4
            Case -9 To -2
                tkota5 = a4.ToString + ckota2
            Case -1
                tkota5 = "-" + ckota2
            Case 1
                tkota5 = "+" + ckota2
            Case 2 To 9
                tkota5 = "+" + a4.ToString + ckota2
        End Select
        ckota3 = tkota5

        ' With a1=3, a2=-2, a3=-5, a4=4: monst0 = "(3x-2y)+(-5x+4y)", stkota0 = "3x-2y-5x+4y",
        ' stkota1 = "3x-5x-2y+4y".
        monst0 = "(" + tkota2 + tkota3 + ")+(" + tkota4 + tkota5 + ")"

        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' mkota0 is empty exactly when a5 = 0, and the test below relies on that to decide whether
        ' the Y term leads.
        a5 = a1 + a3
        Select Case a5
            Case Is < -1
                mkota0 = a5.ToString + tkota1
            Case -1
                mkota0 = "-" + tkota1
            Case 0
                mkota0 = ""
            Case 1
                mkota0 = tkota1
            Case Is > 1
                mkota0 = a5.ToString + tkota1
        End Select


        a6 = a2 + a4
        ' An empty X part makes the Y term lead without "+", and "0" covers the case where both
        ' sums are zero. Otherwise the Y term is appended with its sign. In the example, a5 = -2
        ' and a6 = 2 give "-2x+2y".
        If mkota0 = "" Then

            Select Case a6
                Case Is < -1
                    mkota0 = a6.ToString + ckota2
                Case -1
                    mkota0 = "-" + ckota2
                Case 0
                    mkota0 = "0"
                Case 1
                    mkota0 = ckota2
                Case Is > 1
                    mkota0 = a6.ToString + ckota2
            End Select
        Else

            Select Case a6
                Case Is < -1
                    mkota0 = mkota0 + a6.ToString + ckota2
                Case -1
                    mkota0 = mkota0 + "-" + ckota2
                Case 0
                    mkota0 = mkota0
                Case 1
                    mkota0 = mkota0 + "+" + ckota2
                Case Is > 1
                    mkota0 = mkota0 + "+" + a6.ToString + ckota2
            End Select
        End If

        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Subtracts one binomial from another, (a1X+a2Y)-(a3X+a4Y). The method writes the question,
    ''' the expression with the minus bracket removed, the like terms side by side, and the
    ''' simplified answer.
    ''' </summary>
    Public Sub Siki4()
        syoki()

        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim a6 As Integer
        Dim tkota1 As String = ""
        Dim tkota2, tkota3, tkota4, tkota5 As String

        tkota2 = ""
        tkota3 = ""
        tkota4 = ""
        tkota5 = ""


        Dim ckota1 As String = ""
        Dim ckota2 As String = ""
        Dim ckota3 As String = ""
        Dim ckota4 As String = ""
        Dim ckota5 As String = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 7
                tkota1 = "x"
                ckota2 = "y"
            Case 8
                tkota1 = "a"
                ckota2 = "b"
            Case 9
                tkota1 = "x^"
                ckota2 = "x"
        End Select


        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        Else
            a1 = a1
        End If

        Select Case a1
            Case -9 To -2
                tkota2 = a1.ToString + tkota1
            Case -1
                tkota2 = "-" + tkota1
            Case 1
                tkota2 = tkota1
            Case 2 To 9
                tkota2 = a1.ToString + tkota1
        End Select
        ckota4 = tkota2

        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        Else
            a2 = a2
        End If

        Select Case a2
            Case -9 To -2
                tkota3 = a2.ToString + ckota2
            Case -1
                tkota3 = "-" + ckota2
            Case 1
                tkota3 = "+" + ckota2
            Case 2 To 9
                tkota3 = "+" + a2.ToString + ckota2
        End Select
        ckota5 = tkota3

        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        Else
            a3 = a3
        End If

        ' tkota4 is the term as written inside the subtracted bracket, and ckota1 is the same term
        ' after the bracket's minus is distributed. Math.Abs supplies the magnitude and the sign
        ' is written explicitly. For example, a3 = -5 gives "-5x" and "+5x", and a3 = 1 gives "x"
        ' and "-x".
        Select Case a3
            Case -9 To -2
                tkota4 = a3.ToString + tkota1
                ckota1 = "+" + Math.Abs(a3).ToString + tkota1
            Case -1
                tkota4 = "-" + tkota1
                ckota1 = "+" + tkota1
            Case 1
                tkota4 = tkota1
                ckota1 = "-" + tkota1
            Case 2 To 9
                tkota4 = a3.ToString + tkota1
                ckota1 = "-" + Math.Abs(a3).ToString + tkota1
        End Select

        a4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a4 = -1 * a4
        Else
            a4 = a4
        End If

        ' Works like the a3 block: a4 = 4 gives tkota5 = "+4y" and the flipped ckota3 = "-4y".
        Select Case a4
            Case -9 To -2
                tkota5 = a4.ToString + ckota2
                ckota3 = "+" + Math.Abs(a4).ToString + ckota2
            Case -1
                tkota5 = "-" + ckota2
                ckota3 = "+" + ckota2
            Case 1
                tkota5 = "+" + ckota2
                ckota3 = "-" + ckota2
            Case 2 To 9
                tkota5 = "+" + a4.ToString + ckota2
                ckota3 = "-" + Math.Abs(a4).ToString + ckota2
        End Select


        ' With a1=3, a2=-2, a3=-5, a4=4: monst0 = "(3x-2y)-(-5x+4y)", stkota0 = "3x-2y+5x-4y",
        ' stkota1 = "3x+5x-2y-4y".
        monst0 = "(" + tkota2 + tkota3 + ")-(" + tkota4 + tkota5 + ")"

        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' Each difference ranges from -18 to 18. In the example, 3-(-5) = 8 gives "8x" and -2-4 =
        ' -6 appends "-6y", so the answer is "8x-6y".
        a5 = a1 - a3
        Select Case a5
            Case Is < -1
                mkota0 = a5.ToString + tkota1
            Case -1
                mkota0 = "-" + tkota1
            Case 0
                mkota0 = ""
            Case 1
                mkota0 = tkota1
            Case Is > 1
                mkota0 = a5.ToString + tkota1
        End Select


        a6 = a2 - a4

        If mkota0 = "" Then

            Select Case a6
                Case Is < -1
                    mkota0 = a6.ToString + ckota2
                Case -1
                    mkota0 = "-" + ckota2
                Case 0
                    mkota0 = "0"
                Case 1
                    mkota0 = ckota2
                Case Is > 1
                    mkota0 = a6.ToString + ckota2
            End Select
        Else

            Select Case a6
                Case Is < -1
                    mkota0 = mkota0 + a6.ToString + ckota2
                Case -1
                    mkota0 = mkota0 + "-" + ckota2
                Case 0
                    mkota0 = mkota0
                Case 1
                    mkota0 = mkota0 + "+" + ckota2
                Case Is > 1
                    mkota0 = mkota0 + "+" + a6.ToString + ckota2
            End Select
        End If

        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Builds a column problem: two binomial rows are added or subtracted, with each term
    ''' right-aligned in a 4-character column. The answer row goes to mkota0 with the same padding.
    ''' This method does not write stkota0 to stkota2.
    ''' </summary>
    Public Sub Siki5()
        syoki()

        miti(1) = 4
        monst(0) = "次の計算をしなさい。"

        Dim a1, a2, a3, a4, a5 As Integer

        Dim tkota1, tkota2, tkota3, tkota4, tkota5 As String
        tkota1 = ""
        tkota2 = ""
        tkota3 = ""
        tkota4 = ""
        tkota5 = ""

        Dim ckota1, ckota2, ckota3, ckota4, ckota5 As String

        ckota1 = ""
        ckota2 = ""
        ckota3 = ""
        ckota4 = ""
        ckota5 = ""

        ' guneg1 and guneg2 are the padded first and second rows, and guneg3 is the operator mark
        ' placed between them.
        Dim guneg1, guneg2, guneg3 As String

        ' tkota1 is the first variable and ckota5 the second, with the same 80/10/10 split as the
        ' other methods.
        Select Case rnd.Next(0, 10)
            Case 0 To 7
                tkota1 = "x"
                ckota5 = "y"
            Case 8
                tkota1 = "a"
                ckota5 = "b"
            Case 9
                tkota1 = "x^"
                ckota5 = "x"
        End Select

        a1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a1 = -1 * a1
        Else
            a1 = a1
        End If

        Select Case a1
            Case -9 To -2
                tkota2 = a1.ToString + tkota1
            Case -1
                tkota2 = "-" + tkota1
            Case 1
                tkota2 = tkota1
            Case 2 To 9
                tkota2 = a1.ToString + tkota1
        End Select

        a2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a2 = -1 * a2
        Else
            a2 = a2
        End If

        Select Case a2
            Case -9 To -2
                tkota3 = a2.ToString + ckota5
            Case -1
                tkota3 = "-" + ckota5
            Case 1
                tkota3 = "+" + ckota5
            Case 2 To 9
                tkota3 = "+" + a2.ToString + ckota5
        End Select
        a3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a3 = -1 * a3
        Else
            a3 = a3
        End If

        Select Case a3
            Case -9 To -2
                tkota4 = a3.ToString + tkota1
            Case -1
                tkota4 = "-" + tkota1
            Case 1
                tkota4 = tkota1
            Case 2 To 9
                tkota4 = a3.ToString + tkota1
        End Select

        ' rnd.Next(1, 20) - 10 gives -9 to 9, so the second row's Y term may be zero. In that case
        ' tkota5 is empty.
        a4 = rnd.Next(1, 20) - 10

        Select Case a4
            Case -9 To -2
                tkota5 = a4.ToString + ckota5
            Case -1
                tkota5 = "-" + ckota5
            Case 0
                tkota5 = ""
            Case 1
                tkota5 = "+" + ckota5
            Case 2 To 9
                tkota5 = "+" + a4.ToString + ckota5
        End Select


        ' Right-aligns a term in a 4-character column by adding leading spaces: "3x" becomes "
        ' 3x" and "-2y" becomes " -2y". A term that is already 4 characters, such as "-9x^", stays
        ' as is, and a length matching no Case is left unpadded.
        Select Case tkota2.Length
            Case 1
                tkota2 = "   " + tkota2
            Case 2
                tkota2 = "  " + tkota2
            Case 3
                tkota2 = " " + tkota2
            Case 4
                tkota2 = tkota2
        End Select


        Select Case tkota3.Length
            Case 1
                tkota3 = "   " + tkota3
            Case 2
                tkota3 = "  " + tkota3
            Case 3
                tkota3 = " " + tkota3
            Case 4
                tkota3 = tkota3
        End Select
        ' The first row is two 4-character columns, e.g. "  3x -2y".
        guneg1 = tkota2 + tkota3


        Select Case tkota4.Length
            Case 1
                tkota4 = "   " + tkota4
            Case 2
                tkota4 = "  " + tkota4
            Case 3
                tkota4 = " " + tkota4
            Case 4
                tkota4 = tkota4
        End Select

        Select Case tkota5.Length
            Case 1
                tkota5 = "   " + tkota5
            Case 2
                tkota5 = "  " + tkota5
            Case 3
                tkota5 = " " + tkota5
            Case 4
                tkota5 = tkota5
        End Select

        guneg2 = tkota4 + tkota5



        ' A coin flip chooses addition ("+)") or subtraction ("-)"). Both branches use the same
        ' steps, with sums in one and differences in the other.
        If rnd.Next(0, 2) < 1 Then
            guneg3 = "+)"
            mkota0 = ""
            ' The Y column is computed first because the X branch below prefixes its term to this
            ' string. a5 is reused: first for the Y sum, then for the X sum.
            a5 = a2 + a4
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + ckota5
                Case -1
                    mkota0 = "-" + ckota5
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" + ckota5
                Case Is > 1
                    mkota0 = "+" + a5.ToString + ckota5
            End Select

            ' Pads the Y part of the answer. If the Y sum is zero, mkota0 is empty, no Case
            ' matches, and ckota2 keeps its empty starting value.
            Select Case mkota0.Length
                Case 1
                    ckota2 = "   " + mkota0
                Case 2
                    ckota2 = "  " + mkota0
                Case 3
                    ckota2 = " " + mkota0
                Case 4
                    ckota2 = mkota0
            End Select

            ' Each case prefixes the X term to the Y part in mkota0 and also keeps it alone in
            ' ckota1 so it can be padded as its own column.
            a5 = a1 + a3
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1
                Case -1
                    mkota0 = "-" + tkota1 + mkota0
                    ckota1 = "-" + tkota1
                Case 0

                    ' When both sums are zero, ckota1 becomes a preset 7-character string. Its
                    ' length matches no padding case, so it passes through unchanged.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        ckota1 = "      0"

                    Else
                        ' Only the X sum vanished, so the Y term now leads. It is rebuilt without
                        ' "+", and the X column becomes four spaces. The inner Case 0 cannot be
                        ' reached here, because this Else runs only when the Y sum is nonzero.
                        mkota0 = ""

                        Select Case a2 + a4
                            Case Is < -1
                                mkota0 = (a2 + a4).ToString + ckota5
                            Case -1
                                mkota0 = "-" + ckota5
                            Case 0

                            Case 1
                                mkota0 = ckota5
                            Case Is > 1
                                mkota0 = (a2 + a4).ToString + ckota5
                        End Select
                        ckota1 = "    "

                        ckota2 = ""

                        Select Case a2 + a4
                            Case Is < -1
                                ckota2 = (a2 + a4).ToString + ckota5
                            Case -1
                                ckota2 = "-" + ckota5
                            Case 0

                            Case 1
                                ckota2 = ckota5
                            Case Is > 1
                                ckota2 = (a2 + a4).ToString + ckota5
                        End Select

                        Select Case ckota2.Length
                            Case 1
                                ckota2 = "   " + ckota2
                            Case 2
                                ckota2 = "  " + ckota2
                            Case 3
                                ckota2 = " " + ckota2
                            Case 4
                                ckota2 = ckota2
                        End Select
                    End If
                Case 1
                    mkota0 = tkota1 + mkota0
                    ckota1 = tkota1

                Case Is > 1
                    mkota0 = a5.ToString + tkota1 + mkota0

                    ckota1 = a5.ToString + tkota1

            End Select

            ' Pads the X column to 4 characters, e.g. "-2x" becomes " -2x".
            Select Case ckota1.Length
                Case 1
                    ckota1 = "   " + ckota1
                Case 2
                    ckota1 = "  " + ckota1

                Case 3
                    ckota1 = " " + ckota1
                Case 4
                    ckota1 = ckota1
            End Select

            ' Replaces mkota0 with the padded answer row, dropping the unpadded text built above.
            ' For rows "  3x -2y" and " -5x +4y", the sums -2 and 2 give " -2x +2y".
            mkota0 = ckota1 + ckota2


        Else
            ' Clears the column strings so that an empty Y difference leaves ckota2 empty, as in
            ' the addition branch.
            ckota1 = ""
            ckota2 = ""
            guneg3 = "-)"

            mkota0 = ""
            ' Mirrors the addition branch with a2-a4 and a1-a3. For the same rows, -2-4 = -6 gives
            ' " -6y", 3-(-5) = 8 gives "  8x", and the answer is "  8x -6y".
            a5 = a2 - a4
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + ckota5
                Case -1
                    mkota0 = "-" + ckota5
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" + ckota5
                Case Is > 1
                    mkota0 = "+" + a5.ToString + ckota5
            End Select

            Select Case mkota0.Length
                Case 1
                    ckota2 = "   " + mkota0
                Case 2
                    ckota2 = "  " + mkota0
                Case 3
                    ckota2 = " " + mkota0
                Case 4
                    ckota2 = mkota0
            End Select

            a5 = a1 - a3
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1
                Case -1
                    mkota0 = "-" + tkota1 + mkota0
                    ckota1 = "-" + tkota1
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                        ckota1 = "      0"

                    Else
                        mkota0 = ""

                        Select Case a2 - a4
                            Case Is < -1
                                mkota0 = (a2 - a4).ToString + ckota5
                            Case -1
                                mkota0 = "-" + ckota5
                            Case 0

                            Case 1
                                mkota0 = ckota5
                            Case Is > 1
                                mkota0 = (a2 - a4).ToString + ckota5
                        End Select
                        ckota1 = "    "
                        ckota2 = ""
                        Select Case a2 - a4
                            Case Is < -1
                                ckota2 = (a2 - a4).ToString + ckota5
                            Case -1
                                ckota2 = "-" + ckota5
                            Case 0
                            Case 1
                                ckota2 = ckota5
                            Case Is > 1
                                ckota2 = (a2 - a4).ToString + ckota5
                        End Select

                        Select Case ckota2.Length
                            Case 1
                                ckota2 = "   " + ckota2
                            Case 2
                                ckota2 = "  " + ckota2
                            Case 3
                                ckota2 = " " + ckota2
                            Case 4
                                ckota2 = ckota2
                        End Select
                    End If
                Case 1
                    mkota0 = tkota1 + mkota0
                    ckota1 = tkota1

                Case Is > 1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1

            End Select

            Select Case ckota1.Length
                Case 1
                    ckota1 = "   " + ckota1
                Case 2
                    ckota1 = "  " + ckota1

                Case 3
                    ckota1 = " " + ckota1
                Case 4
                    ckota1 = ckota1
            End Select

            mkota0 = ckota1 + ckota2


        End If

        ' The rows are separated by backslashes, e.g. "  3x -2y\+)\ -5x +4y".
        monst0 = guneg1 + "\" + guneg3 + "\" + guneg2


    End Sub

    ''' <summary>
    ''' Adds two trinomials, each with an X term, a Y term and a constant, and places each bracket's
    ''' terms in a random order. stkota0 gets the bracket-free expression with like terms grouped,
    ''' stkota1 the answer, and stkota2 is cleared.
    ''' </summary>
    Sub Siki6()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"

        Dim r0, r1, r, r2, r3, r4, r5, k0, k1 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9, s10, s11 As String
        s0 = ""
        ' s1 starts as the string "22", but the r2 block below always replaces it because r2 is
        ' never zero.
        s1 = 22
        s2 = ""
        s3 = ""
        s8 = ""
        s10 = ""
        s11 = ""
        s9 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        ' s8 is the first variable and s9 the second, chosen with the same 80/10/10 split.
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s8 = "x"
                s9 = "y"
            Case 8
                s8 = "a"
                s9 = "b"
            Case 9
                s8 = "x^"
                s9 = "x"
        End Select
        ' All six values (four coefficients and constants k0 and k1) are ±1 to ±9, never zero.
        r1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r1 = -1 * r1
        End If
        r2 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r2 = -1 * r2
        End If
        r3 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r3 = -1 * r3
        End If
        r4 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r4 = -1 * r4
        End If
        k0 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k0 = -1 * k0
        End If
        k1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k1 = -1 * k1
        End If
        ' Every first-bracket term is built with an explicit sign. The sign is removed only from
        ' the term that ends up leading the bracket.
        Select Case r1
            Case Is < -1
                s0 = r1.ToString & s8
            Case -1
                s0 = "-" & s8
            Case 1
                s0 = "+" & s8
            Case Is > 1
                s0 = "+" & r1.ToString & s8
        End Select
        Select Case r3
            Case Is < -1
                s2 = r3.ToString & s9
            Case -1
                s2 = "-" & s9
            Case 1
                s2 = "+" & s9
            Case Is > 1
                s2 = "+" & r3.ToString & s9
        End Select
        Select Case k0
            Case Is < 0
                s4 = k0.ToString
            Case 0
                s4 = ""
            Case Is > 0
                s4 = "+" & k0.ToString
        End Select

        ' One of the three terms is chosen to lead the bracket and its "+" is stripped. Then one
        ' of two orders is chosen for the other two, giving six arrangements. Replace removes
        ' every "+", but these strings hold at most one, at the start.
        Select Case rnd.Next(0, 3)
            Case 0
                s0 = s0.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s0 & s2 & s4 & ")"
                    Case 1
                        s6 = "(" & s0 & s4 & s2 & ")"
                End Select
            Case 1
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s2 & s0 & s4 & ")"
                    Case 1
                        s6 = "(" & s2 & s4 & s0 & ")"
                End Select
            Case 2
                s4 = s4.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s4 & s0 & s2 & ")"
                    Case 1
                        s6 = "(" & s4 & s2 & s0 & ")"
                End Select
        End Select

        Select Case r2
            Case Is < -1
                s1 = r2.ToString & s8
            Case -1
                s1 = "-" & s8
            Case 1
                s1 = "+" & s8
            Case Is > 1
                s1 = "+" & r2.ToString & s8
        End Select
        Select Case r4
            Case Is < -1
                s3 = r4.ToString & s9
            Case -1
                s3 = "-" & s9
            Case 1
                s3 = "+" & s9
            Case Is > 1
                s3 = "+" & r4.ToString & s9
        End Select
        Select Case k1
            Case Is < 0
                s5 = k1.ToString
            Case 0
                s5 = ""
            Case Is > 0
                s5 = "+" & k1.ToString
        End Select
        ' The second bracket, s7, is arranged independently in the same way from r2, r4 and k1.
        Select Case rnd.Next(0, 3)
            Case 0
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s1 & s3 & s5 & ")"
                    Case 1
                        s7 = "(" & s1 & s5 & s3 & ")"
                End Select
            Case 1
                s3 = s3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s3 & s1 & s5 & ")"
                    Case 1
                        s7 = "(" & s3 & s5 & s1 & ")"
                End Select
            Case 2
                s5 = s5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s7 = "(" & s5 & s1 & s3 & ")"
                    Case 1
                        s7 = "(" & s5 & s3 & s1 & ")"
                End Select
        End Select

        ' For example, with r1=2, r3=1, k0=-5 and the Y term drawn first, s6 = "(y+2x-5)"; with
        ' r2=-3, r4=4, k1=6 and the constant drawn first, s7 = "(6+4y-3x)".
        monst0 = s6 & "+" & s7
        ' The X and Y parts are built as in Siki1, and the constant sum is appended as in Siki2.
        ' For the example, r1+r2 = -1 gives "-x", r3+r4 = 5 gives "+5y", k0+k1 = 1 gives "+1", and
        ' the answer is "-x+5y+1".
        r0 = r1 + r2
        Select Case r0
            Case Is < -1
                s10 = r0.ToString & s8
            Case -1
                s10 = "-" & s8
            Case 0
                s10 = ""
            Case 1
                s10 = s8
            Case Is > 1
                s10 = r0.ToString & s8
        End Select
        r5 = r3 + r4
        If r0 = 0 Then
            Select Case r5
                Case Is < -1
                    s11 = r5.ToString & s9
                Case -1
                    s11 = "-" & s9
                Case 0
                    s11 = "0"
                Case 1
                    s11 = s9
                Case Is > 1
                    s11 = r5.ToString & s9
            End Select
        Else
            Select Case r5
                Case Is < -1
                    s11 = r5.ToString & s9
                Case -1
                    s11 = "-" & s9
                Case 0
                    s11 = ""
                Case 1
                    s11 = "+" & s9
                Case Is > 1
                    s11 = "+" & r5.ToString & s9
            End Select
        End If
        mkota0 = s10 & s11
        If mkota0 = "0" Then
            Select Case k0 + k1
                Case Is < 0
                    mkota0 = (k0 + k1).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (k0 + k1).ToString
            End Select
        Else
            Select Case k0 + k1
                Case Is < 0
                    mkota0 = mkota0 + (k0 + k1).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (k0 + k1).ToString
            End Select
        End If
        ' Restores signs for stkota0 after the stripping at the bracket step. s0 leads the
        ' expanded form, so it drops its "+", and any other positive term that had its "+"
        ' stripped gets it back. In the example, "+2x" becomes "2x", "y" becomes "+y" and "6"
        ' becomes "+6", giving "2x-3x+y+4y-5+6".
        If r1 > 0 And s0.IndexOf("+") >= 0 Then s0 = s0.Substring(1)
        If r2 > 0 And s1.IndexOf("+") < 0 Then s1 = "+" & s1
        If r3 > 0 And s2.IndexOf("+") < 0 Then s2 = "+" & s2
        If r4 > 0 And s3.IndexOf("+") < 0 Then s3 = "+" & s3
        If k0 > 0 And s4.IndexOf("+") < 0 Then s4 = "+" & s4
        If k1 > 0 And s5.IndexOf("+") < 0 Then s5 = "+" & s5
        ' Unlike Siki1 to Siki4, the answer goes to stkota1 and stkota2 is emptied.
        stkota2 = ""
        stkota0 = s0 + s1 + s2 + s3 + s4 + s5
        stkota1 = mkota0

    End Sub
    ''' <summary>
    ''' Subtracts one shuffled trinomial from another. stkota0 gets the expression with the minus
    ''' distributed and like terms grouped, stkota1 the answer, and stkota2 is cleared.
    ''' </summary>
    Sub Siki7()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"

        Dim r0, r1, r2, r3, r, r4, k0, k1 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9, s10, s11, s12, s13 As String
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s8 = ""
        s9 = ""
        s10 = ""
        s11 = ""
        s12 = ""
        s13 = ""
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s4 = "x"
                s5 = "y"
            Case 8
                s4 = "a"
                s5 = "b"
            Case 9
                s4 = "x^"
                s5 = "x"
        End Select
        r1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r1 = -1 * r1
        End If
        r2 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r2 = -1 * r2
        End If
        r3 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r3 = -1 * r3
        End If
        r4 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            r4 = -1 * r4
        End If
        k0 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k0 = -1 * k0
        End If
        k1 = rnd.Next(1, 10)
        r = rnd.Next(0, 2)
        If r < 1 Then
            k1 = -1 * k1
        End If
        ' s0 is the signed form used inside the bracket, and s7 is the leading form for the
        ' expanded step: no "+" and no coefficient 1.
        Select Case r1
            Case Is < -1
                s0 = r1.ToString & s4
                s7 = s0
            Case -1
                s0 = "-" & s4
                s7 = s0
            Case 1
                s0 = "+" & s4
                s7 = s4
            Case Is > 1
                s0 = "+" & r1.ToString & s4
                s7 = r1.ToString & s4
        End Select
        Select Case r3
            Case Is < -1
                s1 = r3.ToString & s5
            Case -1
                s1 = "-" & s5
            Case 1
                s1 = "+" & s5
            Case Is > 1
                s1 = "+" & r3.ToString & s5
        End Select
        ' s9 and s11 copy the signed Y term and constant before the shuffle can strip their "+",
        ' so the expanded step keeps the signs.
        s9 = s1
        Select Case k0
            Case Is < 0
                s2 = k0.ToString
            Case 0
                s2 = ""
            Case Is > 0
                s2 = "+" & k0.ToString
        End Select
        s11 = s2
        Select Case rnd.Next(0, 3)
            Case 0
                s0 = s0.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s0 & s1 & s2 & ")"
                    Case 1
                        s6 = "(" & s0 & s2 & s1 & ")"
                End Select
            Case 1
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s1 & s0 & s2 & ")"
                    Case 1
                        s6 = "(" & s1 & s2 & s0 & ")"
                End Select
            Case 2
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s6 = "(" & s2 & s0 & s1 & ")"
                    Case 1
                        s6 = "(" & s2 & s1 & s0 & ")"
                End Select
        End Select
        ' The second bracket reuses s1, s2 and s3. s8, s10 and s12 hold each term with its sign
        ' flipped, as it appears after the leading minus is distributed. For example, r2 = -3
        ' gives "+3x" and k1 = 6 gives "-6".
        Select Case r2
            Case Is < -1
                s1 = r2.ToString & s4
                s8 = "+" & Math.Abs(r2).ToString & s4
            Case -1
                s1 = "-" & s4
                s8 = "+" & s4
            Case 1
                s1 = "+" & s4
                s8 = "-" & s4
            Case Is > 1
                s1 = "+" & r2.ToString & s4
                s8 = "-" & Math.Abs(r2).ToString & s4
        End Select
        Select Case r4
            Case Is < -1
                s3 = r4.ToString & s5
                s10 = "+" & Math.Abs(r4).ToString & s5
            Case -1
                s3 = "-" & s5
                s10 = "+" & s5
            Case 1
                s3 = "+" & s5
                s10 = "-" & s5
            Case Is > 1
                s3 = "+" & r4.ToString & s5
                s10 = "-" & Math.Abs(r4).ToString & s5
        End Select
        Select Case k1
            Case Is < 0
                s2 = k1.ToString
                s12 = "+" & Math.Abs(k1).ToString
            Case 0
                s2 = ""
                s12 = ""
            Case Is > 0
                s2 = "+" & k1.ToString
                s12 = "-" & Math.Abs(k1).ToString
        End Select
        Select Case rnd.Next(0, 3)
            Case 0
                s1 = s1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s1 & s3 & s2 & ")"
                    Case 1
                        s13 = "(" & s1 & s2 & s3 & ")"
                End Select
            Case 1
                s3 = s3.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s3 & s1 & s2 & ")"
                    Case 1
                        s13 = "(" & s3 & s2 & s1 & ")"
                End Select
            Case 2
                s2 = s2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        s13 = "(" & s2 & s1 & s3 & ")"
                    Case 1
                        s13 = "(" & s2 & s3 & s1 & ")"
                End Select
        End Select
        ' The question is the first bracket minus the second, e.g. "(y+2x-5)-(6+4y-3x)".
        monst0 = s6 & "-" & s13
        ' r0 and r1 are reused here: r0 becomes the X difference, and from the next step r1 holds
        ' the Y difference r3-r4. s0 and s1 are likewise rebuilt as answer terms.
        r0 = r1 - r2
        Select Case r0
            Case Is < -1
                s0 = r0.ToString & s4
            Case -1
                s0 = "-" & s4
            Case 0
                s0 = ""
            Case 1
                s0 = s4
            Case Is > 1
                s0 = r0.ToString & s4
        End Select
        r1 = r3 - r4
        If r0 = 0 Then
            Select Case r1
                Case Is < -1
                    s1 = r1.ToString & s5
                Case -1
                    s1 = "-" & s5
                Case 0
                    s1 = "0"
                Case 1
                    s1 = s5
                Case Is > 1
                    s1 = r1.ToString & s5
            End Select
        Else
            Select Case r1
                Case Is < -1
                    s1 = r1.ToString & s5
                Case -1
                    s1 = "-" & s5
                Case 0
                    s1 = ""
                Case 1
                    s1 = "+" & s5
                Case Is > 1
                    s1 = "+" & r1.ToString & s5
            End Select
        End If
        mkota0 = s0 & s1
        ' The constant k0-k1 is attached as in Siki2. With r1=2, r2=-3, r3=1, r4=4, k0=-5, k1=6,
        ' the answer is "5x-3y-11", and stkota0 is "2x+3x+y-4y-5-6".
        If mkota0 = "0" Then
            Select Case k0 - k1
                Case Is < 0
                    mkota0 = (k0 - k1).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (k0 - k1).ToString
            End Select
        Else
            Select Case k0 - k1
                Case Is < 0
                    mkota0 = mkota0 + (k0 - k1).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 + "+" + (k0 - k1).ToString
            End Select
        End If
        stkota2 = ""
        stkota0 = s7 + s8 + s9 + s10 + s11 + s12
        stkota1 = mkota0
    End Sub

    ''' <summary>
    ''' Builds a column problem with two trinomial rows, using an X column, a Y column and a
    ''' constant column of widths 4, 4 and 3. A coin flip chooses addition or subtraction, and the
    ''' padded answer row goes to mkota0. This method does not write stkota0 to stkota2.
    ''' </summary>
    Sub Siki8()
        syoki()
        miti(1) = 4
        miti(10) = 3
        monst(0) = "次の計算をしなさい。"
        Dim r0, r1, r2, r3, r4, r5, r6, r7 As Integer
        Dim s0, s1, s2, s3, s4, s5, s6, s7, s8, s9 As String
        Dim t1, t2, t3 As String
        s0 = ""
        s1 = ""
        s2 = ""
        s3 = ""
        s4 = ""
        s5 = ""
        s6 = ""
        s7 = ""
        s8 = ""
        s9 = ""
        ' s0 is the first variable and s9 the second.
        r0 = rnd.Next(0, 10)
        Select Case r0
            Case 0 To 7
                s0 = "x"
                s9 = "y"
            Case 8
                s0 = "a"
                s9 = "b"
            Case 9
                s0 = "x^"
                s9 = "x"
        End Select
        r1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r1 = -1 * r1
        Else
            r1 = r1
        End If
        Select Case r1
            Case Is < -1
                s1 = r1.ToString & s0
            Case -1
                s1 = "-" & s0
            Case 1
                s1 = s0
            Case Is > 1
                s1 = r1.ToString & s0
        End Select
        r2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r2 = -1 * r2
        Else
            r2 = r2
        End If
        Select Case r2
            Case Is < -1
                s2 = r2.ToString & s9
            Case -1
                s2 = "-" & s9
            Case 1
                s2 = "+" & s9
            Case Is > 1
                s2 = "+" & r2.ToString & s9
        End Select
        r3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            r3 = -1 * r3
        Else
            r3 = r3
        End If
        Select Case r3
            Case Is < -1
                s3 = r3.ToString & s0
            Case -1
                s3 = "-" & s0
            Case 1
                s3 = s0
            Case Is > 1
                s3 = r3.ToString & s0
        End Select
        ' r4 is -9 to 9, so the second row's Y term may be empty. The constants r5 and r6 are -10
        ' to 9 and may also be empty.
        r4 = rnd.Next(1, 20) - 10
        Select Case r4
            Case Is < -1
                s4 = r4.ToString & s9
            Case -1
                s4 = "-" & s9
            Case 0
                s4 = ""
            Case 1
                s4 = "+" & s9
            Case Is > 1
                s4 = "+" & r4.ToString & s9
        End Select
        r5 = rnd.Next(0, 20) - 10
        Select Case r5
            Case Is < 0
                s5 = r5.ToString
            Case 0
                s5 = ""
            Case Is > 0
                s5 = "+" & r5.ToString
        End Select
        r6 = rnd.Next(0, 20) - 10
        Select Case r6
            Case Is < 0
                s6 = r6.ToString
            Case 0
                s6 = ""
            Case Is > 0
                s6 = "+" & r6.ToString
        End Select
        ' The leading X term of each row has no "+", and every column is padded to 4 characters on
        ' the left.
        Select Case s1.Length
            Case 1
                s1 = "   " + s1
            Case 2
                s1 = "  " + s1
            Case 3
                s1 = " " + s1
            Case 4
                s1 = s1
        End Select
        ' Case 0 fills an empty Y term with four spaces, so the constant column still lines up.
        Select Case s2.Length
            Case 0
                s2 = "    "
            Case 1
                s2 = "   " + s2
            Case 2
                s2 = "  " + s2
            Case 3
                s2 = " " + s2
            Case 4
                s2 = s2
        End Select
        ' Constants take 3 characters, and "-10" fits exactly. An empty constant matches no Case
        ' and stays empty.
        Select Case s5.Length
            Case 1
                s5 = "  " + s5
            Case 2
                s5 = " " + s5
            Case 3
                s5 = s5
        End Select
        ' For example, r1=3, r2=-2, r5=7 give "  3x -2y +7".
        t1 = s1 + s2 + s5
        Select Case s3.Length
            Case 1
                s3 = "   " + s3
            Case 2
                s3 = "  " + s3
            Case 3
                s3 = " " + s3
            Case 4
                s3 = s3
        End Select
        Select Case s4.Length
            Case 0
                s4 = "    "
            Case 1
                s4 = "   " + s4
            Case 2
                s4 = "  " + s4
            Case 3
                s4 = " " + s4
            Case 4
                s4 = s4
        End Select
        Select Case s6.Length
            Case 1
                s6 = "  " + s6
            Case 2
                s6 = " " + s6
            Case 3
                s6 = s6
        End Select
        ' For example, r3=-5, r4=0, r6=-4 give " -5x     -4". Because t2 is already built, s6 can
        ' be reused below for the answer's X column.
        t2 = s3 + s4 + s6

        ' The two branches have the same structure, combining the rows by sum ("+)") or difference
        ' ("-)").
        If rnd.Next(0, 2) < 1 Then
            t3 = "+)"
            mkota0 = ""
            r7 = r2 + r4
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s9
                Case -1
                    mkota0 = "-" & s9
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & s9
                Case Is > 1
                    mkota0 = "+" & r7.ToString & s9
            End Select
            Select Case mkota0.Length
                Case 1
                    s7 = "   " + mkota0
                Case 2
                    s7 = "  " & mkota0
                Case 3
                    s7 = " " & mkota0
                Case 4
                    s7 = mkota0
            End Select
            ' A zero Y sum becomes a blank 4-character column instead of an empty string.
            If r2 + r4 = 0 Then s7 = "    "
            r7 = r1 + r3
            ' mkota0 gets the X term prefixed to the Y part, and s6 now holds the X term alone, to
            ' be padded as the answer's X column.
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
                Case -1
                    mkota0 = "-" & s0 & mkota0
                    s6 = "-" & s0
                Case 0
                    ' Both sums are zero here, so the preset strings are always replaced by the
                    ' final checks after the constant is added.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        s6 = "      0"
                    Else
                        ' Only the X sum vanished, so the Y term leads without "+" and the X
                        ' column is blank. The Y sum cannot be zero on this path.
                        mkota0 = ""
                        Select Case r2 + r4
                            Case Is < -1
                                mkota0 = (r2 + r4).ToString & s9
                            Case -1
                                mkota0 = "-" & s9
                            Case 1
                                mkota0 = s9
                            Case Is > 1
                                mkota0 = (r2 + r4).ToString & s9
                        End Select
                        s6 = "    "
                        s7 = ""
                        Select Case r2 + r4
                            Case Is < -1
                                s7 = (r2 + r4).ToString & s9
                            Case -1
                                s7 = "-" & s9
                            Case 1
                                s7 = s9
                            Case Is > 1
                                s7 = (r2 + r4).ToString & s9
                        End Select
                        Select Case s7.Length
                            Case 0
                                s7 = "    "
                            Case 1
                                s7 = "   " & s7
                            Case 2
                                s7 = "  " & s7
                            Case 3
                                s7 = " " & s7
                            Case 4
                                s7 = s7
                        End Select
                        If r2 + r4 = 0 Then s7 = "    "
                    End If
                Case 1
                    mkota0 = s0 & mkota0
                    s6 = s0
                Case Is > 1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
            End Select
            ' Case 0 pads an empty X column to four spaces.
            Select Case s6.Length
                Case 0
                    s6 = "    "
                Case 1
                    s6 = "   " & s6
                Case 2
                    s6 = "  " & s6
                Case 3
                    s6 = " " & s6
                Case 4
                    s6 = s6
            End Select
            mkota0 = s6 + s7
            ' The constant sum ranges from -20 to 18, so its signed form fits the 3-character
            ' column.
            r7 = r5 + r6
            Select Case r7
                Case Is < 0
                    s8 = r7.ToString
                Case 0
                    s8 = ""
                Case Is > 0
                    s8 = "+" & r7.ToString
            End Select
            Select Case s8.Length
                Case 1
                    s8 = "  " & s8
                Case 2
                    s8 = " " & s8
                Case 3
                    s8 = s8
            End Select
            mkota0 = mkota0 + s8
            ' When the X and Y sums are both zero, the row is rewritten to 11 characters (4 + 4 +
            ' 3) so it stays aligned: "0" in the last position, or the padded constant after eight
            ' spaces. In the example, the sums are -2, -2 and 3, giving " -2x -2y +3".
            If r1 + r3 = 0 And r2 + r4 = 0 And r5 + r6 = 0 Then mkota0 = "          0"
            If r1 + r3 = 0 And r2 + r4 = 0 And r5 + r6 <> 0 Then mkota0 = "        " & s8
        Else
            ' Clears the column strings before the subtraction steps refill them.
            s8 = ""
            s6 = ""
            s7 = ""
            t3 = "-)"
            mkota0 = ""
            r7 = r2 - r4
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s9
                Case -1
                    mkota0 = "-" & s9
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & s9
                ' This case only sees values above 1, because Case 1 is tested first.
                Case Is > 0
                    mkota0 = "+" & r7.ToString & s9
            End Select
            Select Case mkota0.Length
                Case 0
                    s7 = "    "
                Case 1
                    s7 = "   " + mkota0
                Case 2
                    s7 = "  " & mkota0
                Case 3
                    s7 = " " & mkota0
                Case 4
                    s7 = mkota0
            End Select
            ' A zero Y difference becomes a blank 4-character column.
            If r2 - r4 = 0 Then s7 = "    "
            r7 = r1 - r3
            Select Case r7
                Case Is < -1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
                Case -1
                    mkota0 = "-" & s0 & mkota0
                    s6 = "-" & s0
                Case 0
                    ' Both differences are zero: mkota0 is left empty and s6 holds a preset value.
                    ' Both are replaced by the final checks below.
                    If mkota0 = "" Then
                        mkota0 = ""
                        s6 = "      0"
                    Else
                        mkota0 = ""
                        Select Case r2 - r4
                            Case Is < -1
                                mkota0 = (r2 - r4).ToString & s9
                            Case -1
                                mkota0 = "-" & s9
                            Case 1
                                mkota0 = s9
                            Case Is > 1
                                mkota0 = (r2 - r4).ToString & s9
                        End Select
                        s6 = "    "
                        s7 = ""
                        Select Case r2 - r4
                            Case Is < -1
                                s7 = (r2 - r4).ToString & s9
                            Case -1
                                s7 = "-" & s9
                            Case 1
                                s7 = s9
                            Case Is > 1
                                s7 = (r2 - r4).ToString & s9
                        End Select
                        Select Case s7.Length
                            Case 0
                                s7 = "    "
                            Case 1
                                s7 = "   " & s7
                            Case 2
                                s7 = "  " & s7
                            Case 3
                                s7 = " " & s7
                            Case 4
                                s7 = s7
                        End Select
                    End If
                Case 1
                    mkota0 = s0 & mkota0
                    s6 = s0
                Case Is > 1
                    mkota0 = r7.ToString & s0 & mkota0
                    s6 = r7.ToString & s0
            End Select
            Select Case s6.Length
                Case 0
                    s6 = "    "
                Case 1
                    s6 = "   " & s6
                Case 2
                    s6 = "  " & s6
                Case 3
                    s6 = " " & s6
                Case 4
                    s6 = s6
            End Select
            mkota0 = s6 + s7
            ' The constant difference ranges from -19 to 19 and is padded to 3 characters.
            r7 = r5 - r6
            Select Case r7
                Case Is < 0
                    s8 = r7.ToString
                Case 0
                    s8 = ""
                Case Is > 0
                    s8 = "+" & r7.ToString
            End Select
            Select Case s8.Length
                Case 1
                    s8 = "  " + s8
                Case 2
                    s8 = " " & s8
                Case 3
                    s8 = s8
            End Select
            mkota0 = mkota0 + s8
            ' As in the addition branch, an answer with no X or Y part is rewritten to the fixed
            ' 11-character layout.
            If r1 - r3 = 0 And r2 - r4 = 0 And r5 - r6 = 0 Then mkota0 = "          0"
            If r1 - r3 = 0 And r2 - r4 = 0 And r5 - r6 <> 0 Then mkota0 = "        " & s8
        End If

        ' Joins the first row, the operator mark and the second row with backslashes, e.g. "  3x
        ' -2y +7\+)\ -5x     -4".
        monst0 = t1 & "\" & t3 & "\" & t2
    End Sub

End Class
