' Generates random linear equations in x and y, with their exact answers and the worked steps of
' solving them by elimination, and stores the results as text in form-level fields. HoSiki8 shows
' integer coefficients. HoSiki9 shows every term divided by ten, so coefficients appear as
' decimals, and also gives the reduced integer form. Both methods call syoki and then draw
' coefficients until the system has a unique answer with small terms. They then write the problem
' to monst0, the answers to mkota0, and the x- and y-elimination steps to stkota0 and stkota1.
' Lines inside one value are joined by backslashes, and a fraction is written as
' numerator/denominator between # characters, with any minus sign placed before the first #.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Builds an integer problem of the form a*x + b*y = e and d*x + c*y = f; c is the y
    ''' coefficient of the second equation, not its x coefficient.
    ''' </summary>
    Public Sub HoSiki8()
        Call syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"


        Dim hyouji, a, b, e, c, d, f, seisyo, i, j, k, l, s, t, u, v As Integer
        hyouji = 0
        Dim str_a, str_b, str_c, str_d, str_e, str_f, str_anum, str_bnum, str_cnum, str_dnum As String
        str_a = ""
        str_b = ""
        str_c = ""
        str_d = ""
        str_dnum = ""
        Dim str_cdnum, str_addxtype, str_addytype, str_addyansnum, str_addyans_answer, str_x_kotae, str_add_x_answer, str_y_kotae, str_add_y_answer As String
        Dim str_ab_add, str_aby, str_ac_add, str_cy, str_adx, str_ady, str_bd_add, str_dx, str_ay, str_cx, str_bdx, str_bdx_num, str_bx, str_aanum As String
        str_aanum = ""
        str_adx = ""
        str_ady = ""
        str_bd_add = ""
        str_ab_add = ""
        str_ac_add = ""
        str_cdnum = ""
        Dim x, y, xnum, ynum As Integer
        str_addxtype = ""
        str_addytype = ""
        str_addyansnum = ""
        str_addyans_answer = ""
        str_x_kotae = ""
        str_add_x_answer = ""
        str_y_kotae = ""
        str_add_y_answer = ""

        str_a = "x"
        str_b = "y"
        '解く方程式1の作成
        Do
            ' The outer loop repeats the whole draw until a*c <> b*d, both reduced denominators
            ' are below 21 and both numerators lie strictly between -20 and 20. The inner loops
            ' redraw 11, 13, 17 and 19, so each coefficient's magnitude is one of 16 values from 1
            ' to 20.
            Do
                ' rnd.Next(1, 21) returns 1 through 20, so a coefficient is never 0.
                a = rnd.Next(1, 21)
            Loop Until a <> 11 And a <> 13 And a <> 17 And a <> 19
            ' rnd.Next(0, 2) returns 0 or 1, so the sign is flipped with even odds.
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Do
                b = rnd.Next(1, 21)
            Loop Until b <> 11 And b <> 13 And b <> 17 And b <> 19
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            Do
                c = rnd.Next(1, 21)
            Loop Until c <> 11 And c <> 13 And c <> 17 And c <> 19
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            Do
                d = rnd.Next(1, 21)
            Loop Until d <> 11 And d <> 13 And d <> 17 And d <> 19
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' The constants range from -29 to 29 and may be 0.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30

            ' Each equation is divided by the largest i from 1 to 10 that divides all three of its
            ' numbers. For example, 4x - 6y = 10 becomes 2x - 3y = 5, which leaves the solution
            ' unchanged.
            seisyo = 1
            For i = 1 To 10
                ' Mod on a negative value still gives 0 exactly when it is divisible, so signs do
                ' not affect the test. A constant of 0 passes for every i.
                If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then
                    seisyo = i
                End If
            Next
            ' The / operator yields a Double that is stored back into an Integer; the quotient is
            ' exact because seisyo divides each value.
            a = a / seisyo
            b = b / seisyo
            e = e / seisyo
            seisyo = 1
            For i = 1 To 10
                If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then
                    seisyo = i
                End If
            Next
            d = d / seisyo
            c = c / seisyo
            f = f / seisyo
            'ここまで小テストプラス

            'xの解を求める
            ynum = e * c - b * f
            ' By Cramer's rule, x = (e*c - b*f)/(a*c - b*d); ynum holds the numerator and xnum the
            ' denominator. For 2x+3y=7 and x-y=1 (a=2, b=3, e=7, d=1, c=-1, f=1), ynum = -10 and
            ' xnum = -5.
            xnum = a * c - b * d
            ' Moving the sign onto the numerator keeps the denominator positive, so the formatting
            ' below only tests ynum. The example becomes 10/5.
            If xnum < 0 Then
                xnum = -1 * xnum
                ynum = -1 * ynum
            End If
            ' The first pass divides by the largest common divisor, up to the denominator itself,
            ' so the fraction is in lowest terms (60/15 gives 4, where divisors only up to 20 left
            ' 12/3); the second pass finds nothing more. When the denominator is 0 the passes
            ' still run, and the loop test then discards the draw.
            seisyo = 1
            For k = 1 To xnum
                If ynum Mod k = 0 And xnum Mod k = 0 Then
                    seisyo = k
                End If
            Next
            ynum = ynum / seisyo
            xnum = xnum / seisyo
            seisyo = 1
            For k = 1 To 20
                If ynum Mod k = 0 And xnum Mod k = 0 Then
                    seisyo = k
                End If
            Next
            ynum = ynum / seisyo
            xnum = xnum / seisyo

            ' The example reduces to 2/1, so the integer branch writes x=2. A numerator of 0
            ' always ends here as x=0, because the first pass divides by the whole denominator.
            If xnum = 1 Then
                str_anum = "x=" & ynum.ToString
                str_addxtype = ynum.ToString
            Else
                ' The fraction inside the markers uses absolute values, so -3/4 is written as
                ' x=-#3/4#.
                If ynum < 0 Then
                    str_anum = "x=-#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                    str_addxtype = "-#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                Else
                    str_anum = "x=#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                    str_addxtype = "#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                End If
            End If
            'yの解を求める
            y = e * d - a * f
            ' y = (e*d - a*f)/(b*d - a*c), which is the same determinant with its sign flipped. In
            ' the example, y = (7-2)/(3+2) = 5/5.
            x = b * d - a * c
            If x < 0 Then
                x = -1 * x
                y = -1 * y
            End If
            ' The same two reduction passes bring 5/5 down to 1/1.
            seisyo = 1
            For k = 1 To x
                If y Mod k = 0 And x Mod k = 0 Then
                    seisyo = k
                End If
            Next
            y = y / seisyo
            x = x / seisyo
            seisyo = 1
            For k = 1 To 20
                If y Mod k = 0 And x Mod k = 0 Then
                    seisyo = k
                End If
            Next
            y = y / seisyo
            x = x / seisyo

            ' Here x is the reduced denominator of y, so the example writes y=1.
            If x = 1 Then
                str_aanum = "y=" & y.ToString
                str_addytype = y.ToString
            Else
                If y < 0 Then
                    str_aanum = "y=-#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                    str_addytype = "-#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                Else
                    str_aanum = "y=#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                    str_addytype = "#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And xnum < 21 And x < 21 And Math.Abs(ynum) < 20 And Math.Abs(y) < 20

        'ここから式2などの作成
        Select Case a
            ' The first term of a line has no plus sign, and a magnitude of 1 drops the digit:
            ' a=-3 gives -3x, a=-1 gives -x and a=1 gives x.
            Case < -1
                str_a = a.ToString & "x"
            Case = -1
                str_a = "-" & "x"
            Case = 1
                str_a = "x"
            Case > 1
                str_a = a.ToString & "x"
            Case Else
        End Select

        Select Case b
            ' The second term always carries its sign, so b=3 gives +3y and b=-1 gives -y, and the
            ' first equation reads 2x+3y=7.
            Case < -1
                str_b = b.ToString & "y"
            Case = -1
                str_b = "-" & "y"
            Case = 1
                str_b = "+" & "y"
            Case > 1
                str_b = "+" & b.ToString & "y"
            Case Else
        End Select

        '第3の式作成
        Select Case d
            ' The second equation uses the same rules, with d as its x term and c as its y term.
            Case < -1
                str_d = d.ToString & "x"
            Case = -1
                str_d = "-" & "x"
            Case = 1
                str_d = "x"
            Case > 1
                str_d = d.ToString & "x"
            Case Else
        End Select

        Select Case c
            Case < -1
                str_c = c.ToString & "y"
            Case = -1
                str_c = "-" & "y"
            Case = 1
                str_c = "+" & "y"
            Case > 1
                str_c = "+" & c.ToString & "y"
            Case Else
        End Select

        str_e = e.ToString
        str_f = f.ToString
        '式2と3を加法型に直す
        str_ab_add = str_a & str_b & "=" & str_e
        str_bd_add = str_d & str_c & "=" & str_f
        ' In the example, monst0 becomes 2x+3y=7\x-y=1 and mkota0 becomes x=2\y=1.
        monst0 = str_ab_add & "\" & str_bd_add
        mkota0 = str_anum & "\" & str_aanum
        'ここからxの係数を揃える
        'まず第一式を作成
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case < -1
                str_adx = (a * i).ToString & "x"
            Case = -1
                str_adx = "-" & "x"
            Case = 1
                str_adx = "x"
            Case > 1
                str_adx = (a * i).ToString & "x"
            Case Else
        End Select

        Select Case b * i
            Case < -1
                str_ady = (b * i).ToString & "y"
            Case = -1
                str_ady = "-" & "y"
            Case = 1
                str_ady = "+" & "y"
            Case > 1
                str_ady = "+" & (b * i).ToString & "y"
            Case Else
        End Select

        ' Only the constant is scaled here, because the terms above already include i.
        str_aby = (e * i).ToString
        'ここまで取りまとめて、次に第二式を作成
        j = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * j
            Case < -1
                str_dx = (d * j).ToString & "x"
            Case = -1
                str_dx = "-" & "x"
            Case = 1
                str_dx = "x"
            Case > 1
                str_dx = (d * j).ToString & "x"
            Case Else
        End Select

        Select Case c * j
            Case < -1
                str_cy = (c * j).ToString & "y"
            Case = -1
                str_cy = "-" & "y"

            Case = 1
                str_cy = "+" & "y"
            Case > 1
                str_cy = "+" & (c * j).ToString & "y"
            Case Else
        End Select

        str_cx = (f * j).ToString
        'ここまででそろえられた

        If a * d > 0 Then
            ' When a and d have the same sign, the scaled x terms are equal, so the second
            ' equation is subtracted; otherwise they are opposite and the equations are added. The
            ' "-)" or "+)" text is the operator line of the written work. In the example, 2x+3y=7
            ' minus 2x-2y=2 gives 5y=5.
            str_bdx = "-)"
            seisyo = i * b - j * c
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (i * b - j * c).ToString & "y"
                Case = -1
                    str_bdx_num = "-" & "y"
                ' The result line starts with this term, so a coefficient of 1 is written as y
                ' with no plus sign.
                Case = 1
                    str_bdx_num = "y"
                Case > 1
                    str_bdx_num = (i * b - j * c).ToString & "y"
                Case Else
            End Select
            ' The new constant is built from the same pair of multipliers: 7*1 - 1*2 = 5.
            str_bx = (e * i - f * j).ToString
        Else
            str_bdx = "+)"
            seisyo = i * b + j * c
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (i * b + j * c).ToString & "y"
                Case = -1
                    str_bdx_num = "-" & "y"
                Case = 1
                    str_bdx_num = "y"
                Case > 1
                    str_bdx_num = (i * b + j * c).ToString & "y"
                Case Else
            End Select
            str_bx = (e * i + f * j).ToString
        End If
        ' PadLeft(5) right-aligns each term in a five-character column, so the two scaled
        ' equations line up term by term.
        str_adx = str_adx.PadLeft(5)
        str_ady = str_ady.PadLeft(5)
        str_dx = str_dx.PadLeft(5)
        str_cy = str_cy.PadLeft(5)
        ' Five leading spaces leave the x column empty, which places the remaining y term under
        ' the y column.
        str_bdx_num = "     " & str_bdx_num.PadLeft(5)
        ' The lines are, in order: the scaled first equation, the scaled second equation, the
        ' operator, the result line and the y answer. Eliminating x leaves y.
        stkota0 = str_adx & str_ady & "=" & str_aby & "\" & str_dx & str_cy & "=" & str_cx & "\" & str_bdx & "\" & str_bdx_num & "=" & str_bx & "\" & str_aanum
        'yの係数をそろえる
        '第一式作成　
        k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * k
            Case < -1
                str_adx = (a * k).ToString & "x"
            Case = -1
                str_adx = "-" & "x"
            Case = 1
                str_adx = "x"
            Case > 1
                str_adx = (a * k).ToString & "x"
            Case Else
        End Select

        Select Case b * k
            Case < -1
                str_ady = (b * k).ToString & "y"
            Case = -1
                str_ady = "-" & "y"
            Case = 1
                str_ady = "+" & "y"
            Case > 1
                str_ady = "+" & (b * k).ToString & "y"
            Case Else
        End Select

        str_aby = (e * k).ToString
        'つづいて第二式の作成
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case < -1
                str_dx = (d * l).ToString & "x"
            Case = -1
                str_dx = "-" & "x"
            Case = 1
                str_dx = "x"
            Case > 1
                str_dx = (d * l).ToString & "x"
            Case Else
        End Select

        Select Case c * l
            Case < -1
                str_cy = (c * l).ToString & "y"
            Case = -1
                str_cy = "-" & "y"
            Case = 1
                str_cy = "+" & "y"
            Case > 1
                str_cy = "+" & (c * l).ToString & "y"
            Case Else
        End Select

        str_cx = (f * l).ToString

        ' Because b and c differ in sign in the example, the equations are added: 2x+3x = 5x and
        ' 7+3 = 10, giving 5x=10.
        If b * c > 0 Then
            str_bdx = "-)"
            seisyo = k * a - l * d
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (k * a - l * d).ToString & "x"
                Case = -1
                    str_bdx_num = "-" & "x"
                Case = 1
                    str_bdx_num = "x"
                Case > 1
                    str_bdx_num = (k * a - l * d).ToString & "x"
                Case Else
            End Select
            str_bx = (e * k - f * l).ToString
        Else
            str_bdx = "+)"
            seisyo = k * a + l * d
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (k * a + l * d).ToString & "x"
                Case = -1
                    str_bdx_num = "-" & "x"
                Case = 1
                    str_bdx_num = "x"
                Case > 1
                    str_bdx_num = (k * a + l * d).ToString & "x"
                Case Else
            End Select
            str_bx = (e * k + f * l).ToString
        End If
        str_adx = str_adx.PadLeft(5)
        str_ady = str_ady.PadLeft(5)
        str_dx = str_dx.PadLeft(5)
        str_cy = str_cy.PadLeft(5)
        ' The trailing five spaces keep this x term in the first column.
        str_bdx_num = str_bdx_num.PadLeft(5) & "     "
        ' Eliminating y leaves x, so this value ends with the x answer.
        stkota1 = str_adx & str_ady & "=" & str_aby & "\" & str_dx & str_cy & "=" & str_cx & "\" & str_bdx & "\" & str_bdx_num & "=" & str_bx & "\" & str_anum
        ' HoSiki8 sets stkota2 empty.
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds a problem whose displayed equations have every term divided by ten. The elimination
    ''' steps work from the equivalent integer equations, which are also written to stkota2.
    ''' </summary>
    Public Sub HoSiki9()
        Call syoki()
        miti(1) = 7
        ' Clears a 600 by 610 area of the drawing surface g to white before the new problem is
        ' built.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)

        monst(0) = "次の連立方程式を解きなさい。"


        Dim hyouji, a, b, e, c, d, f, seisyo, i, j, k, l, s, t, u, v As Integer
        hyouji = 0
        Dim str_a, str_b, str_c, str_d, str_e, str_f, str_anum, str_bnum, str_cnum, str_dnum As String
        str_a = ""
        str_b = ""
        str_c = ""
        str_d = ""
        str_dnum = ""
        Dim str_cdnum, str_addxtype, str_addytype, str_addyansnum, str_addyans_answer, str_x_kotae, str_add_x_answer, str_y_kotae, str_add_y_answer As String
        Dim str_ab_add, str_aby, str_ac_add, str_cy, str_adx, str_ady, str_bd_add, str_dx, str_ay, str_cx, str_bdx, str_bdx_num, str_bx, str_aanum As String
        str_aanum = ""
        str_adx = ""
        str_ady = ""
        str_bd_add = ""
        str_ab_add = ""
        str_ac_add = ""
        str_cdnum = ""
        Dim x, y, xnum, ynum As Integer
        str_addxtype = ""
        str_addytype = ""
        str_addyansnum = ""
        str_addyans_answer = ""
        str_x_kotae = ""
        str_add_x_answer = ""
        str_y_kotae = ""
        str_add_y_answer = ""

        str_a = "x"
        str_b = "y"
        '解く方程式1の作成
        Do
            ' The coefficient draws and the loop's exit test are the same as in HoSiki8.
            Do
                a = rnd.Next(1, 21)
            Loop Until a <> 11 And a <> 13 And a <> 17 And a <> 19
            If rnd.Next(0, 2) < 1 Then a = -1 * a
            Do
                b = rnd.Next(1, 21)
            Loop Until b <> 11 And b <> 13 And b <> 17 And b <> 19
            If rnd.Next(0, 2) < 1 Then b = -1 * b
            Do
                c = rnd.Next(1, 21)
            Loop Until c <> 11 And c <> 13 And c <> 17 And c <> 19
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            Do
                d = rnd.Next(1, 21)
            Loop Until d <> 11 And d <> 13 And d <> 17 And d <> 19
            If rnd.Next(0, 2) < 1 Then d = -1 * d
            ' Constants are multiples of ten from -90 to 90, so e/10 and f/10 display as whole
            ' numbers. e is redrawn when it is 0, but f may be 0.
            Do
                e = (rnd.Next(1, 20) - 10) * 10
            Loop Until e <> 0
            f = (rnd.Next(1, 20) - 10) * 10

            'xの解を求める
            ynum = e * c - b * f
            ' The answer is computed from the raw integers before any reduction. Dividing every
            ' term by ten keeps the solutions, so it is also the answer to the displayed decimal
            ' system. Sign handling, reduction and formatting match HoSiki8.
            xnum = a * c - b * d
            If xnum < 0 Then
                xnum = -1 * xnum
                ynum = -1 * ynum
            End If
            seisyo = 1
            For k = 1 To xnum
                If ynum Mod k = 0 And xnum Mod k = 0 Then
                    seisyo = k
                End If
            Next
            ynum = ynum / seisyo
            xnum = xnum / seisyo
            seisyo = 1
            For k = 1 To 20
                If ynum Mod k = 0 And xnum Mod k = 0 Then
                    seisyo = k
                End If
            Next
            ynum = ynum / seisyo
            xnum = xnum / seisyo

            If xnum = 1 Then
                str_anum = "x=" & ynum.ToString
                str_addxtype = ynum.ToString
            Else
                If ynum < 0 Then
                    str_anum = "x=-#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                    str_addxtype = "-#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                Else
                    str_anum = "x=#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                    str_addxtype = "#" & Math.Abs(ynum).ToString & "/" & xnum.ToString & "#"
                End If
            End If
            'yの解を求める
            y = e * d - a * f
            x = b * d - a * c
            If x < 0 Then
                x = -1 * x
                y = -1 * y
            End If
            seisyo = 1
            For k = 1 To x
                If y Mod k = 0 And x Mod k = 0 Then
                    seisyo = k
                End If
            Next
            y = y / seisyo
            x = x / seisyo
            seisyo = 1
            For k = 1 To 20
                If y Mod k = 0 And x Mod k = 0 Then
                    seisyo = k
                End If
            Next
            y = y / seisyo
            x = x / seisyo

            If x = 1 Then
                str_aanum = "y=" & y.ToString
                str_addytype = y.ToString
            Else
                If y < 0 Then
                    str_aanum = "y=-#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                    str_addytype = "-#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                Else
                    str_aanum = "y=#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                    str_addytype = "#" & Math.Abs(y).ToString & "/" & x.ToString & "#"
                End If
            End If
        Loop Until a * c <> b * d And xnum < 21 And x < 21 And Math.Abs(ynum) < 20 And Math.Abs(y) < 20

        'ここから式2などの作成

        'str_aを10分の1に直す
        str_a = (a / 10).ToString & "x"
        ' a/10 is Double division, so a=3 shows as 0.3x and a=-15 as -1.5x, in the current
        ' culture's number format. Only a=±10 gives ±1, which is shortened to x or -x.
        If a / 10 = 1 Then str_a = "x"
        If a / 10 = -1 Then str_a = "-x"

        '次にstr_bを10分の1に直す
        str_b = (b / 10).ToString & "y"
        ' Only a positive b gets a plus sign, because the Double text already carries any minus
        ' sign: b=4 gives +0.4y, b=-4 gives -0.4y and b=10 gives +y.
        If b > 0 Then str_b = "+" & str_b
        If b / 10 = 1 Then str_b = "+y"
        If b / 10 = -1 Then str_b = "-y"

        '第3の式作成
        'str_dを10分の1に直す
        str_d = (d / 10).ToString & "x"
        ' The second equation follows the same rules, with d as its x term.
        If d / 10 = 1 Then str_d = "x"
        If d / 10 = -1 Then str_d = "-x"

        '次にstr_cを10分の1に直す
        str_c = (c / 10).ToString & "y"
        ' c is the y term of the second equation, and it gets the same sign rules as b.
        If c > 0 Then str_c = "+" & str_c
        If c / 10 = 1 Then str_c = "+y"
        If c / 10 = -1 Then str_c = "-y"

        ' e and f are multiples of ten, so e=50 displays as 5 and f=0 as 0.
        str_e = (e / 10).ToString
        str_f = (f / 10).ToString
        '式2と3を加法型に直す
        str_ab_add = str_a & str_b & "=" & str_e
        str_bd_add = str_d & str_c & "=" & str_f
        ' For a=2, b=3, e=50, d=1, c=-1, f=0, monst0 is 0.2x+0.3y=5\0.1x-0.1y=0. The answers in
        ' mkota0 are then x=10 and y=10.
        monst0 = str_ab_add & "\" & str_bd_add
        mkota0 = str_anum & "\" & str_aanum

        'xの係数をそろえる
        '第一式作成　最大公約数で割る
        seisyo = 1
        ' Each pass divides the first equation by the largest i from 1 to 20 that divides a, b and
        ' e. Because e is a multiple of ten, this often removes part of the scale; for example,
        ' 4x+6y=20 becomes 2x+3y=10.
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then
                seisyo = i
            End If
        Next
        a = a / seisyo
        b = b / seisyo
        e = e / seisyo
        seisyo = 1
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then
                seisyo = i
            End If
        Next
        a = a / seisyo
        b = b / seisyo
        e = e / seisyo
        seisyo = 1
        For i = 1 To 20
            If a Mod i = 0 And b Mod i = 0 And e Mod i = 0 Then
                seisyo = i
            End If
        Next
        a = a / seisyo
        b = b / seisyo
        e = e / seisyo
        seisyo = 1
        For i = 1 To 20
            ' The second equation is reduced the same way. When f is 0, only d and c limit the
            ' divisor, so 2x-2y=0 becomes x-y=0.
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then
                seisyo = i
            End If
        Next
        d = d / seisyo
        c = c / seisyo
        f = f / seisyo

        seisyo = 1
        For i = 1 To 20
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then
                seisyo = i
            End If
        Next
        d = d / seisyo
        c = c / seisyo
        f = f / seisyo

        seisyo = 1
        For i = 1 To 20
            If d Mod i = 0 And c Mod i = 0 And f Mod i = 0 Then
                seisyo = i
            End If
        Next
        d = d / seisyo
        c = c / seisyo
        f = f / seisyo

        ' Elimination uses the reduced integer coefficients, not the decimals shown in monst0. The
        ' two systems are equivalent, so the final lines still end in the answers stored in
        ' mkota0.
        i = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * i
            Case < -1
                str_adx = (a * i).ToString & "x"
            Case = -1
                str_adx = "-" & "x"
            Case = 1
                str_adx = "x"
            Case > 1
                str_adx = (a * i).ToString & "x"
            Case Else
        End Select

        Select Case b * i
            Case < -1
                str_ady = (b * i).ToString & "y"
            Case = -1
                str_ady = "-" & "y"
            Case = 1
                str_ady = "+" & "y"
            Case > 1
                str_ady = "+" & (b * i).ToString & "y"
            Case Else
        End Select

        str_aby = (e * i).ToString
        '第二式の作成
        j = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * j
            Case < -1
                str_dx = (d * j).ToString & "x"
            Case = -1
                str_dx = "-" & "x"
            Case = 1
                str_dx = "x"
            Case > 1
                str_dx = (d * j).ToString & "x"
            Case Else
        End Select

        Select Case c * j
            Case < -1
                str_cy = (c * j).ToString & "y"
            Case = -1
                str_cy = "-" & "y"
            Case = 1
                str_cy = "+" & "y"
            Case > 1
                str_cy = "+" & (c * j).ToString & "y"
            Case Else
        End Select

        str_cx = (f * j).ToString

        ' As in HoSiki8, matching signs of a and d choose subtraction. In the example, 2x+3y=50
        ' minus 2x-2y=0 gives 5y=50.
        If a * d > 0 Then
            str_bdx = "-)"
            seisyo = i * b - j * c
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (i * b - j * c).ToString & "y"
                Case = -1
                    str_bdx_num = "-" & "y"
                Case = 1
                    str_bdx_num = "y"
                Case > 1
                    str_bdx_num = (i * b - j * c).ToString & "y"
                Case Else
            End Select
            str_bx = (e * i - f * j).ToString
        Else
            str_bdx = "+)"
            seisyo = i * b + j * c
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (i * b + j * c).ToString & "y"
                Case = -1
                    str_bdx_num = "-" & "y"
                Case = 1
                    str_bdx_num = "y"
                Case > 1
                    str_bdx_num = (i * b + j * c).ToString & "y"
                Case Else
            End Select
            str_bx = (e * i + f * j).ToString
        End If
        str_adx = str_adx.PadLeft(5)
        str_ady = str_ady.PadLeft(5)
        str_dx = str_dx.PadLeft(5)
        str_cy = str_cy.PadLeft(5)
        str_bdx_num = "     " & str_bdx_num.PadLeft(5)
        ' The padding and the order of lines are the same as in HoSiki8. The y answer comes last
        ' because eliminating x leaves y.
        stkota0 = str_adx & str_ady & "=" & str_aby & "\" & str_dx & str_cy & "=" & str_cx & "\" & str_bdx & "\" & str_bdx_num & "=" & str_bx & "\" & str_aanum
        'yの係数をそろえる
        '第一式作成　
        k = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        Select Case a * k
            Case < -1
                str_adx = (a * k).ToString & "x"
            Case = -1
                str_adx = "-" & "x"
            Case = 1
                str_adx = "x"
            Case > 1
                str_adx = (a * k).ToString & "x"
            Case Else
        End Select

        Select Case b * k
            Case < -1
                str_ady = (b * k).ToString & "y"
            Case = -1
                str_ady = "-" & "y"
            Case = 1
                str_ady = "+" & "y"
            Case > 1
                str_ady = "+" & (b * k).ToString & "y"
            Case Else
        End Select

        str_aby = (e * k).ToString
        'つづいて第二式の作成
        l = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * l
            Case < -1
                str_dx = (d * l).ToString & "x"
            Case = -1
                str_dx = "-" & "x"
            Case = 1
                str_dx = "x"
            Case > 1
                str_dx = (d * l).ToString & "x"
            Case Else
        End Select

        Select Case c * l
            Case < -1
                str_cy = (c * l).ToString & "y"
            Case = -1
                str_cy = "-" & "y"
            Case = 1
                str_cy = "+" & "y"
            Case > 1
                str_cy = "+" & (c * l).ToString & "y"
            Case Else
        End Select

        str_cx = (f * l).ToString

        ' If the example is added with the second equation scaled by 3, it gives 2x+3x = 5x and
        ' 50+0 = 50, so 5x=50.
        If b * c > 0 Then
            str_bdx = "-)"
            seisyo = k * a - l * d
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (k * a - l * d).ToString & "x"
                Case = -1
                    str_bdx_num = "-" & "x"
                Case = 1
                    str_bdx_num = "x"
                Case > 1
                    str_bdx_num = (k * a - l * d).ToString & "x"
                Case Else
            End Select
            str_bx = (e * k - f * l).ToString
        Else
            str_bdx = "+)"
            seisyo = k * a + l * d
            str_bdx_num = ""
            Select Case seisyo
                Case < -1
                    str_bdx_num = (k * a + l * d).ToString & "x"
                Case = -1
                    str_bdx_num = "-" & "x"
                Case = 1
                    str_bdx_num = "x"
                Case > 1
                    str_bdx_num = (k * a + l * d).ToString & "x"
                Case Else
            End Select
            str_bx = (e * k + f * l).ToString
        End If
        str_adx = str_adx.PadLeft(5)
        str_ady = str_ady.PadLeft(5)
        str_dx = str_dx.PadLeft(5)
        str_cy = str_cy.PadLeft(5)
        ' The trailing spaces keep the x term in the first column.
        str_bdx_num = str_bdx_num.PadLeft(5) & "     "
        ' Eliminating y leaves x, so this value ends with the x answer.
        stkota1 = str_adx & str_ady & "=" & str_aby & "\" & str_dx & str_cy & "=" & str_cx & "\" & str_bdx & "\" & str_bdx_num & "=" & str_bx & "\" & str_anum

        ' The reduced a and b are re-formatted as integers with the same sign rules as HoSiki8,
        ' replacing the decimal text used in monst0.
        Select Case a
            Case < -1
                str_a = a.ToString & "x"
            Case = -1
                str_a = "-" & "x"
            Case = 1
                str_a = "x"
            Case > 1
                str_a = a.ToString & "x"
            Case Else
        End Select

        Select Case b
            Case < -1
                str_b = b.ToString & "y"
            Case = -1
                str_b = "-" & "y"
            Case = 1
                str_b = "+" & "y"
            Case > 1
                str_b = "+" & b.ToString & "y"
            Case Else
        End Select

        ' e was divided by the same divisor as a and b, so in the example this is 50.
        str_e = e.ToString

        '第3の式作成
        Select Case d
            Case < -1
                str_d = d.ToString & "x"
            Case = -1
                str_d = "-" & "x"
            Case = 1
                str_d = "x"
            Case > 1
                str_d = d.ToString & "x"
            Case Else
        End Select

        Select Case c
            Case < -1
                str_c = c.ToString & "y"
            Case = -1
                str_c = "-" & "y"
            Case = 1
                str_c = "+" & "y"
            Case > 1
                str_c = "+" & c.ToString & "y"
            Case Else
        End Select

        str_f = f.ToString
        ' stkota2 holds the integer form of the decimal problem, for example 2x+3y=50\x-y=0. It is
        ' the step between the displayed problem and the elimination in stkota0 and stkota1.
        stkota2 = str_a & str_b & "=" & str_e & "\" & str_d & str_c & "=" & str_f
    End Sub

End Class
