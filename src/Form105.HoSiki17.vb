' Builds one random pair of linear equations in x and y with a whole-number answer, writes them in
' a bracketed form with fractional or decimal coefficients, and prepares two worked elimination
' solutions. HoSiki17 draws small signed integers until Cramer's rule gives a nonzero determinant
' and nonzero whole answers below 10 in magnitude. It then divides each equation by common factors
' and by a random multiplier, so the printed coefficients become fractions or decimals while the
' solution stays the same. Results go into form fields: the question in monst(0) and monst0, the
' answers in mkota0, and the working in stkota0, stkota1 and stkota2, with '\' separating display
' lines. The method uses the form's rnd generator and Smallbai, and it calls syoki before it
' writes any field.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Runs in four stages: search for coefficients, reduce and rescale each equation, format the
    ''' question and answers, then format the worked solutions. Each stage reads the soto, naka,
    ''' tasu and teisu values the stage before it leaves behind, so the stages must keep this order.
    ''' </summary>
    Public Sub HoSiki17()
        Call syoki()    '初期化

        'タイプわけ
        miti(1) = 8
        '問題作成
        '--------問題文------------
        monst(0) = "次の連立方程式を解きなさい。"
        '--------------------------
        Dim keisu1X, keisu1Y, keisu2Y, keisu2X, teisu1, teisu2 As Integer
        ' Equation 1 is soto1(naka1X x + naka1Y y) + tasu1Y y = teisu1 and equation 2 is tasu2X x
        ' + soto2(naka2X x + naka2Y y) = teisu2. The keisu variables hold the expanded x and y
        ' coefficients of each equation, and teisu holds the right-hand sides.
        Dim baiX1, baiY1, baiX2, baiY2 As Integer
        Dim yakubun, yakubun2, yakubun3, yakubun4 As Integer
        Dim bumo1, bunsi1, bumo2, bunsi2, atai As Integer
        Dim baisu As Integer
        Dim naka2X, naka2Y, soto2, tasu2X, tasu1Y, naka1Y, soto1, naka1X As Integer
        ' These hold the printed text of each term, sign included. A term that opens an expression
        ' is written without '+', and a term that follows another one carries '+' when it is
        ' positive.
        Dim siki1X As String = ""
        Dim siki1Y As String = ""
        Dim siki2Y As String = ""
        Dim siki2X As String = ""
        Dim asel2X As String = ""
        Dim asel2Y As String = ""
        Dim teisuSt1 As String = ""
        Dim teisuSt2 As String = ""
        Dim bumokei1 As String = ""
        Dim bumokei2 As String = ""
        Dim bGyou As String = ""
        Dim cGyou As String = ""
        Dim enzan As String = ""
        Dim sel1X As String = ""
        Dim sel2X2 As String = ""
        Dim sel1Y As String = ""
        Dim sel2Y2 As String = ""
        Dim teisuSt3 As String = ""
        Dim teisuSt4 As String = ""
        Dim kekka As String = ""
        Dim soto1St As String = ""
        Dim naka1XSt As String = ""
        Dim naka1YSt As String = ""
        Dim tasu1YSt As String = ""
        Dim tasu2XSt As String = ""
        Dim soto2St As String = ""
        Dim naka2XSt As String = ""
        Dim naka2YSt As String = ""

        '変数
        asel2X = "x"
        asel2Y = "y"
        ' Discards whole draws until the system has a nonzero determinant and both answers reduce
        ' to integers (denominator 1) that are nonzero and below 10 in magnitude. The number of
        ' passes is random and has no fixed limit.
        Do
            ' Draws the parts of equation 1, each with magnitude 1 to 9 and a random sign, and
            ' redraws until neither expanded coefficient cancels to zero. For example, soto1=2,
            ' naka1Y=-1 and tasu1Y=2 give keisu1Y=0, so that draw is repeated.
            Do
                soto1 = rnd.Next(1, 10) '★
                '符号
                If rnd.Next(0, 2) < 1 Then soto1 = -1 * soto1
                naka1X = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then naka1X = -1 * naka1X
                naka1Y = rnd.Next(1, 10) '★
                '符号
                If rnd.Next(0, 2) < 1 Then naka1Y = -1 * naka1Y
                tasu1Y = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then tasu1Y = -1 * tasu1Y

                keisu1X = soto1 * naka1X
                keisu1Y = soto1 * naka1Y + tasu1Y
            Loop While Not (keisu1X <> 0 And keisu1Y <> 0)

            ' Does the same for equation 2, where the x coefficient tasu2X + soto2*naka2X can
            ' cancel, for example tasu2X=3, soto2=-1 and naka2X=3.
            Do
                tasu2X = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then tasu2X = -1 * tasu2X
                soto2 = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then soto2 = -1 * soto2
                naka2X = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then naka2X = -1 * naka2X
                naka2Y = rnd.Next(1, 10)
                '符号
                If rnd.Next(0, 2) < 1 Then naka2Y = -1 * naka2Y
                '結果
                keisu2X = tasu2X + soto2 * naka2X
                keisu2Y = soto2 * naka2Y
            Loop While Not (keisu2X <> 0 And keisu2Y <> 0)

            ' The right-hand sides are drawn directly as 1 to 9 with a sign, so they are never
            ' zero.
            teisu1 = rnd.Next(1, 10)
            '符号
            If rnd.Next(0, 2) < 1 Then teisu1 = -1 * teisu1
            teisu2 = rnd.Next(1, 10)
            '符号
            If rnd.Next(0, 2) < 1 Then teisu2 = -1 * teisu2

            ' Cramer's rule gives x = (teisu1*keisu2Y - keisu1Y*teisu2) / determinant. Example:
            ' keisu 2,3 and 2,-1 with teisu 7 and 3 give -16/-8, which the next steps turn into
            ' 16/8 and then into x=2.
            bunsi1 = teisu1 * keisu2Y - keisu1Y * teisu2

            bumo1 = keisu1X * keisu2Y - keisu1Y * keisu2X

            ' Moves the sign into the numerator so the denominator is positive, because the
            ' acceptance test needs the denominator to be exactly 1.
            If bumo1 < 0 Then
                bumo1 = -1 * bumo1
                bunsi1 = -1 * bunsi1
            End If
            ' Keeps the largest value up to 2000 that divides both numbers. VB Mod returns 0 for
            ' negative multiples as well, so the sign does not matter. A zero determinant leaves a
            ' denominator of 0, never 1, so such a draw is rejected.
            yakubun = 1
            For sugu As Integer = 1 To 2000
                If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
            Next
            ' Both numbers are exact multiples of yakubun, so the Double division leaves no
            ' remainder and CInt only converts the type.
            bunsi1 = CInt(bunsi1 / yakubun)
            bumo1 = CInt(bumo1 / yakubun)
            ' Builds the answer text: a plain integer when the denominator is 1, and otherwise the
            ' '#n/d#' fraction markup with any minus sign placed in front. Only the integer form
            ' can pass the loop test.
            If bumo1 = 1 Then
                bumokei1 = "x=" & bunsi1.ToString
            Else
                If bunsi1 < 0 Then
                    bumokei1 = "x=-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                Else
                    bumokei1 = "x=#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                End If
            End If

            ' Applies the same rule to y. Its denominator is the negated determinant, so it is
            ' zero exactly when the x denominator is. Example: 7*2 - 2*3 = 8 over 3*2 - 2*(-1) = 8
            ' gives y=1.
            bunsi2 = teisu1 * keisu2X - keisu1X * teisu2

            bumo2 = keisu1Y * keisu2X - keisu1X * keisu2Y
            If bumo2 < 0 Then
                bumo2 = -1 * bumo2
                bunsi2 = -1 * bunsi2
            End If
            yakubun = 1
            For sugu As Integer = 1 To 2000
                If bunsi2 Mod sugu = 0 And bumo2 Mod sugu = 0 Then yakubun = sugu
            Next
            bunsi2 = CInt(bunsi2 / yakubun)
            bumo2 = CInt(bumo2 / yakubun)
            If bumo2 = 1 Then
                bumokei2 = "y=" & bunsi2.ToString
            Else
                If bunsi2 < 0 Then
                    bumokei2 = "y=-#" & Math.Abs(bunsi2).ToString & "/" & bumo2.ToString & "#"
                Else
                    bumokei2 = "y=#" & Math.Abs(bunsi2).ToString & "/" & bumo2.ToString & "#"
                End If
            End If

            '条件
            '答が0でない
        Loop While Not (Not (keisu1X * keisu2Y = keisu1Y * keisu2X) _
                         And bumo1 = 1 And bumo2 = 1 _
                         And Math.Abs(bunsi1) < 10 And Math.Abs(bunsi2) < 10 _
                         And bumokei1 <> "x=0" And bumokei2 <> "y=0")

        ' Divides soto1, tasu1Y and teisu1 by their largest common factor up to 10. These are the
        ' terms outside the parentheses, so this divides the whole equation and keeps its
        ' solution; for example 2, 4 and 6 become 1, 2 and 3.
        bunsi1 = soto1
        bunsi2 = tasu1Y
        bumo1 = teisu1
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        soto1 = CInt(bunsi1 / yakubun)
        tasu1Y = CInt(bunsi2 / yakubun)
        teisu1 = CInt(bumo1 / yakubun)

        ' Next divides the bracket contents together with tasu1Y and teisu1, which again divides
        ' the whole equation while soto1 stays outside. For example, (2x+4y)+6y=8 becomes
        ' (x+2y)+3y=4.
        bunsi1 = naka1X
        bunsi2 = naka1Y
        bumo1 = tasu1Y
        bumo2 = teisu1
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 And bumo1 Mod sugu = 0 And bumo2 Mod sugu = 0 Then yakubun = sugu
        Next
        naka1X = CInt(bunsi1 / yakubun)
        naka1Y = CInt(bunsi2 / yakubun)
        tasu1Y = CInt(bumo1 / yakubun)
        teisu1 = CInt(bumo2 / yakubun)

        ' Applies the same two reductions to equation 2: first to the terms outside the
        ' parentheses, then to the bracket contents together with tasu2X and teisu2.
        bunsi1 = tasu2X
        bunsi2 = soto2
        bumo1 = teisu2
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        tasu2X = CInt(bunsi1 / yakubun)
        soto2 = CInt(bunsi2 / yakubun)
        teisu2 = CInt(bumo1 / yakubun)

        bunsi1 = tasu2X
        bunsi2 = naka2X
        bumo1 = naka2Y
        bumo2 = teisu2
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 And bumo1 Mod sugu = 0 And bumo2 Mod sugu = 0 Then yakubun = sugu
        Next
        tasu2X = CInt(bunsi1 / yakubun)
        naka2X = CInt(bunsi2 / yakubun)
        naka2Y = CInt(bumo1 / yakubun)
        teisu2 = CInt(bumo2 / yakubun)

        '1つ目の式
        bunsi1 = soto1
        ' Splits soto1, tasu1Y and teisu1 into parts. yakubun is the factor shared by all three,
        ' yakubun2, yakubun3 and yakubun4 are the factors shared by each pair, and bunsi1, atai
        ' and bunsi2 keep what remains. Example: 2, 3 and 6 give yakubun3=3, yakubun4=2 and
        ' remainders 1, 1 and 1.
        atai = tasu1Y
        bunsi2 = teisu1
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And atai Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        atai = CInt(atai / yakubun)
        bunsi2 = CInt(bunsi2 / yakubun)

        yakubun2 = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And atai Mod sugu = 0 Then yakubun2 = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun2)
        atai = CInt(atai / yakubun2)

        yakubun3 = 1
        For sugu As Integer = 1 To 10
            If atai Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun3 = sugu
        Next
        atai = CInt(atai / yakubun3)
        bunsi2 = CInt(bunsi2 / yakubun3)

        yakubun4 = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun4 = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun4)
        bunsi2 = CInt(bunsi2 / yakubun4)

        '答えの調整
        Select Case rnd.Next(0, 7)
            ' Chooses baisu, the divisor for the three outside terms, as a random product. Every
            ' case includes all four shared factors plus a different choice of the remaining
            ' parts. Example: with 2, 1 and 7 and no shared factors, cases 0 to 6 give 14, 2, 1,
            ' 7, 2, 14 and 7. The sign of baisu follows the remaining parts it includes.
            Case 0
                baisu = bunsi1 * atai * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 1
                baisu = bunsi1 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 2
                baisu = atai * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 3
                baisu = bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 4
                baisu = bunsi1 * atai * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 5
                baisu = bunsi1 * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 6
                baisu = atai * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
        End Select

        'かっこの外の係数
        bunsi1 = soto1
        ' Prints soto1 divided by baisu, with the sign moved to the numerator and the fraction
        ' reduced using divisors up to 1000. Because this coefficient stands directly before '(',
        ' a value of 1 prints nothing and -1 prints only '-'.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < -1
                    soto1St = bunsi1.ToString
                Case -1
                    soto1St = "-"
                Case 1
                    soto1St = ""
                Case Is > 1
                    soto1St = bunsi1.ToString
            End Select
        Else
            ' The denominators in this list have no prime factors other than 2 and 5, so the
            ' quotient is a terminating decimal and is printed as one, for example 1/2 as 0.5. Any
            ' other denominator uses the '#n/d#' markup.
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                soto1St = (bunsi1 / bumo1).ToString
            Else
                If bunsi1 < 0 Then
                    soto1St = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                Else
                    soto1St = "#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                End If
            End If
        End If

        'x項
        Select Case naka1X
            ' naka1X opens the parentheses, so it gets no '+'. A coefficient of 1 or -1 prints as
            ' just the variable or '-x'.
            Case Is < -1
                naka1XSt = naka1X.ToString & asel2X
            Case -1
                naka1XSt = "-" & asel2X
            Case 1
                naka1XSt = asel2X
            Case Is > 1
                naka1XSt = naka1X.ToString & asel2X
        End Select

        'y項
        Select Case naka1Y
            ' naka1Y follows the x term, so a positive value needs an explicit '+'.
            Case Is < -1
                naka1YSt = naka1Y.ToString & asel2Y
            Case -1
                naka1YSt = "-" & asel2Y
            Case 1
                naka1YSt = "+" & asel2Y
            Case Is > 1
                naka1YSt = "+" & naka1Y.ToString & asel2Y
        End Select

        'かっこの外のy項
        bunsi1 = tasu1Y
        ' Divides tasu1Y by baisu the same way; since it follows ')', it carries '+' when
        ' positive. Example: soto1=2, naka 1 and 1, tasu1Y=1 and teisu1=7 print as
        ' '(x+y)+0.5y=3.5' when baisu=2, and as '#2/7#(x+y)+#1/7#y=1' when baisu=7.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < -1
                    tasu1YSt = bunsi1.ToString & asel2Y
                Case -1
                    tasu1YSt = "-" & asel2Y
                Case 1
                    tasu1YSt = "+" & asel2Y
                Case Is > 1
                    tasu1YSt = "+" & bunsi1.ToString & asel2Y
            End Select
        Else
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                If bunsi1 < 0 Then
                    tasu1YSt = (bunsi1 / bumo1).ToString & asel2Y
                Else
                    tasu1YSt = "+" & (bunsi1 / bumo1).ToString & asel2Y
                End If
            Else
                If bunsi1 < 0 Then
                    tasu1YSt = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#" & asel2Y
                Else
                    tasu1YSt = "+#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#" & asel2Y
                End If
            End If
        End If

        '定数項
        bunsi1 = teisu1
        ' Divides the right-hand side of equation 1 by baisu. teisu1 is nonzero at this point, so
        ' one of the two cases always fills teisuSt1.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < 0
                    teisuSt1 = bunsi1.ToString
                Case Is > 0
                    teisuSt1 = bunsi1.ToString
            End Select
        Else
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                teisuSt1 = (bunsi1 / bumo1).ToString
            Else
                If bunsi1 < 0 Then
                    teisuSt1 = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                Else
                    teisuSt1 = "#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                End If
            End If
        End If

        '2つ目の式
        bunsi1 = tasu2X
        ' Equation 2 gets its own factor split and its own random baisu, so the two equations are
        ' rescaled independently.
        atai = soto2
        bunsi2 = teisu2
        yakubun = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And atai Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        atai = CInt(atai / yakubun)
        bunsi2 = CInt(bunsi2 / yakubun)

        yakubun2 = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And atai Mod sugu = 0 Then yakubun2 = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun2)
        atai = CInt(atai / yakubun2)

        yakubun3 = 1
        For sugu As Integer = 1 To 10
            If atai Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun3 = sugu
        Next
        atai = CInt(atai / yakubun3)
        bunsi2 = CInt(bunsi2 / yakubun3)

        yakubun4 = 1
        For sugu As Integer = 1 To 10
            If bunsi1 Mod sugu = 0 And bunsi2 Mod sugu = 0 Then yakubun4 = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun4)
        bunsi2 = CInt(bunsi2 / yakubun4)

        '答えの調整
        Select Case rnd.Next(0, 7)
            Case 0
                baisu = bunsi1 * atai * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 1
                baisu = bunsi1 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 2
                baisu = atai * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 3
                baisu = bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 4
                baisu = bunsi1 * atai * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 5
                baisu = bunsi1 * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
            Case 6
                baisu = atai * bunsi2 * yakubun * yakubun2 * yakubun3 * yakubun4
        End Select

        'かっこの外のx項
        bunsi1 = tasu2X
        ' tasu2X opens equation 2, so unlike tasu1Y it gets no leading '+'.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < -1
                    tasu2XSt = bunsi1.ToString & asel2X
                Case -1
                    tasu2XSt = "-" & asel2X
                Case 1
                    tasu2XSt = asel2X
                Case Is > 1
                    tasu2XSt = bunsi1.ToString & asel2X
            End Select
        Else
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                tasu2XSt = (bunsi1 / bumo1).ToString & asel2X
            Else
                If bunsi1 < 0 Then
                    tasu2XSt = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#" & asel2X
                Else
                    tasu2XSt = "#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#" & asel2X
                End If
            End If
        End If

        'かっこの外の係数
        bunsi1 = soto2
        ' soto2 follows the tasu2X term and stands before '(', so it carries '+' when positive. A
        ' value of 1 or -1 prints as a bare '+' or '-'.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < -1
                    soto2St = bunsi1.ToString
                Case -1
                    soto2St = "-"
                Case 1
                    soto2St = "+"
                Case Is > 1
                    soto2St = "+" & bunsi1.ToString
            End Select
        Else
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                If bunsi1 < 0 Then
                    soto2St = (bunsi1 / bumo1).ToString
                Else
                    soto2St = "+" & (bunsi1 / bumo1).ToString
                End If
            Else
                If bunsi1 < 0 Then
                    soto2St = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                Else
                    soto2St = "+#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                End If
            End If
        End If

        'x項
        Select Case naka2X
            ' Like naka1X and naka1Y, the bracket contents are printed undivided, because baisu
            ' rescales only the terms outside the parentheses.
            Case Is < -1
                naka2XSt = naka2X.ToString & asel2X
            Case -1
                naka2XSt = "-" & asel2X
            Case 1
                naka2XSt = asel2X
            Case Is > 1
                naka2XSt = naka2X.ToString & asel2X
        End Select

        'y項
        Select Case naka2Y
            Case Is < -1
                naka2YSt = naka2Y.ToString & asel2Y
            Case -1
                naka2YSt = "-" & asel2Y
            Case 1
                naka2YSt = "+" & asel2Y
            Case Is > 1
                naka2YSt = "+" & naka2Y.ToString & asel2Y
        End Select

        '定数項
        bunsi1 = teisu2
        ' Divides the right-hand side of equation 2 by its own baisu, with the same decimal and
        ' fraction rules.
        bumo1 = baisu
        If bumo1 < 0 Then
            bunsi1 = -1 * bunsi1
            bumo1 = -1 * bumo1
        End If
        yakubun = 1
        For sugu As Integer = 1 To 1000
            If bunsi1 Mod sugu = 0 And bumo1 Mod sugu = 0 Then yakubun = sugu
        Next
        bunsi1 = CInt(bunsi1 / yakubun)
        bumo1 = CInt(bumo1 / yakubun)
        If bumo1 = 1 Then
            Select Case bunsi1
                Case Is < 0
                    teisuSt2 = bunsi1.ToString
                Case Is > 0
                    teisuSt2 = bunsi1.ToString
            End Select
        Else
            If bumo1 = 2 Or bumo1 = 4 Or bumo1 = 5 Or bumo1 = 8 Or bumo1 = 10 Or bumo1 = 20 Or bumo1 = 25 Or bumo1 = 40 Or bumo1 = 50 Then
                teisuSt2 = (bunsi1 / bumo1).ToString
            Else
                If bunsi1 < 0 Then
                    teisuSt2 = "-#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                Else
                    teisuSt2 = "#" & Math.Abs(bunsi1).ToString & "/" & bumo1.ToString & "#"
                End If
            End If
        End If

        '問題文
        bGyou = soto1St & "(" & naka1XSt & naka1YSt & ")" & tasu1YSt & "=" & teisuSt1
        ' Assembles equation 2 as 'tasu2X x soto2(...)=teisu2'. monst0 joins the two equations
        ' with '\', and mkota0 joins the two answers the same way, for example 'x=2\y=1'.
        cGyou = tasu2XSt & soto2St & "(" & naka2XSt & naka2YSt & ")=" & teisuSt2
        monst0 = bGyou & "\" & cGyou
        mkota0 = bumokei1 & "\" & bumokei2

        ' Recomputes the expanded coefficients from the reduced parts so that the working matches
        ' the integer form in stkota2. The reductions divided whole equations, so the answers in
        ' bumokei1 and bumokei2 still hold.
        keisu1X = soto1 * naka1X
        keisu1Y = soto1 * naka1Y + tasu1Y
        keisu2X = tasu2X + soto2 * naka2X
        keisu2Y = soto2 * naka2Y

        'xの係数を揃える
        baiX1 = CInt(Smallbai(Math.Abs(keisu1X), Math.Abs(keisu2X)) / Math.Abs(keisu1X))
        ' baiX1 and baiX2 are Smallbai's value for the two x coefficients' absolute values,
        ' divided by each of them. When that value is a common multiple, both scaled rows have x
        ' coefficients of equal size. Example: keisu1X=2 and keisu2X=3 with a value of 6 give
        ' multipliers 3 and 2.
        Select Case keisu1X * baiX1
            Case Is < -1
                sel1X = (keisu1X * baiX1).ToString & asel2X
            Case -1
                sel1X = "-" & asel2X
            Case 1
                sel1X = asel2X
            Case Is > 1
                sel1X = (keisu1X * baiX1).ToString & asel2X
        End Select

        Select Case keisu1Y * baiX1
            Case Is < -1
                sel2X2 = (keisu1Y * baiX1).ToString & asel2Y
            Case -1
                sel2X2 = "-" & asel2Y
            Case 1
                sel2X2 = "+" & asel2Y
            Case Is > 1
                sel2X2 = "+" & (keisu1Y * baiX1).ToString & asel2Y
        End Select
        ' The scaled right-hand side is printed as a plain integer with its own sign.
        teisuSt3 = (teisu1 * baiX1).ToString

        baiX2 = CInt(Smallbai(Math.Abs(keisu1X), Math.Abs(keisu2X)) / Math.Abs(keisu2X))
        Select Case keisu2X * baiX2
            Case Is < -1
                sel1Y = (keisu2X * baiX2).ToString & asel2X
            Case -1
                sel1Y = "-" & asel2X
            Case 1
                sel1Y = asel2X
            Case Is > 1
                sel1Y = (keisu2X * baiX2).ToString & asel2X
        End Select

        Select Case keisu2Y * baiX2
            Case Is < -1
                sel2Y2 = (keisu2Y * baiX2).ToString & asel2Y
            Case -1
                sel2Y2 = "-" & asel2Y
            Case 1
                sel2Y2 = "+" & asel2Y
            Case Is > 1
                sel2Y2 = "+" & (keisu2Y * baiX2).ToString & asel2Y
        End Select
        teisuSt4 = (teisu2 * baiX2).ToString

        ' If the x coefficients share a sign, the rows are subtracted ('-)'); otherwise they are
        ' added ('+)'). Either way x cancels, leaving a y term and a constant. Example: 2x+3y=7
        ' and 2x-y=3 give '-)' and 4y=4. teisuSt1 is reused here because bGyou has already taken
        ' its question text.
        If keisu1X * keisu2X > 0 Then
            enzan = "-)"
            'y項
            Select Case baiX1 * keisu1Y - baiX2 * keisu2Y
                Case Is < -1
                    kekka = (baiX1 * keisu1Y - baiX2 * keisu2Y).ToString & asel2Y
                Case -1
                    kekka = "-" & asel2Y
                Case 1
                    kekka = asel2Y
                Case Is > 1
                    kekka = (baiX1 * keisu1Y - baiX2 * keisu2Y).ToString & asel2Y
            End Select
            '定数項
            teisuSt1 = (teisu1 * baiX1 - teisu2 * baiX2).ToString
        Else
            enzan = "+)"
            'y項
            Select Case baiX1 * keisu1Y + baiX2 * keisu2Y
                Case Is < -1
                    kekka = (baiX1 * keisu1Y + baiX2 * keisu2Y).ToString & asel2Y
                Case -1
                    kekka = "-" & asel2Y
                Case 1
                    kekka = asel2Y
                Case Is > 1
                    kekka = (baiX1 * keisu1Y + baiX2 * keisu2Y).ToString & asel2Y
            End Select
            '定数項
            teisuSt1 = (teisu1 * baiX1 + teisu2 * baiX2).ToString
        End If
        ' Each term is padded to 5 characters so the x and y columns of the two rows line up.
        sel1X = sel1X.PadLeft(5)
        sel2X2 = sel2X2.PadLeft(5)
        sel1Y = sel1Y.PadLeft(5)
        sel2Y2 = sel2Y2.PadLeft(5)
        ' Five leading spaces place the result, which holds only a y term, under the y column.
        kekka = "     " & kekka.PadLeft(5)
        ' Builds the working for eliminating x: scaled row 1, scaled row 2, the operator, the
        ' result row and finally the y answer, separated by '\'.
        stkota0 = sel1X & sel2X2 & "=" & teisuSt3 & "\" & sel1Y & sel2Y2 & "=" & teisuSt4 & "\" & enzan & "\" & kekka & "=" & teisuSt1 & "\" & bumokei2

        'yの係数を揃える
        baiY1 = CInt(Smallbai(Math.Abs(keisu1Y), Math.Abs(keisu2Y)) / Math.Abs(keisu1Y))
        ' Repeats the procedure with multipliers taken from the y coefficients, this time
        ' eliminating y.
        Select Case keisu1X * baiY1
            Case Is < -1
                sel1X = (keisu1X * baiY1).ToString & asel2X
            Case -1
                sel1X = "-" & asel2X
            Case 1
                sel1X = asel2X
            Case Is > 1
                sel1X = (keisu1X * baiY1).ToString & asel2X
        End Select

        Select Case keisu1Y * baiY1
            Case Is < -1
                sel2X2 = (keisu1Y * baiY1).ToString & asel2Y
            Case -1
                sel2X2 = "-" & asel2Y
            Case 1
                sel2X2 = "+" & asel2Y
            Case Is > 1
                sel2X2 = "+" & (keisu1Y * baiY1).ToString & asel2Y
        End Select
        teisuSt3 = (teisu1 * baiY1).ToString

        baiY2 = CInt(Smallbai(Math.Abs(keisu1Y), Math.Abs(keisu2Y)) / Math.Abs(keisu2Y))
        Select Case keisu2X * baiY2
            Case Is < -1
                sel1Y = (keisu2X * baiY2).ToString & asel2X
            Case -1
                sel1Y = "-" & asel2X
            Case 1
                sel1Y = asel2X
            Case Is > 1
                sel1Y = (keisu2X * baiY2).ToString & asel2X
        End Select

        Select Case keisu2Y * baiY2
            Case Is < -1
                sel2Y2 = (keisu2Y * baiY2).ToString & asel2Y
            Case -1
                sel2Y2 = "-" & asel2Y
            Case 1
                sel2Y2 = "+" & asel2Y
            Case Is > 1
                sel2Y2 = "+" & (keisu2Y * baiY2).ToString & asel2Y
        End Select
        teisuSt4 = (teisu2 * baiY2).ToString

        ' Applies the same sign rule to the y coefficients; the result keeps only the x term and
        ' the constant.
        If keisu1Y * keisu2Y > 0 Then
            enzan = "-)"
            'x項
            Select Case baiY1 * keisu1X - baiY2 * keisu2X
                Case Is < -1
                    kekka = (baiY1 * keisu1X - baiY2 * keisu2X).ToString & asel2X
                Case -1
                    kekka = "-" & asel2X
                Case 1
                    kekka = asel2X
                Case Is > 1
                    kekka = (baiY1 * keisu1X - baiY2 * keisu2X).ToString & asel2X
            End Select
            '定数項
            teisuSt1 = (teisu1 * baiY1 - teisu2 * baiY2).ToString
        Else
            enzan = "+)"
            'x項
            Select Case baiY1 * keisu1X + baiY2 * keisu2X
                Case Is < -1
                    kekka = (baiY1 * keisu1X + baiY2 * keisu2X).ToString & asel2X
                Case -1
                    kekka = "-" & asel2X
                Case 1
                    kekka = asel2X
                Case Is > 1
                    kekka = (baiY1 * keisu1X + baiY2 * keisu2X).ToString & asel2X
            End Select
            '定数項
            teisuSt1 = (teisu1 * baiY1 + teisu2 * baiY2).ToString
        End If
        sel1X = sel1X.PadLeft(5)
        sel2X2 = sel2X2.PadLeft(5)
        sel1Y = sel1Y.PadLeft(5)
        sel2Y2 = sel2Y2.PadLeft(5)
        ' The result here is an x term, so it is padded into the x column and trailing spaces fill
        ' the y column.
        kekka = kekka.PadLeft(5) & "     "
        ' Builds the working for eliminating y, ending with the x answer.
        stkota1 = sel1X & sel2X2 & "=" & teisuSt3 & "\" & sel1Y & sel2Y2 & "=" & teisuSt4 & "\" & enzan & "\" & kekka & "=" & teisuSt1 & "\" & bumokei1

        '整理した式
        'x項
        Select Case keisu1X
            ' Prints the expanded equations (keisu x + keisu y = teisu) with the same sign rules.
            ' The constants are the reduced teisu values, not the ones divided by baisu.
            Case Is < -1
                siki1X = keisu1X.ToString & asel2X
            Case -1
                siki1X = "-" & asel2X
            Case 1
                siki1X = asel2X
            Case Is > 1
                siki1X = keisu1X.ToString & asel2X
        End Select
        'y項
        Select Case keisu1Y
            Case Is < -1
                siki1Y = keisu1Y.ToString & asel2Y
            Case -1
                siki1Y = "-" & asel2Y
            Case 1
                siki1Y = "+" & asel2Y
            Case Is > 1
                siki1Y = "+" & keisu1Y.ToString & asel2Y
        End Select
        '定数項
        teisuSt1 = teisu1.ToString
        'x項
        Select Case keisu2X
            Case Is < -1
                siki2X = keisu2X.ToString & asel2X
            Case -1
                siki2X = "-" & asel2X
            Case 1
                siki2X = asel2X
            Case Is > 1
                siki2X = keisu2X.ToString & asel2X
        End Select
        'y項
        Select Case keisu2Y
            Case Is < -1
                siki2Y = keisu2Y.ToString & asel2Y
            Case -1
                siki2Y = "-" & asel2Y
            Case 1
                siki2Y = "+" & asel2Y
            Case Is > 1
                siki2Y = "+" & keisu2Y.ToString & asel2Y
        End Select
        '定数項
        teisuSt2 = teisu2.ToString
        ' stkota2 holds both expanded equations separated by '\', for example '2x+3y=7\2x-y=3'.
        stkota2 = siki1X & siki1Y & "=" & teisuSt1 & "\" & siki2X & siki2Y & "=" & teisuSt2
    End Sub

End Class
