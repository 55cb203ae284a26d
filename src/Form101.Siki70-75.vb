' Each public Sub builds one random exercise in multiplying and dividing monomials and writes it
' into the form's fields. monst(0) gets the instruction, monst0 the problem, stkota0 the same
' problem with each division turned into multiplication by a reciprocal, and mkota0 the simplified
' answer, which is copied to stkota1 while stkota2 is cleared. Every method calls syoki(), sets
' miti(1) to 1 and picks the letter pair x,y or a,b. It then draws signed coefficients from rnd in
' a Do loop until the answer is small enough, formats each factor as a string and picks a random
' order for the factors. Fractions are written as #numerator/denominator#, a ^ after a term goes
' with a squared coefficient, and negative or compound factors are put in parentheses or wrapped
' in marker characters.
Partial Public Class Form101
    Inherits Form

    ''' <summary>
    ''' Builds (Dc/Df)x^y ÷ (Dd/Di·x)^ × (Dinp/Dh)y, with x and y standing for whichever letters are
    ''' chosen. The answer's coefficient is Dc·Dinp·Di² over Df·Dh·Dd², followed by y^.
    ''' </summary>
    Public Sub Siki70()
        Dim Dinp, Dout, Dc, Dd, De, Df, Dg, Dh, Di, Dj, Dk, Dl As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        ' The instruction text reads "Calculate the following."
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        ' Draws 0 to 4 use x and y; draws 5 to 9 use a and b, so each pair comes up half the time.
        Select Case rnd.Next(0, 10)
            Case 0 To 4
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 5 To 9
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        ' Each pass draws the signed numerators Dc, Dd and Dinp in ±1..9 and the positive
        ' denominators Df, Di and Dh in 1..9. It forms the answer's unreduced numerator Dj =
        ' Dc·Dinp·Di² and denominator Dk = Df·Dh·Dd², and repeats until the reduced parts are both
        ' below 100.
        Do '約分されるもの、されないもの
            Dc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
            Df = rnd.Next(1, 10)
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Di = rnd.Next(1, 10)
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
            Dh = rnd.Next(1, 10)
            Dj = Dc * Dinp * Di * Di
            Dk = Df * Dh * Dd * Dd
            Dl = 1
            ' Keeps the largest De up to 1000 that divides both values. Mod compares to zero
            ' correctly for a negative Dj as well. Example: Dj = 2 and Dk = 18 give Dl = 2,
            ' leaving 1/9.
            For De = 1 To 1000
                If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
            Next
            ' Dl divides both values, so the Double quotient is whole and assigning it back to
            ' Integer loses nothing.
            Dj = Dj / Dl
            Dk = Dk / Dl

        Loop Until Math.Abs(Dj) < 100 And Math.Abs(Dk) < 100

        ' Reduces Dc/Df on its own; scanning to 10 is enough because both are at most 9. Reducing
        ' the parts leaves the product's ratio unchanged, so the answer computed later equals the
        ' one this loop bounded. Example: Dc = -6 and Df = 4 give Dl = 2, so the factor becomes
        ' -3/2.
        Dj = Dc
        Dk = Df
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dc = Dj / Dl
        Df = Dk / Dl

        ' A whole coefficient of 1 is dropped, -1 becomes a bare minus, and negative ones are
        ' parenthesized. A fractional coefficient is written as #num/den# with its sign in front,
        ' and the negative form is wrapped in marker characters.
        Select Case Df
            Case 1
                Select Case Dc
                    Case Is < -1
                        Smon = "(" & Dc.ToString & Sdmon & "^" & Sx & ")"
                    Case -1
                        Smon = "(-" & Sdmon & "^" & Sx & ")"
                    Case 1
                        Smon = Sdmon & "^" & Sx
                    Case Is > 1
                        Smon = Dc.ToString & Sdmon & "^" & Sx
                End Select
            Case Else
                If Dc < 0 Then
                    Smon = "Í-#" & Math.Abs(Dc).ToString & "/" & Df.ToString & "#" & Sdmon & "^" & Sx & "Ì"
                Else
                    Smon = "#" & Math.Abs(Dc).ToString & "/" & Df.ToString & "#" & Sdmon & "^" & Sx
                End If
        End Select

        Dj = Dd
        Dk = Di
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dd = Dj / Dl
        Di = Dk / Dl

        ' When Di is 1, every case but Dd = 1 is parenthesized before the ^ because the
        ' coefficient is squared along with the letter. Dd = 1 gives plain x^.
        Select Case Di
            Case 1
                Select Case Dd
                    Case Is < -1
                        Sinmon = "(" & Dd.ToString & Sdmon & ")^"
                    Case -1
                        Sinmon = "(-" & Sdmon & ")^"
                    Case 1
                        Sinmon = Sdmon & "^"
                    Case Is > 1
                        Sinmon = "(" & Dd.ToString & Sdmon & ")^"
                End Select
            Case Else
                If Dd < 0 Then
                    Sinmon = "Í-#" & Math.Abs(Dd).ToString & "/" & Di.ToString & "#" & Sdmon & "ÌÒ"
                Else
                    Sinmon = "Í#" & Math.Abs(Dd).ToString & "/" & Di.ToString & "#" & Sdmon & "ÌÒ"
                End If
        End Select

        ' Sf is the reciprocal of the squared divisor, Di² over Dd²·x^. It is positive whatever
        ' sign Dd has, and a coefficient of 1 is left out of the denominator. Example: Dd = -3 and
        ' Di = 1 give #1/9x^#.
        If Di = 1 Then
            Sf = "#1/" & (Dd * Dd).ToString & Sdmon & "^#"
            If Math.Abs(Dd) = 1 Then Sf = "#1/" & Sdmon & "^#"
        Else
            Sf = "#" & (Di * Di).ToString & "/" & (Dd * Dd).ToString & Sdmon & "^#"
            If Math.Abs(Dd) = 1 Then Sf = "Í#" & (Di * Di).ToString & "/" & Sdmon & "^#Ì"
        End If

        ' Reduces Dinp/Dh and writes it on the second letter Sx, using the same sign and fraction
        ' rules as Smon.
        Dj = Dinp
        Dk = Dh
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dinp = Dj / Dl
        Dh = Dk / Dl

        Select Case Dh
            Case 1
                Select Case Dinp
                    Case Is < -1
                        Sc = "(" & Dinp.ToString & Sx & ")"
                    Case -1
                        Sc = "(-" & Sx & ")"
                    Case 1
                        Sc = Sx
                    Case Is > 1
                        Sc = Dinp.ToString & Sx
                End Select
            Case Else
                If Dinp < 0 Then
                    Sc = "Í-#" & Math.Abs(Dinp).ToString & "/" & Dh.ToString & "#" & Sx & "Ì"
                Else
                    Sc = "#" & Math.Abs(Dinp).ToString & "/" & Dh.ToString & "#" & Sx
                End If
        End Select

        ' Picks one of four orders. In each, stkota0 is monst0 with "÷ Sinmon" replaced by "× Sf"
        ' in the same place, so the two strings match term by term.
        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = Smon & "÷" & Sinmon & "×" & Sc
                stkota0 = Smon & "×" & Sf & "×" & Sc
            Case 1
                monst0 = Smon & "×" & Sc & "÷" & Sinmon
                stkota0 = Smon & "×" & Sc & "×" & Sf
            Case 2
                monst0 = Sc & "÷" & Sinmon & "×" & Smon
                stkota0 = Sc & "×" & Sf & "×" & Smon
            Case 3
                monst0 = Sc & "×" & Smon & "÷" & Sinmon
                stkota0 = Sc & "×" & Smon & "×" & Sf
        End Select

        ' Recomputes the answer from the reduced parts. Any negative sign is moved to the
        ' numerator, so Dk is positive and the For loop below has a non-empty range.
        Dj = Dc * Dinp * Di * Di
        Dk = Df * Dh * Dd * Dd
        If Dk < 0 Then
            Dj = -1 * Dj
            Dk = -1 * Dk
        End If
        Dl = 1
        ' Scanning 1 to Dk finds the full common divisor, which can't exceed Dk. Example: Dc = 2,
        ' Df = 1, Dinp = 1, Dh = 2, Dd = -3, Di = 1 give Dj = 2 and Dk = 18, so Dl = 2, Dout = 1
        ' and Dg = 9.
        For De = 1 To Dk
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dout = Dj / Dl
        Dg = Dk / Dl

        ' Because a letter follows the number, a whole answer of 1 is dropped and -1 becomes a
        ' bare minus. A fraction carries its sign in front of #num/den#.
        If Dg = 1 Then
            Select Case Dout
                Case Is < -1
                    Sy = Dout.ToString
                Case -1
                    Sy = "-"
                Case 1
                    Sy = ""
                Case Is > 1
                    Sy = Dout.ToString
            End Select
        Else
            If Dout < 0 Then
                Sy = "-#" & Math.Abs(Dout).ToString & "/" & Dg.ToString & "#"
            Else
                Sy = "#" & Math.Abs(Dout).ToString & "/" & Dg.ToString & "#"
            End If
        End If
        ' Continuing the example, mkota0 is #1/9#y^.
        mkota0 = Sy & Sx & "^"
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Built like Siki70, except that the divisor is (Dd/Di·xy)^. Both letters therefore cancel and
    ''' the answer is the pure number (Dc/Df)·(Di²/Dd²)·(Dinp/Dh).
    ''' </summary>
    Public Sub Siki71()
        Dim Dinp, Dout, Dc, Dd, De, Df, Dg, Dh, Di, Dj, Dk, Dl As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        Select Case rnd.Next(0, 10)
            Case 0 To 4
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 5 To 9
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        ' Same bounded draw as Siki70: the reduced Dc·Dinp·Di² over Df·Dh·Dd² must have both parts
        ' under 100.
        Do '約分されるもの、されないもの
            Dc = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
            Df = rnd.Next(1, 10)
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Di = rnd.Next(1, 10)
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
            Dh = rnd.Next(1, 10)
            Dj = Dc * Dinp * Di * Di
            Dk = Df * Dh * Dd * Dd
            Dl = 1
            For De = 1 To 1000
                If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
            Next
            Dj = Dj / Dl
            Dk = Dk / Dl

        Loop Until Math.Abs(Dj) < 100 And Math.Abs(Dk) < 100

        Dj = Dc
        Dk = Df
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dc = Dj / Dl
        Df = Dk / Dl

        Select Case Df
            Case 1
                Select Case Dc
                    Case Is < -1
                        Smon = "(" & Dc.ToString & Sdmon & "^" & Sx & ")"
                    Case -1
                        Smon = "(-" & Sdmon & "^" & Sx & ")"
                    Case 1
                        Smon = Sdmon & "^" & Sx
                    Case Is > 1
                        Smon = Dc.ToString & Sdmon & "^" & Sx
                End Select
            Case Else
                If Dc < 0 Then
                    Smon = "Í-#" & Math.Abs(Dc).ToString & "/" & Df.ToString & "#" & Sdmon & "^" & Sx & "Ì"
                Else
                    Smon = "#" & Math.Abs(Dc).ToString & "/" & Df.ToString & "#" & Sdmon & "^" & Sx
                End If
        End Select

        Dj = Dd
        Dk = Di
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dd = Dj / Dl
        Di = Dk / Dl

        ' Both letters go inside the parentheses, so even Dd = 1 is written (xy)^, whereas Siki70
        ' writes plain x^.
        Select Case Di
            Case 1
                Select Case Dd
                    Case Is < -1
                        Sinmon = "(" & Dd.ToString & Sdmon & Sx & ")^"
                    Case -1
                        Sinmon = "(-" & Sdmon & Sx & ")^"
                    Case 1
                        Sinmon = "(" & Sdmon & Sx & ")^"
                    Case Is > 1
                        Sinmon = "(" & Dd.ToString & Sdmon & Sx & ")^"
                End Select
            Case Else
                If Dd < 0 Then
                    Sinmon = "Í-#" & Math.Abs(Dd).ToString & "/" & Di.ToString & "#" & Sdmon & Sx & "ÌÒ"
                Else
                    Sinmon = "Í#" & Math.Abs(Dd).ToString & "/" & Di.ToString & "#" & Sdmon & Sx & "ÌÒ"
                End If
        End Select

        ' Reciprocal of the squared divisor, with both letters squared in its denominator; like Sf
        ' in Siki70, it is positive for either sign of Dd.
        If Di = 1 Then
            Sf = "#1/" & (Dd * Dd).ToString & Sdmon & "^" & Sx & "^#"
            If Math.Abs(Dd) = 1 Then Sf = "#1/" & Sdmon & "^" & Sx & "^#"
        Else
            Sf = "#" & (Di * Di).ToString & "/" & (Dd * Dd).ToString & Sdmon & "^" & Sx & "^#"
            If Math.Abs(Dd) = 1 Then Sf = "Í#" & (Di * Di).ToString & "/" & Sdmon & "^" & Sx & "^#Ì"
        End If


        Dj = Dinp
        Dk = Dh
        Dl = 1
        For De = 1 To 10
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dinp = Dj / Dl
        Dh = Dk / Dl

        Select Case Dh
            Case 1
                Select Case Dinp
                    Case Is < -1
                        Sc = "(" & Dinp.ToString & Sx & ")"
                    Case -1
                        Sc = "(-" & Sx & ")"
                    Case 1
                        Sc = Sx
                    Case Is > 1
                        Sc = Dinp.ToString & Sx
                End Select
            Case Else
                If Dinp < 0 Then
                    Sc = "Í-#" & Math.Abs(Dinp).ToString & "/" & Dh.ToString & "#" & Sx & "Ì"
                Else
                    Sc = "#" & Math.Abs(Dinp).ToString & "/" & Dh.ToString & "#" & Sx
                End If
        End Select

        Select Case rnd.Next(0, 4)
            Case 0
                monst0 = Smon & "÷" & Sinmon & "×" & Sc
                stkota0 = Smon & "×" & Sf & "×" & Sc
            Case 1
                monst0 = Smon & "×" & Sc & "÷" & Sinmon
                stkota0 = Smon & "×" & Sc & "×" & Sf
            Case 2
                monst0 = Sc & "÷" & Sinmon & "×" & Smon
                stkota0 = Sc & "×" & Sf & "×" & Smon
            Case 3
                monst0 = Sc & "×" & Smon & "÷" & Sinmon
                stkota0 = Sc & "×" & Smon & "×" & Sf
        End Select

        Dj = Dc * Dinp * Di * Di
        Dk = Df * Dh * Dd * Dd
        If Dk < 0 Then
            Dj = -1 * Dj
            Dk = -1 * Dk
        End If
        Dl = 1
        For De = 1 To Dk
            If Dj Mod De = 0 And Dk Mod De = 0 Then Dl = De
        Next
        Dout = Dj / Dl
        Dg = Dk / Dl

        ' No letter follows the number, so 1 and -1 are written out in full. Example: Dc = 3, Df =
        ' 1, Dd = 3, Di = 1, Dinp = 3, Dh = 1 give 9/9, so Dl = 9 and mkota0 is 1.
        If Dg = 1 Then
            Select Case Dout
                Case Is < -1
                    Sy = Dout.ToString
                Case -1
                    Sy = "-1"
                Case 1
                    Sy = "1"
                Case Is > 1
                    Sy = Dout.ToString
            End Select
        Else
            If Dout < 0 Then
                Sy = "-#" & Math.Abs(Dout).ToString & "/" & Dg.ToString & "#"
            Else
                Sy = "#" & Math.Abs(Dout).ToString & "/" & Dg.ToString & "#"
            End If
        End If
        mkota0 = Sy
        stkota1 = mkota0
        stkota2 = ""
    End Sub

    ''' <summary>
    ''' Builds Dc·xy ÷ Dd·y ÷ Dinp·x. All letters cancel, leaving the whole number Dc/(Dd·Dinp).
    ''' </summary>
    Public Sub Siki72()
        Dim Dinp, Dout, Dc, Dd As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        ' rnd.Next(0, 9) returns 0 to 8, so x and y are used in eight of nine draws and a and b in
        ' the ninth.
        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 8
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        ' Dc is drawn in ±1..99, and Dd and Dinp in ±1..9. The loop repeats until Dd·Dinp divides
        ' Dc, so the answer is an integer. Example: Dc = -24, Dd = 3 and Dinp = -4 pass, since -24
        ' Mod -12 is 0.
        Do
            Dc = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
        Loop Until Dc Mod (Dd * Dinp) = 0 And Math.Abs(Dc / Dd / Dinp) < 100


        ' The factors here share one rule: a coefficient of 1 is dropped, -1 becomes a bare minus,
        ' and any negative factor is parenthesized.
        Select Case Dc
            Case Is < -1
                Smon = "(" & Dc.ToString & Sdmon & Sx & ")"
            Case -1
                Smon = "(-" & Sdmon & Sx & ")"
            Case 1
                Smon = Sdmon & Sx
            Case Is > 1
                Smon = Dc.ToString & Sdmon & Sx
        End Select

        Select Case Dd
            Case Is < -1
                Sinmon = "(" & Dd.ToString & Sx & ")"
            Case -1
                Sinmon = "(-" & Sx & ")"
            Case 1
                Sinmon = Sx
            Case Is > 1
                Sinmon = Dd.ToString & Sx
        End Select

        ' Sd0 is the reciprocal of Dd·y, with the sign taken outside the fraction and the negative
        ' form wrapped in marker characters. Sd1 below does the same for Dinp·x.
        Select Case Dd
            Case Is < -1
                Sd0 = "Í-#1/" & (-1 * Dd).ToString & Sx & "#Ì"
            Case -1
                Sd0 = "Í-#1/" & Sx & "#Ì"
            Case 1
                Sd0 = "#1/" & Sx & "#"
            Case Is > 1
                Sd0 = "#1/" & Dd.ToString & Sx & "#"
        End Select

        Select Case Dinp
            Case Is < -1
                Sc = "(" & Dinp.ToString & Sdmon & ")"
            Case -1
                Sc = "(-" & Sdmon & ")"
            Case 1
                Sc = Sdmon
            Case Is > 1
                Sc = Dinp.ToString & Sdmon
        End Select

        Select Case Dinp
            Case Is < -1
                Sd1 = "Í-#1/" & (-1 * Dinp).ToString & Sdmon & "#Ì"
            Case -1
                Sd1 = "Í-#1/" & Sdmon & "#Ì"
            Case 1
                Sd1 = "#1/" & Sdmon & "#"
            Case Is > 1
                Sd1 = "#1/" & Dinp.ToString & Sdmon & "#"
        End Select

        ' The two divisions come in random order, and the reciprocals in stkota0 follow the same
        ' order, so each one stands where its divisor was.
        If rnd.Next(0, 2) < 1 Then
            monst0 = Smon & "÷" & Sinmon & "÷" & Sc
            stkota0 = Smon & "×" & Sd0 & "×" & Sd1
        Else
            monst0 = Smon & "÷" & Sc & "÷" & Sinmon
            stkota0 = Smon & "×" & Sd1 & "×" & Sd0
        End If

        ' Exact because of the loop's divisibility test. Continuing the example, -24 / 3 / -4
        ' gives 2, so mkota0 is 2. As in Siki71, ±1 is written out because no letter follows.
        Dout = Dc / Dd / Dinp
        Select Case Dout
            Case Is < -1
                Sy = Dout.ToString
            Case -1
                Sy = "-1"
            Case 1
                Sy = "1"
            Case Is > 1
                Sy = Dout.ToString
        End Select

        mkota0 = Sy
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Same draw and layout as Siki72, but the factors are Dc·x~y, the divisor Dd·xy and the
    ''' divisor Dinp·x. The answer keeps the first letter, so mkota0 is Dc/(Dd·Dinp) followed by
    ''' Sdmon.
    ''' </summary>
    Public Sub Siki73()
        Dim Dinp, Dout, Dc, Dd As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 8
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        Do
            Dc = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
        Loop Until Dc Mod (Dd * Dinp) = 0 And Math.Abs(Dc / Dd / Dinp) < 100


        Select Case Dc
            Case Is < -1
                Smon = "(" & Dc.ToString & Sdmon & "~" & Sx & ")"
            Case -1
                Smon = "(-" & Sdmon & "~" & Sx & ")"
            Case 1
                Smon = Sdmon & "~" & Sx
            Case Is > 1
                Smon = Dc.ToString & Sdmon & "~" & Sx
        End Select

        Select Case Dd
            Case Is < -1
                Sinmon = "(" & Dd.ToString & Sdmon & Sx & ")"
            Case -1
                Sinmon = "(-" & Sdmon & Sx & ")"
            Case 1
                Sinmon = Sdmon & Sx
            Case Is > 1
                Sinmon = Dd.ToString & Sdmon & Sx
        End Select

        Select Case Dinp
            Case Is < -1
                Sc = "(" & Dinp.ToString & Sdmon & ")"
            Case -1
                Sc = "(-" & Sdmon & ")"
            Case 1
                Sc = Sdmon
            Case Is > 1
                Sc = Dinp.ToString & Sdmon
        End Select

        ' Reciprocal of Dd·xy, with both letters in the denominator and the sign outside, as in
        ' Siki72.
        Select Case Dd
            Case Is < -1
                Sd0 = "Í-#1/" & (-1 * Dd).ToString & Sdmon & Sx & "#Ì"
            Case -1
                Sd0 = "Í-#1/" & Sdmon & Sx & "#Ì"
            Case 1
                Sd0 = "#1/" & Sdmon & Sx & "#"
            Case Is > 1
                Sd0 = "#1/" & Dd.ToString & Sdmon & Sx & "#"
        End Select

        Select Case Dinp
            Case Is < -1
                Sd1 = "Í-#1/" & (-1 * Dinp).ToString & Sdmon & "#Ì"
            Case -1
                Sd1 = "Í-#1/" & Sdmon & "#Ì"
            Case 1
                Sd1 = "#1/" & Sdmon & "#"
            Case Is > 1
                Sd1 = "#1/" & Dinp.ToString & Sdmon & "#"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = Smon & "÷" & Sinmon & "÷" & Sc
            stkota0 = Smon & "×" & Sd0 & "×" & Sd1
        Else
            monst0 = Smon & "÷" & Sc & "÷" & Sinmon
            stkota0 = Smon & "×" & Sd1 & "×" & Sd0
        End If

        ' Sdmon follows the coefficient, so 1 is dropped and -1 becomes a bare minus. Example: Dc
        ' = 30, Dd = -5 and Dinp = 2 pass the loop (30 Mod -10 = 0), giving Dout = -3 and mkota0
        ' -3x.
        Dout = Dc / Dd / Dinp
        Select Case Dout
            Case Is < -1
                Sy = Dout.ToString
            Case -1
                Sy = "-"
            Case 1
                Sy = ""
            Case Is > 1
                Sy = Dout.ToString
        End Select

        mkota0 = Sy & Sdmon
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds Dc·x~y^ ÷ (Dd·x)^ ÷ Dinp·y, where the divisor's coefficient is squared. The answer is
    ''' Dc/(Dd²·Dinp) followed by both letters.
    ''' </summary>
    Public Sub Siki74()
        Dim Dinp, Dout, Dc, Dd As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 8
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        ' Dc is built as Dd²·Dinp times a multiplier from 1 to 5, with a random sign, so it always
        ' divides exactly and only |Dc| < 100 is checked. The answer's size is that multiplier.
        ' Example: Dd = -3, Dinp = 2 and multiplier 4, negated, give Dc = -72.
        Do
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
            Dc = Dd * Dd * Dinp * rnd.Next(1, 6)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
        Loop Until Math.Abs(Dc) < 100


        Select Case Dc
            Case Is < -1
                Smon = "(" & Dc.ToString & Sdmon & "~" & Sx & "^)"
            Case -1
                Smon = "(-" & Sdmon & "~" & Sx & "^)"
            Case 1
                Smon = Sdmon & "~" & Sx & "^"
            Case Is > 1
                Smon = Dc.ToString & Sdmon & "~" & Sx & "^"
        End Select

        Select Case Dd
            Case Is < -1
                Sinmon = "(" & Dd.ToString & Sdmon & ")^"
            Case -1
                Sinmon = "(-" & Sdmon & ")^"
            Case 1
                Sinmon = Sdmon & "^"
            Case Is > 1
                Sinmon = "(" & Dd.ToString & Sdmon & ")^"
        End Select

        Select Case Dinp
            Case Is < -1
                Sc = "(" & Dinp.ToString & Sx & ")"
            Case -1
                Sc = "(-" & Sx & ")"
            Case 1
                Sc = Sx
            Case Is > 1
                Sc = Dinp.ToString & Sx
        End Select


        ' Reciprocal of the squared divisor. Dd² keeps it positive for either sign, and the 1 is
        ' dropped when |Dd| is 1.
        Sd0 = "#1/" & (Dd * Dd).ToString & Sdmon & "^#"
        If Math.Abs(Dd) = 1 Then Sd0 = "#1/" & Sdmon & "^#"


        Select Case Dinp
            Case Is < -1
                Sd1 = "Í-#1/" & (-1 * Dinp).ToString & Sx & "#Ì"
            Case -1
                Sd1 = "Í-#1/" & Sx & "#Ì"
            Case 1
                Sd1 = "#1/" & Sx & "#"
            Case Is > 1
                Sd1 = "#1/" & Dinp.ToString & Sx & "#"
        End Select

        If rnd.Next(0, 2) < 1 Then
            monst0 = Smon & "÷" & Sinmon & "÷" & Sc
            stkota0 = Smon & "×" & Sd0 & "×" & Sd1
        Else
            monst0 = Smon & "÷" & Sc & "÷" & Sinmon
            stkota0 = Smon & "×" & Sd1 & "×" & Sd0
        End If

        ' Dividing by Dd twice undoes the squared factor. The example gives -72 / -3 / 2 / -3 =
        ' -4, so mkota0 is -4xy.
        Dout = Dc / Dd / Dinp / Dd
        Select Case Dout
            Case Is < -1
                Sy = Dout.ToString
            Case -1
                Sy = "-"
            Case 1
                Sy = ""
            Case Is > 1
                Sy = Dout.ToString
        End Select

        mkota0 = Sy & Sdmon & Sx
        stkota1 = mkota0
        stkota2 = ""

    End Sub

    ''' <summary>
    ''' Builds (Dc·xy)^ ÷ Dd·xy ÷ Dinp·x with a squared first factor. The answer is Dc²/(Dd·Dinp)
    ''' followed by the second letter.
    ''' </summary>
    Public Sub Siki75()
        Dim Dinp, Dout, Dc, Dd As Integer, Sinmon, Smon, Sdmon, Sx, Sy, Sz, Sb1, Sb2, Sd0, Sd1, Sd2, Sc, Se, Sf, Sg, Sh, Sone As String
        syoki()
        miti(1) = 1
        monst(0) = "次の計算をしなさい。"
        Smon = ""
        Sinmon = ""
        Sdmon = ""
        Sx = ""
        Sy = ""
        Sz = ""
        Sb1 = ""
        Sb2 = ""
        Sc = ""
        Se = ""
        Sf = ""
        Sg = ""
        Sh = ""

        Select Case rnd.Next(0, 9)
            Case 0 To 7
                Sdmon = "x"
                Sx = "y"
                Sy = "z"
            Case 8
                Sdmon = "a"
                Sx = "b"
                Sy = "c"
        End Select

        ' Mod binds after *, so Dc * Dc is squared before the divisibility test. |Dd·Dinp| is at
        ' most 81, so an accepted Dc has |Dc| at most 89. Example: Dc = -6, Dd = 4 and Dinp = -3
        ' pass, since 36 Mod -12 = 0 and 36 / -12 = -3.
        Do
            Dc = rnd.Next(1, 100)
            If rnd.Next(0, 2) < 1 Then Dc = -1 * Dc
            Dd = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dd = -1 * Dd
            Dinp = rnd.Next(1, 10)
            If rnd.Next(0, 2) < 1 Then Dinp = -1 * Dinp
        Loop Until Dc * Dc Mod (Dd * Dinp) = 0 And Math.Abs(Dc * Dc / Dd / Dinp) < 100


        ' The first factor is always parenthesized before ^, even for Dc = 1, because the whole
        ' product is squared.
        Select Case Dc
            Case Is < -1
                Smon = "(" & Dc.ToString & Sdmon & Sx & ")^"
            Case -1
                Smon = "(-" & Sdmon & Sx & ")^"
            Case 1
                Smon = "(" & Sdmon & Sx & ")^"
            Case Is > 1
                Smon = "(" & Dc.ToString & Sdmon & Sx & ")^"
        End Select

        Select Case Dd
            Case Is < -1
                Sinmon = "(" & Dd.ToString & Sdmon & Sx & ")"
            Case -1
                Sinmon = "(-" & Sdmon & Sx & ")"
            Case 1
                Sinmon = Sdmon & Sx
            Case Is > 1
                Sinmon = Dd.ToString & Sdmon & Sx
        End Select

        Select Case Dinp
            Case Is < -1
                Sc = "(" & Dinp.ToString & Sdmon & ")"
            Case -1
                Sc = "(-" & Sdmon & ")"
            Case 1
                Sc = Sdmon
            Case Is > 1
                Sc = Dinp.ToString & Sdmon
        End Select

        ' Sd0 writes the square out in full, using |Dc| twice because squaring removes the sign;
        ' with |Dc| = 1 only the letters remain. In the example it is 6×6×x^y^.
        Sd0 = Math.Abs(Dc).ToString & "×" & Math.Abs(Dc).ToString & "×" & Sdmon & "^" & Sx & "^"
        If Math.Abs(Dc) = 1 Then Sd0 = Sdmon & "^" & Sx & "^"

        Select Case Dd
            Case Is < -1
                Sd1 = "Í-#1/" & (-1 * Dd).ToString & Sdmon & Sx & "#Ì"
            Case -1
                Sd1 = "Í-#1/" & Sdmon & Sx & "#Ì"
            Case 1
                Sd1 = "#1/" & Sdmon & Sx & "#"
            Case Is > 1
                Sd1 = "#1/" & Dd.ToString & Sdmon & Sx & "#"
        End Select

        Select Case Dinp
            Case Is < -1
                Sd2 = "Í-#1/" & (-1 * Dinp).ToString & Sdmon & "#Ì"
            Case -1
                Sd2 = "Í-#1/" & Sdmon & "#Ì"
            Case 1
                Sd2 = "#1/" & Sdmon & "#"
            Case Is > 1
                Sd2 = "#1/" & Dinp.ToString & Sdmon & "#"
        End Select

        ' Unlike Siki72 to Siki74, stkota0 begins with the expanded Sd0 rather than Smon. The
        ' reciprocals follow the division order.
        If rnd.Next(0, 2) < 1 Then
            monst0 = Smon & "÷" & Sinmon & "÷" & Sc
            stkota0 = Sd0 & "×" & Sd1 & "×" & Sd2
        Else
            monst0 = Smon & "÷" & Sc & "÷" & Sinmon
            stkota0 = Sd0 & "×" & Sd2 & "×" & Sd1
        End If

        ' Exact by the loop's test. The example gives 36 / 4 / -3 = -3, so mkota0 is -3y.
        Dout = Dc * Dc / Dd / Dinp
        Select Case Dout
            Case Is < -1
                Sy = Dout.ToString
            Case -1
                Sy = "-"
            Case 1
                Sy = ""
            Case Is > 1
                Sy = Dout.ToString
        End Select

        mkota0 = Sy & Sx
        stkota1 = mkota0
        stkota2 = ""

    End Sub

End Class
