Imports System.IO
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    Friend WithEvents Label21 As Label
    Friend WithEvents Label20 As Label
    Friend WithEvents Label19 As Label
    Friend WithEvents Label18 As Label
    Friend WithEvents Label17 As Label
    Friend WithEvents Label16 As Label
    Friend WithEvents ComboBox4 As ComboBox
    Friend WithEvents ComboBox3 As ComboBox
    Friend WithEvents TextBox11 As TextBox
    Friend WithEvents TextBox14 As TextBox
    Friend WithEvents TextBox13 As TextBox
    Friend WithEvents TextBox12 As TextBox
    Friend WithEvents TextBox10 As TextBox
    Friend WithEvents TextBox9 As TextBox
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents TextBox1 As TextBox

    Public moniti() As Integer
    Public monkotas() As String
    Public mondai() As String
    Public monstkota0() As String
    Public monstkota1() As String
    Public monstkota2() As String
    Public hireinum As Integer
    Public Eqnum As Integer

    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim fn1 As String = TextBox9.Text
        Dim fn2 As String = TextBox10.Text
        Dim fn3 As String = TextBox11.Text
        Dim fn4 As String = TextBox12.Text
        Dim fn5 As String = TextBox13.Text
        Dim fn6 As String = TextBox14.Text
        ' Joins the six lists with backslashes. The key filter on these boxes admits only digits,
        ' commas and carets, so typed text never contains the separator and loading can split on
        ' it.
        Dim kako = fn1 & "\" & fn2 & "\" & fn3 & "\" & fn4 & "\" & fn5 & "\" & fn6

        Dim stWr As StreamWriter = Nothing

        ' Resolved against the current directory, not the program's folder. Loading builds the
        ' same path.
        Dim sDFiles As String = System.IO.Path.GetFullPath(".\data\2RRmon\")
        Dim sDName As String = sDFiles

        If Not System.IO.Directory.Exists(sDName) Then
            System.Windows.Forms.MessageBox.Show("フォルダー[" &
                sDName & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(sDFiles)
        End If

        ' The folder is created before the name is checked, so an empty name still leaves the
        ' folder in place.
        If ComboBox3.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If

        Try
            ' False overwrites any file of the same name. The file is written in Shift_JIS, and
            ' loading reads it with the same encoding, so both must change together.
            stWr = New StreamWriter(
                sDFiles & ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))

            stWr.Write(kako)
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            If Not stWr Is Nothing Then
                stWr.Close()
                stWr.Dispose()
            End If
        End Try
    End Sub


    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim stRd As StreamReader = Nothing

        Dim sDFiles As String = System.IO.Path.GetFullPath(".\data\2RRmon\")

        Dim kako As String

        ' Returns before the boxes are touched, so their contents stay as they were.
        If ComboBox4.Text = "" Then
            System.Windows.Forms.MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        End If
        kako = ""

        sDFiles = sDFiles & ComboBox4.Text
        Try
            stRd = New StreamReader(sDFiles, System.Text.Encoding.GetEncoding("shift_jis"))
            Dim str As String
            str = stRd.ReadToEnd()
            kako = str
        Catch ex As Exception
            System.Windows.Forms.MessageBox.Show(ex.Message, "呼込できませんでした。")
        Finally
            If Not (stRd Is Nothing) Then
                stRd.Close()
                stRd.Dispose()
            End If
        End Try

        Dim core2 As Integer
        Dim coma0 As String
        Dim fn1, fn2, fn3, fn4, fn5, fn6 As String

        fn1 = ""
        fn2 = ""
        fn3 = ""
        fn4 = ""
        fn5 = ""
        fn6 = ""

        coma0 = kako
        coma0 = coma0.Replace("\", "")
        ' Only text with exactly five backslashes, meaning six fields, is split. Any other count,
        ' an empty file, or a read that failed after its error message leaves all six boxes
        ' cleared.
        If kako.Length - coma0.Length = 5 Then

            core2 = kako.IndexOf("\")
            fn1 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn2 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn3 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn4 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            core2 = kako.IndexOf("\")
            fn5 = kako.Substring(0, core2)
            kako = kako.Substring(core2 + 1)

            ' Everything after the fifth backslash, line breaks included, goes into the sixth box.
            fn6 = kako

        End If

        TextBox9.Text = fn1
        TextBox10.Text = fn2
        TextBox11.Text = fn3
        TextBox12.Text = fn4
        TextBox13.Text = fn5
        TextBox14.Text = fn6
    End Sub

    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        '直接入力ボタン

        Dim modty(6) As Integer


        ' Text converts implicitly to Integer, so an empty box raises an exception here and no
        ' problems are built. The KeyPress filter limits typed input to digits.
        modty(1) = TextBox1.Text
        modty(2) = TextBox2.Text
        modty(3) = TextBox3.Text
        modty(4) = TextBox4.Text
        modty(5) = TextBox5.Text
        modty(6) = TextBox6.Text

        Dim ik As Integer

        ik = 1
Retry1:

        SikiAtai(modty(ik))

        ' SikiAtai's results are read back from the shared fields monst0, miti, stkota0 to stkota2
        ' and mkota0, and copied into slot ik. The result arrays must already hold index 6; slot 0
        ' is never written.
        mondai(ik) = monst0
        moniti(ik) = miti(1)
        monstkota0(ik) = stkota0
        monstkota1(ik) = stkota1
        monstkota2(ik) = stkota2
        monkotas(ik) = mkota0
        ' Cleared after the copy so the next problem does not start with this one's value.
        miti(1) = 0

        ik = ik + 1
        If ik < 7 Then GoTo Retry1

        ' Closing the default instance first makes the following Show open a new Form107. The
        ' sheet is then built from the arrays just filled, not shown again as it was.
        Form107.Close()
        Form107.Show()
    End Sub

    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        'ランダム方式で入力

        Dim rkar As String

        Dim core2 As Integer  'カンマ検索用（カウント）
        Dim coma0, coma1 As String
        Dim coma2, coma3, coma4 As Integer
        Dim hpos As Integer
        Dim hajime, owari As String '指定範囲の開始文字列・終了文字列
        Dim sente1(300) As Integer: Dim ksen As Integer = 0 '指定範囲のランダム用数値
        Dim sente2 As Integer: Dim hval, kval, lval As Double : Dim simo As Integer
        Dim ksente(6) As Integer
        Dim ik As Integer

        rkar = ""
        ' An empty box leaves core2 at 0. Random.Next(1, 1) returns 1 and sente1(1) is zero, so
        ' that problem number becomes 0.
        coma0 = TextBox9.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        ' core2 starts as the comma count, and each range adds its end minus its start, so it ends
        ' one below the number of values listed. For 3,5,8^12 the two commas plus 12 - 8 give
        ' core2 = 6, while seven values (3,5,8,9,10,11,12) are stored.
        core2 = coma0.Length - coma1.Length
        ksen = 0
        ' Each pass takes the text before the first comma and cuts it off. The entry after the
        ' last comma is handled on the pass where IndexOf returns -1, and the loop ends there. It
        ' also ends when the remaining text starts with a comma, because IndexOf then returns 0
        ' and neither branch runs.
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            ' An entry is read only when its comma sits at index 1 or later, so an empty entry
            ' between two commas is never parsed.
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                ' A caret at index 0 does not mark a range. The entry then goes whole to
                ' Integer.Parse.
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    ' Stores start, start+1 … end in the next free slots. For 8^12, hval = 12 - 8
                    ' + 1 = 5 values. ksen counts the values stored so far, so the list is 1-based
                    ' and sente1(0) is never filled.
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    ' In the last entry both ends go through Integer.Parse, so non-numeric text
                    ' raises a FormatException here.
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        ' By the last entry core2 equals ksen, so core2 + 1 is the next free slot.
                        ' For 8^12,3 the range leaves ksen = 5 and core2 = 1 + 4 = 5, so 3 goes to
                        ' sente1(6).
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(1) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        ' Same parse as for TextBox9, giving the second problem number. The blocks for TextBox11
        ' to TextBox14 repeat it for problems 3 to 6.
        coma0 = TextBox10.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(2) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox11.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(3) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox12.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(4) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox13.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(5) = sente1(sente2)
        rkar = ""

        For ik = 0 To 100
            sente1(ik) = 0
        Next

        coma0 = TextBox14.Text
        coma1 = coma0
        coma1 = coma1.Replace(",", "")
        core2 = coma0.Length - coma1.Length
        ksen = 0
        Do
            coma1 = coma0
            coma1 = coma1.Replace(",", "")
            coma2 = coma0.Length - coma1.Length
            coma3 = coma0.Length
            coma4 = coma0.IndexOf(",")
            If coma4 >= 1 Then
                rkar = coma0.Substring(0, coma4)
                If rkar.IndexOf("^") >= 1 Then
                    hpos = rkar.IndexOf("^")
                    hajime = rkar.Substring(0, hpos)
                    owari = rkar.Substring(hpos + 1)
                    simo = hajime
                    hval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To hval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If rkar <> "" And rkar.Length > 0 Then
                        sente1(ksen + 1) = Integer.Parse(rkar)
                        ksen = ksen + 1
                    End If
                End If
                coma0 = coma0.Substring(coma4 + 1)
            End If
            If coma4 < 0 Then
                If coma0.IndexOf("^") >= 1 Then
                    hpos = coma0.IndexOf("^")
                    hajime = Integer.Parse(coma0.Substring(0, hpos))
                    owari = Integer.Parse(coma0.Substring(hpos + 1))
                    simo = hajime
                    lval = CDbl(owari) - CDbl(hajime) + 1
                    For kval = 1 To lval
                        sente1(ksen + 1) = simo
                        ksen = ksen + 1
                        simo = simo + 1
                    Next
                    core2 = core2 + CDbl(owari) - CDbl(hajime)
                Else
                    If coma0 <> "" And coma0.Length > 0 Then
                        sente1(core2 + 1) = Integer.Parse(coma0)
                    End If
                End If
            End If
        Loop While coma4 > 0
        sente2 = rnd.Next(1, core2 + 1)
        ksente(6) = sente1(sente2)

        ' Shows the number picked for each of the six problems.
        Label16.Text = ksente(1)
        Label17.Text = ksente(2)
        Label18.Text = ksente(3)
        Label19.Text = ksente(4)
        Label20.Text = ksente(5)
        Label21.Text = ksente(6)

        ' Both counters restart at zero on every random run. They count the problems for which
        ' SikiAtai left miti(10) at 20 or miti(1) at 3.
        hireinum = 0
        Eqnum = 0
        ik = 1
Retry3:
        SikiAtai(ksente(ik))

        If miti(10) = 20 Then hireinum = hireinum + 1
        ' Cleared after each test so that one problem's value is not counted again for the next.
        miti(10) = 0
        If miti(1) = 3 Then Eqnum = Eqnum + 1

        mondai(ik) = monst0
        moniti(ik) = miti(1)
        monstkota0(ik) = stkota0
        monstkota1(ik) = stkota1
        monstkota2(ik) = stkota2
        monkotas(ik) = mkota0
        ' Cleared only after the Eqnum test and the copy into moniti, so the next problem does not
        ' start with this one's value.
        miti(1) = 0

        ik = ik + 1
        If ik < 7 Then GoTo Retry3

        ' As after direct input, a new Form107 reads the arrays just filled.
        Form107.Close()
        Form107.Show()
    End Sub

    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        ' Only digits and backspace reach the box; setting Handled swallows every other key.
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox4.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back Then

            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Left and Right move focus round the six boxes and wrap: Left from TextBox1 goes to TextBox6,
    ''' and Right from TextBox6 returns to TextBox1.
    ''' </summary>
    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox6.Focus()
            Case Keys.Right
                TextBox2.Focus()
        End Select
    End Sub

    Private Sub TextBox2_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox2.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox1.Focus()
            Case Keys.Right
                TextBox3.Focus()
        End Select
    End Sub
    Private Sub TextBox3_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox3.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox2.Focus()
            Case Keys.Right
                TextBox4.Focus()
        End Select
    End Sub
    Private Sub TextBox4_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox4.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox3.Focus()
            Case Keys.Right
                TextBox5.Focus()
        End Select
    End Sub
    Private Sub TextBox5_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox5.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox4.Focus()
            Case Keys.Right
                TextBox6.Focus()
        End Select
    End Sub
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox5.Focus()
            Case Keys.Right
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' The range boxes also admit comma and caret so that lists such as 3,5,8^12 can be typed.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress, TextBox10.KeyPress, TextBox9.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso e.KeyChar <> ControlChars.Back AndAlso
            e.KeyChar <> ","c AndAlso e.KeyChar <> "^"c Then

            e.Handled = True
        End If
        ' The shown picks are cleared on every key press, even one the filter above rejects. The
        ' labels therefore never show numbers drawn from a list that has since been edited.
        Label16.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label20.Text = ""
        Label21.Text = ""
    End Sub

    ''' <summary>
    ''' Up and Down cycle through TextBox9 to TextBox14 and wrap at both ends.
    ''' </summary>
    Private Sub TextBox14_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox14.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()
            Case Keys.Down
                TextBox9.Focus()
        End Select
    End Sub

    Private Sub TextBox13_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox13.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TextBox14.Focus()
        End Select
    End Sub

    Private Sub TextBox12_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TextBox13.Focus()
        End Select
    End Sub

    Private Sub TextBox11_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub
End Class
