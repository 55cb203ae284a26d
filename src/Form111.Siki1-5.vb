' Generates random exercises on collecting like terms in two letters, and stores the problem, the
' working steps and the answer as strings in public fields for other code to read. Each Siki
' method picks a pair of symbols and draws coefficients from the shared Random. It formats each
' term so that a coefficient of 1 is hidden and every term after the first carries an explicit
' sign, then adds the coefficients to build the answer. Siki1 and Siki2 mix the terms on one line,
' and Siki2 also adds constants. Siki3 and Siki4 add or subtract two bracketed binomials. Siki5
' lays two rows out in columns four characters wide. Every call overwrites the shared result
' fields, so a caller must read them before the next call.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Created with the form. Every choice of symbols, coefficients and operator draws from it.
    ''' </summary>
    Private rnd As New Random()

    ''' <summary>
    ''' Both arrays hold indices 0 to 20. Each Siki method writes the instruction text to
    ''' monst(0) and a number to miti(1): 1 for the four inline kinds, 4 for the column kind in
    ''' Siki5.
    ''' </summary>
    Public monst(20) As String
    Public miti(20) As Integer

    ''' <summary>
    ''' Problem expression from the last Siki call, for example 3x+2y-5x+4y. Siki5 instead stores
    ''' three parts joined by backslashes: the first row, the marker +) or -), and the second row.
    ''' </summary>
    Public monst0 As String
    ''' <summary>
    ''' Simplified answer from the last Siki call. In Siki5 it is the answer row padded to the same
    ''' four-character columns as the problem rows, not an inline expression.
    ''' </summary>
    Public mkota0 As String

    ''' <summary>
    ''' First working step, written by Siki1 to Siki4 only. Siki1 and Siki2 store the terms
    ''' reordered so that like terms sit together. Siki3 and Siki4 store the expression with the
    ''' brackets removed.
    ''' </summary>
    Public stkota0 As String
    ''' <summary>
    ''' Second working step, written by Siki1 to Siki4 only. Siki1 and Siki2 store the coefficients
    ''' as bracketed sums, such as (3-5)x+(2+4)y. Siki3 and Siki4 store the like terms side by side.
    ''' </summary>
    Public stkota1 As String
    ''' <summary>
    ''' Final working step; each of Siki1 to Siki4 sets it to the same text as mkota0.
    ''' </summary>
    Public stkota2 As String

    ''' <summary>
    ''' Every Siki method calls this first. The body has no statements, so the call changes no
    ''' field.
    ''' </summary>
    Sub syoki()

    End Sub

    ''' <summary>
    ''' Builds a mixed four-term problem. Example with x and y and coefficients a1=3, a2=-5, a3=2,
    ''' a4=4: monst0 is 3x+2y-5x+4y, stkota0 is 3x-5x+2y+4y, stkota1 is (3-5)x+(2+4)y, and the
    ''' answer is -2x+6y.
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
        ' The starting value is always replaced, because a2 is never zero and each Select case
        ' below covers the values from -9 to -1 and from 1 to 9.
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


        ' rnd.Next(0, 10) returns 0 to 9, so x and y are chosen eight times in ten, and a and b or
        ' x^ and x are each chosen one time in ten. tkota6 holds the first symbol and ckota2 the
        ' second.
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

        ' Each coefficient is drawn from 1 to 9 and made negative half the time, so it is never
        ' zero. The Select blocks below therefore need no case for 0.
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


        ' The first term gets no leading plus. A coefficient of 1 shows only the symbol, and -1
        ' shows just a minus, so -1 with x gives -x.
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

        ' The raw coefficient with no symbol, used inside the brackets of stkota1.
        ckota3 = a1.ToString

        ' Terms after the first need an explicit sign so they can be joined straight on: 1 gives
        ' +x and 4 gives +4x.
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

        ' The signed coefficient placed after a1 inside the first bracket of stkota1, for example
        ' +5 or -5.
        If a2 < 0 Then
            ckota6 = a2.ToString
        Else
            ckota6 = "+" + a2.ToString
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

        If a4 < 0 Then
            ckota5 = a4.ToString
        Else
            ckota5 = "+" + a4.ToString
        End If

        ' The problem interleaves the symbols (first, second, first, second), so the learner has
        ' to regroup them. stkota0 puts the like terms next to each other.
        monst0 = tkota1 + tkota3 + tkota2 + tkota4
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4
        stkota1 = "(" + ckota3 + ckota6 + ")" + tkota6 + "+(" + ckota4 + ckota5 + ")" + ckota2

        ' The sum ranges from -18 to 18. A zero sum removes the first-symbol term from the answer
        ' altogether, leaving ckota1 empty.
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


        ' When the first term has vanished, the second-symbol term leads, so it takes no plus
        ' sign. If both sums are zero, the answer is 0. For example, a1=2, a2=-2, a3=3, a4=-3
        ' gives "" + "0" = 0.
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
                    ' A zero second sum after a nonzero first one adds nothing, so an answer such
                    ' as 5x ends there.
                    tkota5 = ""
                Case 1
                    tkota5 = "+" + ckota2
                Case Is > 1
                    tkota5 = "+" + a6.ToString + ckota2
            End Select
        End If


        ' Example: a5=-2 and a6=6 give -2x followed by +6y, which is -2x+6y.
        mkota0 = ckota1 + tkota5


        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Like Siki1, but it adds two constants. Example: a1=4, a2=-1, a3=-3, a4=3, a5=7, a6=-2 gives
    ''' monst0 4x-3y+7-x+3y-2, stkota1 (4-1)x+(-3+3)y+5 and the answer 3x+5.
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
        ' Constants come from -10 to 9 and can be zero. -10 falls under Case Is < 0 below, so it
        ' still prints as -10.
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

        ' A zero constant disappears from the text. A positive constant gets a plus because it
        ' never leads the expression.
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


        ' The two constants sum to between -20 and 18, so the cases shown cover every possible
        ' value.
        Select Case a5 + a6
            Case Is < 0
                ckota5 = (a5 + a6).ToString
            Case 0
                ckota5 = ""
            Case 1 To 18
                ckota5 = "+" + (a5 + a6).ToString

        End Select

        ' The first constant is placed between the two groups of letter terms, and the second goes
        ' at the end.
        monst0 = tkota1 + tkota3 + tkota5 + tkota2 + tkota4 + tkota6
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4 + tkota5 + tkota6
        stkota1 = "(" + ckota7 + ckota8 + ")" + ckota1 + "+(" + ckota9 + ckota10 + ")" + ckota2 + ckota5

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
        ' As in Siki1, a zero first-symbol sum makes the second-symbol term lead, and it becomes
        ' "0" when that sum is also zero.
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

        ' mkota0 is exactly "0" only when both letter sums are zero. The constant sum then
        ' replaces it, so 0 is kept only when all three sums are zero.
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
            ' Otherwise the constant sum is appended with its sign, and a zero constant sum leaves
            ' the letter terms as they are.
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
    ''' Adds two bracketed binomials. Example: a1=2, a2=-3, a3=-1, a4=5 gives monst0
    ''' (2x-3y)+(-x+5y), stkota0 2x-3y-x+5y, stkota1 2x-x-3y+5y and the answer x+2y.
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

        ' tkota1 holds the first symbol and ckota2 the second. The draw works as in Siki1.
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
        ' The ckota strings keep copies of the four terms in the form they take once the brackets
        ' are gone.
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

        ' The third term leads its own bracket, so tkota4 has no plus. ckota1 adds one when the
        ' coefficient is positive, because after the brackets are removed the term follows others:
        ' 2 gives 2x in the problem but +2x in the steps.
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

        ' The plus between the brackets is written here, which is why the third term itself
        ' carries no sign.
        monst0 = "(" + tkota2 + tkota3 + ")+(" + tkota4 + tkota5 + ")"

        ' stkota0 keeps the original order with the brackets dropped. stkota1 swaps the middle two
        ' terms so that the like terms are adjacent.
        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' Sums range from -18 to 18. An empty mkota0 after this Select is the only signal used
        ' below that the first-symbol term cancelled.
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
        ' The second-symbol term takes no plus when it leads, and both sums at zero give 0.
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
    ''' Subtracts one bracketed binomial from another. Example: a1=3, a2=2, a3=-4, a4=1 gives monst0
    ''' (3x+2y)-(-4x+y), stkota0 3x+2y+4x-y, stkota1 3x+4x+2y-y and the answer 7x+y.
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

        ' ckota1 is the third term with its sign flipped, as the minus before the bracket
        ' requires. Math.Abs drops the original sign so the new one can be written explicitly: -4
        ' gives +4x, and 1 gives -x.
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

        ' The fourth term is flipped the same way into ckota3, so 1 gives +y in the problem and -y
        ' in the steps.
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


        monst0 = "(" + tkota2 + tkota3 + ")-(" + tkota4 + tkota5 + ")"

        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' Subtraction gives coefficient differences from -18 to 18. The zero and leading-term
        ' handling matches Siki3.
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
    ''' Builds a column problem in which two rows are added or subtracted term by term. Each term is
    ''' right-aligned in a four-character field. It writes monst0, mkota0, monst(0) and miti(1)
    ''' only, leaving stkota0 to stkota2 as the previous call left them.
    ''' </summary>
    Public Sub Siki5()
        syoki()

        ' Marks this problem as the column kind (4) rather than the inline kind (1) that Siki1 to
        ' Siki4 set.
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

        ' guneg1 and guneg2 hold the two padded rows, and guneg3 holds the operator marker.
        Dim guneg1, guneg2, guneg3 As String

        ' Here tkota1 holds the first symbol and ckota5 the second.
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

        ' rnd.Next(1, 20) - 10 gives -9 to 9, including zero. A zero leaves tkota5 empty, so the
        ' second row may hold only its first-symbol term.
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


        ' Leading spaces right-align each term to four characters, so the first-symbol terms of
        ' both rows share a column. An empty string matches no case and stays empty, and a string
        ' longer than four is left unchanged.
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
        ' Example: 3x and -2y pad to "  3x" and " -2y", so the first row is "  3x -2y".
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



        ' Half the time the rows are added and half the time subtracted. The two branches differ
        ' only in using sums or differences of the coefficients.
        If rnd.Next(0, 2) < 1 Then
            guneg3 = "+)"
            mkota0 = ""
            ' The second-symbol part of the answer is built first, with an explicit sign so that
            ' it can follow the first-symbol part.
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

            ' ckota2 is the padded second column of the answer. It stays empty when the sum is
            ' zero.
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

            ' ckota1 takes the first column of the answer. The inline mkota0 built alongside it is
            ' replaced at the end of the branch.
            a5 = a1 + a3
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1
                Case -1
                    mkota0 = "-" + tkota1 + mkota0
                    ckota1 = "-" + tkota1
                Case 0

                    ' When both sums are zero, the answer is a single 0 preceded by six spaces. At
                    ' seven characters it matches no padding case below, so it is kept as written.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        ckota1 = "      0"

                    Else
                        ' Only the second-symbol term survives here. It is rebuilt without its
                        ' leading plus, and ckota1 becomes four spaces so that the term stays in
                        ' the second column: a2+a4=3 gives "    " followed by "  3y".
                        mkota0 = ""

                        Select Case a2 + a4
                            Case Is < -1
                                mkota0 = (a2 + a4).ToString + ckota5
                            Case -1
                                mkota0 = "-" + ckota5
                            ' In this branch mkota0 was not empty, so a2+a4 cannot be zero and
                            ' this case never runs.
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

            ' Pads the first column to four characters. The four-space and seven-character values
            ' set above pass through unchanged.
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

            ' The answer becomes the two padded columns joined. Example: a1=3, a3=5, a2=-2, a4=0
            ' gives "  8x" and " -2y", which is "  8x -2y".
            mkota0 = ckota1 + ckota2


        Else
            ' Clears both answer columns so this branch starts from the same empty state as the
            ' addition branch.
            ckota1 = ""
            ckota2 = ""
            guneg3 = "-)"

            mkota0 = ""
            ' The subtraction branch works the same way but uses a2-a4 and a1-a3, each ranging
            ' from -18 to 18.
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
                    ' Example: a1=a3=4 and a2=a4=3 make both differences zero, so the answer is "
                    ' 0".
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
                            ' mkota0 was not empty, so a2-a4 is not zero here and this case never
                            ' runs.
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

            ' Example: a1=3, a3=5, a2=2, a4=-1 gives -2x and +3y, padded to "  -2x" and " +3y",
            ' which is "  -2x +3y".
            mkota0 = ckota1 + ckota2


        End If

        ' Backslashes separate the first row, the operator marker and the second row, so the
        ' reader of monst0 can split them into three lines.
        monst0 = guneg1 + "\" + guneg3 + "\" + guneg2


    End Sub


End Class
