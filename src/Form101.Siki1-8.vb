' Generates random practice problems on collecting like terms in two letters, sometimes with
' constants, and writes each problem and its worked steps into the shared public fields. Each Siki
' method picks a letter pair from rnd: x and y eight times in ten, otherwise a and b or x^ and x.
' It then draws small coefficients and writes every letter term by one sign rule: a term that
' opens an expression or bracket gets no "+", later terms carry their sign, and a coefficient of 1
' or -1 prints only its sign. Siki1–Siki4, Siki6 and Siki7 build one-line problems with working
' lines and an answer. Siki5 and Siki8 build stacked column sums whose terms are left-padded to
' fixed widths and joined with backslashes. No method reads a field another one wrote, so they may
' be called in any order, but each call overwrites the fields it sets.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Shared by all Siki methods; every letter choice, coefficient, bracket order and
    ''' add-or-subtract choice is drawn from it.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' Only index 0 is written in this file: each method stores the instruction sentence that heads
    ''' the problem there.
    ''' </summary>
    Public monst(20) As String
    ''' <summary>
    ''' Index 1 gets 1 for the one-line problems and 4 for the column problems of Siki5 and Siki8.
    ''' Siki6 and Siki7 also set index 10 to 2, and no method here clears it, so it keeps that value
    ''' after a later call to another method.
    ''' </summary>
    Public miti(20) As Integer
    ''' <summary>
    ''' Problem text. For one-line problems it is a single expression; for Siki5 and Siki8 it is top
    ''' row, operator ("+)" or "-)") and bottom row joined by backslashes.
    ''' </summary>
    Public monst0 As String
    ''' <summary>
    ''' Final simplified answer. In the column problems it is padded with spaces so its terms sit in
    ''' the same four-character columns as the rows of monst0. Siki6 and Siki7 also copy it into
    ''' stkota1.
    ''' </summary>
    Public mkota0 As String
    ''' <summary>
    ''' First working line: the terms regrouped by letter in Siki1 and Siki2, the brackets opened in
    ''' original order in Siki3 and Siki4, and the brackets opened and regrouped in Siki6 and Siki7.
    ''' Siki5 and Siki8 leave it as it was.
    ''' </summary>
    Public stkota0 As String
    ''' <summary>
    ''' Second working line: the coefficient sums in brackets for Siki1 and Siki2, the regrouped
    ''' terms for Siki3 and Siki4, and the answer itself for Siki6 and Siki7.
    ''' </summary>
    Public stkota1 As String
    ''' <summary>
    ''' Receives a copy of mkota0 at the end of Siki1 to Siki4 and is set to an empty string by
    ''' Siki6 and Siki7.
    ''' </summary>
    Public stkota2 As String

    Sub syoki()

    End Sub

    ''' <summary>
    ''' Builds four letter terms, two per letter, written alternately so the like terms are split
    ''' apart. Example with x and y, a1=3, a2=5, a3=-2, a4=4: monst0 "3x-2y+5x+4y", stkota0
    ''' "3x+5x-2y+4y", stkota1 "(3+5)x+(-2+4)y", mkota0 "8x+2y".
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
        ' The numeric initial value is converted to text and never reaches the output, because a2
        ' always falls in one of the four ranges of the Select that assigns tkota2.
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


        ' rnd.Next(0, 10) yields 0..9, so case 0 To 7 gives x and y with probability 8/10 and each
        ' other pair 1/10. In this method tkota6 holds the first letter and ckota2 the second.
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

        ' Each coefficient is drawn from 1..9 and negated on a coin flip, so it lies in -9..-1 or
        ' 1..9 and is never 0. The term Selects below therefore have no zero case.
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


        ' a1 opens every output string, so a positive value gets no "+", and ±1 prints only the
        ' sign with the letter: 1 gives "x" and -1 gives "-x".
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

        ' Plain coefficient text for the bracketed sums in stkota1; unlike the term text it keeps
        ' the digit 1, so a1=1 gives "(1+…".
        ckota3 = a1.ToString

        ' a2 never opens an expression, so positive values always get an explicit "+".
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

        ' Signed coefficient that follows ckota3 inside the first bracket of stkota1, for example
        ' "+5" or "-5".
        If a2 < 0 Then
            ckota6 = a2.ToString
        Else
            ckota6 = "+" + a2.ToString
        End If


        ' a3 and a4 are the second-letter terms. Both always print a sign because a first-letter
        ' term comes before them in every output string.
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

        ' The problem lists the terms in the order a1, a3, a2, a4, alternating letters, while
        ' stkota0 keeps each letter's terms together in the order a1, a2, a3, a4.
        monst0 = tkota1 + tkota3 + tkota2 + tkota4
        stkota0 = tkota1 + tkota2 + tkota3 + tkota4
        stkota1 = "(" + ckota3 + ckota6 + ")" + tkota6 + "+(" + ckota4 + ckota5 + ")" + ckota2

        ' The first-letter sum a5 lies in -18..18. A zero sum leaves ckota1 empty, so the
        ' second-letter term becomes the leading term of the answer.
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


        ' When the first-letter part is empty, the second-letter term is written without "+", and
        ' a zero there means the whole answer is zero, hence "0". Otherwise a zero second sum is
        ' dropped and a nonzero one gets its sign. Example: a1=4, a2=-4, a3=2, a4=3 gives "" and
        ' "5y", so the answer is "5y".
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


        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Same scheme as Siki1 with a constant after each pair of letter terms. Example: a1=2, a2=3,
    ''' a3=-1, a4=1, a5=4, a6=-7 gives monst0 "2x-y+4+3x+y-7", stkota0 "2x+3x-y+y+4-7", stkota1
    ''' "(2+3)x+(-1+1)y-3" and mkota0 "5x-3".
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

        ' In this method ckota1 and ckota2 hold the letters, while tkota5 and tkota6 are reused
        ' for the constant terms.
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
        ' rnd.Next(0, 20) - 10 gives -10..9. Unlike the letter coefficients, a constant may be 0,
        ' and a zero constant is omitted from the text.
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

        ' These Cases cover every value from -10 to 9. A constant never opens the expression, so
        ' positive ones always get "+".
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


        ' The constant sum lies in -20..18, which these three Cases cover. A zero sum adds nothing
        ' to the end of stkota1.
        Select Case a5 + a6
            Case Is < 0
                ckota5 = (a5 + a6).ToString
            Case 0
                ckota5 = ""
            Case 1 To 18
                ckota5 = "+" + (a5 + a6).ToString

        End Select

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

        ' mkota0 is exactly "0" only when both letter sums are 0. In that case the constant sum
        ' replaces it, and "0" stays only if that sum is also 0: a7=0, a8=0 with constants 4 and
        ' -7 gives "-3". Otherwise the constant is appended with its sign.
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

        stkota2 = mkota0

    End Sub

    ''' <summary>
    ''' Builds a sum of two bracketed binomials, each with a first-letter and a second-letter term.
    ''' Example: a1=3, a2=-2, a3=-5, a4=4 gives monst0 "(3x-2y)+(-5x+4y)", stkota0 "3x-2y-5x+4y"
    ''' (brackets dropped), stkota1 "3x-5x-2y+4y" (like terms together) and mkota0 "-2x+2y".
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

        ' Here tkota1 holds the first letter and ckota2 the second. The tkota2…tkota5 texts are
        ' the four terms as written inside the brackets.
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
        ' The ck copies are the terms as they read once the brackets are gone; only the a3 term
        ' needs a different form, shown below.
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

        ' tkota4 opens the second bracket and so has no "+". Once the brackets are removed it
        ' follows other terms, so ckota1 adds "+" to positive values: a3=5 gives tkota4 "5x" and
        ' ckota1 "+5x".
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

        monst0 = "(" + tkota2 + tkota3 + ")+(" + tkota4 + tkota5 + ")"

        ' stkota0 keeps the problem's order without brackets, while stkota1 moves the a3 term
        ' ahead of the a2 term so each letter's terms sit together.
        stkota0 = ckota4 + ckota5 + ckota1 + ckota3
        stkota1 = ckota4 + ckota1 + ckota5 + ckota3

        mkota0 = ""
        ' First-letter sum in -18..18. A zero sum leaves mkota0 empty, which the next step uses to
        ' tell whether the second-letter term leads.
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
        ' An empty mkota0 means the first-letter sum was 0, so the second-letter term is written
        ' without "+". "0" is written only if both sums are 0. Otherwise a zero second sum adds
        ' nothing.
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
    ''' Like Siki3, but the second bracket is subtracted. The working lines use that bracket's terms
    ''' with their signs flipped, and the answer uses differences. Example: a1=3, a2=-2, a3=-5, a4=4
    ''' gives monst0 "(3x-2y)-(-5x+4y)", stkota0 "3x-2y+5x-4y", stkota1 "3x+5x-2y-4y" and mkota0
    ''' "8x-6y".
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

        ' ckota1 is the a3 term negated, as it reads after the minus is distributed. Math.Abs
        ' supplies the digits and the sign is written by hand: a3=-1 gives "-x" in the problem and
        ' "+x" in the working.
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

        ' Same sign flip for the second-letter term of the subtracted bracket: a4=7 gives "+7y" in
        ' the problem and "-7y" in the working.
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
        ' The answer coefficients are the differences a1-a3 and a2-a4, each in -18..18. They are
        ' written with the same empty and "0" rules as in Siki3.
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
    ''' Builds a stacked two-row problem: each row has a first-letter term and a second-letter term,
    ''' and a coin flip chooses addition or subtraction. Each term is left-padded with spaces to
    ''' four characters so the columns line up, and mkota0 receives the answer row padded the same
    ''' way. None of the st fields is written here.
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

        ' Here tkota1 holds the first letter and ckota5 the second. guneg1 and guneg2 become the
        ' two rows and guneg3 the operator.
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

        ' rnd.Next(1, 20) - 10 gives -9..9, so the bottom row's second-letter term can be 0, in
        ' which case tkota5 is an empty string.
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


        ' Pads to width 4; the longest term text, such as "-9x^", is four characters. Any other
        ' length, including an empty tkota5 when a4 is 0, matches no Case and is left as it is.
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
        ' Example: a1=3 and a2=-2 give "  3x" and " -2y", so the top row is "  3x -2y".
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



        ' Half the problems add the rows and half subtract. Each branch works out the
        ' second-letter column first, so the first-letter step can check whether that column came
        ' out empty.
        If rnd.Next(0, 2) < 1 Then
            guneg3 = "+)"
            mkota0 = ""
            ' Second-letter sum in -18..18, written with a sign because it normally follows the
            ' first-letter term. ckota2 gets it padded to four characters, or stays empty when the
            ' sum is 0.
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

            ' First-letter sum a1+a3. ckota1 receives its text without a leading "+", since it
            ' opens the answer row.
            a5 = a1 + a3
            Select Case a5
                Case Is < -1
                    mkota0 = a5.ToString + tkota1 + mkota0
                    ckota1 = a5.ToString + tkota1
                Case -1
                    mkota0 = "-" + tkota1 + mkota0
                    ckota1 = "-" + tkota1
                Case 0

                    ' Both sums are 0, so the answer row is a lone "0" after six spaces. This
                    ' seven-character ckota1 matches no padding Case below.
                    If mkota0 = "" Then
                        mkota0 = "0"
                        ckota1 = "      0"

                    Else
                        ' The first-letter sum is 0 but the second is not. ckota1 becomes four
                        ' blanks standing for the empty first column, and ckota2 is rebuilt
                        ' without "+" because nothing precedes it. For example, a sum of 5 gives "
                        ' 5y" and the row "      5y".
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

            ' Pads the first column to four characters. A five-character sum term such as "-18x^"
            ' falls through unchanged.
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

            ' The answer row is the padded first column followed by the padded second column. For
            ' example, rows 3x-2y and -5x+4y added give " -2x +2y".
            mkota0 = ckota1 + ckota2


        Else
            ' The subtraction branch clears ckota1 and ckota2, then repeats the same steps with
            ' the differences a2-a4 and a1-a3, each in -18..18.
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

        ' Top row, operator and bottom row joined with backslashes, for example "  3x -2y\+)\ -5x
        ' +4y".
        monst0 = guneg1 + "\" + guneg3 + "\" + guneg2


    End Sub

    ''' <summary>
    ''' Builds a sum of two bracketed trinomials: a first-letter term, a second-letter term and a
    ''' nonzero constant, in random order inside each bracket. Example: a=2, c=-3, h=4, b=-1, d=5,
    ''' i=-6 can give monst0 "(4+2x-3y)+(5y-x-6)", stkota0 "2x-x-3y+5y+4-6" and the answer "x+2y-2".
    ''' </summary>
    Sub Siki6()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i As Integer
        Dim a1 As String = ""
        Dim b1 As String = CStr(22)
        Dim c1 As String = ""
        Dim d1 As String = ""
        Dim e1 As String = ""
        Dim e2 As String = ""
        Dim f3 As String = ""
        Dim f4 As String = ""
        Dim g1 As String = ""
        Dim g4 As String = ""
        Dim TT As String = ""
        Dim UU As String = ""
        ' f4 holds the first letter and g4 the second, with the same 8/1/1 odds as the other
        ' methods.
        Dim j As Integer = rnd.Next(0, 10)
        Select Case True
            Case 0 <= j And j <= 7
                f4 = "x"
                g4 = "y"
            Case j = 8
                f4 = "a"
                g4 = "b"
            Case j = 9
                f4 = "x^"
                g4 = "x"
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

        ' Every term here, a1 included, is first built with its sign. The "+" of whichever term
        ' ends up opening the bracket is removed only after that term has been drawn.
        Select Case a
            Case Is < -1
                a1 = a.ToString & f4
            Case -1
                a1 = "-" & f4
            Case 1
                a1 = "+" & f4
            Case Is > 1
                a1 = "+" & a.ToString() & f4
        End Select

        Select Case c
            Case Is < -1
                c1 = c.ToString() & g4
            Case -1
                c1 = "-" & g4
            Case 1
                c1 = "+" & g4
            Case Is > 1
                c1 = "+" & c.ToString() & g4
        End Select
        Select Case h
            Case Is < 0
                e1 = h.ToString()
            Case 0
                e1 = ""
            Case Is > 0
                e1 = "+" & h.ToString()
        End Select

        ' One of the three terms is drawn to open the bracket and loses its "+" through Replace;
        ' each term text holds at most one "+". The other two follow in one of two orders, giving
        ' six layouts. A negative leading term keeps its "-".
        Select Case rnd.Next(0, 3)
            Case 0
                a1 = a1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & a1 & c1 & e1 & ")"
                    Case 1
                        TT = "(" & a1 & e1 & c1 & ")"
                End Select
            Case 1
                c1 = c1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & c1 & a1 & e1 & ")"
                    Case 1
                        TT = "(" & c1 & e1 & a1 & ")"
                End Select
            Case 2
                e1 = e1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & e1 & a1 & c1 & ")"
                    Case 1
                        TT = "(" & e1 & c1 & a1 & ")"
                End Select
        End Select

        Select Case b
            Case Is < -1
                b1 = b.ToString() & f4
            Case -1
                b1 = "-" & f4
            Case 1
                b1 = "+" & f4
            Case Is > 1
                b1 = "+" & b.ToString() & f4
        End Select

        Select Case d
            Case Is < -1
                d1 = d.ToString() & g4
            Case -1
                d1 = "-" & g4
            Case 1
                d1 = "+" & g4
            Case Is > 1
                d1 = "+" & d.ToString() & g4
        End Select
        Select Case i
            Case Is < 0
                g1 = i.ToString()
            Case 0
                g1 = ""
            Case Is > 0
                g1 = "+" & i.ToString()
        End Select

        ' Same six layouts for the second bracket, built from the b, d and i terms.
        Select Case rnd.Next(0, 3)
            Case 0
                b1 = b1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & b1 & d1 & g1 & ")"
                    Case 1
                        UU = "(" & b1 & g1 & d1 & ")"
                End Select
            Case 1
                d1 = d1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & d1 & b1 & g1 & ")"
                    Case 1
                        UU = "(" & d1 & g1 & b1 & ")"
                End Select
            Case 2
                g1 = g1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & g1 & b1 & d1 & ")"
                    Case 1
                        UU = "(" & g1 & d1 & b1 & ")"
                End Select
        End Select
        monst0 = TT & "+" & UU
        ' Answer sums: e for the first letter and f for the second, each in -18..18, then the
        ' constant h+i in -18..18. The empty and "0" handling matches Siki2.
        e = a + b
        Select Case e
            Case Is < -1
                e2 = e.ToString() & f4
            Case -1
                e2 = "-" & f4
            Case 0
                e2 = ""
            Case 1
                e2 = f4
            Case Is > 1
                e2 = e.ToString() & f4
        End Select
        f = c + d
        If e = 0 Then
            Select Case f
                Case Is < -1
                    f3 = f.ToString() & g4
                Case -1
                    f3 = "-" & g4
                Case 0
                    f3 = "0"
                Case 1
                    f3 = g4
                Case Is > 1
                    f3 = f.ToString() & g4
            End Select
        Else
            Select Case f
                Case Is < -1
                    f3 = f.ToString() & g4
                Case -1
                    f3 = "-" & g4
                Case 0
                    f3 = ""
                Case 1
                    f3 = "+" & g4
                Case Is > 1
                    f3 = "+" & f.ToString() & g4
            End Select
        End If
        mkota0 = e2 & f3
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
            Select Case h + i
                Case Is < 0
                    mkota0 &= (h + i).ToString()
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (h + i).ToString()
            End Select
        End If


        ' The bracket layout step above may have stripped the "+" from any one of these terms.
        ' These checks put the "+" back on positive terms that follow others in stkota0 and remove
        ' it from a1, which opens stkota0. A non-leading a1 still starts with "+", so Substring(1)
        ' drops that character.
        If a > 0 And a1.IndexOf("+") >= 0 Then
            a1 = a1.Substring(1)
        End If

        If b > 0 And b1.IndexOf("+") < 0 Then
            b1 = "+" & b1
        End If

        If c > 0 And c1.IndexOf("+") < 0 Then
            c1 = "+" & c1
        End If

        If d > 0 And d1.IndexOf("+") < 0 Then
            d1 = "+" & d1
        End If
        If h > 0 And e1.IndexOf("+") < 0 Then
            e1 = "+" & e1
        End If
        If i > 0 And g1.IndexOf("+") < 0 Then
            g1 = "+" & g1
        End If
        stkota2 = ""
        stkota0 = a1 & b1 & c1 & d1 & e1 & g1
        stkota1 = mkota0

    End Sub

    ''' <summary>
    ''' Like Siki6, but the second bracket is subtracted. The answer uses a-b, c-d and h-i, and
    ''' stkota0 shows the brackets opened with the second bracket's signs flipped. Example: a=3,
    ''' c=-1, h=5, b=-2, d=4, i=-6 gives stkota0 "3x+2x-y-4y+5+6" and the answer "5x-5y+11".
    ''' </summary>
    Sub Siki7()
        syoki()
        miti(1) = 1
        miti(10) = 2
        monst(0) = "次の計算をしなさい。"
        Dim a, b, c, d, e, f, h, i As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String = ""
        Dim e1 As String = ""
        Dim e2 As String = ""
        Dim f3 As String = ""
        Dim f4 As String = ""
        Dim g1 As String = ""
        Dim g4 As String = ""
        Dim TT As String = ""
        Dim UU As String = ""
        Dim a4 As String = ""
        Dim b4 As String = ""
        Dim c4 As String = ""
        Dim d4 As String = ""
        Dim g5 As String = ""
        Dim f5 As String = ""
        Dim j As Integer = rnd.Next(0, 10)
        Select Case True
            Case 0 <= j And j <= 7
                f4 = "x"
                g4 = "y"
            Case j = 8
                f4 = "a"
                g4 = "b"
            Case j = 9
                f4 = "x^"
                g4 = "x"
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

        ' a4 is the a term as it reads at the start of stkota0, with no "+". It is kept apart from
        ' a1, whose "+" the bracket layout step may later strip.
        Select Case a
            Case Is < -1
                a1 = a.ToString & f4
                a4 = a1
            Case -1
                a1 = "-" & f4
                a4 = a1
            Case 1
                a1 = "+" & f4
                a4 = f4
            Case Is > 1
                a1 = "+" & a.ToString() & f4
                a4 = a.ToString() & f4
        End Select

        Select Case c
            Case Is < -1
                c1 = c.ToString() & g4
            Case -1
                c1 = "-" & g4
            Case 1
                c1 = "+" & g4
            Case Is > 1
                c1 = "+" & c.ToString() & g4
        End Select
        ' f5 and g5 copy the signed c and h terms before the layout step below can strip their
        ' "+". Because of these copies, stkota0 needs no sign repair as in Siki6.
        f5 = c1

        Select Case h
            Case Is < 0
                e1 = h.ToString()
            Case 0
                e1 = ""
            Case Is > 0
                e1 = "+" & h.ToString()
        End Select
        g5 = e1

        Select Case rnd.Next(0, 3)
            Case 0
                a1 = a1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & a1 & c1 & e1 & ")"
                    Case 1
                        TT = "(" & a1 & e1 & c1 & ")"
                End Select
            Case 1
                c1 = c1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & c1 & a1 & e1 & ")"
                    Case 1
                        TT = "(" & c1 & e1 & a1 & ")"
                End Select
            Case 2
                e1 = e1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        TT = "(" & e1 & a1 & c1 & ")"
                    Case 1
                        TT = "(" & e1 & c1 & a1 & ")"
                End Select
        End Select

        ' b4, c4 and d4 are the b, d and i terms negated, as they read once the minus before the
        ' second bracket is distributed. Math.Abs gives the digits and the sign is written by
        ' hand: b=-2 gives "+2x".
        Select Case b
            Case Is < -1
                b1 = b.ToString() & f4
                b4 = "+" & Math.Abs(b).ToString() & f4
            Case -1
                b1 = "-" & f4
                b4 = "+" & f4
            Case 1
                b1 = "+" & f4
                b4 = "-" & f4
            Case Is > 1
                b1 = "+" & b.ToString() & f4
                b4 = "-" & Math.Abs(b).ToString() & f4
        End Select

        Select Case d
            Case Is < -1
                d1 = d.ToString() & g4
                c4 = "+" & Math.Abs(d).ToString() & g4
            Case -1
                d1 = "-" & g4
                c4 = "+" & g4
            Case 1
                d1 = "+" & g4
                c4 = "-" & g4
            Case Is > 1
                d1 = "+" & d.ToString() & g4
                c4 = "-" & Math.Abs(d).ToString() & g4
        End Select

        Select Case i
            Case Is < 0
                g1 = i.ToString()
                d4 = "+" & Math.Abs(i).ToString()
            Case 0
                g1 = ""
                d4 = ""
            Case Is > 0
                g1 = "+" & i.ToString()
                d4 = "-" & Math.Abs(i).ToString()
        End Select

        Select Case rnd.Next(0, 3)
            Case 0
                b1 = b1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & b1 & d1 & g1 & ")"
                    Case 1
                        UU = "(" & b1 & g1 & d1 & ")"
                End Select
            Case 1
                d1 = d1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & d1 & b1 & g1 & ")"
                    Case 1
                        UU = "(" & d1 & g1 & b1 & ")"
                End Select
            Case 2
                g1 = g1.Replace("+", "")
                Select Case rnd.Next(0, 2)
                    Case 0
                        UU = "(" & g1 & b1 & d1 & ")"
                    Case 1
                        UU = "(" & g1 & d1 & b1 & ")"
                End Select
        End Select


        monst0 = TT & "-" & UU
        ' The answer coefficients are the differences a-b and c-d, with the constant h-i, each in
        ' -18..18.
        e = a - b
        Select Case e
            Case Is < -1
                e2 = e.ToString() & f4
            Case -1
                e2 = "-" & f4
            Case 0
                e2 = ""
            Case 1
                e2 = f4
            Case Is > 1
                e2 = e.ToString() & f4
        End Select
        f = c - d
        If e = 0 Then
            Select Case f
                Case Is < -1
                    f3 = f.ToString() & g4
                Case -1
                    f3 = "-" & g4
                Case 0
                    f3 = "0"
                Case 1
                    f3 = g4
                Case Is > 1
                    f3 = f.ToString() & g4
            End Select
        Else
            Select Case f
                Case Is < -1
                    f3 = f.ToString() & g4
                Case -1
                    f3 = "-" & g4
                Case 0
                    f3 = ""
                Case 1
                    f3 = "+" & g4
                Case Is > 1
                    f3 = "+" & f.ToString() & g4
            End Select
        End If
        mkota0 = e2 & f3
        ' mkota0 equals "0" only when both letter differences are 0. The constant difference then
        ' replaces it: a=b, c=d, h=5, i=2 gives "3".
        If mkota0 = "0" Then
            Select Case h - i
                Case Is < 0
                    mkota0 = (h - i).ToString()
                Case 0
                    mkota0 = "0"
                Case Is > 0
                    mkota0 = (h - i).ToString()
            End Select

        Else
            Select Case h - i
                Case Is < 0
                    mkota0 &= (h - i).ToString()
                Case 0
                    mkota0 = mkota0
                Case Is > 0
                    mkota0 = mkota0 & "+" & (h - i).ToString()
            End Select
        End If
        stkota2 = ""
        stkota0 = a4 & b4 & f5 & c4 & g5 & d4
        stkota1 = mkota0
    End Sub

    ''' <summary>
    ''' Builds a stacked two-row problem in which each row has a first-letter term, a second-letter
    ''' term and a constant, added or subtracted on a coin flip. Letter terms are padded to four
    ''' characters and constants to three, so a full row is eleven characters, and mkota0 is the
    ''' answer row in the same columns. Only monst0 and mkota0 are written among the text fields.
    ''' </summary>
    Sub Siki8()

        syoki()
        miti(1) = 4
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, h, i As Integer
        Dim a1 As String = ""
        Dim b1 As String = ""
        Dim c1 As String = ""
        Dim d1 As String = ""
        Dim a2 As String = ""
        Dim d2 As String = ""
        Dim e2 As String = ""
        Dim x1 As String = ""
        Dim y1 As String = ""
        Dim h1 As String = ""
        Dim i1 As String = ""
        Dim TT, UU, VV As String

        Dim j As Integer = rnd.Next(0, 10)
        Select Case True
            Case 0 <= j And j <= 7
                a2 = "x"
                d2 = "y"
            Case j = 8
                a2 = "a"
                d2 = "b"
            Case j = 9
                a2 = "x^"
                d2 = "x"
        End Select

        ' a, b and c are drawn from ±1..9 and are never 0. e, the bottom row's second-letter
        ' coefficient, is in -9..9, and the constants h and i are in -10..9, so those three may be
        ' 0.
        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        Else
            a = a
        End If
        ' a1 and c1 open their rows and carry no "+"; b1 and d1 follow them and always carry a
        ' sign.
        Select Case a
            Case Is < -1
                a1 = a.ToString & a2
            Case -1
                a1 = "-" & a2
            Case 1
                a1 = a2
            Case Is > 1
                a1 = a.ToString & a2
        End Select

        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        Else
            b = b
        End If
        Select Case b
            Case Is < -1
                b1 = b.ToString() & d2
            Case -1
                b1 = "-" & d2
            Case 1
                b1 = "+" & d2
            Case Is > 1
                b1 = "+" & b.ToString() & d2
        End Select

        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        Else
            c = c
        End If
        Select Case c
            Case Is < -1
                c1 = c.ToString() & a2
            Case -1
                c1 = "-" & a2
            Case 1
                c1 = a2
            Case Is > 1
                c1 = c.ToString() & a2
        End Select


        e = CInt(rnd.Next(1, 20) - 10)

        Select Case e
            Case Is < -1
                d1 = e.ToString() & d2
            Case -1
                d1 = "-" & d2
            Case 0
                d1 = ""
            Case 1
                d1 = "+" & d2
            Case Is > 1
                d1 = "+" & e.ToString() & d2
        End Select


        h = CInt(rnd.Next(0, 20) - 10)

        Select Case h
            Case Is < 0
                h1 = h.ToString
            Case 0
                h1 = ""
            Case Is > 0
                h1 = "+" & h.ToString
        End Select


        i = CInt(rnd.Next(0, 20) - 10)

        Select Case i
            Case Is < 0
                i1 = i.ToString
            Case 0
                i1 = ""
            Case Is > 0
                i1 = "+" & i.ToString
        End Select

        ' Letter columns are padded to four characters and constant columns to three, since "-10"
        ' is the longest constant.
        Select Case a1.Length
            Case 1
                a1 = "   " & a1
            Case 2
                a1 = "  " & a1
            Case 3
                a1 = " " & a1
            Case 4
                a1 = a1
        End Select
        Select Case b1.Length
            Case 0
                b1 = "    "
            Case 1
                b1 = "   " & b1
            Case 2
                b1 = "  " & b1
            Case 3
                b1 = " " & b1
            Case 4
                b1 = b1

        End Select
        ' An empty h1 (when h is 0) matches no Case and stays empty, which only shortens the end
        ' of the top row.
        Select Case h1.Length
            Case 1
                h1 = "  " & h1
            Case 2
                h1 = " " & h1
            Case 3
                h1 = h1
        End Select
        TT = a1 & b1 & h1

        Select Case c1.Length
            Case 1
                c1 = "   " & c1
            Case 2
                c1 = "  " & c1
            Case 3
                c1 = " " & c1
            Case 4
                c1 = c1
        End Select
        ' A zero e becomes four blanks, so the bottom row's constant stays in the third column.
        Select Case d1.Length
            Case 0
                d1 = "    "
            Case 1
                d1 = "   " & d1
            Case 2
                d1 = "  " & d1
            Case 3
                d1 = " " & d1
            Case 4
                d1 = d1
        End Select
        Select Case i1.Length
            Case 1
                i1 = "  " & i1
            Case 2
                i1 = " " & i1
            Case 3
                i1 = i1
        End Select
        UU = c1 & d1 & i1

        If rnd.Next(0, 2) < 1 Then
            VV = "+)"
            mkota0 = ""

            ' Second-letter column first: d=b+e lies in -18..18. e2 is its padded text, and it is
            ' forced to four blanks when the sum is 0.
            d = b + e
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString() & d2
                Case -1
                    mkota0 = "-" & d2
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & d2
                Case Is > 1
                    mkota0 = "+" & d.ToString() & d2
            End Select
            Select Case mkota0.Length
                Case 1
                    e2 = "   " & mkota0
                Case 2
                    e2 = "  " & mkota0
                Case 3
                    e2 = " " & mkota0
                Case 4
                    e2 = mkota0
            End Select
            If b + e = 0 Then
                e2 = "    "
            End If

            ' First-letter column d=a+c. When it is 0 and the second column is empty, y1 becomes a
            ' right-shifted "0". When it is 0 and the second column is not empty, y1 is four
            ' blanks and e2 is rebuilt without its "+" because it now leads the row: b=3, e=2
            ' turns " +5y" into "  5y".
            d = a + c
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString & a2 & mkota0
                    y1 = d.ToString & a2
                Case -1
                    mkota0 = "-" & a2 & mkota0
                    y1 = "-" & a2
                Case 0
                    If mkota0 = "" Then
                        mkota0 = "0"
                        y1 = "      0"
                    Else
                        mkota0 = ""
                        Select Case b + e
                            Case Is < -1
                                mkota0 = (b + e).ToString() & d2
                            Case -1
                                mkota0 = "-" & d2
                            Case 1
                                mkota0 = d2
                            Case Is > 1
                                mkota0 = (b + e).ToString() & d2
                        End Select

                        y1 = "    "
                        e2 = ""
                        Select Case b + e
                            Case Is < -1
                                e2 = (b + e).ToString() & d2
                            Case -1
                                e2 = "-" & d2
                            Case 1
                                e2 = d2
                            Case Is > 1
                                e2 = (b + e).ToString() & d2
                        End Select

                        Select Case e2.Length
                            Case 0
                                e2 = "    "
                            Case 1
                                e2 = "   " & e2
                            Case 2
                                e2 = "  " & e2
                            Case 3
                                e2 = " " & e2
                            Case 4
                                e2 = e2
                        End Select
                        If b + e = 0 Then
                            e2 = "    "
                        End If
                    End If

                Case 1
                    mkota0 = a2 & mkota0
                    y1 = a2
                Case Is > 1
                    mkota0 = d.ToString & a2 & mkota0
                    y1 = d.ToString & a2
            End Select

            ' Pads y1 to four characters. The seven-character "      0" and a five-character term
            ' such as "-18x^" fall through unchanged.
            Select Case y1.Length
                Case 0
                    y1 = "    "
                Case 1
                    y1 = "   " & y1
                Case 2
                    y1 = "  " & y1
                Case 3
                    y1 = " " & y1
                Case 4
                    y1 = y1
            End Select
            mkota0 = y1 & e2

            ' Constant column d=h+i in -20..18, padded to three characters. A zero sum gives an
            ' empty x1, which stays empty.
            d = h + i
            Select Case d
                Case Is < 0
                    x1 = d.ToString()
                Case 0
                    x1 = ""
                Case Is > 0
                    x1 = "+" & d.ToString()

            End Select
            Select Case x1.Length
                Case 1
                    x1 = "  " & x1
                Case 2
                    x1 = " " & x1
                Case 3
                    x1 = x1
            End Select

            mkota0 = mkota0 & x1
            ' The letter steps put "      0" in y1 whenever both letter sums are 0, so these two
            ' checks replace the whole row. If all three sums are 0, the row is ten blanks and
            ' "0". If only the constant is nonzero, the row is eight blanks and the padded
            ' constant: h=4, i=3 gives eight blanks then " +7".
            If a + c = 0 And b + e = 0 And h + i = 0 Then

                mkota0 = "          0"

            End If

            If a + c = 0 And b + e = 0 And h + i <> 0 Then

                mkota0 = "        " & x1

            End If
        Else
            ' The subtraction branch clears the pieces and repeats the layout with b-e and a-c
            ' (each -18..18) and h-i (-19..19).
            x1 = ""
            y1 = ""
            e2 = ""
            VV = "-)"
            mkota0 = ""

            d = b - e
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString() & d2
                Case -1
                    mkota0 = "-" & d2
                Case 0
                    mkota0 = ""
                Case 1
                    mkota0 = "+" & d2
                Case Is > 0
                    mkota0 = "+" & d.ToString() & d2
            End Select
            Select Case mkota0.Length
                Case 0
                    e2 = "    "

                Case 1
                    e2 = "   " & mkota0
                Case 2
                    e2 = "  " & mkota0
                Case 3
                    e2 = " " & mkota0
                Case 4
                    e2 = mkota0

            End Select
            If b - e = 0 Then
                e2 = "    "
            End If
            ' As in the addition branch, only y1 and e2 carry into the answer row, because mkota0
            ' is rebuilt from them after this Select.
            d = a - c
            Select Case d
                Case Is < -1
                    mkota0 = d.ToString & a2 & mkota0
                    y1 = d.ToString & a2
                Case -1
                    mkota0 = "-" & a2 & mkota0
                    y1 = "-" & a2
                Case 0
                    If mkota0 = "" Then
                        mkota0 = ""
                        y1 = "      0"
                    Else
                        mkota0 = ""
                        Select Case b - e
                            Case Is < -1
                                mkota0 = (b - e).ToString() & d2
                            Case -1
                                mkota0 = "-" & d2
                            Case 1
                                mkota0 = d2
                            Case Is > 1
                                mkota0 = (b - e).ToString() & d2
                        End Select

                        y1 = "    "
                        e2 = ""
                        Select Case b - e
                            Case Is < -1
                                e2 = (b - e).ToString() & d2
                            Case -1
                                e2 = "-" & d2
                            Case 1
                                e2 = d2
                            Case Is > 1
                                e2 = (b - e).ToString() & d2
                        End Select
                        Select Case e2.Length
                            Case 0
                                e2 = "    "
                            Case 1
                                e2 = "   " & e2
                            Case 2
                                e2 = "  " & e2
                            Case 3
                                e2 = " " & e2
                            Case 4
                                e2 = e2
                        End Select

                    End If
                Case 1
                    mkota0 = a2 & mkota0
                    y1 = a2
                Case Is > 1
                    mkota0 = d.ToString & a2 & mkota0
                    y1 = d.ToString & a2

            End Select
            Select Case y1.Length
                Case 0
                    y1 = "    "
                Case 1
                    y1 = "   " & y1
                Case 2
                    y1 = "  " & y1
                Case 3
                    y1 = " " & y1
                Case 4
                    y1 = y1
            End Select
            mkota0 = y1 & e2

            d = h - i
            Select Case d
                Case Is < 0
                    x1 = d.ToString()
                Case 0
                    x1 = ""
                Case Is > 0
                    x1 = "+" & d.ToString()
            End Select
            Select Case x1.Length
                Case 1
                    x1 = "  " & x1
                Case 2
                    x1 = " " & x1
                Case 3
                    x1 = x1
            End Select
            mkota0 = mkota0 & x1
            ' Same whole-row overrides as the addition branch, for zero letter differences.
            If a - c = 0 And b - e = 0 And h - i = 0 Then
                mkota0 = "          0"
            End If

            If a - c = 0 And b - e = 0 And h - i <> 0 Then
                mkota0 = "        " & x1
            End If
        End If
        ' Rows and operator joined with backslashes, in the same layout as Siki5.
        monst0 = TT & "\" & VV & "\" & UU
    End Sub

End Class
