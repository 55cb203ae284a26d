' Builds two kinds of "solve these simultaneous equations" problems, where both equations have the
' form y=…, and routes problem numbers to their generators. It also saves and loads a six-field
' problem set as a backslash-separated Shift_JIS text file, and keeps the file-name combo boxes
' filled. HoSiki18 and HoSiki19 leave their results in shared members: monst0 holds the equations,
' mkota0 the answer, and stkota0, stkota1 and stkota2 the working. SikiAtai picks a generator by
' number. Button1_Click must call SikiAtai before it reads those shared members. It then copies
' them into the per-slot arrays declared here and opens Form108.
Imports System.IO '読込み追加

Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    '-------------------------------------------------------
    'Form104・共通変数の宣言
    '-------------------------------------------------------
    Public moniti(120) As Integer      '−−問題配点
    ''' <summary>
    ''' Holds a copy of mkota0, the answer text with x and y separated by a backslash.
    ''' </summary>
    Public monkotas(120) As String     '−−問題と式
    Public mondai(120) As String       '−−問題
    ''' <summary>
    ''' Hold copies of stkota0, stkota1 and stkota2 from the same generator call, so all three steps
    ''' of one problem share a slot index.
    ''' </summary>
    Public monstkota0(120) As String   '−−計算の過程・全て
    Public monstkota1(120) As String   '−−計算の過程・答以外
    Public monstkota2(120) As String   '−−計算の過程・答の式のみ


    ''' <summary>
    ''' 計算の値(式・答)を求める
    ''' </summary>
    Public Sub HoSiki18()
        syoki()
        ' Button1_Click copies this score into moniti for the slot.
        miti(1) = 9     '標準配点
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a As Integer   '−a変数
        Dim b As Integer   '−b変数
        Dim c As Integer   '−c変数
        Dim d As Integer   '−d変数
        Dim e As Integer   '−e変数
        Dim f As Integer   '−f変数
        Dim h As Integer   '−h先差Bと先差Dマイナスチェック
        Dim i As Integer   '−i先差Eマイナスチェック
        Dim j As Integer   '−j先差Gマイナスチェック
        Dim atai As String = ""
        Dim atbi As String = ""
        Dim atM As String = ""
        Dim mxz As String
        Dim myz As String = ""
        Dim syu As String
        Dim atai1 As String = ""
        Dim atbi1 As String = ""
        Dim stx As String   '独立変数値
        Dim sty As String   '独立変数値
        Dim sta1 As String = ""
        Dim sta2 As String = ""
        Dim stam As String = ""
        atM = "x"
        myz = "y"

        ' Draws random coefficients and retries until both reduced answers have small denominators
        ' and numerators (see the loop's final condition).
        Do
            ' a and b are each a nonzero value from -9 to 9. Redrawing while they are equal keeps
            ' the slopes different, so a-b, which is used below as a denominator, is never zero.
            Do
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    a = -1 * a
                End If
                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then
                    b = -1 * b
                End If
            Loop While a = b

            ' c is nonzero, from -29 to 29. d, drawn next, ranges over -30 to 29 and can be 0,
            ' which the formatting below shows as no constant term.
            c = rnd.Next(1, 30)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If

            d = rnd.Next(0, 60) - 30

            ' Setting ax+c equal to bx+d gives x=(d-c)/(a-b). If the denominator is negative, the
            ' signs of both parts are flipped so that f is positive and the sign sits in the
            ' numerator.
            e = d - c
            f = a - b
            If f < 0 Then
                f = -1 * f
                e = -1 * e
            End If

            ' h becomes the largest n up to 200 that divides both e and f. Because f is at most
            ' 18, this is their full common divisor. When e is 0, h equals f, so x reduces to 0/1
            ' and prints as "x=0".
            h = 1
            For n As Integer = 1 To 200
                If (e Mod n = 0 And f Mod n = 0) Then h = n
            Next
            ' h divides both values exactly, so the Double produced by / converts back to Integer
            ' without rounding.
            e = e / h
            f = f / h
            ' A whole answer prints plainly, and a negative one is put in parentheses for the
            ' substitution step. A fraction is written as #numerator/denominator#, with any minus
            ' sign placed outside.
            If f = 1 Then
                stx = "x=" + e.ToString
                sta1 = e.ToString
                If e < 0 Then sta1 = "(" + sta1 + ")"
            Else
                If e < 0 Then
                    stx = "x=-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                    ' A negative fraction is wrapped in the Í and Ì markers where a negative whole
                    ' number would get parentheses.
                    sta1 = "Í-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#Ì"
                Else
                    stx = "x=#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                    sta1 = "#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                End If
            End If

            ' Substituting x into y=ax+c gives y=(ad-bc)/(a-b). The code stores the same value
            ' with both signs reversed, as (cb-ad)/(b-a), and then forces the denominator
            ' positive.
            i = c * b - a * d
            j = b - a
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If

            h = 1
            ' Same largest-common-divisor search as for x, but running up to 2000.
            For n As Integer = 1 To 2000
                If (i Mod n = 0 And j Mod n = 0) Then h = n
            Next
            i = i / h
            j = j / h
            If j = 1 Then
                sty = "y=" + i.ToString
            Else
                If i < 0 Then
                    sty = "y=-#" + (Math.Abs(i)).ToString + "/" + j.ToString + "#"
                Else
                    sty = "y=#" + (Math.Abs(i)).ToString + "/" + j.ToString + "#"
                End If
            End If
        Loop While f >= 11 Or j >= 11 Or Math.Abs(e) >= 20 Or Math.Abs(i) >= 20

        ' a is never 0, so only these four cases occur. A coefficient of 1 or -1 is shown as a
        ' bare "x" or "-x".
        Select Case a
            Case Is < -1
                atai = a.ToString + atM
            Case -1
                atai = "-" + atM
            Case 1
                atai = atM
            Case Is > 1
                atai = a.ToString + atM
        End Select

        ' A positive constant gets an explicit "+" so it can be appended directly after the x
        ' term.
        Select Case c
            Case Is < 0
                atbi = c.ToString
            Case 0
                atbi = ""
            Case Is > 0
                atbi = "+" + c.ToString
        End Select

        Select Case b
            Case Is < -1
                atai1 = b.ToString + atM
            Case -1
                atai1 = "-" + atM
            Case 1
                atai1 = atM
            Case Is > 1
                atai1 = b.ToString + atM
        End Select

        Select Case d
            Case Is < 0
                atbi1 = d.ToString
            Case 0
                atbi1 = ""
            Case Is > 0
                atbi1 = "+" + d.ToString
        End Select

        ' Both equations are written as y=…, so the working can set their right-hand sides equal
        ' to each other.
        mxz = "y=" + atai + atbi
        syu = "y=" + atai1 + atbi1

        ' A backslash separates lines within each stored string. Button4_Click uses the same
        ' separator for saved files.
        monst0 = mxz & "\" & syu
        mkota0 = stx & "\" & sty

        ' a-b cannot be 0 here because a and b were drawn to differ. The value is used as written,
        ' not forced positive.
        Select Case (a - b)
            Case Is < -1
                stam = (a - b).ToString + atM
            Case -1
                stam = "-" + atM
            Case 1
                stam = atM
            Case Is > 1
                stam = (a - b).ToString + atM
        End Select
        ' The constant side is d-c before any reduction, matching (a-b)x. Only the last step, stx,
        ' shows the reduced value.
        sta2 = (d - c).ToString

        ' Worked example with a=2, b=-1, c=3, d=-3: e=-6 and f=3, which reduce to x=-2. i=3 and
        ' j=-3 become i=-3 and j=3, which reduce to y=-1. The result is "2x+3=-x-3\3x=-6\x=-2".
        stkota0 = atai & atbi & "=" & atai1 & atbi1 & "\" & stam & "=" & sta2 & "\" & stx
        ' Substitutes x back into the first equation, for example "y=2×(-2)+3".
        stkota1 = ("y=" + a.ToString + "×" + sta1 + atbi)      '計算の過程
        stkota2 = sty

    End Sub

    ''' <summary>
    ''' 計算の値(式・答)を求める
    ''' </summary>
    Public Sub HoSiki19()
        ' Same problem type as HoSiki18, but every coefficient and constant is a reduced fraction
        ' such as a/nm. The working first multiplies both sides by k to clear the x denominators.
        syoki()
        miti(1) = 9     '標準配点
        g.FillRectangle(Brushes.White, 0, 0, 600, 610)
        monst(0) = "次の連立方程式を解きなさい。"

        Dim a As Integer    '−a変数
        Dim b As Integer    '−b変数
        Dim c As Integer    '−c変数
        Dim d As Integer    '−d変数
        ' The numerator and denominator of each fraction are kept in separate variables, so a/nm
        ' stands for the first slope, b/dm for the second, c/cm and d/dnm for the constants.
        Dim nm As Integer   '−a変数の分母
        Dim dm As Integer   '−b変数の分母
        Dim cm As Integer   '−c変数の分母
        Dim dnm As Integer  '−d変数の分母
        Dim e As Integer    '−e変数
        Dim f As Integer    '−f変数
        Dim h As Integer    '先差BとDの下限共通因数
        Dim i As Integer    '先差cとgの下限共通因数
        Dim j As Integer    '先差eとgの下限共通因数
        Dim k As Integer    '最小公倍数
        Dim atai As String = ""
        Dim atbi As String = ""
        Dim atai1 As String = ""
        Dim atbi1 As String = ""
        Dim atM As String = ""
        Dim mxz As String
        Dim myz As String
        Dim syu As String
        Dim atai2 As String = ""
        Dim atbi2 As String = ""
        Dim atai3 As String = ""
        Dim atbi3 As String = ""
        Dim atai4 As String = ""
        Dim atbi4 As String = ""
        Dim stx As String   '独立変数値
        Dim sty As String   '独立変数値
        Dim sta1 As String = ""
        atM = "x"
        myz = "y"

        ' The whole draw repeats until both answers have denominators of at most 10 and numerators
        ' between -19 and 19. The retry condition is the same as in HoSiki18.
        Do
            Do
                ' A numerator from -9 to 9 and a denominator from 1 to 10 are reduced by their
                ' largest common divisor. Searching up to 10 is enough because the denominator
                ' never exceeds 10.
                a = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then a = -1 * a
                nm = rnd.Next(1, 11)
                e = a
                f = nm
                h = 1
                For p As Integer = 1 To 10
                    If (e Mod p = 0 And f Mod p = 0) Then h = p
                Next
                a = e / h
                nm = f / h

                b = rnd.Next(1, 10)
                If rnd.Next(0, 2) < 1 Then b = -1 * b
                dm = rnd.Next(1, 11)
                e = b
                f = dm
                h = 1
                For p As Integer = 1 To 10
                    If (e Mod p = 0 And f Mod p = 0) Then h = p
                Next
                b = e / h
                dm = f / h
            Loop While a * dm = b * nm

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then c = -1 * c
            cm = rnd.Next(1, 11)
            e = c
            f = cm
            h = 1
            For p As Integer = 1 To 10
                If (e Mod p = 0 And f Mod p = 0) Then h = p
            Next
            c = e / h
            cm = f / h

            ' When d is 0, the reduction below sets h to dnm, so d/dnm becomes 0/1.
            d = rnd.Next(0, 21) - 10
            dnm = rnd.Next(1, 11)
            e = d
            f = dnm
            h = 1
            For p As Integer = 1 To 10
                If (e Mod p = 0 And f Mod p = 0) Then h = p
            Next
            d = e / h
            dnm = f / h

            ' x=(d/dnm-c/cm)/(a/nm-b/dm). Multiplying out the denominators gives
            ' (d·cm-c·dnm)·dm·nm over (a·dm-b·nm)·dnm·cm. The denominator is nonzero because the
            ' slopes differ.
            e = (d * cm - c * dnm) * dm * nm
            f = (a * dm - b * nm) * dnm * cm
            If f < 0 Then
                f = -1 * f
                e = -1 * e
            End If

            ' The first pass divides by the largest common divisor up to 200. The second pass
            ' removes any factor still left when the true common divisor is larger. For example, a
            ' common divisor of 400 is divided out as 200 and then 2.
            h = 1
            For p As Integer = 1 To 200
                If (e Mod p = 0 And f Mod p = 0) Then h = p
            Next
            e = e / h
            f = f / h
            h = 1
            For p As Integer = 1 To 100
                If (e Mod p = 0 And f Mod p = 0) Then h = p
            Next
            e = e / h
            f = f / h
            If f = 1 Then
                stx = "x=" + e.ToString
                sta1 = e.ToString
                If e < 0 Then sta1 = "(" + sta1 + ")"
            Else
                If e < 0 Then
                    stx = "x=-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                    sta1 = "Í-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#Ì"
                Else
                    stx = "x=#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                    sta1 = "#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
                End If
            End If

            ' y=(a/nm)x+c/cm simplifies to (a·d·dm·cm-b·c·nm·dnm)/((a·dm-b·nm)·dnm·cm). Here both
            ' signs are reversed, and then the denominator is made positive.
            i = c * b * nm * dnm - a * d * dm * cm
            j = (b * nm - a * dm) * dnm * cm
            If j < 0 Then
                j = -1 * j
                i = -1 * i
            End If

            h = 1
            For p As Integer = 1 To 200
                If (i Mod p = 0 And j Mod p = 0) Then h = p
            Next
            i = i / h
            j = j / h
            h = 1
            For p As Integer = 1 To 100
                If (i Mod p = 0 And j Mod p = 0) Then h = p
            Next
            i = i / h
            j = j / h
            If j = 1 Then
                sty = "y=" + i.ToString
            Else
                If i < 0 Then
                    sty = "y=-#" + (Math.Abs(i)).ToString + "/" + j.ToString + "#"
                Else
                    sty = "y=#" + (Math.Abs(i)).ToString + "/" + j.ToString + "#"
                End If
            End If

        Loop While f >= 11 Or j >= 11 Or Math.Abs(e) >= 20 Or Math.Abs(i) >= 20

        ' A whole slope uses the same short forms as HoSiki18. A fractional slope is written as
        ' #|a|/nm#x, with any minus sign in front.
        If nm = 1 Then
            Select Case a
                Case Is < -1
                    atai = a.ToString + atM
                Case -1
                    atai = "-" + atM
                Case 1
                    atai = atM
                Case Is > 1
                    atai = a.ToString + atM
            End Select
        Else
            If a < 0 Then
                atai = "-#" + (Math.Abs(a)).ToString + "/" + nm.ToString + "#" + atM
            Else
                atai = "#" + (Math.Abs(a)).ToString + "/" + nm.ToString + "#" + atM
            End If
        End If


        ' The same rule applies to constants, except that a fractional constant always carries its
        ' own "+" or "-".
        If cm = 1 Then
            Select Case c
                Case Is < 0
                    atbi = c.ToString
                Case 0
                    atbi = ""
                Case Is > 0
                    atbi = "+" + c.ToString
            End Select
        Else
            If c = 0 Then
                atbi = ""
            Else
                If c < 0 Then
                    atbi = "-#" + (Math.Abs(c)).ToString + "/" + cm.ToString + "#"
                Else
                    atbi = "+#" + (Math.Abs(c)).ToString + "/" + cm.ToString + "#"
                End If
            End If
        End If

        If dm = 1 Then
            Select Case b
                Case Is < -1
                    atai1 = b.ToString + atM
                Case -1
                    atai1 = "-" + atM
                Case 1
                    atai1 = atM
                Case Is > 1
                    atai1 = b.ToString + atM
            End Select
        Else
            If b < 0 Then
                atai1 = "-#" + (Math.Abs(b)).ToString + "/" + dm.ToString + "#" + atM
            Else
                atai1 = "#" + (Math.Abs(b)).ToString + "/" + dm.ToString + "#" + atM
            End If
        End If

        If dnm = 1 Then
            Select Case d
                Case Is < 0
                    atbi1 = d.ToString
                Case 0
                    atbi1 = ""
                Case Is > 0
                    atbi1 = "+" + d.ToString
            End Select
        Else
            If d = 0 Then
                atbi1 = ""
            Else
                If d < 0 Then
                    atbi1 = "-#" + (Math.Abs(d)).ToString + "/" + dnm.ToString + "#"
                Else
                    atbi1 = "+#" + (Math.Abs(d)).ToString + "/" + dnm.ToString + "#"
                End If
            End If
        End If
        ' Builds the same y=… equation pair and answer strings as HoSiki18, but with fractional
        ' coefficients.
        mxz = "y=" + atai + atbi
        syu = "y=" + atai1 + atbi1
        monst0 = mxz & "\" & syu
        mkota0 = stx & "\" & sty

        ' k comes from Smallbai applied to the two x denominators. When k is a multiple of both,
        ' multiplying by it makes a·k/nm and b·k/dm whole, and these become the new x
        ' coefficients.
        k = Smallbai(Math.Abs(nm), Math.Abs(dm))
        ' (a*k)/nm is a Double. The Select compares it with -1 and 1 in the same way as for an
        ' integer coefficient.
        Select Case (a * k) / nm
            Case Is < -1
                atai2 = ((a * k) / nm).ToString + atM
            Case -1
                atai2 = "-" + atM
            Case 1
                atai2 = atM
            Case Is > 1
                atai2 = ((a * k) / nm).ToString + atM
        End Select
        ' The constant c/cm times k, reduced again, may still be a fraction if k does not clear
        ' cm.
        e = c * k
        f = cm
        h = 1
        For p As Integer = 1 To 10
            If (e Mod p = 0 And f Mod p = 0) Then h = p
        Next
        e = e / h
        f = f / h
        If f = 1 Then
            If e > 0 Then
                atbi2 = "+" + e.ToString
            Else
                atbi2 = e.ToString
            End If
        Else
            If e > 0 Then
                atbi2 = "+#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            Else
                atbi2 = "-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            End If
        End If

        ' Right-hand side coefficient b/dm times k, formatted the same way as the left.
        Select Case (b * k) / dm
            Case Is < -1
                atai3 = ((b * k) / dm).ToString + atM
            Case -1
                atai3 = "-" + atM
            Case 1
                atai3 = atM
            Case Is > 1
                atai3 = ((b * k) / dm).ToString + atM
        End Select

        ' Here a zero constant with denominator 1 leaves atbi3 empty, because neither branch
        ' assigns it.
        e = d * k
        f = dnm
        h = 1
        For p As Integer = 1 To 10
            If (e Mod p = 0 And f Mod p = 0) Then h = p
        Next
        e = e / h
        f = f / h
        If f = 1 Then
            If e > 0 Then
                atbi3 = "+" + e.ToString
            ElseIf e < 0 Then
                atbi3 = e.ToString
            End If
        Else
            If e > 0 Then
                atbi3 = "+#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            Else
                atbi3 = "-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            End If
        End If

        ' Moving the x terms to the left gives (a/nm-b/dm)·k as the coefficient. It is nonzero
        ' because the two slopes differ.
        Select Case (a * k) / nm - (b * k) / dm
            Case Is < -1
                atai4 = ((a * k) / nm - (b * k) / dm).ToString + atM
            Case -1
                atai4 = "-" + atM
            Case 1
                atai4 = atM
            Case Is > 1
                atai4 = ((a * k) / nm - (b * k) / dm).ToString + atM
        End Select
        ' The constant becomes k(d/dnm-c/cm), written as k(d·cm-c·dnm) over dnm·cm and reduced
        ' with one pass of up to 100.
        e = k * (d * cm - c * dnm)
        f = dnm * cm
        h = 1
        For p As Integer = 1 To 100
            If (e Mod p = 0 And f Mod p = 0) Then h = p
        Next
        e = e / h
        f = f / h
        If f = 1 Then
            atbi4 = e.ToString
        Else
            If e < 0 Then
                atbi4 = "-#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            Else
                atbi4 = "#" + (Math.Abs(e)).ToString + "/" + f.ToString + "#"
            End If
        End If
        ' Example with a/nm=1/2, b/dm=-1, c=1, d=2: the answers are x=2/3 and y=4/3. If
        ' Smallbai(2,1) gives 2, the steps read "#1/2#x+1=-x+2\x+2=-2x+4\3x=2".
        stkota0 = atai & atbi & "=" & atai1 & atbi1 & "\" & atai2 & atbi2 & "=" & atai3 & atbi3 & "\" & atai4 & "=" & atbi4

        ' The slope for the substitution step is followed by "×", and sta1 then supplies x in
        ' parentheses or markers.
        If nm = 1 Then
            atai = a.ToString + "×"
        Else
            If a < 0 Then
                atai = "-#" + (Math.Abs(a)).ToString + "/" + nm.ToString + "#" + "×"
            Else
                atai = "#" + (Math.Abs(a)).ToString + "/" + nm.ToString + "#" + "×"
            End If
        End If
        stkota1 = ("y=" + atai + sta1 + atbi)
        stkota2 = sty

    End Sub

    ''' <summary>
    ''' Runs the generator for a problem number. Groups are 1–81, 201–208 and 301–319. Any other
    ''' number calls nothing, so the shared result members keep whatever values they already had.
    ''' </summary>
    Public Sub SikiAtai(num As Integer)
        Select Case num
            '1次方程式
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
            '先1次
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
            '連立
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
            '文字の式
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
            '文字係数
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
            '一次方程式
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
    ''' Saves the six problem text boxes to one file named by ComboBox1, in the 2Hmon folder.
    ''' </summary>
    Private Sub Button3_Click(sender As Object, e As EventArgs) Handles Button3.Click
        '
        '問題の保存
        '
        Dim mon1 As String = TextBox1.Text
        Dim mon2 As String = TextBox2.Text
        Dim mon3 As String = TextBox3.Text
        Dim mon4 As String = TextBox4.Text
        Dim mon5 As String = TextBox5.Text
        Dim mon6 As String = TextBox6.Text
        ' Joined with backslashes so that Button4_Click can split the text back into six fields. A
        ' backslash typed inside a box would change the count it checks.
        Dim mon As String = mon1 & "\" & mon2 & "\" & mon3 & "\" & mon4 & "\" & mon5 & "\" & mon6

        Dim sw As IO.StreamWriter = Nothing
        ' GetFullPath resolves this folder against the current working directory. The folder is
        ' created here if missing, even before the file name is checked.
        Dim fp As String = IO.Path.GetFullPath(".\data\2Hmon\")
        Dim di As String = fp
        If Not System.IO.Directory.Exists(di) Then
            MessageBox.Show("フォルダー[" + di + "]は存在しませんので，作成します。")
            '新しいファルダーを作成する
            System.IO.Directory.CreateDirectory(fp)
        End If

        If ComboBox1.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            Try
                ' False overwrites any existing file rather than appending. Shift_JIS matches the
                ' encoding the loader uses.
                sw = New System.IO.StreamWriter(fp + ComboBox1.Text, False,
                                    System.Text.Encoding.GetEncoding("shift_jis"))

                '問題の内容を書き込む
                sw.Write(mon)
            Catch ex As Exception
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                '閉じる
                If sw IsNot Nothing Then
                    ' Runs on both success and failure, so the file is closed even when Write
                    ' throws.
                    sw.Close()
                    sw.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads a file chosen in ComboBox2 and splits it back into the six text boxes.
    ''' </summary>
    Private Sub Button4_Click(sender As Object, e As EventArgs) Handles Button4.Click
        '
        '問題の読込み
        '
        Dim sa1 As String
        Dim sr As StreamReader = Nothing        '入力読み込み定義
        Dim fp As String = System.IO.Path.GetFullPath(".\data\2Hmon\")

        If ComboBox2.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            ' Starts empty, so if the read fails the split below sees no separators and all six
            ' boxes are cleared.
            sa1 = ""
            fp = fp + ComboBox2.Text
            Try
                'StreamReaderを作成
                sr = New System.IO.StreamReader(fp, System.Text.Encoding.GetEncoding("shift_jis"))

                'ファイルを読み込む
                Dim rs As String = sr.ReadToEnd()
                sa1 = rs
            Catch ex As Exception
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                '閉じる
                If sr IsNot Nothing Then
                    sr.Close()
                    sr.Dispose()
                End If
            End Try

            Dim n As Integer
            Dim sa0 As String = ""
            Dim sa2 As String = ""
            Dim sa3 As String = ""
            Dim sa4 As String = ""
            Dim sa5 As String = ""
            Dim sa6 As String = ""
            Dim sak As String

            ' Removing every backslash and comparing lengths counts the separators. For example,
            ' "a\b\c\d\e\f" is 11 characters before and 6 after, a difference of exactly 5.
            sak = sa1
            sak = sak.Replace("\", "")

            If (sa1.Length() - sak.Length) = 5 Then
                n = sa1.IndexOf("\")
                sa0 = sa1.Substring(0, n)
                sa1 = sa1.Substring(n + 1)
                n = sa1.IndexOf("\")
                sa2 = sa1.Substring(0, n)
                sa1 = sa1.Substring(n + 1)

                n = sa1.IndexOf("\")
                sa3 = sa1.Substring(0, n)
                sa1 = sa1.Substring(n + 1)
                n = sa1.IndexOf("\")
                sa4 = sa1.Substring(0, n)
                sa1 = sa1.Substring(n + 1)
                n = sa1.IndexOf("\")
                sa5 = sa1.Substring(0, n)
                sa1 = sa1.Substring(n + 1)
                ' After five splits, the remainder is the sixth field.
                sa6 = sa1
            End If

            ' Any other separator count leaves all six variables empty, so the boxes are blanked
            ' rather than partly filled.
            TextBox1.Text = sa0
            TextBox2.Text = sa2
            TextBox3.Text = sa3
            TextBox4.Text = sa4
            TextBox5.Text = sa5
            TextBox6.Text = sa6

        End If
    End Sub

    ''' <summary>
    ''' Rebuilds both file lists from the 2Hmon folder on every mouse move over ComboBox1, so newly
    ''' saved files appear without a refresh.
    ''' </summary>
    Private Sub ComboBox1_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox1.MouseMove
        '
        'コンボボックス一覧
        '
        Dim sr As StreamReader = Nothing
        Dim fp As String = IO.Path.GetFullPath(".\data\2Hmon\")
        Dim di As String = fp
        If Not System.IO.Directory.Exists(di) Then
            MessageBox.Show("フォルダー[" + di + "]は存在しませんので，作成します。")
            '新しいファルダーを作成する
            System.IO.Directory.CreateDirectory(fp)
        End If

        '初期化
        With ComboBox1
            .Items.Clear()
        End With
        With ComboBox2
            .Items.Clear()
        End With
        ' Each list entry is the bare file name. The save and load handlers add the folder path
        ' back in front of it.
        For Each f As String In IO.Directory.GetFiles(fp)
            ComboBox1.Items.Add(System.IO.Path.GetFileName(f))
        Next f
        For Each f As String In System.IO.Directory.GetFiles(fp)
            ComboBox2.Items.Add(System.IO.Path.GetFileName(f))
        Next f

    End Sub

    ''' <summary>
    ''' Identical to ComboBox1's handler, so hovering over either box refreshes both lists.
    ''' </summary>
    Private Sub ComboBox2_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox2.MouseMove
        '
        'コンボボックス一覧
        '
        Dim sr As StreamReader = Nothing
        Dim fp As String = IO.Path.GetFullPath(".\data\2Hmon\")
        Dim di As String = fp
        If Not System.IO.Directory.Exists(di) Then
            MessageBox.Show("フォルダー[" + di + "]は存在しませんので，作成します。")
            '新しいファルダーを作成する
            System.IO.Directory.CreateDirectory(fp)
        End If

        '初期化
        With ComboBox1
            .Items.Clear()
        End With
        With ComboBox2
            .Items.Clear()
        End With
        For Each f As String In IO.Directory.GetFiles(fp)
            ComboBox1.Items.Add(System.IO.Path.GetFileName(f))
        Next f
        For Each f As String In System.IO.Directory.GetFiles(fp)
            ComboBox2.Items.Add(System.IO.Path.GetFileName(f))
        Next f

    End Sub

    ''' <summary>
    ''' Same as the handlers above, but ComboBox3 and ComboBox4 list the separate 2HRmon folder.
    ''' </summary>
    Private Sub ComboBox3_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox3.MouseMove
        '
        'コンボボックス一覧・固定問題
        '
        Dim sr As StreamReader = Nothing
        Dim fp As String = IO.Path.GetFullPath(".\data\2HRmon\")
        Dim di As String = fp
        If Not System.IO.Directory.Exists(di) Then
            MessageBox.Show("フォルダー[" + di + "]は存在しませんので，作成します。")
            '新しいファルダーを作成する
            System.IO.Directory.CreateDirectory(fp)
        End If

        '初期化
        With ComboBox3
            .Items.Clear()
        End With
        With ComboBox4
            .Items.Clear()
        End With
        For Each f As String In IO.Directory.GetFiles(fp)
            ComboBox3.Items.Add(System.IO.Path.GetFileName(f))
        Next f
        For Each f As String In System.IO.Directory.GetFiles(fp)
            ComboBox4.Items.Add(System.IO.Path.GetFileName(f))
        Next f

    End Sub

    ''' <summary>
    ''' Identical to ComboBox3's handler, so hovering over either box refreshes both lists.
    ''' </summary>
    Private Sub ComboBox4_MouseMove(sender As Object, e As MouseEventArgs) Handles ComboBox4.MouseMove
        '
        'コンボボックス一覧・固定問題
        '
        Dim sr As StreamReader = Nothing
        Dim fp As String = IO.Path.GetFullPath(".\data\2HRmon\")
        Dim di As String = fp
        If Not System.IO.Directory.Exists(di) Then
            MessageBox.Show("フォルダー[" + di + "]は存在しませんので，作成します。")
            '新しいファルダーを作成する
            System.IO.Directory.CreateDirectory(fp)
        End If

        '初期化
        With ComboBox3
            .Items.Clear()
        End With
        With ComboBox4
            .Items.Clear()
        End With
        For Each f As String In IO.Directory.GetFiles(fp)
            ComboBox3.Items.Add(System.IO.Path.GetFileName(f))
        Next f
        For Each f As String In System.IO.Directory.GetFiles(fp)
            ComboBox4.Items.Add(System.IO.Path.GetFileName(f))
        Next f

    End Sub

    ''' <summary>
    ''' Generates problems 201 to 208 in turn. After each SikiAtai call, the shared results are
    ''' copied into slots 1 to 8 before the next call overwrites them.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim x As Integer
        For x = 201 To 208
            SikiAtai(x)
            ' x-200 maps generator 201 to slot 1 and generator 208 to slot 8.
            mondai(x - 200) = monst0
            moniti(x - 200) = miti(1)
            monstkota0(x - 200) = stkota0
            monstkota1(x - 200) = stkota1
            monstkota2(x - 200) = stkota2
            monkotas(x - 200) = mkota0
        Next

        ' Runs only after all eight slots are filled. Closing first and then calling Show displays
        ' Form108 again after the new data is in place.
        Form108.Close()
        Form108.Show()
    End Sub

    ''' <summary>
    ''' Clears the six boxes that Button3 saves and Button4 loads.
    ''' </summary>
    Private Sub Button8_Click(sender As Object, e As EventArgs) Handles Button8.Click
        TextBox1.Clear()
        TextBox2.Clear()
        TextBox3.Clear()
        TextBox4.Clear()
        TextBox5.Clear()
        TextBox6.Clear()
    End Sub

    ''' <summary>
    ''' Clears the second group of six text boxes, TextBox9 to TextBox14.
    ''' </summary>
    Private Sub Button9_Click(sender As Object, e As EventArgs) Handles Button9.Click
        TextBox9.Clear()
        TextBox10.Clear()
        TextBox11.Clear()
        TextBox12.Clear()
        TextBox13.Clear()
        TextBox14.Clear()
    End Sub

End Class
