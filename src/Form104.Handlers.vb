' Handles the controls of a form that builds a sheet of six problems, either from six problem
' numbers typed into TextBox1–TextBox6 or by drawing one number at random from each of six lists
' in TextBox9–TextBox14. Both paths pass each number to SikiAtai, read the shared results it
' leaves (monst0, miti, stkota0–stkota2, mkota0), copy them into per-problem arrays at slots 1 to
' 6, update hireinum and Eqnum, and then reopen Form109. The six lists can be saved to and loaded
' from a Shift_JIS text file under .\data\2HRmon\, with the lists joined by backslashes. Keyboard
' handlers limit what each box accepts, and the arrow keys move focus around the boxes.
Partial Public Class Form104
    Inherits Form

    'TextBox1～6...1～6番目の問題生成
    ''' <summary>
    ''' These are tallies over the six problems of the last sheet generated.
    ''' </summary>
    Public hireinum As Integer
    ''' <summary>
    ''' Both counters are set to 0 at the start of each generation and then raised per problem:
    ''' hireinum when SikiAtai leaves miti(10) = 20, Eqnum when it leaves miti(1) = 3. Their values
    ''' are complete only after all six problems have been processed.
    ''' </summary>
    Public Eqnum As Integer

    ''' <summary>
    ''' Saves the six lists as one string in box order, e.g. "201,203\205^207\…", with a backslash
    ''' between fields. Button6_Click splits on the same separator in the same order, so the two
    ''' methods must change together.
    ''' </summary>
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        Dim i As Integer
        Dim mon6(5) As String
        For i = 0 To 5
            Select Case i
                Case 0
                    mon6(i) = TextBox9.Text
                Case 1
                    mon6(i) = TextBox10.Text
                Case 2
                    mon6(i) = TextBox11.Text
                Case 3
                    mon6(i) = TextBox12.Text
                Case 4
                    mon6(i) = TextBox13.Text
                Case 5
                    mon6(i) = TextBox14.Text
            End Select
        Next
        Dim sw As IO.StreamWriter = Nothing
        ' GetFullPath resolves the folder against the current working directory and keeps the
        ' trailing separator. Combining it with an empty string returns it unchanged, so the file
        ' name can be appended directly below.
        Dim fileName As String = IO.Path.Combine(IO.Path.GetFullPath(".\data\2HRmon\"), "")
        Dim newFolderPath As String = fileName
        ' A missing folder is reported and created before the file name is checked, so the folder
        ' exists even when the save is then refused for an empty name.
        If IO.Directory.Exists(newFolderPath) = False Then
            MessageBox.Show("フォルダー[" + newFolderPath + "]は存在しませんので，作成します。")
            IO.Directory.CreateDirectory(fileName)
        End If
        If ComboBox3.Text = "" Then
            MessageBox.Show("ファイル名がありません。")
        Else
            Try
                ' Passing False overwrites any existing file of that name instead of appending to
                ' it. Button6_Click reads with the same Shift_JIS encoding.
                sw = New IO.StreamWriter(fileName + ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim laststr As String = ""
                ' No newline is written after the sixth field, so the loader gets back exactly
                ' these six fields.
                laststr = mon6(0) + "\" + mon6(1) + "\" + mon6(2) + "\" + mon6(3) + "\" + mon6(4) + "\" + mon6(5)

                sw.Write(laststr)
            Catch ex As Exception
                ' An exception from opening or writing is shown as a message and not rethrown, so
                ' the form stays usable.
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                ' sw is still Nothing if the constructor threw, which is why it is checked before
                ' Close.
                If sw IsNot Nothing Then
                    sw.Close()
                    'オブジェクトを解放する
                    sw.Dispose()
                End If
            End Try
        End If

    End Sub

    ''' <summary>
    ''' Loads a file written by Button5_Click from the same folder, choosing it by ComboBox4, and
    ''' puts its six backslash-separated fields back into TextBox9–TextBox14.
    ''' </summary>
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        Dim fileName As String
        Dim file As String
        Dim sr As IO.StreamReader = Nothing
        Dim fileName2 As String = IO.Path.Combine(IO.Path.GetFullPath(".\data\2HRmon\"), "")
        If ComboBox4.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
        Else
            file = ""
            fileName = fileName2 + ComboBox4.Text
            Try
                sr = New IO.StreamReader(fileName, System.Text.Encoding.GetEncoding("shift_jis"))
                Dim rightside As String = sr.ReadToEnd()
                file = rightside
            Catch ex As Exception
                ' On a read failure, file stays empty. That fails the separator count below, so
                ' all six boxes end up cleared.
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                If sr IsNot Nothing Then
                    sr.Close()
                    'オブジェクトを解放する
                    sr.Dispose()
                End If
            End Try
            Dim i As Integer
            Dim k As Integer
            Dim mon6(5) As String
            For i = 0 To 5
                mon6(i) = ""
            Next
            Dim file2 As String
            file2 = file
            file2 = file2.Replace("\", "")
            ' The number of backslashes is the length lost by removing them. Fields are split only
            ' when there are exactly five; any other count leaves every mon6 entry empty, so the
            ' six boxes are cleared rather than partly filled.
            If file.Length - file2.Length = 5 Then
                ' Each pass takes the text before the first backslash as the next field and keeps
                ' the rest. For "1\2\3\4\5\6" this gives 1 to 5 and leaves "6". Adjacent
                ' backslashes give empty fields.
                For k = 0 To 4
                    i = file.IndexOf("\")
                    mon6(k) = file.Substring(0, i)
                    file = file.Substring(i + 1)
                Next
                ' Everything after the fifth backslash, including any trailing line break in the
                ' file, becomes the sixth list.
                mon6(5) = file
            End If
            TextBox9.Text = mon6(0)
            TextBox10.Text = mon6(1)
            TextBox11.Text = mon6(2)
            TextBox12.Text = mon6(3)
            TextBox13.Text = mon6(4)
            TextBox14.Text = mon6(5)
        End If
    End Sub

    ''' <summary>
    ''' Builds the sheet from six problem numbers typed directly. All six boxes are parsed before
    ''' any shared state changes, so a rejected entry leaves the previous sheet's arrays and
    ''' counters as they were.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Index 0 is unused, so mon6(i) lines up with problem i. An empty or non-numeric box gets
        ' the message, and no sheet is made.
        Dim mon6(6) As Integer
        If Not Integer.TryParse(TextBox1.Text, mon6(1)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox2.Text, mon6(2)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox3.Text, mon6(3)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox4.Text, mon6(4)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox5.Text, mon6(5)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox6.Text, mon6(6)) Then MessageBox.Show("201～208の数字を入力して下さい。") : Exit Sub

        Dim i As Integer
        hireinum = 0
        Eqnum = 0
        For i = 1 To 6
            ' SikiAtai works through shared state. After the call, monst0, miti, stkota0–stkota2
            ' and mkota0 describe problem mon6(i), and the lines below must read them before the
            ' next call replaces them.
            SikiAtai(mon6(i))

            If miti(10) = 20 Then
                hireinum = hireinum + 1
            End If
            ' miti(10), and miti(1) further down, are zeroed once they have been read. A value
            ' left by one problem is therefore not counted or copied again for the next problem
            ' unless SikiAtai sets it again.
            miti(10) = 0

            If miti(1) = 3 Then
                Eqnum = Eqnum + 1
            End If

            ' Results go to slot i of each per-problem array, so slot 1 belongs to the first box
            ' and slot 6 to the last. Slot 0 is not written here.
            mondai(i) = monst0
            moniti(i) = miti(1)
            monstkota0(i) = stkota0
            monstkota1(i) = stkota1
            monstkota2(i) = stkota2
            monkotas(i) = mkota0
            miti(1) = 0
        Next i
        ' With Visual Basic default form instances, closing and then showing gives a newly created
        ' Form109 after all six slots are filled, instead of leaving one that is already open
        ' unchanged.
        Form109.Close()
        Form109.Show()
    End Sub

    ''' <summary>
    ''' Draws one problem number at random from each list and shows the draws in Label16–Label21. It
    ''' then builds the sheet from them the same way Button2_Click does. A list is a set of
    ''' comma-separated items, each either a number or a range a^b meaning every integer from a to b
    ''' inclusive; a reversed range such as 205^203 is read as 203^205. The parse-and-draw block is
    ''' repeated once per box and differs only in the source box and the st slot it fills.
    ''' </summary>
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        Dim text1 As String
        Dim mae1 As String

        Dim rnum As Integer
        Dim kaketux As String
        Dim kaketux2 As String
        Dim val As Integer
        Dim m As Integer
        Dim kanma As Integer
        Dim hen1 As Integer
        Dim han As String = ""
        Dim start As Integer
        Dim kukaku As Integer
        Dim kukaku2 As Integer
        ' Slots from num1(1) upward receive one box's expanded numbers. A box can expand to at
        ' most 300 numbers; more raise an IndexOutOfRangeException, which nothing here catches.
        Dim num1(300) As Integer

        Dim bbb As Integer
        ' st(1)–st(6) hold the number drawn from each box in order; st(0) is not used.
        Dim st() As Integer = New Integer(6) {}

        Dim xy1 As Double
        Dim xy2 As Double
        Dim xy3 As Double
        Dim xy4 As Double
        Dim yz1 As Double
        Dim yz2 As Double
        Dim yz3 As Double
        Dim yz4 As Double
        Dim zw1 As Double
        Dim zw2 As Double
        Dim zw3 As Double
        Dim zw4 As Double
        han = ""
        text1 = TextBox9.Text
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        ' hen1 starts as the comma count, which is the number of items minus one. Each range later
        ' adds b − a, so after parsing, hen1 + 1 is the total count of numbers in the box.
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            ' The text is consumed from the front, one item per pass. kanma is the position of the
            ' next comma in what remains.
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    ' Swaps the two ends so that kaketux holds the smaller one. The strings are
                    ' compared with CInt and converted implicitly in the arithmetic that follows.
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    ' xy1 = b − a + 1 is the number of values in the range. For example, 203^205
                    ' gives 3 and places 203, 204 and 205 in the next three slots.
                    xy1 = kaketux2 - kaketux + 1
                    For xy2 = 1 To xy1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    ' Adds the slots the range uses beyond the single item already counted by its
                    ' comma, which keeps hen1 + 1 equal to the total count.
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                ' Drops the item and its comma. The loop repeats only while the comma was found at
                ' position 1 or later.
                text1 = text1.Substring(kanma + 1)
            End If

            ' No comma remains, so text1 is the last item. A leading comma (kanma = 0) matches
            ' neither branch and ends the loop, leaving the rest of that box unparsed.
            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    ' Here the ends are parsed with Integer.Parse and stored back into the string
                    ' variables. The range expansion is the same as in the comma branch.
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    xy3 = kaketux2 - kaketux + 1
                    For xy4 = 1 To xy3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        ' The last single number goes to slot hen1 + 1, which equals m + 1 at this
                        ' point. Tracing "201,203^205,208": 201 goes to slot 1, the range fills
                        ' slots 2–4 and raises hen1 from 2 to 4, and 208 lands in slot 5. The draw
                        ' then picks from Next(1, 6), which covers all five numbers.
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        ' A box holds hen1 + 1 numbers, so the upper bound hen1 + 2 lets its last one be drawn. An
        ' empty box leaves hen1 at 0; Random.Next(1, 2) returns 1, so num1(1) is drawn, and it
        ' holds 0 at that point.
        rnum = rnd.Next(1, hen1 + 2)
        st(1) = num1(rnum)
        han = ""
        ' Zeroing the slots before the next box makes an empty next box draw 0 instead of a number
        ' left over from this box. Only slots 0–100 are cleared.
        For val = 0 To 100
            num1(val) = 0
        Next
        'TextBox10→2番目の問題
        text1 = TextBox10.Text
        ' The same parse and draw as for TextBox9 is applied to TextBox10, and the result goes to
        ' st(2). yz1–yz4 play the part that xy1–xy4 play above.
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    yz1 = kaketux2 - kaketux + 1
                    For yz2 = 1 To yz1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                text1 = text1.Substring(kanma + 1)
            End If

            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    yz3 = kaketux2 - kaketux + 1
                    For yz4 = 1 To yz3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        rnum = rnd.Next(1, hen1 + 2)
        st(2) = num1(rnum)
        han = ""
        For val = 0 To 100
            num1(val) = 0
        Next

        'TextBox11
        text1 = TextBox11.Text
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    zw1 = kaketux2 - kaketux + 1
                    For zw2 = 1 To zw1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                text1 = text1.Substring(kanma + 1)
            End If

            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    zw3 = kaketux2 - kaketux + 1
                    For zw4 = 1 To zw3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        rnum = rnd.Next(1, hen1 + 2)
        st(3) = num1(rnum)
        han = ""
        For val = 0 To 100
            num1(val) = 0
        Next

        'TextBox12
        text1 = TextBox12.Text
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    ' The xy counters from the first box are reused here. Each one is assigned
                    ' again before its loop, so earlier values have no effect.
                    xy1 = kaketux2 - kaketux + 1
                    For xy2 = 1 To xy1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                text1 = text1.Substring(kanma + 1)
            End If

            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    xy3 = kaketux2 - kaketux + 1
                    For xy4 = 1 To xy3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        rnum = rnd.Next(1, hen1 + 2)
        st(4) = num1(rnum)
        han = ""
        For val = 0 To 100
            num1(val) = 0
        Next
        'TextBox13
        text1 = TextBox13.Text
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    xy1 = kaketux2 - kaketux + 1
                    For xy2 = 1 To xy1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                text1 = text1.Substring(kanma + 1)
            End If

            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    xy3 = kaketux2 - kaketux + 1
                    For xy4 = 1 To xy3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        rnum = rnd.Next(1, hen1 + 2)
        st(5) = num1(rnum)
        han = ""
        For val = 0 To 100
            num1(val) = 0
        Next

        'Textbox14
        text1 = TextBox14.Text
        mae1 = text1
        mae1 = mae1.Replace(",", "")
        hen1 = text1.Length - mae1.Length
        m = 0
        Do
            mae1 = text1
            mae1 = mae1.Replace(",", "")
            bbb = text1.Length - mae1.Length
            kukaku2 = text1.Length
            kanma = text1.IndexOf(",")
            If kanma >= 1 Then
                han = text1.Substring(0, kanma)
                If han.IndexOf("^") >= 1 Then
                    kukaku = han.IndexOf("^")
                    kaketux = han.Substring(0, kukaku)
                    kaketux2 = han.Substring(kukaku + 1)
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = han.Substring(kukaku + 1)
                    start = kaketux
                    xy1 = kaketux2 - kaketux + 1
                    For xy2 = 1 To xy1
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If han <> "" And han.Length > 0 Then
                        num1(m + 1) = Integer.Parse(han)
                        m = m + 1
                    End If
                End If
                text1 = text1.Substring(kanma + 1)
            End If

            If kanma < 0 Then
                If text1.IndexOf("^") >= 1 Then
                    kukaku = text1.IndexOf("^")
                    kaketux = Integer.Parse(text1.Substring(0, kukaku))
                    kaketux2 = Integer.Parse(text1.Substring(kukaku + 1))
                    If CInt(kaketux) > CInt(kaketux2) Then kaketux2 = kaketux : kaketux = Integer.Parse(text1.Substring(kukaku + 1))
                    start = kaketux
                    xy3 = kaketux2 - kaketux + 1
                    For xy4 = 1 To xy3
                        num1(m + 1) = start
                        m = m + 1
                        start = start + 1
                    Next
                    hen1 = hen1 + kaketux2 - kaketux
                Else
                    If text1 <> "" And text1.Length > 0 Then
                        num1(hen1 + 1) = Integer.Parse(text1)
                    End If
                End If
            End If
        Loop While (kanma > 0)

        rnum = rnd.Next(1, hen1 + 2)
        st(6) = num1(rnum)
        ' The draws are shown before the sheet is built. Any key press in a list box clears these
        ' labels again.
        Label16.Text = st(1)
        Label17.Text = st(2)
        Label18.Text = st(3)
        Label19.Text = st(4)
        Label20.Text = st(5)
        Label21.Text = st(6)

        Dim i2 As Integer
        hireinum = 0
        Eqnum = 0
        ' From here the sheet is built from st exactly as Button2_Click builds it from typed
        ' numbers, including resetting the counters and zeroing miti(10) and miti(1) after each
        ' call.
        For i2 = 1 To 6
            SikiAtai(st(i2))

            If miti(10) = 20 Then
                hireinum = hireinum + 1
            End If
            miti(10) = 0

            If miti(1) = 3 Then
                Eqnum = Eqnum + 1
            End If

            mondai(i2) = monst0
            moniti(i2) = miti(1)
            monstkota0(i2) = stkota0
            monstkota1(i2) = stkota1
            monstkota2(i2) = stkota2
            monkotas(i2) = mkota0
            miti(1) = 0
        Next i2

        ' Form109 is reopened only after every slot from 1 to 6 has been filled.
        Form109.Close()
        Form109.Show()
    End Sub
    ''' <summary>
    ''' Only digits and Backspace reach the box; setting Handled discards any other character,
    ''' including the comma and caret that the list boxes accept. TextBox2–TextBox6 use the same
    ''' filter.
    ''' </summary>
    Private Sub TextBox1_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox1.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox2_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox2.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox3_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox3.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox4_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox4.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    Private Sub TextBox5_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox5.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox6_KeyPress(sender As Object, e As KeyPressEventArgs) Handles TextBox6.KeyPress
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
                e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    ''' <summary>
    ''' Left and Right move focus around TextBox1–TextBox6 as a ring, so Left from TextBox1 goes to
    ''' TextBox6.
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
    ''' <summary>
    ''' Right from the last box wraps back to TextBox1, which closes the ring.
    ''' </summary>
    Private Sub TextBox6_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox6.KeyDown
        Select Case e.KeyCode
            Case Keys.Left
                TextBox5.Focus()
            Case Keys.Right
                TextBox1.Focus()
        End Select
    End Sub

    ''' <summary>
    ''' One handler filters all six list boxes. Digits, Backspace, comma and caret pass through; any
    ''' other character is discarded.
    ''' </summary>
    Private Sub TextBox_KeyPress(sender As Object, e As KeyPressEventArgs) Handles _
       TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress,
        TextBox10.KeyPress, TextBox9.KeyPress

        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
    e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> ","c AndAlso e.KeyChar <> "^"c Then
            e.Handled = True
        End If
        ' The labels are cleared on every key press, whether or not the key was accepted, so draws
        ' from an earlier version of a list are not left on display while it is edited.
        Label16.Text = ""
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label20.Text = ""
        Label21.Text = ""
    End Sub

    ''' <summary>
    ''' Up and Down move focus around TextBox9–TextBox14 as a ring, so Down from TextBox14 goes back
    ''' to TextBox9. The handlers are listed in reverse box order.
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
    ''' <summary>
    ''' Up from the first list box wraps to TextBox14.
    ''' </summary>
    Private Sub TextBox9_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub
End Class
