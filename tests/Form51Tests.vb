Public Class Form51Tests
    ' A monomial: coefficient N/D and the power of each letter.
    Friend Class Mono
        Public N As Long = 1, D As Long = 1
        Public P As New Dictionary(Of Char, Integer)
        Sub Mul(o As Mono, k As Integer)
            If k = 1 Then N *= o.N : D *= o.D Else N *= o.D : D *= o.N
            For Each kv In o.P
                P(kv.Key) = If(P.ContainsKey(kv.Key), P(kv.Key), 0) + k * kv.Value
            Next
        End Sub
        Function Key() As String
            Dim g = Gcd(N, D) * Math.Sign(D)
            Return (N \ g) & "/" & (D \ g) & "|" & Letters()
        End Function
        Function Letters() As String
            Return String.Concat(P.Where(Function(kv) kv.Value <> 0).OrderBy(Function(kv) kv.Key).Select(Function(kv) kv.Key & kv.Value))
        End Function
    End Class

    Friend Shared Function Gcd(a As Long, b As Long) As Long
        a = Math.Abs(a) : b = Math.Abs(b)
        Do While b <> 0 : Dim t = a Mod b : a = b : b = t : Loop
        Return a
    End Function

    ' Value of the quiz markup: "#n/d#" fractions, ( ) and Í Ì groups, ^ Ò square and ~ Ó cube of
    ' the item before, and a term after ÷ divides.
    Friend Shared Function Value(s As String) As Mono
        Dim i = 0
        Return Expr(s.Replace(" ", ""), i, "")
    End Function

    Private Shared Function Expr(s As String, ByRef i As Integer, stops As String) As Mono
        Dim r As New Mono, k = 1
        Do
            r.Mul(Term(s, i, stops), k)
            If i >= s.Length OrElse "×÷".IndexOf(s(i)) < 0 Then Return r
            k = If(s(i) = "÷"c, -1, 1) : i += 1
        Loop
    End Function

    Private Shared Function Term(s As String, ByRef i As Integer, stops As String) As Mono
        Dim t As New Mono, last As Mono = Nothing
        Do While i < s.Length AndAlso ("×÷" & stops).IndexOf(s(i)) < 0
            Dim c = s(i)
            If c = "-"c Then
                t.N = -t.N : i += 1
            ElseIf Char.IsDigit(c) Then
                Dim j = i
                Do While j < s.Length AndAlso Char.IsDigit(s(j)) : j += 1 : Loop
                last = New Mono With {.N = CLng(s.Substring(i, j - i))} : t.Mul(last, 1) : i = j
            ElseIf c >= "a"c And c <= "z"c Then
                last = New Mono : last.P(c) = 1 : t.Mul(last, 1) : i += 1
            ElseIf c = "("c Or c = "Í"c Then
                i += 1 : last = Expr(s, i, ")Ì") : i += 1 : t.Mul(last, 1)
            ElseIf c = "#"c Then
                i += 1 : last = Expr(s, i, "/") : i += 1
                last.Mul(Expr(s, i, "#"), -1) : i += 1 : t.Mul(last, 1)
            ElseIf c = "^"c Or c = "Ò"c Then
                t.Mul(last, 1) : i += 1
            ElseIf c = "~"c Or c = "Ó"c Then
                t.Mul(last, 1) : t.Mul(last, 1) : i += 1
            Else
                Throw New FormatException(s)
            End If
        Loop
        Return t
    End Function

    ' Checks the ten problems of a chapter form: each answer is the value of its own problem, has
    ' the given letter powers (written for x, y, z; a, b, c when the problem uses them), shows its
    ' fractions reduced, and the working line has the same value.
    Friend Shared Sub CheckTen(monst() As String, mkota() As String, stkota() As String, shape As String)
        For i = 1 To 10
            Dim ans = Value(mkota(i))
            Assert.Equal(Value(monst(i)).Key(), ans.Key())
            Assert.Equal(ans.Key(), Value(stkota(i)).Key())
            Assert.Equal(mkota(i), stkota(i + 10))
            Dim want = If(monst(i).Contains("x") OrElse monst(i).Contains("y"), shape, shape.Replace("x", "a").Replace("y", "b").Replace("z", "c"))
            Assert.Equal(want, ans.Letters())
            For Each m As System.Text.RegularExpressions.Match In System.Text.RegularExpressions.Regex.Matches(monst(i) & mkota(i), "#(\d+)/(\d+)#")
                Assert.Equal(1L, Gcd(CLng(m.Groups(1).Value), CLng(m.Groups(2).Value)))
                Assert.NotEqual("1", m.Groups(2).Value)
            Next
        Next
    End Sub

    ' True when the factors of a three-factor product other than the one in x (or a) both have
    ' numerator 1, so the working's numerator holds only the first factor's piece.
    Friend Shared Function OnesAfterFirst(problem As String) As Boolean
        Return problem.Split("×"c).Where(Function(s) Not (s.Contains("x") Or s.Contains("a"))).
            All(Function(s) Not s.Contains("-") AndAlso Value(s).N = 1)
    End Function

    ' True when some pixel in the band is not white.
    Friend Shared Function Inked(img As Image, top As Integer, bottom As Integer) As Boolean
        Dim b = CType(img, Bitmap)
        For y = top To Math.Min(bottom, b.Height - 1) Step 3
            For x = 0 To b.Width - 1 Step 3
                If b.GetPixel(x, y).GetBrightness() < 0.5 Then Return True
            Next
        Next
        Return False
    End Function

    Private Shared Function Click(f As Form, name As String) As Form
        CType(f.Controls.Find(name, True)(0), Button).PerformClick()
        Return f
    End Function

    <Theory>
    <InlineData("Button5", "x2y2z1")>
    <InlineData("Button6", "x3y1z2")>
    <InlineData("Button7", "x2y1z2")>
    <InlineData("Button8", "x1y2z3")>
    Public Sub FractionProductsAnswerTheirOwnProblems(button As String, shape As String)
        Dim f = _2年小テスト.My.MyProject.Forms.Form51
        f.Show()
        Click(f, button)
        CheckTen(f.monst, f.mkota, f.stkota, shape)
        Assert.Equal(22, f.miti(1))
        Assert.True(Inked(f.PictureBox1.Image, 60, 600))
    End Sub

    ' Mon8 and Mon9: with numerators of 1 after the first factor, the working's numerator ends
    ' with the first factor, not with "× ", and reads 1 rather than nothing.
    <Fact>
    Public Sub FractionProductWorkingNumeratorEndsWithAFactor()
        Dim f = _2年小テスト.My.MyProject.Forms.Form51
        f.Show()
        For Each kind In {"Button8", "Button9"}
            Dim hits = 0
            For run = 1 To 60
                Click(f, kind)
                For i = 1 To 10
                    If OnesAfterFirst(f.monst(i)) Then
                        hits += 1
                        Assert.DoesNotMatch("^×|#/|× [×/]", f.stkota(i))
                    End If
                Next
            Next
            Assert.True(hits > 0, kind & " drew no numerators of 1")
        Next
    End Sub

    <Fact>
    Public Sub PrintFormsBuildSheetsFromTheNewProblems()
        Dim f = _2年小テスト.My.MyProject.Forms.Form51
        f.Show()
        Dim sheets = New Dictionary(Of String, Func(Of Form)) From {
            {"Button10", Function() _2年小テスト.My.MyProject.Forms.Form52},
            {"Button20", Function() _2年小テスト.My.MyProject.Forms.Form53},
            {"Button21", Function() _2年小テスト.My.MyProject.Forms.Form54},
            {"Button13", Function() _2年小テスト.My.MyProject.Forms.Form56},
            {"Button14", Function() _2年小テスト.My.MyProject.Forms.Form57}}
        For Each kind In {"Button5", "Button6", "Button7"}
            Click(f, kind)
            For Each s In sheets
                Click(f, s.Key)
                Dim sheet As Object = s.Value()()
                Dim pic = CType(CType(sheet, Form).Controls.Find("PictureBox1", True)(0), PictureBox)
                Assert.Equal(f.monst(1), sheet.mondai(1))
                Assert.True(Inked(pic.Image, 130, 1000), s.Key)
                sheet.Close()
            Next
        Next
    End Sub
End Class
