' Handles the buttons and keys of a form with two rows of six boxes: number boxes TextBox1 to
' TextBox6, and list boxes TextBox9 to TextBox14 whose text is a comma list of numbers and a^b
' ranges. The list boxes are saved to, and loaded from, a shift_jis text file in .\data\A22mon\
' that joins the six texts with backslashes. Button2_Click takes the six typed numbers, and
' Button7_Click draws one number at random from each list. Either way, each number is passed in
' turn to SikiAtai. After each call, monst0, miti(1), stkota0, stkota1, stkota2 and mkota0 are
' copied into slot t of mondai, moniti, monstkota0, monstkota1, monstkota2 and monkotas, and
' Form114 is then closed and shown again.
Imports System.IO
Imports System.Text

Partial Public Class Form111
    Inherits System.Windows.Forms.Form

    '1/31
    '1/31

    '1/31
    '12/27
    Public hireinum As Integer

    '2/2
    Public Eqnum As Integer

    '書き込み
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click

        Dim h02 As String = TextBox9.Text
        Dim h03 As String = TextBox10.Text
        Dim h04 As String = TextBox11.Text
        Dim h05 As String = TextBox12.Text
        Dim h06 As String = TextBox13.Text
        Dim h07 As String = TextBox14.Text

        ' The six list boxes are joined in order from TextBox9 to TextBox14 with one backslash
        ' between each. The file therefore holds exactly five backslashes when none of the texts
        ' contains one, and Button6_Click needs that count to split the text back; for example
        ' 1,3^5 and five more boxes become 1,3^5\ followed by the rest.
        Dim h08 As String = h02 & "\" & h03 & "\" & h04 & "\" & h05 & "\" & h06 & "\" & h07

        Dim sw As System.IO.StreamWriter = Nothing

        Dim wpa As String
        ' GetFullPath resolves the relative folder against the process's current directory, so the
        ' file's place depends on where the program was started from.
        wpa = System.IO.Path.GetFullPath(".\data\A22mon\")

        Dim dirPath As String = wpa


        ' A missing folder is reported and created before the file name is checked, so the folder
        ' is made even when no file is then written.
        If System.IO.Directory.Exists(dirPath) = False Then
            Call MessageBox.Show("フォルダー[" & dirPath & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(wpa)
        End If

        If ComboBox3.Text = "" Then
            Call MessageBox.Show("ファイル名がありません。")
            Exit Sub
        End If
        Try
            ' False opens the file for overwrite, so an existing file of that name is replaced
            ' rather than appended to; the name from ComboBox3 is added to the folder path as it
            ' stands. Any failure to open or write is shown in a message box, and the method ends.
            sw = New StreamWriter(wpa & ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
            sw.Write(h08)
        Catch ex As System.Exception
            MessageBox.Show(ex.Message, "保存できませんでした。")
        Finally
            ' sw stays Nothing when the constructor throws, so only a writer that was opened gets
            ' closed.
            If sw IsNot Nothing Then
                sw.Close()

                sw.Dispose()

            End If
        End Try
    End Sub

    '読み込み
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click

        Dim strLine As String

        Dim sr As System.IO.StreamReader = Nothing

        Dim wpa As String
        ' This is the same folder Button5_Click writes to, so a name saved there can be read back
        ' here.
        wpa = System.IO.Path.GetFullPath(".\data\A22mon\")


        If ComboBox4.Text = "" Then
            Call MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        End If

        strLine = ""
        wpa = wpa & ComboBox4.Text

        Try

            'フォームへの設定
            Dim fileStr As String = ""

            ' Reads the whole file in the same shift_jis encoding it was written in. When the file
            ' is missing or can't be read, the message is shown and strLine stays empty, which
            ' clears all six boxes below.
            sr = New System.IO.StreamReader(wpa, System.Text.Encoding.GetEncoding("shift_jis"))

            fileStr = sr.ReadToEnd()

            strLine = fileStr

        Catch ex As System.Exception

            MessageBox.Show(ex.Message, "呼込できませんでした。")

        Finally

            If sr IsNot Nothing Then
                sr.Close()
                sr.Dispose()
            End If

        End Try


        Dim t As Integer


        Dim st1 As String = ""
        Dim st2 As String = ""
        Dim st3 As String = ""
        Dim st4 As String = ""
        Dim st5 As String = ""
        Dim st6 As String = ""

        'charをemptyカわる
        Dim EmpChar As String = strLine
        EmpChar = EmpChar.Replace("\", "")
        ' Removing every backslash and comparing lengths counts them, and the text is split into
        ' six fields only when there are exactly five. Any other count, including an empty or
        ' unread file, leaves st1 to st6 empty, so all six boxes are cleared. For example
        ' 1,2\3^5\7\\8\9 gives 1,2 then 3^5 then 7 then an empty field then 8 then 9.
        If strLine.Length - EmpChar.Length = 5 Then
            t = strLine.IndexOf("\")
            st1 = strLine.Substring(0, t)
            strLine = strLine.Substring(t + 1)

            t = strLine.IndexOf("\")
            st2 = strLine.Substring(0, t)
            strLine = strLine.Substring(t + 1)

            t = strLine.IndexOf("\")
            st3 = strLine.Substring(0, t)
            strLine = strLine.Substring(t + 1)
            t = strLine.IndexOf("\")
            st4 = strLine.Substring(0, t)
            strLine = strLine.Substring(t + 1)
            t = strLine.IndexOf("\")
            st5 = strLine.Substring(0, t)
            strLine = strLine.Substring(t + 1)
            ' After five cuts, the rest of the text has no backslash left and becomes the sixth
            ' field. A trailing line break in a hand-edited file would stay in it, while
            ' Button5_Click writes none.
            st6 = strLine
        End If
        ' Setting Text raises no KeyPress, so loading does not clear the drawn numbers in Label16
        ' to Label21.
        TextBox9.Text = st1
        TextBox10.Text = st2
        TextBox11.Text = st3
        TextBox12.Text = st4
        TextBox13.Text = st5
        TextBox14.Text = st6

    End Sub


    ''' <summary>
    ''' Hands the six typed numbers to SikiAtai in order and stores each result in slot t of the
    ''' problem arrays before showing Form114. It neither resets nor counts hireinum and Eqnum.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click

        '3/12
        Dim monidou(6) As Integer

        ' An empty box, or a value that is not a number or too large for Integer, gets the
        ' message, and no sheet is made.
        If Not Integer.TryParse(TextBox1.Text, monidou(1)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox2.Text, monidou(2)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox3.Text, monidou(3)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox4.Text, monidou(4)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox5.Text, monidou(5)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox6.Text, monidou(6)) Then MessageBox.Show("1～81，301～319の数字を入力して下さい。") : Exit Sub
        Dim t As Integer

        ' TryParse accepts any Integer, so a number outside the ranges named in the message still
        ' goes on to SikiAtai.
        For t = 1 To 6

            ' The values read right after this call are copied into index t of the six arrays,
            ' counting from 1, so index 0 is not written here.
            SikiAtai(monidou(t))

            mondai(t) = monst0
            moniti(t) = miti(1)
            monstkota0(t) = stkota0
            monstkota1(t) = stkota1
            monstkota2(t) = stkota2

            monkotas(t) = mkota0
            ' miti(1) is put back to 0 once copied, so the next call does not begin with this
            ' number's value in it.
            miti(1) = 0

        Next

        ' The default instance of Form114 is closed and then shown, so an already open Form114 is
        ' closed before the sheet is shown again.
        Form114.Close()
        Form114.Show()


    End Sub

    '<再び入力できるモード調査>
    '乱数
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click

        ' Draws one number from each list box, shows the six in Label16 to Label21, then treats
        ' them as Button2_Click treats typed numbers, and also counts hireinum and Eqnum. Each box
        ' is parsed by the same block, written out six times with only the box and the max001 slot
        ' changed, so a change to the parsing has to be made in all six.
        Dim max As Integer


        Dim st0 As String
        Dim cnt As Integer
        Dim cnt1 As Integer
        Dim cnt2 As Integer
        Dim cntp As Integer

        Dim st3 As String
        Dim st4 As String

        Dim strLine1 As String
        Dim cnt0 As Integer
        ' arr1 holds one box's expanded list from index 1 upward, and index 0 is never filled. Its
        ' last index is 300, so a box that expands to more than 300 numbers throws
        ' IndexOutOfRangeException, which nothing here catches.
        Dim arr1(300) As Integer
        Dim s1 As Integer
        Dim s2 As Double
        Dim n As Integer
        Dim max001(6) As Integer

        st0 = ""

        strLine1 = TextBox9.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        ' max starts as the number of commas, which is one less than the number of items. Each
        ' range adds its span below, so after parsing, max is one less than the count of numbers
        ' put into arr1.
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく


        '１番

        cnt0 = 0

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            ' cnt2 is the place of the first comma. A value of 1 or more means an item comes
            ' before it, and -1 means this is the last item. A value of 0, from a leading comma or
            ' two commas in a row, matches neither branch and ends the loop at once.
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                ' A ^ after at least one digit marks a range. A ^ at index 0, as in ^5, falls to
                ' the ElseIf, where Integer.Parse throws FormatException, and an empty side, as in
                ' 3^, makes CInt throw InvalidCastException.
                If st0.IndexOf("^") >= 1 Then


                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)

                    ' s1, s2 and the loop bound take the digit strings by implicit conversion, so
                    ' st4 - st3 + 1 is worked out as a number: 3^7 gives 5 steps that store 3, 4,
                    ' 5, 6 and 7.
                    s1 = st3


                    ' A range written high to low, such as 7^3, has its ends swapped above, so
                    ' the loop stores 3 to 7 as for 3^7.
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    ' The item's comma already counted one number, so only the span is added; 3^7
                    ' raises max by 4.
                    max = max + (st4 - st3)

                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                ' Drops the item and its comma, so the next pass sees only the rest.
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then

                    cntp = strLine1.IndexOf("^")
                    ' st3 and st4 are Strings, so the parsed integers are turned back into text
                    ' here and then compared and subtracted by conversion, as in the comma branch.
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))
                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    ' The last single number goes to max + 1, which equals cnt0 + 1 when every
                    ' earlier item was a number or a range. For 2,5^7,9: max starts at 2, 2 fills
                    ' arr1(1), 5^7 fills arr1(2) to arr1(4) and raises max to 4, and 9 goes to
                    ' arr1(5), so the draw picks from 1 to 5.
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If


        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        ' Random.Next's upper bound is exclusive, so n lies in 1..max+1: the box lists max+1
        ' values. With max 0 it returns 1, and a max below -1 throws ArgumentOutOfRangeException.
        max001(1) = arr1(n)

        st0 = ""
        ' Only slots 0 to 100 are zeroed before the next box. An empty next box leaves max at 0
        ' and draws slot 1, which this reset makes 0, so 0 is shown and passed to SikiAtai.
        For cnt = 0 To 100
            arr1(cnt) = 0
        Next

        '2番

        cnt0 = 0
        ' Boxes 2 to 6 repeat the same parse with cnt0 and max started again; only the text box
        ' and the max001 slot change.
        strLine1 = TextBox10.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                If st0.IndexOf("^") >= 1 Then

                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)

                    s1 = st3

                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then

                    cntp = strLine1.IndexOf("^")
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))

                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If


        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        ' The second draw goes into max001(2), and the later boxes fill slots 3 to 6 in the same
        ' way.
        max001(2) = arr1(n)

        st0 = ""
        For cnt = 0 To 100
            arr1(cnt) = 0
        Next

        '3番

        cnt0 = 0
        strLine1 = TextBox11.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                If st0.IndexOf("^") >= 1 Then


                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)

                    s1 = st3

                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then

                    cntp = strLine1.IndexOf("^")
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))

                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))


                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)


                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If


        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        max001(3) = arr1(n)

        st0 = ""
        For cnt = 0 To 100
            arr1(cnt) = 0
        Next

        '4番

        cnt0 = 0
        strLine1 = TextBox12.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                If st0.IndexOf("^") >= 1 Then


                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)


                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)


                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then

                    cntp = strLine1.IndexOf("^")
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))
                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If

        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        max001(4) = arr1(n)

        st0 = ""
        For cnt = 0 To 100
            arr1(cnt) = 0
        Next

        '5番

        cnt0 = 0
        strLine1 = TextBox13.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                If st0.IndexOf("^") >= 1 Then


                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)


                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then


                    cntp = strLine1.IndexOf("^")
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))
                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)


                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If


        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        max001(5) = arr1(n)

        st0 = ""
        For cnt = 0 To 100
            arr1(cnt) = 0
        Next

        '6番

        cnt0 = 0
        strLine1 = TextBox14.Text
        st3 = strLine1
        st3 = st3.Replace(",", "")      'strLine1内の","を除く
        max = strLine1.Length - st3.Length  '除く前後の文字数の差  不要だが残しておく

        Do
            st3 = strLine1
            st3 = st3.Replace(",", "")      'strLine1内の","を除く
            cnt2 = strLine1.Length - st3.Length '除く前後の文字数の差  不要だが残しておく

            cnt1 = strLine1.Length
            cnt2 = strLine1.IndexOf(",")

            If cnt2 >= 1 Then
                st0 = strLine1.Substring(0, cnt2)

                If st0.IndexOf("^") >= 1 Then

                    cntp = st0.IndexOf("^")
                    st3 = st0.Substring(0, cntp)
                    st4 = st0.Substring(cntp + 1)
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = st0.Substring(cntp + 1)


                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf st0 <> "" And st0.Length > 0 Then
                    arr1(cnt0 + 1) = Integer.Parse(st0)
                    cnt0 = cnt0 + 1 '何回loopするか

                End If
                strLine1 = strLine1.Substring(cnt2 + 1)
            End If

            If cnt2 < 0 Then

                If strLine1.IndexOf("^") >= 1 Then


                    cntp = strLine1.IndexOf("^")
                    st3 = Integer.Parse(strLine1.Substring(0, cntp))
                    st4 = Integer.Parse(strLine1.Substring(cntp + 1))
                    If CInt(st3) > CInt(st4) Then st4 = st3 : st3 = Integer.Parse(strLine1.Substring(cntp + 1))

                    s1 = st3
                    For s2 = 1 To st4 - st3 + 1   '連番数
                        arr1(cnt0 + 1) = s1
                        cnt0 = cnt0 + 1
                        s1 = s1 + 1 '連番
                    Next
                    max = max + (st4 - st3)

                ElseIf strLine1 <> "" And strLine1.Length > 0 Then
                    arr1(max + 1) = Integer.Parse(strLine1)
                End If
            End If


        Loop Until cnt2 <= 0

        '1～max↓
        n = rnd.Next(1, max + 2)   '乱数1～max+1の整数を１つ発生
        max001(6) = arr1(n)

        ' Each drawn Integer is shown through implicit conversion to text.
        Label16.Text = max001(1)
        Label17.Text = max001(2)
        Label18.Text = max001(3)
        Label19.Text = max001(4)
        Label20.Text = max001(5)
        Label21.Text = max001(6)

        '12/27

        hireinum = 0
        '12/27

        '2/2    '等号の数


        Eqnum = 0
        '2/2



        For t As Integer = 1 To 6

            ' miti(10) and miti(1) are tested right after each call and then zeroed, so each test
            ' sees only what this number's call left there.
            SikiAtai(max001(t))

            '12/27  仮定の数
            If miti(10) = 20 Then   '仮定
                hireinum = hireinum + 1 '20の場合の数をカウント
            End If
            ' Zeroed whether or not it was 20, before the next number is handled.
            miti(10) = 0    'リセット
            '12/27

            '2/2 等号数
            If miti(1) = 3 Then
                Eqnum = Eqnum + 1
            End If


            ' This is the same copy into slot t as in Button2_Click, so Form114's sheet holds the
            ' drawn numbers rather than those typed in TextBox1 to TextBox6.
            mondai(t) = monst0
            moniti(t) = miti(1)
            monstkota0(t) = stkota0
            monstkota1(t) = stkota1
            monstkota2(t) = stkota2
            monkotas(t) = mkota0
            miti(1) = 0

        Next

        ' Form114 is refreshed only after hireinum and Eqnum hold their final counts for this
        ' draw.
        Form114.Close()
        Form114.Show()

    End Sub


    '<FROM110　－入力の制限－>
    'KeyPressイベントハンドラ 
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            ' Only the digits 0 to 9 and Backspace pass; setting Handled drops any other key.
            ' Pasted text does not go through KeyPress, so it is left to TryParse in
            ' Button2_Click.
            e.Handled = True
        End If
    End Sub
    'KeyPressイベントハンドラ 
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    'KeyPressイベントハンドラ 
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    'KeyPressイベントハンドラ 
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    'KeyPressイベントハンドラ 
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    'KeyPressイベントハンドラ 
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress
        '入力された文字が数字かBackspaceキーでない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
            e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub

    Private Sub TextBox1_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox1.KeyDown
        ' Left and Right move focus around TextBox1 to TextBox6 in a ring, and the key is not
        ' marked as handled.
        Select Case e.KeyCode
            Case Keys.Left
                ' Left from the first box wraps to TextBox6.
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
                ' Right from the last box wraps back to TextBox1, closing the ring.
                TextBox1.Focus()
        End Select
    End Sub

    '4/25
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress, TextBox10.KeyPress, TextBox9.KeyPress
        '入力された文字が数字かBackspaceキーかコンマかべき乗記号でない時は、イベントをキャンセルする
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) AndAlso
           (e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> ","c) AndAlso
           e.KeyChar <> "^"c Then
            ' Besides digits and Backspace, the list boxes accept the comma and ^ that
            ' Button7_Click parses, and any other key is dropped.
            e.Handled = True
        End If
        '再び入力できるモードの表示を消す
        Label16.Text = ""
        ' Together with Label16 just above, this clears all six drawn numbers on every key press
        ' in a list box, rejected keys included, because it runs whatever Handled is.
        Label17.Text = ""
        Label18.Text = ""
        Label19.Text = ""
        Label20.Text = ""
        Label21.Text = ""
    End Sub

    Private Sub TextBox14_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox14.KeyDown
        ' Up and Down move focus around TextBox9 to TextBox14 in a ring, in the same order as the
        ' fields of the saved file.
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                TextBox13.Focus()
            Case Keys.Down
                ' Down from the last list box wraps to TextBox9.
                TextBox9.Focus()
        End Select
    End Sub

    Private Sub TextBox13_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox13.KeyDown
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TextBox14.Focus()
        End Select
    End Sub

    Private Sub TextBox12_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox12.KeyDown
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TextBox13.Focus()
        End Select
    End Sub

    Private Sub TextBox11_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox11.KeyDown
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
        End Select
    End Sub

    Private Sub TextBox10_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox10.KeyDown
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
        End Select
    End Sub

    Private Sub TextBox9_KeyDown(sender As Object, e As KeyEventArgs) Handles TextBox9.KeyDown
        Select Case e.KeyCode
            'Upキーが押されたとき
            Case Keys.Up
                ' Up from the first list box wraps to TextBox14.
                TextBox14.Focus()
            Case Keys.Down
                TextBox10.Focus()
        End Select
    End Sub

End Class
