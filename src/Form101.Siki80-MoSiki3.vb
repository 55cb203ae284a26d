' Builds random algebra exercises for the form. Siki80 and Siki81 make a power of a monomial
' divided by two monomials. MoSiki1 to MoSiki3 make a linear equation to be solved for the letter
' shown in brackets. Each method first calls syoki, sets entries of miti and the instruction in
' monst(0), then draws signed coefficients from rnd. It writes the problem into monst0, the
' working steps into stkota0 to stkota2 and the final answer into mkota0, all fields shared on the
' form. Fractions are written as numerator/denominator between # marks, and common factors are
' found by trial division over small divisors.
Partial Public Class Form101
    Inherits Form


    ''' <summary>
    ''' Divides (a/e·XY)² by (b/f·XY) and by (c/h·X), in random order. The letters cancel to the
    ''' second letter alone, so only the coefficient a²hf/(e²cb) has to be worked out. Example: a=2,
    ''' e=1, b=4, f=1, c=-2, h=1 gives (2xy)^÷4xy÷(-2x) and the answer -#1/2#y.
    ''' </summary>
    Public Sub Siki80()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a As Integer, b As Integer, c As Integer
        Dim d As Integer, e As Integer, f As Integer
        Dim h As Integer, i As Integer, j As Integer
        Dim k As Integer, l As Integer
        Dim yozi1 As String = ""
        Dim yozi2 As String = ""
        Dim yozi3 As String = ""
        Dim yozi99 As String = ""
        Dim mx1 As String = ""
        Dim mx2 As String = ""
        Dim mx3 As String = ""
        Dim mx4 As String = ""
        Dim mx5 As String = ""
        Dim mx6 As String = ""
        Dim mx7 As String = ""
        Dim mx8 As String = ""

        ' rnd.Next(0, 9) returns 0 to 8, so x/y is chosen eight times in nine and a/b otherwise.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                yozi1 = "x"
                yozi2 = "y"
                yozi99 = "z"
            Case 8
                yozi1 = "a"
                yozi2 = "b"
                yozi99 = "c"
        End Select

        ' e, f and h stay positive while a, b and c get a random sign, so every sign sits in a
        ' numerator. The loop redraws until the reduced answer coefficient has numerator and
        ' denominator both under 100 in absolute value.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10) 'x分子
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10) 'y分子
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10) 'z分子
            j = a * a * h * f
            k = e * e * c * b
            l = 1
            ' Keeps the largest i up to 100 that divides both values. VB's Mod returns 0 for exact
            ' multiples of either sign, so negative values pass the test too. A second pass
            ' follows because the common divisor of these products can exceed 100; for example,
            ' 6561 and -6561 lose 81 in the first pass and 81 again in the second.
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            ' "/" divides as floating point, and the result converts back to Integer exactly
            ' because l divides both values.
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop While Not (Math.Abs(j) < 100 And Math.Abs(k) < 100)
        '1/eをaに約分
        j = a
        ' Reduces a/e by their largest common divisor up to 10, which is enough because both are
        ' at most 9 in size. e stays positive, so a keeps the sign.
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l

        ' With denominator 1 the coefficient is printed as an integer, and ±1 shows as a bare
        ' sign. Otherwise the fraction and letters are wrapped in the Í and Ì markers before the
        ' closing power marker.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    mx1 = "(" + a.ToString + yozi1 + yozi2 + ")^"
                Case -1
                    mx1 = "(-" + yozi1 + yozi2 + ")^"
                Case 1
                    mx1 = "(" + yozi1 + yozi2 + ")^"
                Case Is > 1
                    mx1 = "(" + a.ToString + yozi1 + yozi2 + ")^"
            End Select
        Else
            If a < 0 Then
                mx1 = "Í" + "-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yozi1 + yozi2 + "ÌÒ"
            Else
                mx1 = "Í" + "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yozi1 + yozi2 + "ÌÒ"
            End If
        End If


        ' mx4 is the first working step: the squared term with a² and e² already evaluated and
        ' each letter followed by ^. The coefficient is dropped when |a| is 1.
        If e = 1 Then
            mx4 = (a * a).ToString + yozi1 + "^" + yozi2 + "^"
            If Math.Abs(a) = 1 Then
                mx4 = yozi1 + "^" + yozi2 + "^"
            End If
        Else
            mx4 = "#" + (a * a).ToString + yozi1 + "^" + yozi2 + "^/" + (e * e).ToString + "#"
            If Math.Abs(a) = 1 Then
                mx4 = "#" + yozi1 + "^" + yozi2 + "^/" + (e * e).ToString + "#"
            End If
        End If


        '1/fをbに約分
        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' mx3 is the divisor (b/f)XY. A negative integer coefficient gets parentheses because it
        ' follows a ÷ sign.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mx3 = "(" + b.ToString + yozi1 + yozi2 + ")"
                Case -1
                    mx3 = "(-" + yozi1 + yozi2 + ")"
                Case 1
                    mx3 = yozi1 + yozi2
                Case Is > 1
                    mx3 = b.ToString + yozi1 + yozi2
            End Select
        Else
            If b < 0 Then
                mx3 = "Í" + "-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yozi1 + yozi2 + "Ì"
            Else
                mx3 = "Í" + "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yozi1 + yozi2 + "Ì"
            End If
        End If

        '1/hをcに約分
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        ' mx2 is the divisor (c/h)X. A positive fraction is written without the Í/Ì wrapping that
        ' a negative one gets.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mx2 = "(" + c.ToString + yozi1 + ")"
                Case -1
                    mx2 = "(-" + yozi1 + ")"
                Case 1
                    mx2 = yozi1
                Case Is > 1
                    mx2 = c.ToString + yozi1
            End Select
        Else
            If c < 0 Then
                mx2 = "Í" + "-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yozi1 + "Ì"
            Else
                mx2 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yozi1
            End If
        End If

        ' mx5 is the reciprocal of mx3, f/(bXY), with the sign of b moved in front. A magnitude-1
        ' coefficient is dropped from the denominator.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mx5 = "Í" + "-#1/" + (-1 * b).ToString + yozi1 + yozi2 + "#Ì"
                Case -1
                    mx5 = "Í" + "-#1/" + yozi1 + yozi2 + "#Ì"
                Case 1
                    mx5 = "#1/" + yozi1 + yozi2 + "#"
                Case Is > 1
                    mx5 = "#1/" + b.ToString + yozi1 + yozi2 + "#"
            End Select
        Else
            If b < 0 Then
                mx5 = "Í" + "-#" + f.ToString + "/" + Math.Abs(b).ToString + yozi1 + yozi2 + "#Ì"
                If (Math.Abs(b)) = 1 Then
                    mx5 = "Í" + "-#" + f.ToString + "/" + yozi1 + yozi2 + "#Ì"
                End If
            Else
                mx5 = "#" + f.ToString + "/" + Math.Abs(b).ToString + yozi1 + yozi2 + "#"
                If Math.Abs(b) = 1 Then
                    mx5 = "#" + f.ToString + "/" + yozi1 + yozi2 + "#"
                End If
            End If
        End If

        ' mx8 is the reciprocal of mx2, h/(cX), built in the same way.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mx8 = "Í" + "-#1/" + (-1 * c).ToString + yozi1 + "#Ì"
                Case -1
                    mx8 = "Í" + "-#1/" + yozi1 + "#Ì"
                Case 1
                    mx8 = "#1/" + yozi1 + "#"
                Case Is > 1
                    mx8 = "#1/" + c.ToString + yozi1 + "#"
            End Select
        Else
            If c < 0 Then
                mx8 = "Í" + "-#" + h.ToString + "/" + Math.Abs(c).ToString + yozi1 + "#Ì"
                If (Math.Abs(c)) = 1 Then
                    mx8 = "Í" + "-#" + h.ToString + "/" + yozi1 + "#Ì"
                End If
            Else
                mx8 = "#" + h.ToString + "/" + Math.Abs(c).ToString + yozi1 + "#"
                If Math.Abs(c) = 1 Then
                    mx8 = "#" + h.ToString + "/" + yozi1 + "#"
                End If
            End If
        End If

        ' The divisors appear in random order, and the working step lists their reciprocals in the
        ' matching order, turning the division into multiplication.
        If rnd.Next(0, 2) < 1 Then
            monst0 = mx1 + "÷" + mx3 + "÷" + mx2
            stkota0 = mx4 + "×" + mx5 + "×" + mx8
        Else
            monst0 = mx1 + "÷" + mx2 + "÷" + mx3
            stkota0 = mx4 + "×" + mx8 + "×" + mx5
        End If

        ' Recomputes the coefficient from the reduced parts. Its value equals the one tested in
        ' the loop. A negative denominator is flipped so the sign sits on the numerator. In the
        ' method example, j=4 and k=-8 become -4/8 and then -1/2.
        j = a * a * h * f
        k = e * e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next

        ' i is reused here to hold the reduced denominator.
        d = j / l
        i = k / l

        ' With denominator 1, a coefficient of 1 or -1 prints as nothing or a lone minus, so the
        ' answer reads y or -y.
        If i = 1 Then      'f→分母
            Select Case d
                Case Is < -1
                    mx6 = d.ToString
                Case -1
                    mx6 = "-"
                Case 1
                    mx6 = ""
                Case Is > 1
                    mx6 = d.ToString
            End Select
        Else
            If d < 0 Then
                mx6 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                mx6 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' The answer carries only the second letter because X²Y² over XY·X leaves Y. stkota1
        ' repeats the answer as the last working line, and stkota2 is emptied.
        mkota0 = mx6 + yozi2
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Follows the same layout as Siki80 but with a cube: (a/e·XY)³ ÷ (b/f·XY²) ÷ (c/h·XY). That
    ''' leaves X, so the coefficient is a³hf/(e³cb). Here ~ follows a cubed factor and ^ follows a
    ''' squared one, as in the XY² term of mx3 and mx5.
    ''' </summary>
    Public Sub Siki81()
        Call syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a As Integer, b As Integer, c As Integer
        Dim d As Integer, e As Integer, f As Integer
        Dim h As Integer, i As Integer, j As Integer
        Dim k As Integer, l As Integer
        Dim yozi1 As String = ""
        Dim yozi2 As String = ""
        Dim yozi3 As String = ""
        Dim yozi99 As String = ""
        Dim mx1 As String = ""
        Dim mx2 As String = ""
        Dim mx3 As String = ""
        Dim mx4 As String = ""
        Dim mx5 As String = ""
        Dim mx6 As String = ""
        Dim mx7 As String = ""
        Dim mx8 As String = ""

        Select Case rnd.Next(0, 9)
            Case 0 To 7
                yozi1 = "x"
                yozi2 = "y"
                yozi99 = "z"
            Case 8
                yozi1 = "a"
                yozi2 = "b"
                yozi99 = "c"
        End Select

        ' Uses the same redraw rule as Siki80, applied to cubes. For example, a=9 and e=1 put
        ' 729·h·f over c·b, which is accepted only if enough of it cancels to bring both parts
        ' under 100.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10) 'x分子
            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10) 'y分子
            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10) 'z分子
            j = a * a * a * h * f
            k = e * e * e * c * b
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
            l = 1
            For i = 1 To 100
                If j Mod i = 0 And k Mod i = 0 Then
                    l = i
                End If
            Next
            j = j / l
            k = k / l
        Loop While Not (Math.Abs(j) < 100 And Math.Abs(k) < 100)
        '1/eをaに約分
        j = a
        k = e
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        a = j / l
        e = k / l

        ' Unlike Siki80, mx4 writes the cube out as the product a×a×a, with e×e×e under the
        ' fraction bar, instead of evaluating it. Negative factors are put in parentheses.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    mx1 = "(" + a.ToString + yozi1 + yozi2 + ")~"
                    mx4 = "(" + a.ToString + ")×(" + a.ToString + ")×(" + a.ToString + ")×" + yozi1 + "~" + yozi2 + "~"
                Case -1
                    mx1 = "(-" + yozi1 + yozi2 + ")~"
                    mx4 = "(-1)×(-1)×(-1)×" + yozi1 + "~" + yozi2 + "~"
                Case 1
                    mx1 = "(" + yozi1 + yozi2 + ")~"
                    mx4 = yozi1 + "~" + yozi2 + "~"
                Case Is > 1
                    mx1 = "(" + a.ToString + yozi1 + yozi2 + ")~"
                    mx4 = a.ToString + "×" + a.ToString + "×" + a.ToString + "×" + yozi1 + "~" + yozi2 + "~"
            End Select
        Else
            If a < 0 Then
                mx1 = "Í" + "-#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yozi1 + yozi2 + "ÌÓ"
                mx4 = "#" + "(" + a.ToString + ")" + "×" + " (" + a.ToString + ")" + "×" + " (" + a.ToString + ")" + "/" + e.ToString + "×" + " " + e.ToString + "×" + " " + e.ToString + "#×" + yozi1 + "~" + yozi2 + "~"
            Else
                mx1 = "Í" + "#" + Math.Abs(a).ToString + "/" + e.ToString + "#" + yozi1 + yozi2 + "ÌÓ"
                mx4 = "#" + a.ToString + "×" + " " + a.ToString + "×" + " " + a.ToString + "/" + e.ToString + "×" + " " + e.ToString + "×" + " " + e.ToString + "#×" + yozi1 + "~" + yozi2 + "~"
            End If
        End If


        '1/fをbに約分
        j = b
        k = f
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        b = j / l
        f = k / l
        ' mx3 is (b/f)XY², with the squared second letter marked by ^.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    mx3 = "(" + b.ToString + yozi1 + yozi2 + "^)"
                Case -1
                    mx3 = "(-" + yozi1 + yozi2 + "^)"
                Case 1
                    mx3 = yozi1 + yozi2 + "^"
                Case Is > 1
                    mx3 = b.ToString + yozi1 + yozi2 + "^"
            End Select
        Else
            If b < 0 Then
                mx3 = "Í" + "-#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yozi1 + yozi2 + "^Ì"
            Else
                mx3 = "Í" + "#" + Math.Abs(b).ToString + "/" + f.ToString + "#" + yozi1 + yozi2 + "^Ì"
            End If
        End If

        '1/hをcに約分
        j = c
        k = h
        l = 1
        For i = 1 To 10
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        c = j / l
        h = k / l
        ' mx2 is (c/h)XY. Negative fractions get the Í/Ì wrapping and positive ones do not.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mx2 = "(" + c.ToString + yozi1 + yozi2 + ")"
                Case -1
                    mx2 = "(-" + yozi1 + yozi2 + ")"
                Case 1
                    mx2 = yozi1 + yozi2
                Case Is > 1
                    mx2 = c.ToString + yozi1 + yozi2
            End Select
        Else
            If c < 0 Then
                mx2 = "Í" + "-#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yozi1 + yozi2 + "Ì"
            Else
                mx2 = "#" + Math.Abs(c).ToString + "/" + h.ToString + "#" + yozi1 + yozi2
            End If
        End If

        ' mx5 inverts mx3 as f/(bXY²), with the sign placed in front.
        If f = 1 Then
            Select Case b
                Case Is < -1

                    mx5 = "Í" + "-#1/" + (-1 * b).ToString + yozi1 + yozi2 + "^#Ì"
                Case -1
                    mx5 = "Í" + "-#1/" + yozi1 + yozi2 + "^#Ì"
                Case 1
                    mx5 = "#1/" + yozi1 + yozi2 + "^#"
                Case Is > 1
                    mx5 = "#1/" + b.ToString + yozi1 + yozi2 + "^#"
            End Select
        Else
            If b < 0 Then
                mx5 = "Í" + "-#" + f.ToString + "/" + Math.Abs(b).ToString + yozi1 + yozi2 + "^#Ì"
                If (Math.Abs(b)) = 1 Then
                    mx5 = "Í" + "-#" + f.ToString + "/" + yozi1 + yozi2 + "^#Ì"
                End If
            Else
                mx5 = "#" + f.ToString + "/" + Math.Abs(b).ToString + yozi1 + yozi2 + "^#"
                If Math.Abs(b) = 1 Then
                    mx5 = "#" + f.ToString + "/" + yozi1 + yozi2 + "^#"
                End If
            End If
        End If

        ' mx8 inverts mx2 as h/(cXY), built the same way as mx5.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    mx8 = "Í" + "-#1/" + (-1 * c).ToString + yozi1 + yozi2 + "#Ì"

                Case -1
                    mx8 = "Í" + "-#1/" + yozi1 + yozi2 + "#Ì"
                Case 1
                    mx8 = "#1/" + yozi1 + yozi2 + "#"
                Case Is > 1
                    mx8 = "#1/" + c.ToString + yozi1 + yozi2 + "#"
            End Select
        Else
            If c < 0 Then
                mx8 = "Í" + "-#" + h.ToString + "/" + Math.Abs(c).ToString + yozi1 + yozi2 + "#Ì"
                If (Math.Abs(c)) = 1 Then
                    mx8 = "Í" + "-#" + h.ToString + "/" + yozi1 + yozi2 + "#Ì"
                End If
            Else
                mx8 = "#" + h.ToString + "/" + Math.Abs(c).ToString + yozi1 + yozi2 + "#"
                If Math.Abs(c) = 1 Then
                    mx8 = "#" + h.ToString + "/" + yozi1 + yozi2 + "#"
                End If
            End If
        End If

        If rnd.Next(0, 2) < 1 Then
            monst0 = mx1 + "÷" + mx3 + "÷" + mx2
            stkota0 = mx4 + "×" + mx5 + "×" + mx8
        Else
            monst0 = mx1 + "÷" + mx2 + "÷" + mx3
            stkota0 = mx4 + "×" + mx8 + "×" + mx5
        End If

        ' Builds the answer coefficient from the reduced parts and makes the denominator positive.
        ' For example, a=-1 with e, b, f, c, h all 1 gives j=-1 and k=1, so mx6 is "-" and the
        ' answer is -x.
        j = a * a * a * h * f
        k = e * e * e * c * b
        If k < 0 Then
            j = -1 * j
            k = -1 * k
        End If
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next
        j = j / l
        k = k / l
        l = 1
        For i = 1 To 100
            If j Mod i = 0 And k Mod i = 0 Then
                l = i
            End If
        Next

        d = j / l
        i = k / l

        If i = 1 Then      'f→分母
            Select Case d
                Case Is < -1
                    mx6 = d.ToString
                Case -1
                    mx6 = "-"
                Case 1
                    mx6 = ""
                Case Is > 1
                    mx6 = d.ToString
            End Select
        Else
            If d < 0 Then
                mx6 = "-#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            Else
                mx6 = "#" + Math.Abs(d).ToString + "/" + i.ToString + "#"
            End If
        End If
        ' The answer carries the first letter because X³Y³ over XY²·XY leaves X.
        mkota0 = mx6 + yozi1
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Poses aX + bY = c, solved for X as X = (-bY + c)/a, with a, b and c each signed 1 to 9.
    ''' Example: a=-6, b=4, c=3 gives -6x+4y=3, then the step -6x=-4y+3, the unreduced x=#-4y+3/-6#
    ''' and the answer x=#4y-3/6#.
    ''' </summary>
    Public Sub MoSiki1()
        Call syoki()

        miti(1) = 3 : miti(2) = 2
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, g As Integer
        Dim yozi1 As String = "", yozi2 As String = "", yozi3 As String = ""
        Dim yozi4 As String = "", yozi5 As String = "", yozi6 As String = ""
        Dim yozi7 As String = "", yozi8 As String = ""
        Dim i As Integer

        ' Chooses one of three letter pairs with equal chance, four of the twelve draws each.
        Select Case rnd.Next(0, 12)
            Case 0 To 3
                yozi4 = "x" 'xの係数
                yozi5 = "y"
            Case 4 To 7
                yozi4 = "m"
                yozi5 = "n"
            Case 8 To 11
                yozi4 = "a"
                yozi5 = "b"
        End Select


        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        ' g keeps the original signed coefficient of X for the unreduced step in stkota1, since a
        ' is overwritten by its reduced value further down.
        g = a
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If
        c = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            c = -1 * c
        End If
        Select Case a
            Case Is < -1
                yozi1 = a.ToString + yozi4
            Case -1
                yozi1 = "-" + yozi4
            Case 1
                yozi1 = yozi4
            Case Is > 1
                yozi1 = a.ToString + yozi4
        End Select

        ' yozi2 is the bY term as it follows aX, with an explicit plus. yozi8 is the same term
        ' moved across the equals sign, so its sign is flipped.
        Select Case b
            Case Is < -1
                yozi2 = b.ToString + yozi5
                yozi8 = (-1 * b).ToString + yozi5
            Case -1
                yozi2 = "-" + yozi5
                yozi8 = yozi5
            Case 1
                yozi2 = "+" + yozi5
                yozi8 = "-" + yozi5

            Case Is > 1
                yozi2 = "+" + b.ToString + yozi5
                yozi8 = "-" + b.ToString + yozi5
        End Select

        ' yozi7 is c with an explicit plus when positive, because it follows another term in the
        ' working step. c is never 0.
        yozi3 = c.ToString
        yozi7 = yozi3
        If c > 0 Then
            yozi7 = "+" + c.ToString
        End If


        monst0 = yozi1 + yozi2 + "=" + yozi3 + "   [" + yozi4 + "]"
        stkota0 = yozi1 + "=" + yozi8 + yozi7

        ' The numerator is -bY + c over a. All three signs flip together so the denominator is
        ' positive.
        d = -1 * b
        e = c
        f = a
        If f < 0 Then
            d = -1 * d
            e = -1 * e
            f = -1 * f
        End If

        Dim yakuz As Integer = 1

        ' Divides out the largest divisor up to 10 common to all three values, so the fraction is
        ' reduced only when the whole numerator shares the factor. Example: a=-2, b=4, c=6 become
        ' 4, -6, 2, then 2, -3, 1, giving x=2y-3.
        For i = 1 To 10
            If d Mod i = 0 And e Mod i = 0 And f Mod i = 0 Then
                yakuz = i
            End If
        Next

        b = d / yakuz
        c = e / yakuz
        a = f / yakuz

        ' The constant follows the Y term, so it always gets a sign. The Y term leads and drops
        ' its plus.
        If c < 0 Then
            yozi3 = c.ToString
        Else
            yozi3 = "+" + c.ToString
        End If

        Select Case b
            Case Is < -1
                yozi2 = b.ToString + yozi5
            Case -1
                yozi2 = "-" + yozi5
            Case 1
                yozi2 = yozi5
            Case Is > 1
                yozi2 = b.ToString + yozi5
        End Select

        ' A reduced a of 1 needs no fraction bar.
        If a = 1 Then
            mkota0 = yozi4 + "=" + yozi2 + yozi3
        Else
            mkota0 = yozi4 + "=" + "#" + yozi2 + yozi3 + "/" + a.ToString + "#"
        End If

        ' stkota1 shows the step before reducing: the moved terms divided by the original
        ' coefficient g.
        If g = 1 Then
            stkota1 = yozi4 + "=" + yozi8 + yozi7
        Else
            stkota1 = yozi4 + "=" + "#" + yozi8 + yozi7 + "/" + g.ToString + "#"
        End If
        ' When reducing changes nothing, the answer is not repeated. For g=1 the two strings match
        ' term for term, so stkota2 stays empty.
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If

    End Sub

    ''' <summary>
    ''' Poses Y = aX + b, solved for X. The step moves aX left as -aX = -Y + b and then divides by c
    ''' = -a. The answer is split into (±1/|a|)Y plus the reduced constant -b/a. Example: a=4, b=6
    ''' gives y=4x+6, then -4x=-y+6, then x=#-y+6/-4#, and the answer x=#1/4#y-#3/2#.
    ''' </summary>
    Public Sub MoSiki2()
        Call syoki()

        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer
        Dim yozi1 As String = "", yozi2 As String = "", yozi3 As String = ""
        Dim yozi4 As String = "", yozi5 As String = "", yozi6 As String = ""
        Dim yozi7 As String = "", yozi8 As String = ""
        Dim i As Integer

        Select Case rnd.Next(0, 12)
            Case 0 To 3
                yozi4 = "x" 'xの係数
                yozi5 = "y"
            Case 4 To 7
                yozi4 = "m"
                yozi5 = "n"
            Case 8 To 11
                yozi4 = "a"
                yozi5 = "b"
        End Select

        a = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            a = -1 * a
        End If
        b = rnd.Next(1, 10)
        If rnd.Next(0, 2) < 1 Then
            b = -1 * b
        End If

        Select Case a
            Case Is < -1
                yozi1 = a.ToString + yozi4
                yozi8 = (-1 * a).ToString + yozi4
            Case -1
                yozi1 = "-" + yozi4
                yozi8 = yozi4
            Case 1
                yozi1 = yozi4
                yozi8 = "-" + yozi4
            Case Is > 1
                yozi1 = a.ToString + yozi4
                yozi8 = "-" + a.ToString + yozi4
        End Select

        c = -1 * a
        If b < 0 Then
            yozi2 = b.ToString
        Else
            yozi2 = "+" + b.ToString
        End If


        ' yozi7 saves the signed constant because yozi2 is reused later for the answer's constant
        ' term.
        yozi7 = yozi2
        monst0 = yozi5 + "=" + yozi1 + yozi2 + "    [" + yozi4 + "]"
        stkota0 = yozi8 + "=" + "-" + yozi5 + yozi2


        ' The Y coefficient of the answer is 1/a with the sign moved to the numerator; for
        ' example, a=-3 gives -#1/3#y.
        d = 1
        e = a
        If e < 0 Then
            d = -1 * d
            e = -1 * e
        End If

        If e = 1 Then
            Select Case d
                Case -1
                    yozi1 = "-" + yozi5
                Case 1
                    yozi1 = yozi5
            End Select
        Else
            If d < 0 Then
                yozi1 = "-#1/" + e.ToString + "#" + yozi5
            Else
                yozi1 = "#1/" + e.ToString + "#" + yozi5
            End If
        End If

        ' The constant of the answer is -b/a, reduced by the largest common divisor up to 10, with
        ' a positive denominator. For example, b=6 and a=4 give -6/4 and then -3/2.
        d = -1 * b 'y項の係数
        e = a 'x係数
        If e < 0 Then
            d = -1 * d
            e = -1 * e
        End If

        Dim yakuz As Integer = 1

        For i = 1 To 10
            If d Mod i = 0 And e Mod i = 0 Then
                yakuz = i
            End If
        Next

        d = d / yakuz
        e = e / yakuz

        If e = 1 Then
            If d < 0 Then
                yozi2 = d.ToString
            Else
                yozi2 = "+" + d.ToString
            End If
        Else
            If d < 0 Then
                yozi2 = "-#" + (-1 * d).ToString + "/" + e.ToString + "#"
            Else
                yozi2 = "+#" + d.ToString + "/" + e.ToString + "#"
            End If
        End If
        mkota0 = yozi4 + "=" + yozi1 + yozi2

        ' c is 1 only when a=-1. Then stkota0 already reads x=-y+b, which is the answer itself, so
        ' both later steps are emptied.
        If c = 1 Then
            If stkota0 = mkota0 Then
                stkota1 = ""
                stkota2 = ""
            Else
                stkota1 = mkota0
                stkota2 = ""
            End If
        Else
            ' stkota1 is the division step built from the saved constant yozi7, for example
            ' x=#-y+6/-4#.
            stkota1 = yozi4 + "=#" + "-" + yozi5 + yozi7 + "/" + c.ToString + "#"
        End If


        ' The final answer appears as a separate step only when a division took place and its
        ' result differs from stkota1.
        If stkota1 = mkota0 Or c = 1 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If

    End Sub

    ''' <summary>
    ''' Poses Z = (aX + bY)/c, solved for X. The step clears the fraction and moves aX left as -aX =
    ''' -cZ + bY, and stkota1 divides by h = -a. The answer is (c/a)Z plus (-b/a)Y, each part
    ''' reduced on its own. Example: a=2, b=-4, c=6 reduce to 1, -2, 3, giving the problem
    ''' a=#x-2y/3#, the step -x=-3a-2y and the answer x=3a+2y.
    ''' </summary>
    Public Sub MoSiki3()

        Call syoki()

        miti(1) = 3 : miti(2) = 3
        monst(0) = "次の等式を[  ]内の文字について解きなさい。"

        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer, h As Integer
        Dim yozi1 As String = "", yozi2 As String = "", yozi3 As String = ""
        Dim yozi4 As String = "", yozi5 As String = "", yozi6 As String = ""
        Dim yozi7 As String = "", yozi8 As String = "", yozi9 As String = ""
        Dim i As Integer
        Dim yakuz As Integer

        ' yozi4 is the letter to solve for, yozi5 the other letter on the right, and yozi6 the
        ' letter on the left side.
        Select Case rnd.Next(0, 12)
            Case 0 To 3
                yozi4 = "x" : yozi5 = "y" : yozi6 = "a"
            Case 4 To 7
                yozi4 = "a" : yozi5 = "b" : yozi6 = "x"
            Case 8 To 11
                yozi4 = "b" : yozi5 = "c" : yozi6 = "a"
        End Select

        ' c is drawn positive. The three values are divided by their largest common divisor up to
        ' 10 and redrawn while the reduced c is 1, so the problem always shows a real fraction.
        ' The reduced values then replace a, b and c.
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
            d = a : e = b : f = c
            yakuz = 1
            For i = 1 To 10
                If d Mod i = 0 And e Mod i = 0 And f Mod i = 0 Then
                    yakuz = i
                End If
            Next
            d = d / yakuz : e = e / yakuz : f = f / yakuz
        Loop While f = 1

        a = d : b = e : c = f

        Select Case a
            Case Is < -1
                yozi1 = a.ToString + yozi4
                yozi8 = (-1 * a).ToString + yozi4
            Case -1
                yozi1 = "-" + yozi4
                yozi8 = yozi4
            Case 1
                yozi1 = yozi4
                yozi8 = "-" + yozi4
            Case Is > 1
                yozi1 = a.ToString + yozi4
                yozi8 = "-" + a.ToString + yozi4
        End Select

        ' h = -a is the divisor for the unreduced step in stkota1.
        h = -1 * a

        Select Case b
            Case Is < -1
                yozi2 = b.ToString + yozi5
            Case -1
                yozi2 = "-" + yozi5
            Case 1
                yozi2 = "+" + yozi5
            Case Is > 1
                yozi2 = "+" + b.ToString + yozi5
        End Select

        yozi3 = c.ToString

        monst0 = yozi6 + "=#" + yozi1 + yozi2 + "/" + yozi3 + "#" + "   [" + yozi4 + "]"

        ' yozi7 is -cZ: the left side, multiplied by c, moved across the equals sign.
        If c = 1 Then
            yozi7 = "-" + yozi6
        Else
            yozi7 = "-" + c.ToString + yozi6
        End If
        stkota0 = yozi8 + "=" + yozi7 + yozi2
        ' yozi9 keeps bY as written in the problem, because yozi2 is rebuilt below for the answer.
        yozi9 = yozi2

        ' The Z coefficient of the answer is c/a, with the sign moved to the numerator and then
        ' reduced. For example, c=3 and a=-6 give -3/6 and then -#1/2#.
        d = c
        f = a
        If f < 0 Then
            d = -1 * d
            f = -1 * f
        End If

        yakuz = 1
        For i = 1 To 10
            If d Mod i = 0 And f Mod i = 0 Then
                yakuz = i
            End If
        Next
        d = d / yakuz : f = f / yakuz

        If f = 1 Then
            Select Case d
                Case Is < -1
                    yozi3 = d.ToString + yozi6
                Case -1
                    yozi3 = "-" + yozi6
                Case 1
                    yozi3 = yozi6
                Case Is > 1
                    yozi3 = d.ToString + yozi6
            End Select
        Else
            If d < 0 Then
                yozi3 = "-#" + (-1 * d).ToString + "/" + f.ToString + "#" + yozi6
            Else
                yozi3 = "#" + d.ToString + "/" + f.ToString + "#" + yozi6
            End If
        End If


        ' The Y coefficient of the answer is -b/a, handled the same way, with an explicit sign
        ' because it follows the Z term.
        e = -1 * b
        f = a
        If f < 0 Then
            e = -1 * e
            f = -1 * f
        End If

        yakuz = 1
        For i = 1 To 10
            If e Mod i = 0 And f Mod i = 0 Then
                yakuz = i
            End If
        Next
        e = e / yakuz : f = f / yakuz


        If f = 1 Then
            Select Case e
                Case Is < -1
                    yozi2 = e.ToString + yozi5
                Case -1
                    yozi2 = "-" + yozi5
                Case 1
                    yozi2 = "+" + yozi5
                Case Is > 1
                    yozi2 = "+" + e.ToString + yozi5
            End Select
        Else
            If e < 0 Then
                yozi2 = "-#" + (-1 * e).ToString + "/" + f.ToString + "#" + yozi5
            Else
                yozi2 = "+#" + e.ToString + "/" + f.ToString + "#" + yozi5
            End If
        End If


        mkota0 = yozi4 + "=" + yozi3 + yozi2

        ' With a=-1, dividing by h=1 changes nothing, so the answer itself is the step and stkota2
        ' stays empty.
        If h = 1 Then
            stkota1 = mkota0
        Else
            stkota1 = yozi4 + "=#" + yozi7 + yozi9 + "/" + h.ToString + "#"
        End If

        ' Otherwise the answer follows the unreduced division step as a separate line.
        If stkota1 = mkota0 Then
            stkota2 = ""
        Else
            stkota2 = mkota0
        End If

    End Sub

End Class
