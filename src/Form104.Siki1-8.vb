' Generates random drill problems on linear expressions in one or two letters. Each SikiN method
' draws signed single-digit coefficients from the shared rnd. It writes the problem text to monst0
' and the simplified answer to mkota0. All but Siki5 and Siki8 also write working lines to
' stkota0, stkota1 and stkota2. Siki1 and Siki2 mix like terms in a flat expression, Siki3, Siki4,
' Siki6 and Siki7 add or subtract bracketed groups, and Siki5 and Siki8 lay out two fixed-width
' rows for column-style addition or subtraction, joined by backslashes. Every method first calls
' syoki and sets monst(0) and miti. Callers read the public fields after a call, and the next call
' of any SikiN overwrites them.
Partial Public Class Form104
    Inherits Form

    ''' <summary>
    ''' One generator is shared by every SikiN method, so consecutive calls draw from one sequence.
    ''' Throughout, rnd.Next(1, 10) yields 1 to 9, and rnd.Next(0, 2) &lt; 1 flips the sign half the
    ''' time, so coefficients drawn this way lie in -9..-1 or 1..9 and are never 0.
    ''' </summary>
    Dim rnd As New System.Random()
    ''' <summary>
    ''' VB array bounds are inclusive, so this array holds indices 0 to 20. The generators here
    ''' write only index 0, the instruction text.
    ''' </summary>
    Public monst(20) As String
    ''' <summary>
    ''' Indices 0 to 20. Siki1 to Siki4, Siki6 and Siki7 set miti(1) to 1, and Siki5 and Siki8 set
    ''' it to 4. Siki6 and Siki7 also set miti(10) to 2.
    ''' </summary>
    Public miti(20) As Integer
    ''' <summary>
    ''' Holds the problem expression from the last SikiN call. For the column layouts of Siki5 and
    ''' Siki8, its rows are separated by backslash characters.
    ''' </summary>
    Public monst0 As String
    ''' <summary>
    ''' Holds the simplified answer from the last call. In Siki5 and Siki8 it is padded with spaces
    ''' so it lines up under the problem rows.
    ''' </summary>
    Public mkota0 As String
    ''' <summary>
    ''' Siki1 and Siki2 put the like terms side by side here. Siki3, Siki4, Siki6 and Siki7 put the
    ''' expression with its brackets removed.
    ''' </summary>
    Public stkota0 As String
    ''' <summary>
    ''' Holds the factored coefficient form in Siki1 and Siki2, the like-terms-together line in
    ''' Siki3 and Siki4, and the answer itself in Siki6 and Siki7.
    ''' </summary>
    Public stkota1 As String
    ''' <summary>
    ''' Copies mkota0 in Siki1 to Siki4. Siki6 and Siki7 set it to an empty string.
    ''' </summary>
    Public stkota2 As String
    Sub syoki()

    End Sub

    ''' <summary>
    ''' Builds a four-term expression, two terms in each of two letters, and the steps that collect
    ''' like terms. The problem interleaves the letters, and the answer combines each letter's
    ''' coefficients.
    ''' </summary>
    Public Sub Siki1()   '式の生成
        syoki()

        miti(1) = 1
        ' Sets the instruction shown with the problem; it asks the learner to carry out the
        ' following calculation.
        monst(0) = "次の計算をしなさい。"

        Dim a1 As Integer
        Dim a2 As Integer
        Dim a3 As Integer
        Dim a4 As Integer
        Dim a5 As Integer
        Dim a6 As Integer

        Dim tkota1 As String = ""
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


        ' Picks the two letters. Values 0 to 7 (eight chances in ten) give x and y, 8 gives a and
        ' b, and 9 pairs x^ with a plain x. tkota6 receives the first letter and ckota2 the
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

        ' Draws four coefficients, each 1 to 9 in size with a random sign. a1 and a2 belong to the
        ' first letter, a3 and a4 to the second.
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


        ' Formats the opening term. A coefficient of 1 or -1 drops its digit, giving x or -x. No
        ' plus sign is written because this term starts the expression. a1 cannot be 0, so the
        ' Select has no Case 0.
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

        ' Keeps the raw signed coefficient, for example -3, for the factored working line.
        ckota3 = a1.ToString

        ' Later terms carry an explicit + when positive, so they can be concatenated directly. For
        ' example, a2 = 1 gives +x and a2 = 6 gives +6x.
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

        ' Gives the second coefficient of a pair its sign, so the factored bracket reads like
        ' (3-5) or (3+5).
        If a2 < 0 Then
            ckota6 = a2.ToString
        Else
            ckota6 = "+" + a2.ToString
        End If


        ' Second-letter terms use ckota2 and always carry a sign, because neither one opens the
        ' problem.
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

        ' The problem orders the terms first letter, second letter, first letter, second letter,
        ' while stkota0 puts each letter's terms together. With a1=3, a2=-5, a3=-1, a4=4 and the
        ' letters x and y, these give 3x-y-5x+4y and 3x-5x-y+4y.
        monst0 = tkota1 + tkota3 + tkota2 + tkota4
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4
        ' Factored working line, one bracket of summed coefficients per letter. The example above
        ' gives (3-5)x+(-1+4)y.
        stkota1 = "(" + ckota3 + ckota6 + ")" + tkota6 + "+(" + ckota4 + ckota5 + ")" + ckota2

        ' The first-letter sum ranges from -18 to 18. A sum of 0 leaves ckota1 empty, so that term
        ' disappears from the answer.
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


        ' When the first term vanished, the second-letter term leads the answer, so it gets no
        ' plus sign, and if both sums are 0 the answer becomes the single character 0. Otherwise a
        ' zero second sum simply drops its term. In the example, a5=-2 and a6=3 give -2x+3y.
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


        ' The final working line is identical to the answer.
        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Follows the same pattern as Siki1 with two constant terms added. The answer can end in a
    ''' constant or reduce to one.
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

        ' Here ckota1 and ckota2 hold the two letters, whereas Siki1 keeps the first letter in
        ' tkota6.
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
        ' Constants come from -10 to 9, because rnd.Next(0, 20) returns 0 to 19. Unlike the
        ' coefficients they can be 0, and a zero constant is written as empty text.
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

        ' Formats each constant. A negative value carries its own minus, zero disappears and a
        ' positive value gets a plus. -10 falls under Case Is < 0.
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


        ' The combined constant for the factored line ranges from -20 to 18 and is formatted the
        ' same way.
        Select Case a5 + a6
            Case Is < 0
                ckota5 = (a5 + a6).ToString
            Case 0
                ckota5 = ""
            Case 1 To 18
                ckota5 = "+" + (a5 + a6).ToString

        End Select

        ' The problem orders the terms first letter, second letter, constant, first letter, second
        ' letter, constant. stkota0 puts terms of the same kind side by side, and stkota1 appends
        ' the summed constant after the two factored groups.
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
        ' Uses the same leading-term rule as Siki1. If the first-letter sum is 0, the
        ' second-letter term is unsigned, and two zero sums produce the text 0.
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

        ' If both letter sums are 0, the variable part is the text 0. It is then replaced outright
        ' by the constant sum, written without a plus even when positive. Otherwise a non-zero
        ' constant is appended with its sign. For example, a1=2, a2=-2, a3=1, a4=-1, a5=4, a6=-7
        ' give 0 first and then -3.
        mkota0 = ckota3 + ckota4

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

        ' The final working line equals the answer.
        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Builds the sum of two bracketed two-term groups, (px+qy)+(rx+sy), with steps that remove the
    ''' brackets and then regroup like terms.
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

        ' a1 opens the first bracket, so it is written without a plus sign. ckota4 keeps a copy
        ' for the working lines.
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

        ' a2 sits inside the first bracket after a1, so it always carries a sign. ckota5 keeps a
        ' copy for the working lines.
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

        ' a3 opens the second bracket, so tkota4 has no plus sign, but once the brackets are
        ' dropped the term sits mid-expression. ckota1 is the same term with a plus added when
        ' positive. For example, a3=3 gives 3x inside the bracket and +3x outside.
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

        ' The problem joins the two brackets with a plus sign.
        monst0 = "(" + tkota2 + tkota3 + ")+(" + tkota4 + tkota5 + ")"

        ' stkota0 copies the terms in their original order without brackets, and stkota1 moves the
        ' two first-letter terms together. With a1=-1, a2=4, a3=3, a4=-6, the three strings read
        ' (-x+4y)+(3x-6y), -x+4y+3x-6y and -x+3x+4y-6y.
        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' First-letter sum. A result of 0 leaves mkota0 empty, and the next step reads that empty
        ' text as the signal that the second-letter term leads.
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
        ' An empty mkota0 means the second term starts the answer, so it gets no plus sign, and a
        ' zero sum there gives the answer 0. Otherwise the second term is appended with its sign.
        ' The example above ends as 2x-2y.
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
    ''' Works like Siki3 but subtracts the second bracket, (px+qy)-(rx+sy). The second bracket's
    ''' terms change sign in the working lines, and the answer uses differences.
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

        ' tkota4 is the term as shown inside the bracket. ckota1 is its negation, used once the
        ' bracket is removed along with its minus sign. For example, a3=4 gives 4x and -4x, and
        ' a3=-1 gives -x and +x.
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

        ' Negates the second-letter term the same way. For example, a4=-2 gives -2y in the bracket
        ' and +2y after removal.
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


        ' The problem joins the two brackets with a minus sign.
        monst0 = "(" + tkota2 + tkota3 + ")-(" + tkota4 + tkota5 + ")"

        ' Both working lines use the negated second-bracket terms, so they already show the
        ' expansion.
        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' The answer sums are a1-a3 and a2-a4, each from -18 to 18. The same empty-means-leading
        ' rule as Siki3 decides the signs and when the answer is 0.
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
    ''' Sets up a column-style problem of two rows with two terms each. Every term is right-aligned
    ''' to four characters so like terms line up. An operator of +) or -) is chosen at random, and
    ''' the answer row is padded the same way. Among the result fields, only monst0 and mkota0 are
    ''' written here.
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

        Dim guneg1, guneg2, guneg3 As String

        ' tkota1 receives the first letter and ckota5 the second.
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

        ' Row one's first term has no plus sign, because it begins the row.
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

        ' Row two's first term is likewise unsigned when positive, because it begins its row.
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

        ' rnd.Next(1, 20) - 10 gives -9 to 9, so this second-letter coefficient can be 0. A zero
        ' value leaves tkota5 empty.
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


        ' Right-aligns a term to width four by prefixing 4 minus its length spaces. For example,
        ' -3x becomes one space then -3x, and x becomes three spaces then x. The longest
        ' first-letter term, -9x^, is exactly four characters and passes unchanged.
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
        ' Row one as two four-character columns; for example, a1=-3 and a2=5 with x and y give "
        ' -3x +5y".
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



        ' Half the time the rows are added; otherwise the second row is subtracted from the first.
        If rnd.Next(0, 2) < 1 Then
            guneg3 = "+)"
            mkota0 = ""
            ' Handles the second-letter column first. Its sum is formatted with a sign and
            ' right-aligned into ckota2. A zero sum leaves mkota0 empty, which matches no padding
            ' case, so ckota2 stays empty.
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

            ' Handles the first-letter column. ckota1 gets this term alone, while mkota0 briefly
            ' holds the unpadded answer; the padded version replaces it at the end of the branch.
            a5 = a1 + a3
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1
                Case -1
                    mkota0 = "-" + tkota1 + mkota0
                    ckota1 = "-" + tkota1
                Case 0

                    ' When both sums are 0, the answer is 0. ckota1 gets a pre-padded 0 that no
                    ' padding case below alters.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        ckota1 = "      0"

                    Else
                        ' When only the first column vanished, that column becomes four blanks.
                        ' The second-letter term is rebuilt without its plus sign, because it now
                        ' leads the answer, and is then right-aligned. The inner Case 0 does not
                        ' occur here, since a non-empty mkota0 means the second sum is non-zero.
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

            ' Right-aligns the first column. The pre-padded 0 and the four blanks pass through
            ' unchanged.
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

            ' Builds the padded answer. For example, a1=-3, a3=5, a2=5, a4=-7 give the columns "
            ' 2x" and " -2y".
            mkota0 = ckota1 + ckota2


        Else
            ' The subtraction branch mirrors the addition branch using a2-a4 and a1-a3. ckota1 and
            ' ckota2 are cleared first so the column texts start empty.
            ckota1 = ""
            ckota2 = ""
            guneg3 = "-)"

            mkota0 = ""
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

        ' Joins row one, the operator row and row two with backslashes. The answer row is held
        ' separately in mkota0.
        monst0 = guneg1 + "\" + guneg3 + "\" + guneg2


    End Sub

    ''' <summary>
    ''' Builds the sum of two three-term brackets. Each bracket holds a first-letter term, a
    ''' second-letter term and a constant in random order. The bracket-free expansion goes to
    ''' stkota0, and the simplified answer goes to both mkota0 and stkota1.
    ''' </summary>
    Public Sub Siki6()
        Call syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim seki1 As Integer
        Dim seki2 As Integer
        Dim seki3 As Integer
        Dim seki4 As Integer
        Dim seki5 As Integer
        Dim seki6 As Integer
        Dim seki7 As Integer
        Dim seki8 As Integer
        Dim mpor1$ = ""
        Dim mpor2$ = ""
        Dim multi7$ = 22
        Dim mmti1$ = ""
        Dim mpor1X$ = ""
        Dim mmti1X$ = ""
        Dim mpor2X$ = ""
        Dim mmti2X$ = ""
        Dim enz1$ = ""
        Dim enz2$ = ""
        Dim enz5$ = ""
        Dim enz6$ = ""
        Dim mx As Integer
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        ' seki1, seki3 and seki7 fill the first bracket (first letter, second letter, constant),
        ' and seki2, seki4 and seki8 fill the second. All six are 1 to 9 with a random sign, so
        ' neither constant vanishes.
        seki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki1 = -1 * seki1
        End If
        seki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki2 = -1 * seki2
        End If
        seki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki3 = -1 * seki3
        End If
        seki4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki4 = -1 * seki4
        End If
        seki7 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki7 = -1 * seki7
        End If
        seki8 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki8 = -1 * seki8
        End If
        ' Every term is first formatted with an explicit sign, as if it did not lead its bracket.
        Select Case seki1
            Case Is < -1
                mpor1 = seki1.ToString & mpor1X
            Case -1
                mpor1 = "-" & mpor1X
            Case 1
                mpor1 = "+" & mpor1X
            Case Is > 1
                mpor1 = "+" & seki1.ToString & mpor1X
        End Select
        Select Case seki3
            Case Is < -1
                mpor2 = seki3.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & seki3.ToString & mpor2X
        End Select
        Select Case seki7
            Case Is < 0
                enz5 = seki7.ToString
            Case 0
                enz5 = ""
            Case Is > 0
                enz5 = "+" & seki7.ToString
        End Select
        ' Chooses which term opens the first bracket and strips its plus sign with Replace, then
        ' randomly orders the other two. For example, choice 2 with seki7=5, seki1=3 and seki3=-2
        ' gives (5+3x-2y) or (5-2y+3x). Replace removes every plus, but each term holds at most
        ' one.
        Select Case rnd.Next(0, 3)
            Case 0
                mpor1 = mpor1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor1 & mpor2 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor1 & enz5 & mpor2 & ")"
                End Select
            Case 1
                mpor2 = mpor2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor2 & mpor1 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor2 & enz5 & mpor1 & ")"
                End Select
            Case 2
                enz5 = enz5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & enz5 & mpor1 & mpor2 & ")"
                    Case 1
                        enz1 = "(" & enz5 & mpor2 & mpor1 & ")"
                End Select
        End Select
        Select Case seki2
            Case Is < -1
                multi7 = seki2.ToString & mpor1X
            Case -1
                multi7 = "-" & mpor1X
            Case 1
                multi7 = "+" & mpor1X
            Case Is > 1
                multi7 = "+" & seki2.ToString & mpor1X
        End Select
        Select Case seki4
            Case Is < -1
                mmti1 = seki4.ToString & mpor2X
            Case -1
                mmti1 = "-" & mpor2X
            Case 1
                mmti1 = "+" & mpor2X
            Case Is > 1
                mmti1 = "+" & seki4.ToString & mpor2X
        End Select
        Select Case seki8
            Case Is < 0
                enz6 = seki8.ToString
            Case 0
                enz6 = ""
            Case Is > 0
                enz6 = "+" & seki8.ToString
        End Select
        ' Applies the same random choice of leading term and ordering to the second bracket.
        Select Case rnd.Next(0, 3)
            Case 0
                multi7 = multi7.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & multi7 & mmti1 & enz6 & ")"
                    Case 1
                        enz2 = "(" & multi7 & enz6 & mmti1 & ")"
                End Select
            Case 1
                mmti1 = mmti1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & mmti1 & multi7 & enz6 & ")"
                    Case 1
                        enz2 = "(" & mmti1 & enz6 & multi7 & ")"
                End Select
            Case 2
                enz6 = enz6.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & enz6 & multi7 & mmti1 & ")"
                    Case 1
                        enz2 = "(" & enz6 & mmti1 & multi7 & ")"
                End Select
        End Select
        ' The problem joins the two brackets with a plus sign.
        monst0 = enz1 & "+" & enz2
        ' Sums the coefficients for the answer. The leading-term and zero rules match Siki2, and
        ' the summed constant seki7+seki8 either replaces a bare 0 or is appended with its sign.
        seki5 = seki1 + seki2
        Select Case seki5
            Case Is < -1
                mmti1X = seki5.ToString & mpor1X
            Case -1
                mmti1X = "-" & mpor1X
            Case 0
                mmti1X = ""
            Case 1
                mmti1X = mpor1X
            Case Is > 1
                mmti1X = seki5.ToString & mpor1X
        End Select
        seki6 = seki3 + seki4
        If seki5 = 0 Then
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = "0"
                Case 1
                    mmti2X = mpor2X
                Case Is > 1
                    mmti2X = seki6.ToString & mpor2X
            End Select
        Else
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = ""
                Case 1
                    mmti2X = "+" & mpor2X
                Case Is > 1
                    mmti2X = "+" & seki6.ToString & mpor2X
            End Select
        End If
        mkota0 = mmti1X & mmti2X
        ' For example, seki1=2, seki2=-2, seki3=1, seki4=3, seki7=5, seki8=-1 make the letter part
        ' 4y, and the constant 4 is appended to give 4y+4.
        If mkota0 = "0" Then
            Select Case seki7 + seki8
                Case Is < 0
                    mkota0 = (seki7 + seki8).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (seki7 + seki8).ToString
            End Select
        Else
            Select Case seki7 + seki8
                Case Is < 0
                    mkota0 = mkota0 & (seki7 + seki8).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (seki7 + seki8).ToString
            End Select
        End If
        ' The Replace calls above may have stripped plus signs from whichever terms led their
        ' brackets. These checks restore + on positive terms that lost it, and remove it from
        ' mpor1 because mpor1 opens stkota0. For example, seki1=3 left as +3x becomes 3x, and
        ' seki2=4 stripped to 4x becomes +4x.
        If seki1 > 0 And mpor1.IndexOf("+") >= 0 Then
            mpor1 = mpor1.Substring(1)
        End If
        If seki2 > 0 And multi7.IndexOf("+") < 0 Then
            multi7 = "+" & multi7
        End If
        If seki3 > 0 And mpor2.IndexOf("+") < 0 Then
            mpor2 = "+" & mpor2
        End If
        If seki4 > 0 And mmti1.IndexOf("+") < 0 Then
            mmti1 = "+" & mmti1
        End If
        If seki7 > 0 And enz5.IndexOf("+") < 0 Then
            enz5 = "+" & enz5
        End If
        If seki8 > 0 And enz6.IndexOf("+") < 0 Then
            enz6 = "+" & enz6
        End If
        ' stkota0 lists the terms in a fixed order rather than the problem's order: both
        ' first-letter terms, then both second-letter terms, then both constants.
        stkota2 = ""
        stkota0 = mpor1 & multi7 & mpor2 & mmti1 & enz5 & enz6
        stkota1 = mkota0
    End Sub
    ''' <summary>
    ''' Subtraction version of Siki6, (first bracket)-(second bracket). The second bracket's terms
    ''' are negated for the expansion, and the answer uses differences.
    ''' </summary>
    Public Sub Siki7()
        Call syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim seki1 As Integer
        Dim seki2 As Integer
        Dim seki3 As Integer
        Dim seki4 As Integer
        Dim seki5 As Integer
        Dim seki6 As Integer
        Dim seki7 As Integer
        Dim seki8 As Integer
        Dim mpor1$ = ""
        Dim mpor2$ = ""
        Dim multi7$ = ""
        Dim mmti1$ = ""
        Dim mpor1X$ = ""
        Dim mmti1X$ = ""
        Dim mpor2X$ = ""
        Dim mmti2X$ = ""
        Dim enz1$ = ""
        Dim enz2$ = ""
        Dim enz5$ = ""
        Dim enz6$ = ""
        Dim mpor12z$ = ""
        Dim multi72z$ = ""
        Dim mpor22z$ = ""
        Dim mmti12z$ = ""
        Dim enz52z$ = ""
        Dim enz62z$ = ""
        Dim mx As Integer
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        seki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki1 = -1 * seki1
        End If
        seki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki2 = -1 * seki2
        End If
        seki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki3 = -1 * seki3
        End If
        seki4 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki4 = -1 * seki4
        End If
        seki7 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki7 = -1 * seki7
        End If
        seki8 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            seki8 = -1 * seki8
        End If
        ' mpor12z keeps the first bracket's first-letter term without a plus sign, because it
        ' opens stkota0. It is recorded before any Replace below, so it does not depend on the
        ' random ordering.
        Select Case seki1
            Case Is < -1
                mpor1 = seki1.ToString & mpor1X
                mpor12z = mpor1
            Case -1
                mpor1 = "-" & mpor1X
                mpor12z = mpor1
            Case 1
                mpor1 = "+" & mpor1X
                mpor12z = mpor1X
            Case Is > 1
                mpor1 = "+" & seki1.ToString & mpor1X
                mpor12z = seki1.ToString & mpor1X
        End Select
        Select Case seki3
            Case Is < -1
                mpor2 = seki3.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & seki3.ToString & mpor2X
        End Select
        ' mpor22z and enz52z are copied before the Replace calls, so they keep their plus signs
        ' whichever term leads the bracket.
        mpor22z = mpor2
        Select Case seki7
            Case Is < 0
                enz5 = seki7.ToString
            Case 0
                enz5 = ""
            Case Is > 0
                enz5 = "+" & seki7.ToString
        End Select
        enz52z = enz5
        Select Case rnd.Next(0, 3)
            Case 0
                mpor1 = mpor1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor1 & mpor2 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor1 & enz5 & mpor2 & ")"
                End Select
            Case 1
                mpor2 = mpor2.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & mpor2 & mpor1 & enz5 & ")"
                    Case 1
                        enz1 = "(" & mpor2 & enz5 & mpor1 & ")"
                End Select
            Case 2
                enz5 = enz5.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz1 = "(" & enz5 & mpor1 & mpor2 & ")"
                    Case 1
                        enz1 = "(" & enz5 & mpor2 & mpor1 & ")"
                End Select
        End Select
        ' multi72z, mmti12z and enz62z are the negated second-bracket terms used in the expansion.
        ' For example, seki2=-3 gives -3x in the bracket and +3x after removal, and seki8=6 gives
        ' +6 and -6.
        Select Case seki2
            Case Is < -1
                multi7 = seki2.ToString & mpor1X
                multi72z = "+" & Math.Abs(seki2).ToString & mpor1X
            Case -1
                multi7 = "-" & mpor1X
                multi72z = "+" & mpor1X
            Case 1
                multi7 = "+" & mpor1X
                multi72z = "-" & mpor1X
            Case Is > 1
                multi7 = "+" & seki2.ToString & mpor1X
                multi72z = "-" & Math.Abs(seki2).ToString & mpor1X
        End Select
        Select Case seki4
            Case Is < -1
                mmti1 = seki4.ToString & mpor2X
                mmti12z = "+" & Math.Abs(seki4).ToString & mpor2X
            Case -1
                mmti1 = "-" & mpor2X
                mmti12z = "+" & mpor2X
            Case 1
                mmti1 = "+" & mpor2X
                mmti12z = "-" & mpor2X
            Case Is > 1
                mmti1 = "+" & seki4.ToString & mpor2X
                mmti12z = "-" & Math.Abs(seki4).ToString & mpor2X
        End Select
        Select Case seki8
            Case Is < 0
                enz6 = seki8.ToString
                enz62z = "+" & Math.Abs(seki8).ToString
            Case 0
                enz6 = ""
                enz62z = ""
            Case Is > 0
                enz6 = "+" & seki8.ToString
                enz62z = "-" & Math.Abs(seki8).ToString
        End Select
        Select Case rnd.Next(0, 3)
            Case 0
                multi7 = multi7.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & multi7 & mmti1 & enz6 & ")"
                    Case 1
                        enz2 = "(" & multi7 & enz6 & mmti1 & ")"
                End Select
            Case 1
                mmti1 = mmti1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & mmti1 & multi7 & enz6 & ")"
                    Case 1
                        enz2 = "(" & mmti1 & enz6 & multi7 & ")"
                End Select
            Case 2
                enz6 = enz6.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        enz2 = "(" & enz6 & multi7 & mmti1 & ")"
                    Case 1
                        enz2 = "(" & enz6 & mmti1 & multi7 & ")"
                End Select
        End Select
        ' The problem joins the two brackets with a minus sign.
        monst0 = enz1 & "-" & enz2
        ' The answer uses differences, seki1-seki2, seki3-seki4 and seki7-seki8, each from -18 to
        ' 18. They are formatted with the same leading-term and zero rules as Siki6.
        seki5 = seki1 - seki2
        Select Case seki5
            Case Is < -1
                mmti1X = seki5.ToString & mpor1X
            Case -1
                mmti1X = "-" & mpor1X
            Case 0
                mmti1X = ""
            Case 1
                mmti1X = mpor1X
            Case Is > 1
                mmti1X = seki5.ToString & mpor1X
        End Select
        seki6 = seki3 - seki4
        If seki5 = 0 Then
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = "0"
                Case 1
                    mmti2X = mpor2X
                Case Is > 1
                    mmti2X = seki6.ToString & mpor2X
            End Select
        Else
            Select Case seki6
                Case Is < -1
                    mmti2X = seki6.ToString & mpor2X
                Case -1
                    mmti2X = "-" & mpor2X
                Case 0
                    mmti2X = ""
                Case 1
                    mmti2X = "+" & mpor2X
                Case Is > 1
                    mmti2X = "+" & seki6.ToString & mpor2X
            End Select
        End If
        mkota0 = mmti1X & mmti2X
        ' If both letter differences are 0, the constant difference replaces the text 0 unsigned;
        ' otherwise it is appended with its sign, and a zero difference adds nothing.
        If mkota0 = "0" Then
            Select Case seki7 - seki8
                Case Is < 0
                    mkota0 = (seki7 - seki8).ToString
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (seki7 - seki8).ToString
            End Select
        Else
            Select Case seki7 - seki8
                Case Is < 0
                    mkota0 = mkota0 & (seki7 - seki8).ToString
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (seki7 - seki8).ToString
            End Select
        End If
        stkota2 = ""
        ' The expansion is built from the copies recorded before the Replace calls rather than
        ' from the possibly stripped terms, so no sign repair is needed here.
        stkota0 = mpor12z & multi72z & mpor22z & mmti12z & enz52z & enz62z
        stkota1 = mkota0
    End Sub
    ''' <summary>
    ''' Column-style version with three columns per row: a first-letter term, a second-letter term
    ''' and a constant. The rows are joined by backslashes around a randomly chosen +) or -)
    ''' operator, and the padded answer goes to mkota0.
    ''' </summary>
    Public Sub Siki8()
        Call syoki()
        miti(1) = 4
        monst(0) = "次の計算をしなさい。"
        Dim nseki1, nseki2, nseki3, nseki4, nseki5, nseki6, nseki7 As Integer
        Dim mpor1, mpor2, mmti1, mmti2 As String
        Dim mpor1X, mpor2X, mmti1X, mmti2X As String
        Dim mx As Integer
        Dim nEnz1, nEnz2, nEnz3 As String
        Dim nEnzL, nEnzL1, nEnzL2 As String
        mpor1X = "" : mpor1 = "" : mpor2 = "" : mmti1 = "" : mmti2 = "" : mmti1X = "" : mmti2X = "" : mpor2X = ""
        nEnz1 = "" : nEnz2 = "" : nEnz3 = ""
        mx = rnd.Next(0, 10)
        If 0 <= mx And mx <= 7 Then
            mpor1X = "x"
            mpor2X = "y"
        ElseIf mx = 8 Then
            mpor1X = "a"
            mpor2X = "b"
        ElseIf mx = 9 Then
            mpor1X = "x^"
            mpor2X = "x"
        End If
        ' nseki1 and nseki3 are the first-letter coefficients of rows one and two. Both begin
        ' their row, so they are written without a plus sign.
        nseki1 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki1 = -1 * nseki1
        Else
            nseki1 = nseki1
        End If
        Select Case nseki1
            Case Is < -1
                mpor1 = nseki1.ToString & mpor1X
            Case -1
                mpor1 = "-" & mpor1X
            Case 1
                mpor1 = mpor1X
            Case Is > 1
                mpor1 = nseki1.ToString & mpor1X
        End Select
        ' nseki2 is row one's second-letter coefficient and always carries a sign.
        nseki2 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki2 = -1 * nseki2
        Else
            nseki2 = nseki2
        End If
        Select Case nseki2
            Case Is < -1
                mpor2 = nseki2.ToString & mpor2X
            Case -1
                mpor2 = "-" & mpor2X
            Case 1
                mpor2 = "+" & mpor2X
            Case Is > 1
                mpor2 = "+" & nseki2.ToString & mpor2X
        End Select
        nseki3 = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            nseki3 = -1 * nseki3
        Else
            nseki3 = nseki3
        End If
        Select Case nseki3
            Case Is < -1
                mmti1 = nseki3.ToString & mpor1X
            Case -1
                mmti1 = "-" & mpor1X
            Case 1
                mmti1 = mpor1X
            Case Is > 1
                mmti1 = nseki3.ToString & mpor1X
        End Select
        ' nseki7 is row two's second-letter coefficient. It ranges from -9 to 9, so it can be 0,
        ' which gives an empty term.
        nseki7 = rnd.Next(1, 20) - 10
        Select Case nseki7
            Case Is < -1
                mmti2 = nseki7.ToString & mpor2X
            Case -1
                mmti2 = "-" & mpor2X
            Case 0
                mmti2 = ""
            Case 1
                mmti2 = "+" & mpor2X
            Case Is > 1
                mmti2 = "+" & nseki7.ToString & mpor2X
        End Select
        ' The constants nseki4 and nseki5 range from -10 to 9. A zero constant is written as
        ' empty, and -10 is the longest at three characters.
        nseki4 = rnd.Next(0, 20) - 10
        Select Case nseki4
            Case Is < 0
                nEnz1 = nseki4.ToString
            Case 0
                nEnz1 = ""
            Case Is > 0
                nEnz1 = "+" & nseki4.ToString
        End Select
        nseki5 = rnd.Next(0, 20) - 10
        Select Case nseki5
            Case Is < 0
                nEnz2 = nseki5.ToString
            Case 0
                nEnz2 = ""
            Case Is > 0
                nEnz2 = "+" & nseki5.ToString
        End Select
        ' Letter terms are right-aligned to four characters and constants to three. An empty
        ' letter term becomes four blanks so the constant column stays in place. For example,
        ' nseki1=3, nseki2=-4 and nseki4=7 give row one as "  3x", " -4y", " +7".
        Select Case mpor1.Length
            Case 1
                mpor1 = "   " & mpor1
            Case 2
                mpor1 = "  " & mpor1
            Case 3
                mpor1 = " " & mpor1
            Case 4
                mpor1 = mpor1
        End Select
        Select Case mpor2.Length
            Case 0
                mpor2 = "    "
            Case 1
                mpor2 = "   " & mpor2
            Case 2
                mpor2 = "  " & mpor2
            Case 3
                mpor2 = " " & mpor2
            Case 4
                mpor2 = mpor2
        End Select
        Select Case nEnz1.Length
            Case 1
                nEnz1 = "  " & nEnz1
            Case 2
                nEnz1 = " " & nEnz1
            Case 3
                nEnz1 = nEnz1
        End Select
        nEnzL1 = mpor1 & mpor2 & nEnz1
        Select Case mmti1.Length
            Case 1
                mmti1 = "   " & mmti1
            Case 2
                mmti1 = "  " & mmti1
            Case 3
                mmti1 = " " & mmti1
            Case 4
                mmti1 = mmti1
        End Select
        Select Case mmti2.Length
            Case 0
                mmti2 = "    "
            Case 1
                mmti2 = "   " & mmti2
            Case 2
                mmti2 = "  " & mmti2
            Case 3
                mmti2 = " " & mmti2
            Case 4
                mmti2 = mmti2
        End Select
        Select Case nEnz2.Length
            Case 1
                nEnz2 = "  " & nEnz2
            Case 2
                nEnz2 = " " & nEnz2
            Case 3
                nEnz2 = nEnz2
        End Select
        nEnzL2 = mmti1 & mmti2 & nEnz2
        ' Half the time the rows are added; otherwise row two is subtracted from row one.
        If rnd.Next(0, 2) < 1 Then
            nEnzL = "+)"
            mkota0 = ""
            ' Handles the second-letter column of the answer, right-aligned into mmti2X. A zero
            ' sum leaves mkota0 empty, which matches no padding case, so the check after the
            ' padding sets four blanks.
            nseki6 = nseki2 + nseki7
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor2X
                Case -1
                    mkota0 = "-" & mpor2X
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & mpor2X
                Case Is > 1
                    mkota0 = "+" & nseki6.ToString & mpor2X
            End Select
            Select Case mkota0.Length
                Case 1
                    mmti2X = "   " & mkota0
                Case 2
                    mmti2X = "  " & mkota0
                Case 3
                    mmti2X = " " & mkota0
                Case 4
                    mmti2X = mkota0
            End Select
            If nseki2 + nseki7 = 0 Then mmti2X = "    "
            ' Handles the first-letter column. A zero sum when the second column is also 0 marks
            ' the answer as 0. A zero sum alone leaves four blanks and rebuilds the second term
            ' without its plus sign, because that term now leads.
            nseki6 = nseki1 + nseki3
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
                Case -1
                    mkota0 = "-" & mpor1X & mkota0
                    mmti1X = "-" & mpor1X
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                        mmti1X = "      0"
                    Else
                        mkota0 = ""
                        Select Case nseki2 + nseki7
                            Case Is < -1
                                mkota0 = (nseki2 + nseki7).ToString & mpor2X
                            Case -1
                                mkota0 = "-" & mpor2X
                            Case 1
                                mkota0 = mpor2X
                            Case Is > 1
                                mkota0 = (nseki2 + nseki7).ToString & mpor2X
                        End Select
                        mmti1X = "    "
                        mmti2X = ""
                        Select Case nseki2 + nseki7
                            Case Is < -1
                                mmti2X = (nseki2 + nseki7).ToString & mpor2X
                            Case -1
                                mmti2X = "-" & mpor2X
                            Case 1
                                mmti2X = mpor2X
                            Case Is > 1
                                mmti2X = (nseki2 + nseki7).ToString & mpor2X
                        End Select
                        Select Case mmti2X.Length
                            Case 0
                                mmti2X = "    "
                            Case 1
                                mmti2X = "   " & mmti2X
                            Case 2
                                mmti2X = "  " & mmti2X
                            Case 3
                                mmti2X = " " & mmti2X
                            Case 4
                                mmti2X = mmti2X
                        End Select
                        ' Reapplies the four blanks when the second sum is 0. This inner branch
                        ' runs only when mkota0 was non-empty, so the sum is non-zero here.
                        If nseki2 + nseki7 = 0 Then mmti2X = "    "
                    End If
                Case 1
                    mkota0 = mpor1X & mkota0
                    mmti1X = mpor1X
                Case Is > 1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
            End Select
            ' Right-aligns the first column. The pre-padded 0 matches no case and passes
            ' unchanged.
            Select Case mmti1X.Length
                Case 0
                    mmti1X = "    "
                Case 1
                    mmti1X = "   " & mmti1X
                Case 2
                    mmti1X = "  " & mmti1X
                Case 3
                    mmti1X = " " & mmti1X
                Case 4
                    mmti1X = mmti1X
            End Select
            mkota0 = mmti1X & mmti2X
            ' Handles the constant column. The sum ranges from -20 to 18, so it is at most three
            ' characters, and it is right-aligned to three.
            nseki6 = nseki4 + nseki5
            Select Case nseki6
                Case Is < 0
                    nEnz3 = nseki6.ToString
                Case 0
                    nEnz3 = ""
                Case Is > 0
                    nEnz3 = "+" & nseki6.ToString
            End Select
            Select Case nEnz3.Length
                Case 1
                    nEnz3 = "  " & nEnz3
                Case 2
                    nEnz3 = " " & nEnz3
                Case 3
                    nEnz3 = nEnz3
            End Select
            mkota0 = mkota0 & nEnz3
            ' When both letter sums are 0, the column pieces are discarded. The answer becomes a
            ' right-aligned 0, or blank padding followed by the padded constant. Continuing the
            ' example under +), nseki3=-3, nseki7=4 and nseki5=-2 cancel both letters, and the
            ' constant 5 leaves only the padded " +5" at the right.
            If nseki1 + nseki3 = 0 And nseki2 + nseki7 = 0 And nseki4 + nseki5 = 0 Then mkota0 = "          0"
            If nseki1 + nseki3 = 0 And nseki2 + nseki7 = 0 And nseki4 + nseki5 <> 0 Then mkota0 = "        " & nEnz3
        Else
            ' The subtraction branch repeats the same steps with differences. It resets nEnz3, the
            ' column texts and the operator first.
            nEnz3 = "" : mmti1X = "" : mmti2X = "" : nEnzL = "-)"
            mkota0 = ""
            nseki6 = nseki2 - nseki7
            Select Case nseki6
                Case Is < -1
                    mkota0 = (nseki6).ToString & mpor2X
                Case -1
                    mkota0 = "-" & mpor2X
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & mpor2X
                Case Is > 0
                    mkota0 = "+" & nseki6.ToString & mpor2X
            End Select
            Select Case mkota0.Length
                Case 0
                    mmti2X = "    "
                Case 1
                    mmti2X = "   " & mkota0
                Case 2
                    mmti2X = "  " & mkota0
                Case 3
                    mmti2X = " " & mkota0
                Case 4
                    mmti2X = mkota0
            End Select
            If nseki2 - nseki7 = 0 Then mmti2X = "    "
            nseki6 = nseki1 - nseki3
            Select Case nseki6
                Case Is < -1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
                Case -1
                    mkota0 = "-" & mpor1X & mkota0
                    mmti1X = "-" & mpor1X
                Case 0
                    ' In this branch a zero answer leaves mkota0 empty rather than 0. The final
                    ' checks below overwrite it whenever both letter differences are 0.
                    If mkota0 = "" Then
                        mkota0 = ""
                        mmti1X = "      0"
                    Else
                        mkota0 = ""
                        Select Case nseki2 - nseki7
                            Case Is < -1
                                mkota0 = (nseki2 - nseki7).ToString & mpor2X
                            Case -1
                                mkota0 = "-" & mpor2X
                            Case 1
                                mkota0 = mpor2X
                            Case Is > 1
                                mkota0 = (nseki2 - nseki7).ToString & mpor2X
                        End Select
                        mmti1X = "    "
                        mmti2X = ""
                        Select Case nseki2 - nseki7
                            Case Is < -1
                                mmti2X = (nseki2 - nseki7).ToString & mpor2X
                            Case -1
                                mmti2X = "-" & mpor2X
                            Case 1
                                mmti2X = mpor2X
                            Case Is > 1
                                mmti2X = (nseki2 - nseki7).ToString & mpor2X
                        End Select
                        Select Case mmti2X.Length
                            Case 0
                                mmti2X = "    "
                            Case 1
                                mmti2X = "   " & mmti2X
                            Case 2
                                mmti2X = "  " & mmti2X
                            Case 3
                                mmti2X = " " & mmti2X
                            Case 4
                                mmti2X = mmti2X
                        End Select
                    End If
                Case 1
                    mkota0 = mpor1X & mkota0
                    mmti1X = mpor1X
                Case Is > 1
                    mkota0 = nseki6.ToString & mpor1X & mkota0
                    mmti1X = nseki6.ToString & mpor1X
            End Select
            ' Right-aligns the first-letter column the same way as in the addition branch.
            Select Case mmti1X.Length
                Case 0
                    mmti1X = "    "
                Case 1
                    mmti1X = "   " & mmti1X
                Case 2
                    mmti1X = "  " & mmti1X
                Case 3
                    mmti1X = " " & mmti1X
                Case 4
                    mmti1X = mmti1X
            End Select
            mkota0 = mmti1X & mmti2X
            nseki6 = nseki4 - nseki5
            Select Case nseki6
                Case Is < 0
                    nEnz3 = nseki6.ToString
                Case 0
                    nEnz3 = ""
                Case Is > 0
                    nEnz3 = "+" & nseki6.ToString
            End Select
            Select Case nEnz3.Length
                Case 1
                    nEnz3 = "  " & nEnz3
                Case 2
                    nEnz3 = " " & nEnz3
                Case 3
                    nEnz3 = nEnz3
            End Select
            mkota0 = mkota0 & nEnz3
            ' Applies the same final overrides as the addition branch, this time to the
            ' differences.
            If nseki1 - nseki3 = 0 And nseki2 - nseki7 = 0 And nseki4 - nseki5 = 0 Then mkota0 = "          0"
            If nseki1 - nseki3 = 0 And nseki2 - nseki7 = 0 And nseki4 - nseki5 <> 0 Then mkota0 = "        " & nEnz3
        End If
        ' Joins row one, the operator row and row two with backslashes to form the problem.
        monst0 = nEnzL1 & "\" & nEnzL & "\" & nEnzL2
    End Sub
End Class
