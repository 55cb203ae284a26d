' Generates simultaneous linear equation exercises and manages saved problem text for the form.
' HoSiki18 and HoSiki19 draw random slope-intercept systems and solve them exactly as reduced
' fractions. They leave the problem, answers and worked steps in form-level fields (monst0,
' mkota0, stkota0 to stkota2, miti), and SikiAtai picks a generator by number. Button1_Click runs
' generators in turn, copies those fields into the shared arrays after each call, then reopens
' Form112 and Form113. The other handlers save and load six text boxes as a backslash-joined
' Shift_JIS file in a data folder, and refresh the file-name lists whenever the mouse moves over
' them.
Imports System.IO
Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Shared result arrays, indices 0 to 120. Button1_Click writes indices 1 to 81, and
    ''' Form112-114 copy from them.
    ''' </summary>
    Public moniti(120) As Integer
    ''' <summary>
    ''' Each index holds one generated problem: mondai takes monst0 (the two equations), monkotas
    ''' takes mkota0 (the answers), monstkota0 to 2 take stkota0 to 2 (worked steps and
    ''' substitution), and moniti takes miti(1).
    ''' </summary>
    Public monkotas(120) As String
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    ''' <summary>
    ''' Builds the system y=ix+k, y=jx+m with integer coefficients and formats the problem, answers
    ''' and solution steps into the shared fields. Equating the right sides gives x=(m-k)/(i-j) and
    ''' y=(im-kj)/(i-j).
    ''' </summary>
    Sub HoSiki18()
        syoki()
        miti(1) = 9
        monst(0) = "次の連立方程式を解きなさい。"
        Dim i, j, k, m, n, o, p, y, iti, niti, sini As Integer
        Dim siki1, siki1b, siki1c, siki2, siki2b, siki2c, siki3, siki4, kai, kai1, kai2, kai3, kai4 As String
        siki1 = ""
        siki1b = ""
        siki1c = ""
        siki2 = ""
        siki2b = ""
        siki2c = ""
        kai = ""
        kai1 = ""
        kai2 = ""
        kai3 = ""
        kai4 = ""
        siki1 = "x"
        siki2 = "y"

        ' The outer loop redraws every coefficient until both reduced answers have a denominator
        ' below 11 and a numerator whose magnitude is below 20.
        Do
            ' The slopes i and j are each 1 to 9 with a random sign. Redrawing until they differ
            ' keeps i-j nonzero, so the lines intersect and the later denominators are never zero.
            Do
                '係数決定
                i = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    i = -1 * i
                End If
                j = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    j = -1 * j
                End If
            Loop Until i <> j
            ' k is a nonzero intercept from -29 to 29, while m comes from -30 to 29 and can be 0,
            ' which is why the m formatting has a zero case.
            k = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            End If
            m = rnd.Next(0, 60) - 30
            ' Here y holds the numerator m-k of x, not the y value, and n=i-j is its denominator;
            ' both signs flip together so the denominator is positive.
            y = m - k
            n = i - j
            If n < 0 Then
                n = -1 * n
                y = -1 * y
            End If
            '約分する
            iti = 1
            ' Keeps the largest o up to 200 that divides both; |n| is at most 18, so this is the
            ' full common divisor. If y is 0 every o divides it, so n reduces to 1 and x prints as
            ' 0. Example: y=6, n=3 gives iti=3, so x=2.
            For o = 1 To 200
                If y Mod o = 0 And n Mod o = 0 Then
                    iti = o
                End If
            Next o
            ' The / operator yields a Double; assigning it back to Integer is exact because iti
            ' divides both values.
            y = y / iti
            n = n / iti

            ' kai1 is the printed answer. kai2 is the same value for substitution into the first
            ' equation, so a negative whole number is wrapped in parentheses and a negative
            ' fraction in the Í and Ì markers. Fractions are written #numerator/denominator# with
            ' the sign outside.
            If n = 1 Then
                kai1 = "x=" & y.ToString
                kai2 = y.ToString
                If y < 0 Then
                    kai2 = "(" & kai2 & ")"
                End If
            Else
                If y < 0 Then
                    kai1 = "x=-#" & Math.Abs(y).ToString() & "/" & n.ToString() & "#"
                    kai2 = "Í-#" & Math.Abs(y).ToString() & "/" & n.ToString() & "#Ì"
                Else
                    kai1 = "x=#" & Math.Abs(y).ToString() & "/" & n.ToString() & "#"
                    kai2 = "#" & Math.Abs(y).ToString() & "/" & n.ToString() & "#"
                End If
            End If

            ' The y answer (im-kj)/(i-j) is kept as (kj-im)/(j-i) and reduced the same way.
            ' Example: i=2, j=-1, k=3, m=9 gives sini=-21, niti=-3, then 21/3 after the sign flip,
            ' so y=7, matching 2×2+3.
            sini = k * j - i * m
            niti = j - i
            If niti < 0 Then
                niti = -1 * niti
                sini = -1 * sini
            End If
            '約分する
            iti = 1
            ' |j-i| is at most 18, so this bound also finds the full common divisor.
            For p = 1 To 2000
                If sini Mod p = 0 And niti Mod p = 0 Then
                    iti = p
                End If
            Next p
            sini = sini / iti
            niti = niti / iti
            If niti = 1 Then
                kai = "y=" & sini.ToString
            Else
                If sini < 0 Then
                    kai = "y=-#" & Math.Abs(sini).ToString() & "/" & niti.ToString() & "#"
                Else
                    kai = "y=#" & Math.Abs(sini).ToString() & "/" & niti.ToString() & "#"
                End If
            End If
        Loop Until (n < 11 And niti < 11 And Math.Abs(y) < 20 And Math.Abs(sini) < 20)

        ' i is never 0, so one case always applies; a coefficient of 1 or -1 is written as just x
        ' or -x.
        Select Case i
            Case Is < -1
                siki1b = i.ToString & siki1
            Case -1
                siki1b = "-" & siki1
            Case 1
                siki1b = siki1
            Case Is > 1
                siki1b = i.ToString & siki1
        End Select

        ' Intercepts become a signed term: a negative value keeps its minus, a positive one gets a
        ' plus, and zero drops out.
        Select Case k
            Case Is < 0
                siki1c = k.ToString
            Case 0
                siki1c = ""
            Case Is > 0
                siki1c = "+" & k.ToString
        End Select

        Select Case j
            Case Is < -1
                siki2b = j.ToString & siki1
            Case -1
                siki2b = "-" & siki1
            Case 1
                siki2b = siki1
            Case Is > 1
                siki2b = j.ToString & siki1
        End Select

        Select Case m
            Case Is < 0
                siki2c = m.ToString
            Case 0
                siki2c = ""
            Case Is > 0
                siki2c = "+" & m.ToString
        End Select

        ' Problem and answer strings join their two parts with a backslash.
        siki3 = "y=" & siki1b & siki1c
        siki4 = "y=" & siki2b & siki2c
        monst0 = siki3 & "\" & siki4
        mkota0 = kai1 & "\" & kai
        ' kai3 and kai4 form the collected step (i-j)x = m-k before reduction, so stkota0 reads:
        ' equated right sides, collected equation, x answer.
        Select Case i - j
            Case Is < -1
                kai3 = (i - j).ToString & siki1
            Case -1
                kai3 = "-" & siki1
            Case 1
                kai3 = siki1
            Case Is > 1
                kai3 = (i - j).ToString & siki1
        End Select
        kai4 = (m - k).ToString
        stkota0 = siki1b & siki1c & "=" & siki2b & siki2c & "\" & kai3 & "=" & kai4 & "\" & kai1
        '図
        stkota1 = "y=" & i.ToString & "×" & kai2 & siki1c
        stkota2 = kai
    End Sub

    ''' <summary>
    ''' Same problem type as HoSiki18, but each slope and intercept is a reduced fraction:
    ''' y=(i/m)x+k/o and y=(j/n)x+p/q. The worked steps multiply both equations by kobai before
    ''' collecting terms.
    ''' </summary>
    Sub HoSiki19()
        syoki()
        miti(1) = 9
        ' Paints a 600 by 610 area of g white before generating.
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"
        Dim i, j, k, m, n, o, p, q, t, bunsi, bunbo, kogo, sini, onaji, kobai As Integer
        Dim siki1, siki1b, siki1c, siki2, siki2b, siki2c, siki3, siki4, kai, kai2, kai3, kaz1, kaz5, kaz6, kaz7, kaz8, kaz9 As String
        siki1 = ""
        siki1b = ""
        siki1c = ""
        siki2 = ""
        siki2b = ""
        siki2c = ""
        siki3 = ""
        siki4 = ""
        kai = ""
        kai2 = ""
        kai3 = ""
        kaz1 = ""
        kaz5 = ""
        kaz6 = ""
        kaz7 = ""
        kaz8 = ""
        kaz9 = ""
        siki1 = "x"
        siki2 = "y"

        Do
            ' Repeats until i*n differs from j*m, which by cross multiplication means the slopes
            ' differ, so the lines meet and the x denominator is nonzero.
            Do
                i = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    i = -1 * i
                End If
                m = rnd.Next(1, 11)
                bunsi = i
                bunbo = m
                ' Each fraction is a signed numerator 1 to 9 over 1 to 10, reduced here; searching
                ' divisors up to 10 is enough because the denominator never exceeds 10.
                kogo = 1
                For t = 1 To 10
                    If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                        kogo = t
                    End If
                Next t
                i = bunsi / kogo
                m = bunbo / kogo
                j = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    j = -1 * j
                End If
                n = rnd.Next(1, 11)
                bunsi = j
                bunbo = n
                kogo = 1
                For t = 1 To 10
                    If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                        kogo = t
                    End If
                Next t
                j = bunsi / kogo
                n = bunbo / kogo
            Loop Until i * n <> j * m

            k = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                k = -1 * k
            End If
            o = rnd.Next(1, 11)
            bunsi = k
            bunbo = o
            kogo = 1
            For t = 1 To 10
                If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                    kogo = t
                End If
            Next t
            k = bunsi / kogo
            o = bunbo / kogo

            ' p ranges from -10 to 10 and may be 0. Then every t divides it and q reduces to 1, so
            ' a zero intercept is formatted through the q=1 branch.
            p = rnd.Next(0, 21) - 10
            q = rnd.Next(1, 11)
            bunsi = p
            bunbo = q
            kogo = 1
            For t = 1 To 10
                If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                    kogo = t
                End If
            Next t
            p = bunsi / kogo
            q = bunbo / kogo

            ' x = (p/q-k/o)/(i/m-j/n) over a common denominator gives (po-kq)mn/((in-jm)qo).
            ' Example: i/m=1/2, k/o=1, j/n=-1/2, p/q=3 gives 8/4, reduced to x=2.
            bunsi = (p * o - k * q) * n * m
            bunbo = (i * n - j * m) * q * o

            If bunbo < 0 Then
                bunbo = -1 * bunbo
                bunsi = -1 * bunsi
            End If
            '約分する
            kogo = 1
            For t = 1 To 200
                If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                    kogo = t
                End If
            Next t
            bunsi = bunsi / kogo
            bunbo = bunbo / kogo
            kogo = 1
            For t = 1 To 100
                If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                    kogo = t
                End If
            Next t
            bunsi = bunsi / kogo
            bunbo = bunbo / kogo

            If bunbo = 1 Then
                kai = "x=" & bunsi.ToString
                kai2 = bunsi.ToString
                If bunsi < 0 Then
                    kai2 = "(" & kai2 & ")"
                End If
            Else
                If bunsi < 0 Then
                    kai = "x=-#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
                    kai2 = "Í-#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#Ì"
                Else
                    kai = "x=#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
                    kai2 = "#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
                End If
            End If

            ' y=(i/m)x+k/o simplifies to (kjmq-ipno)/((jm-in)qo). With the example above, sini=-8
            ' and onaji=-4, flipped to 8/4, so y=2.
            sini = k * j * m * q - i * p * n * o
            onaji = (j * m - i * n) * q * o
            If onaji < 0 Then
                onaji = -1 * onaji
                sini = -1 * sini
            End If
            '約分する
            kogo = 1
            For t = 1 To 200
                If sini Mod t = 0 And onaji Mod t = 0 Then
                    kogo = t
                End If
            Next t
            sini = sini / kogo
            onaji = onaji / kogo
            kogo = 1
            For t = 1 To 100
                If sini Mod t = 0 And onaji Mod t = 0 Then
                    kogo = t
                End If
            Next t
            sini = sini / kogo
            onaji = onaji / kogo
            If onaji = 1 Then
                kai3 = "y=" & sini.ToString
            Else
                If sini < 0 Then
                    kai3 = "y=-#" & Math.Abs(sini).ToString() & "/" & onaji.ToString() & "#"
                Else
                    kai3 = "y=#" & Math.Abs(sini).ToString() & "/" & onaji.ToString() & "#"
                End If
            End If
        Loop Until (bunbo < 11 And onaji < 11 And Math.Abs(bunsi) < 20 And Math.Abs(sini) < 20)

        ' With denominator 1 the slope prints as an integer, as in HoSiki18; otherwise it prints
        ' as a signed #|i|/m# fraction before x.
        If m = 1 Then
            Select Case i
                Case Is < -1
                    siki1b = i.ToString & siki1
                Case -1
                    siki1b = "-" & siki1
                Case 1
                    siki1b = siki1
                Case Is > 1
                    siki1b = i.ToString & siki1
            End Select
        Else
            If i < 0 Then
                siki1b = "-#" & Math.Abs(i).ToString() & "/" & m.ToString() & "#" & siki1
            Else
                siki1b = "#" & Math.Abs(i).ToString() & "/" & m.ToString() & "#" & siki1
            End If
        End If

        If o = 1 Then
            Select Case k
                Case Is < 0
                    siki1c = k.ToString
                Case 0
                    siki1c = ""
                Case Is > 0
                    siki1c = "+" & k.ToString
            End Select
        Else
            If k = 0 Then
                siki1c = ""
            Else
                If k < 0 Then
                    siki1c = "-#" & Math.Abs(k).ToString() & "/" & o.ToString() & "#"
                Else
                    siki1c = "+#" & Math.Abs(k).ToString() & "/" & o.ToString() & "#"
                End If
            End If
        End If

        If n = 1 Then
            Select Case j
                Case Is < -1
                    siki2b = j.ToString & siki1
                Case -1
                    siki2b = "-" & siki1
                Case 1
                    siki2b = siki1
                Case Is > 1
                    siki2b = j.ToString & siki1
            End Select
        Else
            If j < 0 Then
                siki2b = "-#" & Math.Abs(j).ToString() & "/" & n.ToString() & "#" & siki1
            Else
                siki2b = "#" & Math.Abs(j).ToString() & "/" & n.ToString() & "#" & siki1
            End If
        End If

        ' When p is 0, q has already reduced to 1, so the zero case here drops the term.
        If q = 1 Then
            Select Case p
                Case Is < 0
                    siki2c = p.ToString
                Case 0
                    siki2c = ""
                Case Is > 0
                    siki2c = "+" & p.ToString
            End Select
        Else
            If p = 0 Then
                siki2c = ""
            Else
                If p < 0 Then
                    siki2c = "-#" & Math.Abs(p).ToString() & "/" & q.ToString() & "#"
                Else
                    siki2c = "+#" & Math.Abs(p).ToString() & "/" & q.ToString() & "#"
                End If
            End If
        End If

        siki3 = "y=" & siki1b & siki1c
        siki4 = "y=" & siki2b & siki2c
        monst0 = siki3 & "\" & siki4
        mkota0 = kai & "\" & kai3
        ' kobai comes from Smallbai on the two slope denominators and scales both equations.
        ' i*kobai/m uses floating-point division, so the printed coefficient is a whole number
        ' only when kobai is a multiple of m.
        kobai = Smallbai(Math.Abs(m), Math.Abs(n))
        Select Case i * kobai / m
            Case Is < -1
                kaz5 = (i * kobai / m).ToString & siki1
            Case -1
                kaz5 = "-" & siki1
            Case 1
                kaz5 = siki1
            Case Is > 1
                kaz5 = (i * kobai / m).ToString & siki1
        End Select
        ' The scaled intercept k*kobai/o is reduced with a divisor search to 10, which covers any
        ' common factor because o is at most 10; a positive result gets a leading plus.
        bunsi = k * kobai
        bunbo = o
        kogo = 1
        For t = 1 To 10
            If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                kogo = t
            End If
        Next t
        bunsi = bunsi / kogo
        bunbo = bunbo / kogo
        If bunbo = 1 Then
            If bunsi > 0 Then
                kaz6 = "+" & bunsi.ToString
            Else
                kaz6 = bunsi.ToString
            End If
        Else
            If bunsi > 0 Then
                kaz6 = "+#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            Else
                kaz6 = "-#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            End If
        End If

        Select Case j * kobai / n
            Case Is < -1
                kaz7 = (j * kobai / n).ToString & siki1
            Case -1
                kaz7 = "-" & siki1
            Case 1
                kaz7 = siki1
            Case Is > 1
                kaz7 = (j * kobai / n).ToString & siki1
        End Select
        ' When p is 0, bunsi is 0 and q reduces to 1, so neither sign branch runs and kaz8 stays
        ' empty, dropping the term.
        bunsi = p * kobai
        bunbo = q
        kogo = 1
        For t = 1 To 10
            If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                kogo = t
            End If
        Next t
        bunsi = bunsi / kogo
        bunbo = bunbo / kogo
        If bunbo = 1 Then
            If bunsi > 0 Then
                kaz8 = "+" & bunsi.ToString
            ElseIf bunsi < 0 Then
                kaz8 = bunsi.ToString
            End If
        Else
            If bunsi > 0 Then
                kaz8 = "+#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            Else
                kaz8 = "-#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            End If
        End If

        ' kaz9 is the collected x coefficient after scaling, and kaz1 below is kobai*(p/q-k/o),
        ' the collected constant; the third part of stkota0 reads kaz9=kaz1.
        Select Case (i * kobai / m) - (j * kobai / n)
            Case Is < -1
                kaz9 = ((i * kobai / m) - (j * kobai / n)).ToString & siki1
            Case -1
                kaz9 = "-" & siki1
            Case 1
                kaz9 = siki1
            Case Is > 1
                kaz9 = ((i * kobai / m) - (j * kobai / n)).ToString & siki1
        End Select
        ' Numerator kobai*(po-kq) over qo, reduced once with divisors up to 100.
        bunsi = kobai * (p * o - k * q)
        bunbo = q * o
        kogo = 1
        For t = 1 To 100
            If bunsi Mod t = 0 And bunbo Mod t = 0 Then
                kogo = t
            End If
        Next t
        bunsi = bunsi / kogo
        bunbo = bunbo / kogo
        If bunbo = 1 Then
            kaz1 = (bunsi.ToString)
        Else
            If bunsi < 0 Then
                kaz1 = "-#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            Else
                kaz1 = "#" & Math.Abs(bunsi).ToString() & "/" & bunbo.ToString() & "#"
            End If
        End If
        stkota0 = siki1b & siki1c & "=" & siki2b & siki2c & "\" & kaz5 & kaz6 & "=" & kaz7 & kaz8 & "\" & kaz9 & "=" & kaz1
        '図
        If m = 1 Then
            siki1b = (i.ToString() & "×")
        Else
            If i < 0 Then
                siki1b = "-#" & Math.Abs(i).ToString() & "/" & m.ToString() & "#×"
            Else
                siki1b = "#" & Math.Abs(i).ToString() & "/" & m.ToString() & "#×"
            End If
        End If
        stkota1 = "y=" & siki1b & kai2 & siki1c
        stkota2 = kai3
    End Sub

    ''' <summary>
    ''' Runs the generator for a problem number: 1 to 81 call Siki1 to Siki81, 201 to 208 call
    ''' MoSiki1 to MoSiki8, and 301 to 319 call HoSiki1 to HoSiki19. Any other number matches no
    ''' case, so the shared output fields keep what the previous generator left.
    ''' </summary>
    Sub SikiAtai(ByVal num As Integer)
        Select Case num
            Case 1
                Siki1()
            Case 2
                Siki2()
            Case 3
                Siki3()
            Case 4
                Siki4()
            Case 5
                Siki5()
            Case 6
                Siki6()
            Case 7
                Siki7()
            Case 8
                Siki8()
            Case 9
                Siki9()
            Case 10
                Siki10()
            Case 11
                Siki11()
            Case 12
                Siki12()
            Case 13
                Siki13()
            Case 14
                Siki14()
            Case 15
                Siki15()
            Case 16
                Siki16()
            Case 17
                Siki17()
            Case 18
                Siki18()
            Case 19
                Siki19()
            Case 20
                Siki20()
            Case 21
                Siki21()
            Case 22
                Siki22()
            Case 23
                Siki23()
            Case 24
                Siki24()
            Case 25
                Siki25()
            Case 26
                Siki26()
            Case 27
                Siki27()
            Case 28
                Siki28()
            Case 29
                Siki29()
            Case 30
                Siki30()
            Case 31
                Siki31()
            Case 32
                Siki32()
            Case 33
                Siki33()
            Case 34
                Siki34()
            Case 35
                Siki35()
            Case 36
                Siki36()
            Case 37
                Siki37()
            Case 38
                Siki38()
            Case 39
                Siki39()
            Case 40
                Siki40()
            Case 41
                Siki41()
            Case 42
                Siki42()
            Case 43
                Siki43()
            Case 44
                Siki44()
            Case 45
                Siki45()
            Case 46
                Siki46()
            Case 47
                Siki47()
            Case 48
                Siki48()
            Case 49
                Siki49()
            Case 50
                Siki50()
            Case 51
                Siki51()
            Case 52
                Siki52()
            Case 53
                Siki53()
            Case 54
                Siki54()
            Case 55
                Siki55()
            Case 56
                Siki56()
            Case 57
                Siki57()
            Case 58
                Siki58()
            Case 59
                Siki59()
            Case 60
                Siki60()
            Case 61
                Siki61()
            Case 62
                Siki62()
            Case 63
                Siki63()
            Case 64
                Siki64()
            Case 65
                Siki65()
            Case 66
                Siki66()
            Case 67
                Siki67()
            Case 68
                Siki68()
            Case 69
                Siki69()
            Case 70
                Siki70()
            Case 71
                Siki71()
            Case 72
                Siki72()
            Case 73
                Siki73()
            Case 74
                Siki74()
            Case 75
                Siki75()
            Case 76
                Siki76()
            Case 77
                Siki77()
            Case 78
                Siki78()
            Case 79
                Siki79()
            Case 80
                Siki80()
            Case 81
                Siki81()
            Case 201
                MoSiki1()
            Case 202
                MoSiki2()
            Case 203
                MoSiki3()
            Case 204
                MoSiki4()
            Case 205
                MoSiki5()
            Case 206
                MoSiki6()
            Case 207
                MoSiki7()
            Case 208
                MoSiki8()
            Case 301
                HoSiki1()
            Case 302
                HoSiki2()
            Case 303
                HoSiki3()
            Case 304
                HoSiki4()
            Case 305
                HoSiki5()
            Case 306
                HoSiki6()
            Case 307
                HoSiki7()
            Case 308
                HoSiki8()
            Case 309
                HoSiki9()
            Case 310
                HoSiki10()
            Case 311
                HoSiki11()
            Case 312
                HoSiki12()
            Case 313
                HoSiki13()
            Case 314
                HoSiki14()
            Case 315
                HoSiki15()
            Case 316
                HoSiki16()
            Case 317
                HoSiki17()
            Case 318
                HoSiki18()
            Case 319
                HoSiki19()

        End Select

    End Sub

    ''' <summary>
    ''' Saves the six text boxes as one backslash-joined text into the file named in ComboBox1,
    ''' under data\A21mon relative to the current working directory. A backslash typed into a box
    ''' adds an extra separator, and Button4_Click then loads that file as six empty boxes.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        'データを保存
        Dim sinp1 As String = TextBox1.Text
        Dim sinp2 As String = TextBox2.Text
        Dim sinp3 As String = TextBox3.Text
        Dim sinp4 As String = TextBox4.Text
        Dim sinp5 As String = TextBox5.Text
        Dim sinp6 As String = TextBox6.Text
        Dim txt As String = sinp1 & "\" & sinp2 & "\" & sinp3 & "\" & sinp4 & "\" & sinp5 & "\" & sinp6
        Dim writetxt As StreamWriter = Nothing
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A21mon\")
        Dim tmp As String

        'フォルダーがあるかチェックする
        tmp = fpath

        ' The folder is created before the file name check, so it is made even when saving is then
        ' refused.
        If System.IO.Directory.Exists(tmp) = False Then
            '新規作成
            MessageBox.Show("フォルダー[" & tmp & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fpath)
        End If
        If ComboBox1.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            '保存処理
            Try
                ' False overwrites rather than appends. Shift_JIS matches the encoding
                ' Button4_Click reads with.
                writetxt = New StreamWriter(fpath & ComboBox1.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
                writetxt.Write(txt)
            Catch expt As Exception
                MessageBox.Show(expt.Message, "保存できませんでした。")
            Finally
                ' Closing in Finally releases the file whether Write succeeded or threw.
                If Not writetxt Is Nothing Then
                    writetxt.Close()
                    writetxt.Dispose()
                End If
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Loads a file saved by Button3_Click from data\A21mon and splits it back into the six text
    ''' boxes.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '問題データの読込
        Dim readtxt As StreamReader = Nothing
        Dim fname As String
        Dim num As Integer
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A21mon\")
        Dim sinp1, sinp2, sinp3, sinp4, sinp5, sinp6 As String
        Dim kari As String
        If ComboBox2.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            fname = ""
            fpath = fpath & ComboBox2.Text
            Try
                ' If opening or reading fails, fname stays empty, the separator count below is 0,
                ' and all six boxes are cleared.
                readtxt = New StreamReader(fpath, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim tmp1 As String = readtxt.ReadToEnd()
                fname = tmp1
            Catch expt As Exception
                MessageBox.Show(expt.Message, "呼込できませんでした。")
            Finally
                If Not readtxt Is Nothing Then
                    readtxt.Close()
                    readtxt.Dispose()
                End If
            End Try
            '文字列チェック
            sinp1 = ""
            sinp2 = ""
            sinp3 = ""
            sinp4 = ""
            sinp5 = ""
            sinp6 = ""
            kari = fname
            kari = kari.Replace("\", "")
            ' The backslash count is the length lost by removing them, and only exactly five (six
            ' fields) is split. Example: a\b\c\d\e\f has length 11, or 6 without separators, so 5.
            ' Any other count leaves all six fields empty.
            If fname.Length - kari.Length = 5 Then
                ' Each step takes the text before the next backslash and keeps the rest; the sixth
                ' field is whatever remains after the fifth separator.
                num = fname.IndexOf("\")
                sinp1 = fname.Substring(0, num)
                fname = fname.Substring(num + 1)
                num = fname.IndexOf("\")
                sinp2 = fname.Substring(0, num)
                fname = fname.Substring(num + 1)
                num = fname.IndexOf("\")
                sinp3 = fname.Substring(0, num)
                fname = fname.Substring(num + 1)
                num = fname.IndexOf("\")
                sinp4 = fname.Substring(0, num)
                fname = fname.Substring(num + 1)
                num = fname.IndexOf("\")
                sinp5 = fname.Substring(0, num)
                fname = fname.Substring(num + 1)
                sinp6 = fname
            End If
            TextBox1.Text = sinp1
            TextBox2.Text = sinp2
            TextBox3.Text = sinp3
            TextBox4.Text = sinp4
            TextBox5.Text = sinp5
            TextBox6.Text = sinp6
        End If
    End Sub

    ''' <summary>
    ''' Every mouse move over ComboBox1 rebuilds both file lists from data\A21mon, creating the
    ''' folder first if needed, so the lists include files saved since the last move.
    ''' </summary>
    Private Sub ComboBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseMove
        Dim readtxt As StreamReader = Nothing
        Dim tmp As String
        Dim fname As String
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A21mon\")

        '忘れてなければフォルダーがあるかチェックする
        tmp = fpath

        If System.IO.Directory.Exists(tmp) = False Then
            '新規作成
            MessageBox.Show("フォルダー[" & tmp & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fpath)
        End If

        ' Both lists are cleared first so repeated moves add no duplicates. GetFiles gives full
        ' paths, cut to file names, which are what the save and load handlers append to the folder
        ' path.
        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox1.Items.Add(System.IO.Path.GetFileName(fname))
        Next
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox2.Items.Add(System.IO.Path.GetFileName(fname))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox1_MouseMove, triggered from the load list.
    ''' </summary>
    Private Sub ComboBox2_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox2.MouseMove
        '選択項目マウスオーバー
        Dim readtxt As StreamReader = Nothing
        Dim tmp As String
        Dim fname As String
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A21mon\")

        '忘れてなければフォルダーがあるかチェックする
        tmp = fpath

        If System.IO.Directory.Exists(tmp) = False Then
            '新規作成
            MessageBox.Show("フォルダー[" & tmp & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fpath)
        End If

        ComboBox1.Items.Clear()
        ComboBox2.Items.Clear()
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox1.Items.Add(System.IO.Path.GetFileName(fname))
        Next
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox2.Items.Add(System.IO.Path.GetFileName(fname))
        Next
    End Sub

    ''' <summary>
    ''' The same refresh for ComboBox3 and ComboBox4, using the data\A22mon folder instead.
    ''' </summary>
    Private Sub ComboBox3_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox3.MouseMove
        Dim readtxt As StreamReader = Nothing
        Dim tmp As String
        Dim fname As String
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A22mon\")

        '忘れてなければフォルダーがあるかチェックする
        tmp = fpath

        If System.IO.Directory.Exists(tmp) = False Then
            '新規作成
            MessageBox.Show("フォルダー[" & tmp & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fpath)
        End If

        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox3.Items.Add(System.IO.Path.GetFileName(fname))
        Next
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox4.Items.Add(System.IO.Path.GetFileName(fname))
        Next
    End Sub

    ''' <summary>
    ''' Same refresh as ComboBox3_MouseMove, triggered from ComboBox4.
    ''' </summary>
    Private Sub ComboBox4_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox4.MouseMove
        Dim readtxt As StreamReader = Nothing
        Dim tmp As String
        Dim fname As String
        Dim fpath As String = System.IO.Path.GetFullPath(".\data\A22mon\")

        '忘れてなければフォルダーがあるかチェックする
        tmp = fpath

        If System.IO.Directory.Exists(tmp) = False Then
            '新規作成
            MessageBox.Show("フォルダー[" & tmp & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(fpath)
        End If

        ComboBox3.Items.Clear()
        ComboBox4.Items.Clear()
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox3.Items.Add(System.IO.Path.GetFileName(fname))
        Next
        For Each fname In System.IO.Directory.GetFiles(fpath)
            '全てのファイルがフルパスで取得される
            ComboBox4.Items.Add(System.IO.Path.GetFileName(fname))
        Next
    End Sub

    ''' <summary>
    ''' Fills the shared arrays by running each generator and copying its output fields right after
    ''' it returns, since the next call replaces them. The first pass covers Siki1 to Siki81 at
    ''' indices 1 to 81.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim isu, i As Integer
        For isu = 1 To 81
            SikiAtai(isu)
            mondai(isu) = monst0
            moniti(isu) = miti(1)
            monstkota0(isu) = stkota0
            monstkota1(isu) = stkota1
            monstkota2(isu) = stkota2
            monkotas(isu) = mkota0
        Next
        ' Close followed by Show reopens Form112 after the arrays are filled.
        Form112.Close()
        Form112.Show()

        ' The second pass runs HoSiki1 to HoSiki19 (numbers 301 to 319) and writes indices 1 to
        ' 19, replacing the first pass's values there before Form113 is reopened.
        For i = 1 To 19
            SikiAtai(300 + i)
            mondai(i) = monst0
            moniti(i) = miti(1)
            monstkota0(i) = stkota0
            monstkota1(i) = stkota1
            monstkota2(i) = stkota2
            monkotas(i) = mkota0
        Next
        Form113.Close()
        Form113.Show()
    End Sub

    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        'テキストの削除
        TextBox1.Clear()
        TextBox2.Clear()
        TextBox3.Clear()
        TextBox4.Clear()
        TextBox5.Clear()
        TextBox6.Clear()
    End Sub

    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        TextBox9.Clear()
        TextBox10.Clear()
        TextBox11.Clear()
        TextBox12.Clear()
        TextBox13.Clear()
        TextBox14.Clear()
    End Sub
End Class
