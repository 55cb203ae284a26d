' Generates random exercises on multiplying three monomials with signed fractional coefficients,
' together with the answer and an unsimplified working line. Each Sub first calls syoki, sets
' miti(1) and the instruction in monst(0), and then draws three coefficient fractions from the
' form's rnd. It formats each fraction as a factor string and joins the factors in a random order
' into monst0. The reduced product goes into mkota0 and stkota1, the working into stkota0, and
' stkota2 is set empty. Fractions use the #numerator/denominator# markup throughout, and each
' greatest common divisor is found by counting m upward and keeping the last m that divides both
' numbers.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form


    ''' <summary>
    ''' Builds a product of three factors that each carry one letter (sa1, sb1, sc1), so the answer
    ''' holds every letter exactly once.
    ''' </summary>
    Sub Siki52()
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim sa1 As String = ""
        Dim sb1, sc1 As String
        Dim sk1 As String = ""
        sb1 = ""
        sc1 = ""
        Dim st3 As String = ""
        Dim sa As String = ""
        Dim sa2 As String = ""
        Dim sb As String = ""
        Dim sb3 As String = ""
        Dim sc As String = ""
        Dim sg As String = ""

        ' rnd.Next(0, 9) returns 0 to 8, so x, y, z is chosen on eight of nine draws and a, b, c
        ' only on a draw of 8; the variable a is reused as a coefficient below.
        a = rnd.Next(0, 9)
        If a >= 0 And a <= 7 Then
            sa1 = "x"
            sb1 = "y"
            sc1 = "z"

        ElseIf a = 8 Then

            sa1 = "a"
            sb1 = "b"
            sc1 = "c"
        End If


        ' Each numerator is a nonzero value from -9 to 9 and each denominator is from 1 to 9. The
        ' loop redraws until the reduced product has a numerator under 100 in size and a
        ' denominator under 100. Because no numerator is ever zero, the answer is never zero, and
        ' k is always positive.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)

            j = a * b * c
            k = e * f * h
            l = 1
            ' |j| and k are at most 729 here, so the last m up to 1000 that divides both is their
            ' gcd; Mod returns 0 for a negative j as well, so the sign stays in j.
            For m = 1 To 1000
                If j Mod m = 0 And k Mod m = 0 Then
                    l = m
                End If
            Next
            ' Integer / yields a Double that is converted back on assignment; the result is exact
            ' because l divides both values.
            j = j / l
            k = k / l
        Loop Until Math.Abs(j) < 100 And k < 100
        ' Each fraction is reduced on its own, and 10 bounds the search because |a| and e never
        ' exceed 9. For a = -6 and e = 4 the last common divisor is 2, giving -3/4.
        j = a
        k = e
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        a = j / l
        e = k / l


        ' A whole coefficient of 1 or -1 shows only the sign and the letter, and negative whole
        ' coefficients are parenthesised so they can follow a ×. A fraction is written as
        ' #|num|/den# followed by the letter, and a negative fraction is wrapped in Í…Ì with the
        ' minus inside.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    st1 = "(" & a.ToString & sa1 & ")"
                Case -1
                    st1 = "(-" & sa1 & ")"
                Case 1
                    st1 = sa1
                Case Is > 1
                    st1 = a.ToString & sa1
            End Select
        Else
            If a < 0 Then
                st1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1 & "Ì"
            Else
                st1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1
            End If
        End If

        ' The second factor is reduced and formatted by the same rules, using sb1.
        j = b
        k = f
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        b = j / l
        f = k / l


        If f = 1 Then
            Select Case b
                Case Is < -1
                    st2 = "(" & b.ToString & sb1 & ")"
                Case -1
                    st2 = "(-" & sb1 & ")"
                Case 1
                    st2 = sb1
                Case Is > 1
                    st2 = b.ToString & sb1
            End Select
        Else
            If b < 0 Then
                st2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1 & "Ì"
            Else
                st2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1
            End If
        End If


        ' The third factor follows the same rules with sc1.
        j = c
        k = h
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        c = j / l
        h = k / l


        If h = 1 Then
            Select Case c
                Case Is < -1
                    st3 = "(" & c.ToString & sc1 & ")"
                Case -1
                    st3 = "(-" & sc1 & ")"
                Case 1
                    st3 = sc1
                Case Is > 1
                    st3 = c.ToString & sc1
            End Select
        Else
            If c < 0 Then
                st3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sc1 & "Ì"
            Else
                st3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sc1
            End If
        End If
        ' One of the six orders of the three factor strings is drawn uniformly for the problem,
        ' while the letter order in the answer stays fixed.
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = st1 & "×" & st2 & "×" & st3
            Case 1
                monst0 = st1 & "×" & st3 & "×" & st2
            Case 2
                monst0 = st2 & "×" & st1 & "×" & st3
            Case 3
                monst0 = st2 & "×" & st3 & "×" & st1
            Case 4
                monst0 = st3 & "×" & st2 & "×" & st1
            Case 5
                monst0 = st3 & "×" & st1 & "×" & st2
        End Select
        ' The reduced fractions multiply to the same value that was tested in the loop, so d and i
        ' again stay under 100. The search runs to 1000 because these products can reach 729.
        j = a * b * c
        k = e * f * h
        l = 1
        For m = 1 To 1000
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        d = j / l
        i = k / l
        ' A coefficient of 1 is dropped and -1 becomes a bare minus, so d = -1 and i = 1 give
        ' -xyz. d is never 0, because no numerator can be 0.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sk1 = d.ToString
                Case -1
                    sk1 = "-"
                Case 1
                    sk1 = ""
                Case Is > 1
                    sk1 = d.ToString
            End Select
        Else
            If d < 0 Then
                sk1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sk1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If


        ' Worked example: -2/3, 3/4 and 1 multiply to -6/12, which reduces by 6 to -1/2, so mkota0
        ' is -#1/2#xyz.
        mkota0 = sk1 & sa1 & sb1 & sc1

        ' The next three blocks build the working line. sa, sb and sc hold the numerators, each
        ' followed by "× ", and sa2, sb3 and sg hold the denominators. A numerator of 1 is left
        ' out, and a denominator of 1 adds nothing in its own branch.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sa = "(" & a.ToString & ")× "
                Case -1
                    sa = "(-1)× "
                Case 1
                    sa = ""
                Case Is > 1
                    sa = a.ToString & "× "
            End Select
            sa2 = ""
        Else
            If a < 0 Then
                sa = "(" & a.ToString & ")× "
            Else
                sa = a.ToString & "× "
                If a = 1 Then
                    sa = ""
                End If
            End If
            sa2 = e.ToString & "× "
        End If


        If f = 1 Then
            Select Case b
                Case Is < -1
                    sb = "(" & b.ToString & ")× "
                Case -1
                    sb = "(-1)× "
                Case 1
                    sb = ""
                Case Is > 1
                    sb = b.ToString & "× "
            End Select
            sb3 = ""
        Else
            If b < 0 Then
                sb = "(" & b.ToString & ")× "
            Else
                sb = b.ToString & "× "


            End If
            ' In the f = 1 branch, b = 1 already gives an empty sb, so this check changes only the
            ' case where the denominator is above 1.
            If b = 1 Then
                sb = ""
            End If
            sb3 = f.ToString & "× "
        End If

        If h = 1 Then
            Select Case c
                Case Is < -1
                    sc = "(" & c.ToString & ")× "
                Case -1
                    sc = "(-1)× "
                Case 1
                    sc = ""
                Case Is > 1
                    sc = c.ToString & "× "
            End Select
            sg = ""
        Else
            If c < 0 Then
                sc = "(" & c.ToString & ")× "
            Else
                sc = c.ToString & "× "
                If c = 1 Then
                    sc = ""
                End If
            End If
            ' sg gets no trailing "× " because it is always the last denominator factor.
            sg = h.ToString
        End If
        ' With no third denominator, sb3 becomes the last factor and loses its "× "; an f of 1
        ' still produces the text 1 here.
        If sg = "" Then
            sb3 = f.ToString
        End If
        ' With c = 1 the numerator ends at sb, so sb is rebuilt without its trailing "× ".
        If sc = "" Then


            If b < 0 Then
                sb = "(" & b.ToString & ")"
            Else
                sb = b.ToString
            End If
            If b = 1 Then
                sb = ""
            End If
        End If


        If sg = "" And sb3 = "" Then
            sa2 = e.ToString
        End If

        ' In the worked example, sa = (-2)× and sb = 3 after the c = 1 rebuild, while sa2 = 3× and
        ' sb3 = 4. This gives #(-2)× 3xyz/3× 4#.
        stkota0 = "#" & sa & sb & sc & sa1 & sb1 & sc1 & "/" & sa2 & sb3 & sg & "#"

        ' When every denominator is 1, the fraction form is replaced by a plain product of the
        ' integer coefficients followed by × and the letters. sc is rebuilt without "× " as the
        ' last factor. If c = 1 then sb ends the product, and if b = 1 as well, sa is written
        ' bare, so a = 2, b = 1, c = 1 gives 2×xyz.
        If e = 1 And f = 1 And h = 1 Then
            If c < 0 Then
                sc = "(" & c.ToString & ")"
            Else
                sc = c.ToString
            End If

            If c = 1 Then
                sc = ""
                If b < 0 Then
                    sb = "(" & b.ToString & ")"
                Else
                    sb = b.ToString
                End If
                If b = 1 Then
                    sb = ""
                    sa = a.ToString
                End If
            End If

            stkota0 = sa & sb & sc & "×" & sa1 & sb1 & sc1
        End If


        ' The answer is stored in both mkota0 and stkota1, and stkota2 is set empty for every
        ' problem of this kind.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Uses the same scheme as Siki52 but spreads the letters differently: the first factor carries
    ''' sa1 &amp; sb1, the second sb1, and the third sa1 &amp; sc1. The first two letters therefore
    ''' occur twice in the product and the third once.
    ''' </summary>
    Sub Siki53()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim sa1 As String = ""
        Dim sb1, sc1 As String
        Dim sk1 As String = ""
        sb1 = ""
        sc1 = ""
        Dim st3 As String = ""
        Dim sa As String = ""
        Dim sa2 As String = ""
        Dim sb As String = ""
        Dim sb3 As String = ""
        Dim sc As String = ""
        Dim sg As String = ""

        a = rnd.Next(0, 9)
        If a >= 0 And a <= 7 Then
            sa1 = "x"
            sb1 = "y"
            sc1 = "z"

        ElseIf a = 8 Then

            sa1 = "a"
            sb1 = "b"
            sc1 = "c"
        End If


        ' The redraw condition and the gcd search match Siki52, because the coefficients are drawn
        ' the same way.
        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)

            j = a * b * c
            k = e * f * h
            l = 1
            For m = 1 To 1000
                If j Mod m = 0 And k Mod m = 0 Then
                    l = m
                End If
            Next
            j = j / l
            k = k / l
        Loop Until Math.Abs(j) < 100 And k < 100
        j = a
        k = e
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        a = j / l
        e = k / l


        ' The first factor has two letters, so sa1 & sb1 follow the coefficient in every case,
        ' including inside the Í…Ì wrap.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    st1 = "(" & a.ToString & sa1 & sb1 & ")"
                Case -1
                    st1 = "(-" & sa1 & sb1 & ")"
                Case 1
                    st1 = sa1 & sb1
                Case Is > 1
                    st1 = a.ToString & sa1 & sb1
            End Select
        Else
            If a < 0 Then
                st1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1 & sb1 & "Ì"
            Else
                st1 = "#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1 & sb1
            End If
        End If

        j = b
        k = f
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        b = j / l
        f = k / l


        If f = 1 Then
            Select Case b
                Case Is < -1
                    st2 = "(" & b.ToString & sb1 & ")"
                Case -1
                    st2 = "(-" & sb1 & ")"
                Case 1
                    st2 = sb1
                Case Is > 1
                    st2 = b.ToString & sb1
            End Select
        Else
            If b < 0 Then
                st2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1 & "Ì"
            Else
                st2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1
            End If
        End If


        j = c
        k = h
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        c = j / l
        h = k / l


        ' The third factor pairs sa1 with sc1, which is why the first letter appears in both the
        ' first and the third factor.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    st3 = "(" & c.ToString & sa1 & sc1 & ")"
                Case -1
                    st3 = "(-" & sa1 & sc1 & ")"
                Case 1
                    st3 = sa1 & sc1
                Case Is > 1
                    st3 = c.ToString & sa1 & sc1
            End Select
        Else
            If c < 0 Then
                st3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sa1 & sc1 & "Ì"
            Else
                st3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sa1 & sc1
            End If
        End If
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = st1 & "×" & st2 & "×" & st3
            Case 1
                monst0 = st1 & "×" & st3 & "×" & st2
            Case 2
                monst0 = st2 & "×" & st1 & "×" & st3
            Case 3
                monst0 = st2 & "×" & st3 & "×" & st1
            Case 4
                monst0 = st3 & "×" & st2 & "×" & st1
            Case 5
                monst0 = st3 & "×" & st1 & "×" & st2
        End Select
        j = a * b * c
        k = e * f * h
        l = 1
        For m = 1 To 1000
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        d = j / l
        i = k / l
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sk1 = d.ToString
                Case -1
                    sk1 = "-"
                Case 1
                    sk1 = ""
                Case Is > 1
                    sk1 = d.ToString
            End Select
        Else
            If d < 0 Then
                sk1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sk1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If


        ' A "^" follows each letter that occurs in two factors. The numeric part is computed
        ' exactly as in Siki52, so -2/3, 3/4 and 1 give -#1/2#x^y^z.
        mkota0 = sk1 & sa1 & "^" & sb1 & "^" & sc1

        ' The working keeps Siki52's numerator and denominator rules and changes only the letter
        ' part.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sa = "(" & a.ToString & ")× "
                Case -1
                    sa = "(-1)× "
                Case 1
                    sa = ""
                Case Is > 1
                    sa = a.ToString & "× "
            End Select
            sa2 = ""
        Else
            If a < 0 Then
                sa = "(" & a.ToString & ")× "
            Else
                sa = a.ToString & "× "
                If a = 1 Then
                    sa = ""
                End If
            End If
            sa2 = e.ToString & "× "
        End If


        If f = 1 Then
            Select Case b
                Case Is < -1
                    sb = "(" & b.ToString & ")× "
                Case -1
                    sb = "(-1)× "
                Case 1
                    sb = ""
                Case Is > 1
                    sb = b.ToString & "× "
            End Select
            sb3 = ""
        Else
            If b < 0 Then
                sb = "(" & b.ToString & ")× "
            Else
                sb = b.ToString & "× "


            End If
            If b = 1 Then
                sb = ""
            End If
            sb3 = f.ToString & "× "
        End If

        If h = 1 Then
            Select Case c
                Case Is < -1
                    sc = "(" & c.ToString & ")× "
                Case -1
                    sc = "(-1)× "
                Case 1
                    sc = ""
                Case Is > 1
                    sc = c.ToString & "× "
            End Select
            sg = ""
        Else
            If c < 0 Then
                sc = "(" & c.ToString & ")× "
            Else
                sc = c.ToString & "× "
                If c = 1 Then
                    sc = ""
                End If
            End If
            sg = h.ToString
        End If
        If sg = "" Then
            sb3 = f.ToString
        End If
        If sc = "" Then


            If b < 0 Then
                sb = "(" & b.ToString & ")"
            Else
                sb = b.ToString
            End If
            If b = 1 Then
                sb = ""
            End If
        End If


        If sg = "" And sb3 = "" Then
            sa2 = e.ToString
        End If

        stkota0 = "#" & sa & sb & sc & sa1 & "^" & sb1 & "^" & sc1 & "/" & sa2 & sb3 & sg & "#"

        ' The integer product form is used only when all three denominators are 1, with the same c
        ' = 1 and b = 1 rebuilds as in Siki52.
        If e = 1 And f = 1 And h = 1 Then
            If e = 1 And f = 1 And h = 1 Then
                If c < 0 Then
                    sc = "(" & c.ToString & ")"
                Else
                    sc = c.ToString
                End If

                If c = 1 Then
                    sc = ""
                    If b < 0 Then
                        sb = "(" & b.ToString & ")"
                    Else
                        sb = b.ToString
                    End If
                    If b = 1 Then
                        sb = ""
                        sa = a.ToString
                    End If
                End If

                stkota0 = sa & sb & sc & "×" & sa1 & "^" & sb1 & "^" & sc1
            End If
        End If


        ' As in the other generators, the answer is copied into stkota1 and stkota2 is set empty.
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' In this variant the first factor is squared, so the products use a and e twice each. The
    ''' letters combine from (sa1)² · sb1 sc1 · sa1 sc1, which gives the first letter three times,
    ''' the third letter twice and the second once.
    ''' </summary>
    Sub Siki54()
        syoki()
        miti(1) = 22
        monst(0) = "次の計算をしなさい。"

        Dim a, b, c, d, e, f, h, i, j, k, l As Integer
        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim sa1 As String = ""
        Dim sb1, sc1 As String
        Dim sk1 As String = ""
        sb1 = ""
        sc1 = ""
        Dim st3 As String = ""
        Dim sa As String = ""
        Dim sa2 As String = ""
        Dim sb As String = ""
        Dim sb3 As String = ""
        Dim sc As String = ""
        Dim sg As String = ""

        a = rnd.Next(0, 9)
        If a >= 0 And a <= 7 Then
            sa1 = "x"
            sb1 = "y"
            sc1 = "z"

        ElseIf a = 8 Then

            sa1 = "a"
            sb1 = "b"
            sc1 = "c"
        End If


        Do
            a = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                a = -1 * a
            End If
            e = rnd.Next(1, 10)

            b = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                b = -1 * b
            End If
            f = rnd.Next(1, 10)

            c = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then
                c = -1 * c
            End If
            h = rnd.Next(1, 10)

            ' Here the products can reach 6561 while m runs only to 1000, so l is the largest
            ' common divisor up to 1000 and the loop test is made on that quotient.
            j = a * a * b * c
            k = e * e * f * h
            l = 1
            For m = 1 To 1000
                If j Mod m = 0 And k Mod m = 0 Then
                    l = m
                End If
            Next
            j = j / l
            k = k / l
        Loop Until Math.Abs(j) < 100 And k < 100
        j = a
        k = e
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        a = j / l
        e = k / l


        ' The first factor always ends with a mark for its square. Unlike Siki52, a positive whole
        ' coefficient above 1 is parenthesised too, so the mark covers the whole term. Fractions
        ' get the Í…Ì wrap for both signs and a closing Ò.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    st1 = "(" & a.ToString & sa1 & ")^"
                Case -1
                    st1 = "(-" & sa1 & ")^"
                Case 1
                    st1 = sa1 & "^"
                Case Is > 1
                    st1 = "(" & a.ToString & sa1 & ")^"
            End Select
        Else
            If a < 0 Then
                st1 = "Í-#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1 & "ÌÒ"
            Else
                st1 = "Í#" & Math.Abs(a).ToString & "/" & e.ToString & "#" & sa1 & "ÌÒ"
            End If
        End If

        j = b
        k = f
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        b = j / l
        f = k / l


        ' The second factor carries sb1 & sc1, and the third below carries sa1 & sc1.
        If f = 1 Then
            Select Case b
                Case Is < -1
                    st2 = "(" & b.ToString & sb1 & sc1 & ")"
                Case -1
                    st2 = "(-" & sb1 & sc1 & ")"
                Case 1
                    st2 = sb1 & sc1
                Case Is > 1
                    st2 = b.ToString & sb1 & sc1
            End Select
        Else
            If b < 0 Then
                st2 = "Í-#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1 & sc1 & "Ì"
            Else
                st2 = "#" & Math.Abs(b).ToString & "/" & f.ToString & "#" & sb1 & sc1
            End If
        End If


        j = c
        k = h
        l = 1
        For m = 1 To 10
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        c = j / l
        h = k / l


        If h = 1 Then
            Select Case c
                Case Is < -1
                    st3 = "(" & c.ToString & sa1 & sc1 & ")"
                Case -1
                    st3 = "(-" & sa1 & sc1 & ")"
                Case 1
                    st3 = sa1 & sc1
                Case Is > 1
                    st3 = c.ToString & sa1 & sc1
            End Select
        Else
            If c < 0 Then
                st3 = "Í-#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sa1 & sc1 & "Ì"
            Else
                st3 = "#" & Math.Abs(c).ToString & "/" & h.ToString & "#" & sa1 & sc1
            End If
        End If
        Select Case rnd.Next(0, 6)
            Case 0
                monst0 = st1 & "×" & st2 & "×" & st3
            Case 1
                monst0 = st1 & "×" & st3 & "×" & st2
            Case 2
                monst0 = st2 & "×" & st1 & "×" & st3
            Case 3
                monst0 = st2 & "×" & st3 & "×" & st1
            Case 4
                monst0 = st3 & "×" & st2 & "×" & st1
            Case 5
                monst0 = st3 & "×" & st1 & "×" & st2
        End Select
        j = a * a * b * c
        k = e * e * f * h
        l = 1
        ' This search runs up to k, which is at least 1 and never below the gcd, so d/i is fully
        ' reduced even for the largest products.
        For m = 1 To k
            If j Mod m = 0 And k Mod m = 0 Then
                l = m
            End If
        Next
        d = j / l
        i = k / l
        ' The coefficient text follows the same rules as Siki52: 1 is dropped, -1 becomes a bare
        ' minus, and fractions use the signed #|d|/i# form.
        If i = 1 Then
            Select Case d
                Case Is < -1
                    sk1 = d.ToString
                Case -1
                    sk1 = "-"
                Case 1
                    sk1 = ""
                Case Is > 1
                    sk1 = d.ToString
            End Select
        Else
            If d < 0 Then
                sk1 = "-#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            Else
                sk1 = "#" & Math.Abs(d).ToString & "/" & i.ToString & "#"
            End If
        End If


        ' Worked example: 2/3, -1/1 and 1/1 give j = 2·2·(-1)·1 = -4 and k = 3·3·1·1 = 9. Their
        ' gcd is 1, so mkota0 is -#4/9#x~yz^.
        mkota0 = sk1 & sa1 & "~" & sb1 & sc1 & "^"

        ' a and e appear squared in the working, so their strings carry "^" before the "× ". sa2
        ' starts empty when e is 1.
        If e = 1 Then
            Select Case a
                Case Is < -1
                    sa = "(" & a.ToString & ")^× "
                Case -1
                    sa = "(-1)^× "
                Case 1
                    sa = ""
                Case Is > 1
                    sa = a.ToString & "^× "
            End Select
            sa2 = ""
        Else
            If a < 0 Then
                sa = "(" & a.ToString & ")^× "
            Else
                sa = a.ToString & "^× "
                If a = 1 Then
                    sa = ""
                End If
            End If
            sa2 = e.ToString & "^× "
        End If


        If f = 1 Then
            Select Case b
                Case Is < -1
                    sb = "(" & b.ToString & ")× "
                Case -1
                    sb = "(-1)× "
                Case 1
                    sb = ""
                Case Is > 1
                    sb = b.ToString & "× "
            End Select
            sb3 = ""
        Else
            If b < 0 Then
                sb = "(" & b.ToString & ")× "
            Else
                sb = b.ToString & "× "


            End If
            If b = 1 Then
                sb = ""
            End If
            sb3 = f.ToString & "× "
        End If

        ' sc never gets a trailing "× " in this variant because it always ends the numerator; a c
        ' of 1 leaves it empty.
        If h = 1 Then
            Select Case c
                Case Is < -1
                    sc = "(" & c.ToString & ")"
                Case -1
                    sc = "(-1)"
                Case 1
                    sc = ""
                Case Is > 1
                    sc = c.ToString
            End Select
            sg = ""
        Else
            If c < 0 Then
                sc = "(" & c.ToString & ")"
            Else
                sc = c.ToString
                If c = 1 Then
                    sc = ""
                End If
            End If
            sg = h.ToString
        End If
        ' With no third denominator, sb3 ends the denominator and loses its "× ". Unlike Siki52,
        ' an f of 1 then adds nothing at all.
        If sg = "" Then


            sb3 = f.ToString
            If f = 1 Then
                sb3 = ""
            End If

        End If
        ' With sc empty, sb ends the numerator and is rebuilt without "× "; a b of 1 leaves it
        ' empty, which the next check relies on.
        If sc = "" Then


            If b < 0 Then
                sb = "(" & b.ToString & ")"
            Else
                sb = b.ToString
            End If
            If b = 1 Then
                sb = ""
            End If
        End If
        ' When b and c are both 1, sa ends the numerator, so it loses its "× "; an a of 1 is
        ' written as "1" so that the numerator is never empty.
        If sc = "" And sb = "" Then
            sa = sa.Replace("× ", "")
            If a = 1 Then
                sa = "1"
            End If
        End If
        ' When e is the only denominator left, it is written as e^ with no "× ", or as 1 when e is
        ' 1, so the denominator is never empty.
        If sg = "" And sb3 = "" Then


            sa2 = e.ToString & "^"
            If e = 1 Then
                sa2 = "1"
            End If

        End If


        ' For the worked example, sa = 2^× , sb = (-1), sc is empty, sa2 = 3^ and sb3 is empty.
        ' This gives #2^× (-1)/3^#×x~yz^.
        stkota0 = "#" & sa & sb & sc & "/" & sa2 & sb3 & sg & "#×" & sa1 & "~" & sb1 & sc1 & "^"

        ' When all denominators are 1, the fraction wrapper is dropped and the numerator product
        ' is followed directly by × and the letters.
        If e = 1 And f = 1 And h = 1 Then
            stkota0 = sa & sb & sc & "×" & sa1 & "~" & sb1 & sc1 & "^"
        End If
        ' The answer is stored twice, and stkota2 is set empty, as in the other two generators.
        stkota1 = mkota0
        stkota2 = ""
    End Sub
End Class
