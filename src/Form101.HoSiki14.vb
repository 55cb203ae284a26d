' Generates one random pair of linear equations in x and y and fills the form's fields with the
' problem, the answer and the worked elimination steps. Coefficients are drawn at random and
' solved by the determinant formula, and a draw is rejected unless the determinant is nonzero and
' both answers reduce to a numerator under 10 and a denominator under 11. The accepted equations
' are divided by their common factors and turned into text with sign-aware coefficients.
' Elimination is then worked both ways, once removing x and once removing y. Each result is stored
' as a backslash-joined string.
Partial Public Class Form101
    Inherits Form


    ''' <summary>
    ''' The first equation is b1x+c1y=b2x+c2y+a4, which is the same as (b1-b2)x+(c1-c2)y=a4, i.e. sk
    ''' x + sa y = a4; the second is k1x+k2y=a5.
    ''' </summary>
    Sub HoSiki14() '連立一次方程式
        syoki()
        miti(1) = 7
        monst(0) = "次の連立方程式を解きなさい。"
        Dim sk, sa, k2, k1, a4, a5 As Integer
        Dim an5, an6, an7, an3, n2, a1, a2, a3, a6, c1, b1, c2, b2, a7 As Integer
        Dim kx4 As String = ""
        Dim ky4 As String = ""
        Dim ky3 As String
        Dim kx3 As String = ""
        Dim cx As String = ""
        Dim cy As String
        Dim y4 As String = ""
        cy = ""
        ky3 = ""
        Dim y5 As String = ""
        Dim ansx, ansy, mon2, mon1 As String
        Dim kig As String = ""
        Dim ss1 As String = ""
        Dim ss2 As String = ""
        Dim ss4 As String = ""
        Dim ss5 As String = ""
        Dim ss6 As String = ""
        Dim ssb As String
        Dim ss3 As String = ""
        ssb = ""
        ansx = ""
        mon2 = ""
        ansy = ""
        mon1 = ""
        Dim ky1, ky2, kx2 As String
        Dim kx1 As String = ""
        ky1 = ""
        kx2 = ""
        ky2 = ""
        cx = "x"
        cy = "y"

        ' The outer loop redraws everything until the solution is small. For example, sk=2, sa=3,
        ' k1=1, k2=1, a4=8, a5=3 gives x=1, y=2.
        Do
            ' Rerolls until b1<>b2 and c1<>c2, so sk and sa are never zero; the later divisions by
            ' Math.Abs(sk) and Math.Abs(sa) depend on this.
            Do
                b1 = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    b1 = -1 * b1
                End If
                c1 = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    c1 = -1 * c1
                End If
                b2 = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    b2 = -1 * b2
                End If
                c2 = rnd.Next(1, 16)
                If rnd.Next(0, 2) < 1 Then
                    c2 = -1 * c2
                End If
            Loop Until (b1 <> b2) And (c1 <> c2)
            k1 = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then
                k1 = -1 * k1
            End If
            k2 = rnd.Next(1, 16)
            If rnd.Next(0, 2) < 1 Then
                k2 = -1 * k2
            End If
            sk = b1 - b2
            sa = c1 - c2
            ' a4 and a5 fall in -29..29, and zero is possible.
            a4 = rnd.Next(1, 60) - 30
            a5 = rnd.Next(1, 60) - 30
            ' By Cramer's rule x = (a4*k2 - sa*a5)/(sk*k2 - sa*k1); a2 is the numerator and a1 the
            ' denominator.
            a2 = a4 * k2 - sa * a5
            a1 = sk * k2 - sa * k1
            ' Flipping both signs keeps the denominator positive, so the sign shows only on the
            ' numerator and the a1 < 11 exit test is meaningful.
            If a1 < 0 Then
                a1 = -1 * a1
                a2 = -1 * a2
            End If
            n2 = 1
            ' Keeps the largest i dividing both, i.e. their common divisor. The bound 2000 covers
            ' every case: |a1| is at most 30*15+30*15=900 and |a2| at most 29*15+30*29=1305. If
            ' a2=0, n2 becomes a1 itself and x comes out as 0.
            For i As Integer = 1 To 2000
                If a2 Mod i = 0 And a1 Mod i = 0 Then
                    n2 = i
                End If
            Next
            ' n2 divides both exactly, so the conversion back to Integer loses nothing.
            a2 = a2 / n2
            a1 = a1 / n2
            ' A denominator of 1 prints as a plain integer. Otherwise the fraction is wrapped in
            ' #...# with any minus sign outside, e.g. a2=-6, a1=4 reduces to "x=-#3/2#".
            If a1 = 1 Then
                ansx = "x=" & a2.ToString
            Else
                If a2 < 0 Then
                    ansx = "x=-#" & Math.Abs(a2).ToString & "/" & a1.ToString & "#"
                Else
                    ansx = "x=#" & Math.Abs(a2).ToString & "/" & a1.ToString & "#"
                End If
            End If

            ' Same as for x, with both numerator and denominator multiplied by -1: y = (a4*k1 -
            ' sk*a5)/(sa*k1 - sk*k2). A determinant of zero would leave a3=0, which passes a3 <
            ' 11, so the exit test must check sk*k2 <> sa*k1 separately.
            a6 = a4 * k1 - sk * a5
            a3 = sa * k1 - sk * k2
            If a3 < 0 Then
                a3 = -1 * a3
                a6 = -1 * a6
            End If
            n2 = 1
            For i As Integer = 1 To 2000
                If a6 Mod i = 0 And a3 Mod i = 0 Then
                    n2 = i
                End If
            Next
            a6 = a6 / n2
            a3 = a3 / n2
            If a3 = 1 Then
                ansy = "y=" & a6.ToString
            Else
                If a6 < 0 Then
                    ansy = "y=-#" & Math.Abs(a6).ToString & "/" & a3.ToString & "#"
                Else
                    ansy = "y=#" & Math.Abs(a6).ToString & "/" & a3.ToString & "#"
                End If
            End If
        Loop Until (sk * k2 <> sa * k1) And (a1 < 11) And (a3 < 11) And
                    (Math.Abs(a2) < 10) And (Math.Abs(a6) < 10)
        ' Divides the second equation by the common factor of k1, k2 and a5. |k1| is at most 15,
        ' so a bound of 20 suffices, and the solution is unchanged.
        a2 = k1
        a6 = k2
        a1 = a5
        n2 = 1
        For i As Integer = 1 To 20
            If a2 Mod i = 0 And a6 Mod i = 0 And a1 Mod i = 0 Then
                n2 = i
            End If
        Next
        k1 = a2 / n2
        k2 = a6 / n2
        a5 = a1 / n2

        ' Likewise divides all five coefficients of the first equation. b1<>b2 and c1<>c2 still
        ' hold afterwards, so sk and sa stay nonzero.
        a2 = b1
        a7 = c1
        a6 = b2
        a1 = c2
        a3 = a4
        n2 = 1
        For i As Integer = 1 To 20
            If a2 Mod i = 0 And a6 Mod i = 0 And a1 Mod i = 0 And a7 Mod i = 0 And a3 Mod i = 0 Then
                n2 = i
            End If
        Next
        b1 = a2 / n2
        c1 = a7 / n2
        b2 = a6 / n2
        c2 = a1 / n2
        a4 = a3 / n2

        ' A leading x term gets no "+"; ±1 prints as the bare sign and letter. Zero has no case,
        ' which is fine because every coefficient formatted here is nonzero.
        Select Case b1
            Case Is < -1
                kx1 = b1.ToString & cx
            Case -1
                kx1 = "-" & cx
            Case 1
                kx1 = cx
            Case Is > 1
                kx1 = b1.ToString & cx
        End Select
        ' Terms after the first get an explicit "+" when positive, e.g. c1=2 gives "+2y" and c1=-1
        ' gives "-y".
        Select Case c1
            Case Is < -1
                ky1 = c1.ToString & cy
            Case -1
                ky1 = "-" & cy
            Case 1
                ky1 = "+" & cy
            Case Is > 1
                ky1 = "+" & c1.ToString & cy
        End Select
        Select Case b2
            Case Is < -1
                kx2 = b2.ToString & cx
            Case -1
                kx2 = "-" & cx
            Case 1
                kx2 = cx
            Case Is > 1
                kx2 = b2.ToString & cx
        End Select
        Select Case c2
            Case Is < -1
                ky2 = c2.ToString & cy
            Case -1
                ky2 = "-" & cy
            Case 1
                ky2 = "+" & cy
            Case Is > 1
                ky2 = "+" & c2.ToString & cy
        End Select

        Select Case k1
            Case Is < -1
                kx3 = k1.ToString & cx
            Case -1
                kx3 = "-" & cx
            Case 1
                kx3 = cx
            Case Is > 1
                kx3 = k1.ToString & cx
        End Select
        Select Case k2
            Case Is < -1
                ky3 = k2.ToString & cy
            Case -1
                ky3 = "-" & cy
            Case 1
                ky3 = "+" & cy
            Case Is > 1
                ky3 = "+" & k2.ToString & cy
        End Select

        ' The constant on the right of the first equation is dropped when zero and otherwise
        ' signed, e.g. 8 becomes "+8".
        Select Case a4
            Case Is < 0
                y4 = a4.ToString
            Case 0
                y4 = ""
            Case Is > 0
                y4 = "+" & a4.ToString
        End Select
        y5 = a5.ToString
        ' With b1=3, c1=2, b2=1, c2=-1, a4=8 this yields "3x+2y=x-y+8".
        mon1 = kx1 & ky1 & "=" & kx2 & ky2 & y4
        mon2 = kx3 & ky3 & "=" & y5
        ' The second equation is shown first, then the unsimplified first one.
        monst0 = mon2 & "\" & mon1
        mkota0 = ansx & "\" & ansy

        ' Recomputed from the reduced coefficients, giving the simplified first equation used in
        ' the working steps.
        sk = b1 - b2
        sa = c1 - c2
        ' an5 and an7 scale the simplified first equation and the second equation so their x terms
        ' match in size for eliminating x.
        an5 = Smallbai(Math.Abs(sk), Math.Abs(k1)) / Math.Abs(sk)
        Select Case sk * an5
            Case Is < -1
                ss1 = (sk * an5).ToString & cx
            Case -1
                ss1 = "-" & cx
            Case 1
                ss1 = cx
            Case Is > 1
                ss1 = (sk * an5).ToString & cx
        End Select
        Select Case sa * an5
            Case Is < -1
                ss2 = (sa * an5).ToString & cy
            Case -1
                ss2 = "-" & cy
            Case 1
                ss2 = "+" & cy
            Case Is > 1
                ss2 = "+" & (sa * an5).ToString & cy
        End Select
        ss3 = (a4 * an5).ToString
        an7 = Smallbai(Math.Abs(sk), Math.Abs(k1)) / Math.Abs(k1)
        Select Case k1 * an7
            Case Is < -1
                ss4 = (k1 * an7).ToString & cx
            Case -1
                ss4 = "-" & cx
            Case 1
                ss4 = cx
            Case Is > 1
                ss4 = (k1 * an7).ToString & cx
        End Select
        Select Case k2 * an7
            Case Is < -1
                ss5 = (k2 * an7).ToString & cy
            Case -1
                ss5 = "-" & cy
            Case 1
                ss5 = "+" & cy
            Case Is > 1
                ss5 = "+" & (k2 * an7).ToString & cy
        End Select
        ss6 = (a5 * an7).ToString
        ' When the x coefficients have the same sign, the scaled equations are subtracted ("-)");
        ' otherwise they are added ("+)"). ssb is the remaining y coefficient and y4 the matching
        ' constant.
        If sk * k1 > 0 Then
            kig = "-)"
            Select Case an5 * sa - an7 * k2
                Case Is < -1
                    ssb = (an5 * sa - an7 * k2).ToString & cy
                Case -1
                    ssb = "-" & cy
                Case 1
                    ssb = cy
                Case Is > 1
                    ssb = (an5 * sa - an7 * k2).ToString & cy
            End Select
            y4 = (a4 * an5 - a5 * an7).ToString
        Else
            kig = "+)"
            Select Case an5 * sa + an7 * k2
                Case Is < -1
                    ssb = (an5 * sa + an7 * k2).ToString & cy
                Case -1
                    ssb = "-" & cy
                Case 1
                    ssb = cy
                Case Is > 1
                    ssb = (an5 * sa + an7 * k2).ToString & cy
            End Select
            y4 = (a4 * an5 + a5 * an7).ToString
        End If
        ' Padding each term to 5 characters lines up the x and y columns across the stacked steps.
        ss1 = ss1.PadLeft(5)
        ss2 = ss2.PadLeft(5)
        ss4 = ss4.PadLeft(5)
        ss5 = ss5.PadLeft(5)
        ' Five leading spaces place the lone y term under the y column.
        ssb = "     " & ssb.PadLeft(5)
        ' The x-elimination steps end with the y answer they lead to.
        stkota0 = ss1 & ss2 & "=" & ss3 & "\" & ss4 & ss5 & "=" & ss6 & "\" & kig & "\" & ssb & "=" & y4 & "\" & ansy
        ' Same working with roles swapped: an6 and an3 scale the equations so their y terms match
        ' in size, eliminating y.
        an6 = Smallbai(Math.Abs(sa), Math.Abs(k2)) / Math.Abs(sa)
        Select Case sk * an6
            Case Is < -1
                ss1 = (sk * an6).ToString & cx
            Case -1
                ss1 = "-" & cx
            Case 1
                ss1 = cx
            Case Is > 1
                ss1 = (sk * an6).ToString & cx
        End Select
        Select Case sa * an6
            Case Is < -1
                ss2 = (sa * an6).ToString & cy
            Case -1
                ss2 = "-" & cy
            Case 1
                ss2 = "+" & cy
            Case Is > 1
                ss2 = "+" & (sa * an6).ToString & cy
        End Select
        ss3 = (a4 * an6).ToString
        an3 = Smallbai(Math.Abs(sa), Math.Abs(k2)) / Math.Abs(k2)
        Select Case k1 * an3
            Case Is < -1
                ss4 = (k1 * an3).ToString & cx
            Case -1
                ss4 = "-" & cx
            Case 1
                ss4 = cx
            Case Is > 1
                ss4 = (k1 * an3).ToString & cx
        End Select
        Select Case k2 * an3
            Case Is < -1
                ss5 = (k2 * an3).ToString & cy
            Case -1
                ss5 = "-" & cy
            Case 1
                ss5 = "+" & cy
            Case Is > 1
                ss5 = "+" & (k2 * an3).ToString & cy
        End Select
        ss6 = (a5 * an3).ToString
        If sa * k2 > 0 Then
            kig = "-)"
            Select Case an6 * sk - an3 * k1
                Case Is < -1
                    ssb = (an6 * sk - an3 * k1).ToString & cx
                Case -1
                    ssb = "-" & cx
                Case 1
                    ssb = cx
                Case Is > 1
                    ssb = (an6 * sk - an3 * k1).ToString & cx
            End Select
            y4 = (a4 * an6 - a5 * an3).ToString
        Else
            kig = "+)"
            Select Case an6 * sk + an3 * k1
                Case Is < -1
                    ssb = (an6 * sk + an3 * k1).ToString & cx
                Case -1
                    ssb = "-" & cx
                Case 1
                    ssb = cx
                Case Is > 1
                    ssb = (an6 * sk + an3 * k1).ToString & cx
            End Select
            y4 = (a4 * an6 + a5 * an3).ToString
        End If
        ss1 = ss1.PadLeft(5)
        ss2 = ss2.PadLeft(5)
        ss4 = ss4.PadLeft(5)
        ss5 = ss5.PadLeft(5)
        ' Trailing spaces instead keep the lone x term under the x column.
        ssb = ssb.PadLeft(5) & "     "
        stkota1 = ss1 & ss2 & "=" & ss3 & "\" & ss4 & ss5 & "=" & ss6 & "\" & kig & "\" & ssb & "=" & y4 & "\" & ansx

        ' Rebuilds the simplified first equation sk x + sa y = a4 and the second equation as the
        ' starting point of the working.
        Select Case sk
            Case Is < -1
                kx4 = sk.ToString & cx
            Case -1
                kx4 = "-" & cx
            Case 1
                kx4 = cx
            Case Is > 1
                kx4 = sk.ToString & cx
        End Select
        Select Case sa
            Case Is < -1
                ky4 = sa.ToString & cy
            Case -1
                ky4 = "-" & cy
            Case 1
                ky4 = "+" & cy
            Case Is > 1
                ky4 = "+" & sa.ToString & cy
        End Select
        ' Unlike the problem text, the constant here is always written, even when it is 0.
        y4 = a4.ToString
        Select Case k1
            Case Is < -1
                kx3 = k1.ToString & cx
            Case -1
                kx3 = "-" & cx
            Case 1
                kx3 = cx
            Case Is > 1
                kx3 = k1.ToString & cx
        End Select
        Select Case k2
            Case Is < -1
                ky3 = k2.ToString & cy
            Case -1
                ky3 = "-" & cy
            Case 1
                ky3 = "+" & cy
            Case Is > 1
                ky3 = "+" & k2.ToString & cy
        End Select
        y5 = a5.ToString

        stkota2 = kx4 & ky4 & "=" & y4 & "\" & kx3 & ky3 & "=" & y5
    End Sub
End Class
