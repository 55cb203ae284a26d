' Builds one random pair of linear equations in x and y with a small rational solution, and stores
' the problem, the answer and worked solution text in form fields. Each equation is first drawn in
' bracketed form, cc(dd x + bb y) + aa y = e and ss x + tt(ee x + ff y) = f. Their expansions, a x
' + b y = e and d x + c y = f, are solved by Cramer's rule, and the draw is repeated until the
' solution fractions are small. The bracketed coefficients are then reduced by common factors, and
' a, b, c, d are recomputed from them so that all later text matches the displayed equations. The
' worked text covers eliminating x (ending with the y answer), eliminating y (ending with the x
' answer) and the expanded pair, with the lines of each text joined by a backslash.
Partial Public Class Form111
    Inherits Form

    ''' <summary>
    ''' Returns nothing; its results go into the form fields miti(1), monst(0), monst0, mkota0 and
    ''' stkota0 through stkota2, and every random choice comes from rnd.
    ''' </summary>
    Sub HoSiki13()
        syoki()
        miti(1) = 7
        ' The prompt reads "Solve the following simultaneous equations."
        monst(0) = "次の連立方程式を解きなさい。"
        Dim a, b, c, d, e, f, sou1 As Integer, bai As Integer
        Dim bai2, bai3, bai4 As Integer
        Dim b38, b39, b40, b41 As Integer
        Dim stda0, stda1, stda2, stda3 As String
        Dim mbun1 As String, sou3, sou4 As String
        Dim sou5, sou6, kota As String, kota1, kota2, kota3, kota4 As String
        Dim bun1, bun2 As String
        Dim bun13, bun14, bun24 As String
        Dim bum13, bum14 As String
        Dim b44, b45 As String
        Dim a38, a39 As String

        bum14 = ""
        bum13 = ""
        bun14 = ""
        bun24 = ""
        bun13 = ""
        bun1 = ""
        bun2 = ""
        kota4 = ""

        b44 = "" : b45 = ""

        mbun1 = ""
        kota = "" : sou3 = "" : sou4 = "" : sou5 = "" : sou6 = ""
        stda0 = "" : stda1 = "" : stda2 = "" : stda3 = ""
        kota1 = "" : kota2 = "" : kota3 = ""
        a38 = "" : a39 = ""

        ' bun1 and bun2 are the letters appended to every coefficient string, so changing them
        ' renames x and y in all of the output.
        bun1 = "x"
        bun2 = "y"
        Dim aa, bb, cc, dd, ee, ff, ss, tt As Integer
        Dim bb32, bb33, bb34 As Integer
        Dim ss3 As Integer
        Dim t1 As Integer
        ' The outer loop repeats the whole draw until the determinant a*c - b*d is nonzero, both
        ' reduced denominators are under 11 and both reduced numerators are under 10 in size.
        Do
            Do
                ' Each of cc, dd, bb and aa is a nonzero integer from -9 to 9: Next(1,10) gives 1
                ' to 9, and the sign is flipped with even chance. That is why the formatting
                ' Select Case blocks below have no zero branch for them.
                cc = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then cc = -1 * cc
                dd = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then dd = -1 * dd
                bb = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then bb = -1 * bb
                aa = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then aa = -1 * aa
                ' Expanding cc(dd x + bb y) + aa y gives a = cc*dd and b = cc*bb + aa. b can
                ' cancel to zero, for example with cc=2, bb=1, aa=-2, and the draw is then
                ' repeated.
                a = cc * dd : b = cc * bb + aa
            Loop Until (a <> 0 And b <> 0)
            Do
                ss = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then ss = -1 * ss
                tt = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then tt = -1 * tt
                ee = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then ee = -1 * ee
                ff = rnd.Next(1, 10) : If rnd.Next(0, 2) < 1 Then ff = -1 * ff
                ' In the same way, ss x + tt(ee x + ff y) expands to d = ss + tt*ee and c = tt*ff.
                ' d cancels for values such as ss=2, tt=1, ee=-2.
                d = ss + tt * ee : c = tt * ff
            Loop Until (d <> 0 And c <> 0)

            ' The right-hand sides e and f range from -29 to 29 and may be zero.
            e = rnd.Next(1, 60) - 30
            f = rnd.Next(1, 60) - 30
            ' By Cramer's rule, x = (e*c - b*f)/(a*c - b*d). For example, a=6, b=1, d=3, c=2, e=7,
            ' f=5 gives 9/9, which reduces to x=1.
            b38 = e * c - b * f
            b39 = a * c - b * d
            ' In a single-line If, both colon-joined statements are conditional. Flipping both
            ' signs moves the sign onto the numerator, so the formatting below only needs to test
            ' b38 < 0.
            If b39 < 0 Then b39 = -1 * b39 : b38 = -1 * b38
            sou1 = 1
            ' Keeps the largest common divisor, trying divisors up to the denominator. VB Mod is 0
            ' for negative multiples too. A zero numerator divides by the whole denominator, so
            ' x=0 comes out as a whole number.
            For bb32 = 1 To b39
                If b38 Mod bb32 = 0 And b39 Mod bb32 = 0 Then sou1 = bb32
            Next
            ' The / operator divides in floating point, but sou1 divides both values exactly, so
            ' storing the result back into Integer loses nothing.
            b38 = b38 / sou1
            b39 = b39 / sou1
            ' A denominator of 1 prints as a plain integer. Any other fraction is wrapped in #
            ' markers, with the minus sign placed before the opening marker: -6/4 reduces to -3/4
            ' and prints x=-#3/4#.
            If b39 = 1 Then
                a38 = "x=" & b38.ToString
            Else
                If b38 < 0 Then
                    a38 = "x=" & "-" & "#" & Math.Abs(b38).ToString & "/" & b39.ToString & "#"
                Else
                    a38 = "x=" & "#" & Math.Abs(b38).ToString & "/" & b39.ToString & "#"
                End If
            End If

            ' y = (e*d - a*f)/(b*d - a*c), which uses the same determinant with its sign flipped.
            ' In the example this gives 21-30 = -9 over 3-12 = -9, and the sign flip below turns
            ' it into 9/9, so y=1.
            b40 = e * d - a * f
            b41 = b * d - a * c
            If b41 < 0 Then b41 = -1 * b41 : b40 = -1 * b40
            sou1 = 1
            For bb33 = 1 To b41
                If b40 Mod bb33 = 0 And b41 Mod bb33 = 0 Then sou1 = bb33
            Next
            b40 = b40 / sou1
            b41 = b41 / sou1
            If b41 = 1 Then
                a39 = "y=" & b40.ToString
            Else
                If b40 < 0 Then
                    a39 = "y=" & "-" & "#" & Math.Abs(b40).ToString & "/" & b41.ToString & "#"
                Else
                    a39 = "y=" & "#" & Math.Abs(b40).ToString & "/" & b41.ToString & "#"
                End If
            End If
        Loop Until (a * c <> b * d And b39 < 11 And b41 < 11 And Math.Abs(b38) < 10 And Math.Abs(b40) < 10)

        ' Divides the whole first equation by a factor shared by cc, aa and e; for example, 2, 4
        ' and 6 become 1, 2 and 3. Scaling an equation leaves the solution already held in a38 and
        ' a39 unchanged. Trying divisors up to 10 is enough because cc stays within 9 in size.
        sou1 = 1
        For bb34 = 1 To 10
            If cc Mod bb34 = 0 And aa Mod bb34 = 0 And e Mod bb34 = 0 Then
                sou1 = bb34
            End If
        Next
        cc = cc / sou1
        aa = aa / sou1
        e = e / sou1

        ' When dd and bb (inside the bracket), aa and e share a factor, that factor also scales
        ' the whole first equation, since cc multiplies the bracket.
        sou1 = 1
        For ss3 = 1 To 10
            If dd Mod ss3 = 0 And bb Mod ss3 = 0 And aa Mod ss3 = 0 And e Mod ss3 = 0 Then
                sou1 = ss3
            End If
        Next
        dd = dd / sou1
        bb = bb / sou1
        aa = aa / sou1
        e = e / sou1

        ' Divides the second equation through when ss, tt and f share a factor.
        sou1 = 1
        For bb2 = 1 To 10
            If ss Mod bb2 = 0 And tt Mod bb2 = 0 And f Mod bb2 = 0 Then
                sou1 = bb2
            End If
        Next
        ss = ss / sou1
        tt = tt / sou1
        f = f / sou1

        ' Because tt multiplies the bracket, a factor common to ss, ee, ff and f also scales the
        ' whole second equation.
        sou1 = 1
        For bb33 = 1 To 10
            If ss Mod bb33 = 0 And ee Mod bb33 = 0 And ff Mod bb33 = 0 And f Mod bb33 = 0 Then
                sou1 = bb33
            End If
        Next
        ss = ss / sou1
        ee = ee / sou1
        ff = ff / sou1
        f = f / sou1

        ' For the leading multiplier before the bracket, -1 shows as "-", 1 shows nothing, and any
        ' other value shows as its number.
        Select Case cc
            Case Is < -1
                mbun1 = cc.ToString
            Case -1
                mbun1 = "-"
            Case 1
                mbun1 = ""
            Case Is > 1
                mbun1 = cc.ToString
        End Select

        ' A term that opens an expression gets no plus sign. Later terms (bun14, bun24, bum14) get
        ' an explicit "+" when positive, so the strings can be joined directly into an equation.
        Select Case dd
            Case Is < -1
                bun13 = dd.ToString & bun1
            Case -1
                bun13 = "-" & bun1
            Case 1
                bun13 = bun1
            Case Is > 1
                bun13 = dd.ToString & bun1
        End Select

        Select Case bb
            Case Is < -1
                bun14 = bb.ToString & bun2
            Case -1
                bun14 = "-" & bun2
            Case 1
                bun14 = "+" & bun2
            Case Is > 1
                bun14 = "+" & bb.ToString & bun2
        End Select

        Select Case aa
            Case Is < -1
                bun24 = aa.ToString & bun2
            Case -1
                bun24 = "-" & bun2
            Case 1
                bun24 = "+" & bun2
            Case Is > 1
                bun24 = "+" & aa.ToString & bun2
        End Select

        Select Case ss
            Case Is < -1
                b44 = ss.ToString & bun1
            Case -1
                b44 = "-" & bun1
            Case 1
                b44 = bun1
            Case Is > 1
                b44 = ss.ToString & bun1
        End Select

        ' tt is printed as a signed multiplier before the second bracket, so 1 shows as "+" and -1
        ' as "-".
        Select Case tt
            Case Is < -1
                b45 = tt.ToString
            Case -1
                b45 = "-"
            Case 1
                b45 = "+"
            Case Is > 1
                b45 = "+" & tt.ToString
        End Select

        Select Case ee
            Case Is < -1
                bum13 = ee.ToString & bun1
            Case -1
                bum13 = "-" & bun1
            Case 1
                bum13 = bun1
            Case Is > 1
                bum13 = ee.ToString & bun1
        End Select

        Select Case ff
            Case Is < -1
                bum14 = ff.ToString & bun2
            Case -1
                bum14 = "-" & bun2
            Case 1
                bum14 = "+" & bun2
            Case Is > 1
                bum14 = "+" & ff.ToString & bun2
        End Select

        kota1 = e.ToString
        kota2 = f.ToString

        ' The order in which the two equations are listed is chosen at random; the answer and
        ' worked steps do not depend on it.
        If rnd.Next(0, 2) < 1 Then
            stda1 = mbun1 & "(" & bun13 & bun14 & ")" & bun24 & "=" & kota1
            stda2 = b44 & b45 & "(" & bum13 & bum14 & ")=" & kota2
        Else
            stda2 = mbun1 & "(" & bun13 & bun14 & ")" & bun24 & "=" & kota1
            stda1 = b44 & b45 & "(" & bum13 & bum14 & ")=" & kota2
        End If

        ' monst0 holds the two equations of the problem, and mkota0 holds the answer with x before
        ' y.
        monst0 = stda1 & "\" & stda2

        mkota0 = a38 & "\" & a39

        '----------------------

        a = cc * dd
        ' a, b, c and d are recomputed from the reduced coefficients so that the worked steps use
        ' the equations as displayed. Each reduction divides them by exact nonzero factors, so
        ' they, and the determinant, stay nonzero.
        b = cc * bb + aa
        d = ss + tt * ee
        c = tt * ff

        ' bai and bai2 are the same Smallbai value divided by |a| and by |d|. The scaled x
        ' coefficients a*bai and d*bai2 therefore match in size when that value is a common
        ' multiple of |a| and |d|.
        bai = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(a)
        Select Case a * bai
            Case Is < -1
                sou3 = (a * bai).ToString & bun1
            Case -1
                sou3 = "-" & bun1
            Case 1
                sou3 = bun1
            Case Is > 1
                sou3 = (a * bai).ToString & bun1
        End Select

        Select Case b * bai
            Case Is < -1
                sou4 = (b * bai).ToString & bun2
            Case -1
                sou4 = "-" & bun2
            Case 1
                sou4 = "+" & bun2
            Case Is > 1
                sou4 = "+" & (b * bai).ToString & bun2
        End Select

        kota1 = (e * bai).ToString

        bai2 = Smallbai(Math.Abs(a), Math.Abs(d)) / Math.Abs(d)
        Select Case d * bai2
            Case Is < -1
                sou5 = (d * bai2).ToString & bun1
            Case -1
                sou5 = "-" & bun1
            Case 1
                sou5 = bun1
            Case Is > 1
                sou5 = (d * bai2).ToString & bun1
        End Select

        Select Case c * bai2
            Case Is < -1
                sou6 = (c * bai2).ToString & bun2
            Case -1
                sou6 = "-" & bun2
            Case 1
                sou6 = "+" & bun2
            Case Is > 1
                sou6 = "+" & (c * bai2).ToString & bun2
        End Select

        kota2 = (f * bai2).ToString

        ' When a and d share a sign, the scaled x terms are equal, so the second equation is
        ' subtracted ("-)"); otherwise they are added ("+)"). Example: a=6, d=3 with bai=1 and
        ' bai2=2 gives 6x+y=7 and 6x+4y=10, leaving -3y=-3.
        If a * d > 0 Then
            kota = "-)"
            ' t1 is the remaining y coefficient. It is nonzero because the determinant is, and a
            ' coefficient of 1 prints without a plus because it stands alone.
            t1 = bai * b - bai2 * c
            Select Case t1
                Case Is < -1
                    kota4 = (bai * b - bai2 * c).ToString & bun2
                Case -1
                    kota4 = "-" & bun2
                Case 1
                    kota4 = bun2
                Case Is > 1
                    kota4 = (bai * b - bai2 * c).ToString & bun2
            End Select

            kota3 = (e * bai - f * bai2).ToString
        Else
            kota = "+)"
            t1 = bai * b + bai2 * c
            Select Case t1
                Case Is < -1
                    kota4 = (bai * b + bai2 * c).ToString & bun2
                Case -1
                    kota4 = "-" & bun2
                Case 1
                    kota4 = bun2
                Case Is > 1
                    kota4 = (bai * b + bai2 * c).ToString & bun2
            End Select

            kota3 = (e * bai + f * bai2).ToString
        End If

        ' Each term is padded to width 5 so that the scaled equations line up in columns when
        ' shown one under another.
        sou3 = sou3.PadLeft(5)
        sou4 = sou4.PadLeft(5)
        sou5 = sou5.PadLeft(5)
        sou6 = sou6.PadLeft(5)
        ' The five leading spaces leave the eliminated x column empty, which puts the y term under
        ' the y column.
        kota4 = "     " & kota4.PadLeft(5)
        stkota0 = (sou3 & sou4 & "=" & kota1) & "\" & (sou5 & sou6 & "=" & kota2) & "\" & kota & "\" & kota4 & "=" & kota3 & "\" & a39

        '--------

        bai3 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(b)
        ' This pass mirrors the previous one, with bai3 and bai4 taken from |b| and |c|, and
        ' eliminates y instead of x.
        Select Case a * bai3
            Case Is < -1
                sou3 = (a * bai3).ToString & bun1
            Case -1
                sou3 = "-" & bun1
            Case 1
                sou3 = bun1
            Case Is > 1
                sou3 = (a * bai3).ToString & bun1
        End Select

        Select Case b * bai3
            Case Is < -1
                sou4 = (b * bai3).ToString & bun2
            Case -1
                sou4 = "-" & bun2
            Case 1
                sou4 = "+" & bun2
            Case Is > 1
                sou4 = "+" & (b * bai3).ToString & bun2
        End Select

        kota1 = (e * bai3).ToString

        bai4 = Smallbai(Math.Abs(b), Math.Abs(c)) / Math.Abs(c)
        Select Case d * bai4
            Case Is < -1
                sou5 = (d * bai4).ToString & bun1
            Case -1
                sou5 = "-" & bun1
            Case 1
                sou5 = bun1
            Case Is > 1
                sou5 = (d * bai4).ToString & bun1
        End Select

        Select Case c * bai4
            Case Is < -1
                sou6 = (c * bai4).ToString & bun2
            Case -1
                sou6 = "-" & bun2
            Case 1
                sou6 = "+" & bun2
            Case Is > 1
                sou6 = "+" & (c * bai4).ToString & bun2
        End Select

        kota2 = (f * bai4).ToString

        ' The sign of b*c decides between subtraction and addition here, and t1 is the remaining x
        ' coefficient.
        If b * c > 0 Then
            kota = "-)"
            t1 = bai3 * a - bai4 * d
            Select Case t1
                Case Is < -1
                    kota4 = (bai3 * a - bai4 * d).ToString & bun1
                Case -1
                    kota4 = "-" & bun1
                Case 1
                    kota4 = bun1
                Case Is > 1
                    kota4 = (bai3 * a - bai4 * d).ToString & bun1
            End Select

            kota3 = (e * bai3 - f * bai4).ToString
        Else
            kota = "+)"
            t1 = bai3 * a + bai4 * d
            Select Case t1
                Case Is < -1
                    kota4 = (bai3 * a + bai4 * d).ToString & bun1
                Case -1
                    kota4 = "-" & bun1
                Case 1
                    kota4 = bun1
                Case Is > 1
                    kota4 = (bai3 * a + bai4 * d).ToString & bun1
            End Select

            kota3 = (e * bai3 + f * bai4).ToString
        End If

        sou3 = sou3.PadLeft(5)
        sou4 = sou4.PadLeft(5)
        sou5 = sou5.PadLeft(5)
        sou6 = sou6.PadLeft(5)
        ' The trailing spaces leave the eliminated y column empty after the x term.
        kota4 = kota4.PadLeft(5) & "     "
        ' This text ends with the x answer a38, because y was the variable eliminated.
        stkota1 = (sou3 & sou4 & "=" & kota1) & "\" & (sou5 & sou6 & "=" & kota2) & "\" & kota & "\" & kota4 & "=" & kota3 & "\" & a38

        '---------------

        Select Case a
            Case Is < -1
                stda0 = a.ToString & bun1
            Case -1
                stda0 = "-" & bun1
            Case 1
                stda0 = bun1
            Case Is > 1
                stda0 = a.ToString & bun1
        End Select

        Select Case b
            Case Is < -1
                stda1 = b.ToString & bun2
            Case -1
                stda1 = "-" & bun2
            Case 1
                stda1 = "+" & bun2
            Case Is > 1
                stda1 = "+" & b.ToString & bun2
        End Select

        ' kota1 and kota2 are reset to the unscaled e and f, because the elimination passes
        ' overwrote them with scaled values.
        kota1 = (e).ToString

        Select Case d
            Case Is < -1
                stda2 = d.ToString & bun1
            Case -1
                stda2 = "-" & bun1
            Case 1
                stda2 = bun1
            Case Is > 1
                stda2 = d.ToString & bun1
        End Select

        Select Case c
            Case Is < -1
                stda3 = c.ToString & bun2
            Case -1
                stda3 = "-" & bun2
            Case 1
                stda3 = "+" & bun2
            Case Is > 1
                stda3 = "+" & c.ToString & bun2
        End Select

        kota2 = (f).ToString

        ' stkota2 is the expanded, unscaled pair a x + b y = e and d x + c y = f, built from the
        ' reduced coefficients.
        stkota2 = stda0 & stda1 & "=" & kota1 & "\" & stda2 & stda3 & "=" & kota2
    End Sub
End Class
