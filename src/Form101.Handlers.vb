' Handles the buttons and keys of a form that edits six expression strings and six numbers. The
' expressions in TextBox9 to TextBox14 are saved to, and loaded from, a Shift-JIS text file under
' .\data\2KRmon\ as one line joined by backslashes. One button takes six typed numbers from
' TextBox1 to TextBox6. Another picks one number at random from each expression, where commas
' separate values and a caret gives a range, as in "2,3^5,9". Both then pass each number through
' SikiAtai, copy its results into the per-question arrays, count two flags into hireinum and
' Eqnum, and reopen Form103.
Imports System.IO

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Number of the six questions for which SikiAtai left miti(10) at 20. Both click handlers
    ''' reset it to 0 and recount it on every run, so it only reflects the latest set of six.
    ''' </summary>
    Public hireinum As Integer
    ''' <summary>
    ''' Number of the six questions for which SikiAtai left miti(1) at 3. Like hireinum, it is
    ''' rebuilt from 0 each time Button2 or Button7 runs.
    ''' </summary>
    Public Eqnum As Integer

    '式（6項）を保存する処理
    Private Sub Button5_Click(sender As Object, e As EventArgs) Handles Button5.Click
        ' The boxes are read in order TextBox9 to TextBox14, and Button6 fills them back in that
        ' same order. Changing the order here would load existing files into the wrong boxes.
        Dim item1 As String = Me.TextBox9.Text    '「式」を構成する1文字目
        Dim item2 As String = Me.TextBox10.Text    '「式」を構成する2文字目
        Dim item3 As String = Me.TextBox11.Text    '「式」を構成する3文字目
        Dim item4 As String = Me.TextBox12.Text    '「式」を構成する4文字目
        Dim item5 As String = Me.TextBox13.Text    '「式」を構成する5文字目
        Dim item6 As String = Me.TextBox14.Text    '「式」を構成する6文字目

        'すべての項目を1行に連結する
        Dim s = item1 & "\" & item2 & "\" & item3 & "\" & item4 & "\" & item5 & "\" & item6

        'StreamWriterオブジェクトを格納する変数
        'Finallyブロックで、Closeメソッドを呼ぶためTry文の外で宣言
        Dim sw As IO.StreamWriter = Nothing

        'デフォルトの出力ディレクトリ
        Dim defaultDirPath As String = System.IO.Path.GetFullPath(".\data\2KRmon\")
        ' The folder is resolved against the current working directory, not the program's folder.
        ' Starting the program from elsewhere therefore reads and writes a different data folder.
        Dim dir As String = defaultDirPath
        'フォルダが存在しない場合は作成する
        If System.IO.Directory.Exists(dir) = False Then
            ' The folder check runs before the file name check. The folder is created even when
            ' ComboBox3 is empty and nothing gets saved.
            MessageBox.Show("フォルダー[" & dir & "]は存在しませんので，作成します。")
            System.IO.Directory.CreateDirectory(defaultDirPath)
        End If

        ' The combo box text is appended to the folder path as the file name. Whatever is typed or
        ' chosen there, extension included, is used as it stands.
        If Me.ComboBox3.Text = "" Then

            MessageBox.Show("ファイル名がありません。")

        Else

            ' The False argument truncates an existing file. The file then holds only this one
            ' line, with no trailing newline, which is the exact shape Button6 expects when it
            ' counts separators.
            Try
                'StreamWriterオブジェクトを作成する
                'ファイルが存在するときは、上書きする
                '文字コードはシフトJIS
                sw = New IO.StreamWriter(defaultDirPath & Me.ComboBox3.Text, False, System.Text.Encoding.GetEncoding("shift_jis"))
                'ファイルに書き込む
                sw.Write(s)
            Catch ex As Exception
                'ファイルへの保存に失敗したとき
                'Finallyブロックでオブジェクトを破棄する必要はない
                MessageBox.Show(ex.Message, "保存できませんでした。")
            Finally
                ' sw stays Nothing when the constructor throws, for example on an invalid file
                ' name. The check keeps Finally from calling Close on a writer that was never
                ' made.
                If sw IsNot Nothing Then
                    '閉じる
                    sw.Close()
                    ' Close already releases the file handle, so this call adds nothing further.
                    ' Both run only after the text has been written or the write has failed.
                    sw.Dispose()
                End If
            End Try


        End If

    End Sub

    '式（6項）を呼び込む処理
    Private Sub Button6_Click(sender As Object, e As EventArgs) Handles Button6.Click
        ' Starts empty and stays empty if the read fails. The separator count below then comes to
        ' 0, and all six boxes are cleared instead of keeping their old text.
        Dim fText As String         'ファイルを読み込むための変数
        Dim fPath As String
        Dim ia As Integer
        Dim ibs1, ibs2, ibs3, ibs4, ibs5, ibs6 As String
        Const ika1 As String = "\"

        'StreamReaderオブジェクトを格納する変数
        'Finallyブロックで閉じるためTry文の外で宣言
        Dim sr As IO.StreamReader = Nothing

        'デフォルトの入力元ディレクトリ
        Dim defaultDirPath As String = System.IO.Path.GetFullPath(".\data\2KRmon\")

        ' Exit Sub leaves the boxes untouched when no file is chosen. By contrast, a failed read
        ' further down still reaches the assignments at the end and empties them.
        If Me.ComboBox4.Text = "" Then
            MessageBox.Show("ファイル名が選択されていません。")
            Exit Sub
        Else
            fText = ""
            ' The file name comes from ComboBox4 rather than ComboBox3, which Button5 saves to.
            ' Loading and saving can therefore point at different files.
            fPath = defaultDirPath & Me.ComboBox4.Text

            ' Any exception, such as a missing file or a locked file, is shown as a message and
            ' leaves fText at "". Control then continues to the split, which clears the boxes.
            Try
                'StreamReaderオブジェクトを作成する（シフトJISで読み込む）
                sr = New IO.StreamReader(fPath, System.Text.Encoding.GetEncoding("shift_jis"))
                'ファイルの内容をすべて読み込む
                Dim line As String = sr.ReadToEnd()
                '読み込んだファイルの内容を表示する
                fText = line
            Catch ex As Exception
                'ファイルの読み込みに失敗したとき、エラーメッセージを表示する
                MessageBox.Show(ex.Message, "呼込できませんでした。")
            Finally
                ' Same guard as in Button5. sr is Nothing if opening the file failed, and Close
                ' must not be called on it.
                If sr IsNot Nothing Then
                    '閉じる
                    sr.Close()
                    sr.Dispose()
                End If
            End Try


            ' All six parts start empty. If the file does not contain exactly five backslashes,
            ' nothing is split and all six boxes are blanked.
            ibs1 = "" : ibs2 = "" : ibs3 = "" : ibs4 = "" : ibs5 = "" : ibs6 = ""
            Dim bc0 As String
            bc0 = fText
            ' Removing every backslash and comparing lengths counts the separators.
            ' "1\2,3\4\5\6\7^9" is 15 characters and 10 after removal, a difference of 5, so it
            ' splits. A file saved from six empty boxes is "\\\\\", which also passes and gives
            ' six empty parts.
            bc0 = bc0.Replace(ika1, "")
            '区切りの数が合わない場合、すべての項目を空にする。
            If fText.Length - bc0.Length = 5 Then
                ' With exactly five separators, each IndexOf finds one. Each step takes the text
                ' before it and keeps the text after it. The sixth part is whatever remains,
                ' including any line break a hand-edited file may end with.
                ia = fText.IndexOf(ika1)
                ibs1 = fText.Substring(0, ia)
                fText = fText.Substring(ia + 1)
                ia = fText.IndexOf(ika1)
                ibs2 = fText.Substring(0, ia)
                fText = fText.Substring(ia + 1)
                ia = fText.IndexOf(ika1)
                ibs3 = fText.Substring(0, ia)
                fText = fText.Substring(ia + 1)
                ia = fText.IndexOf(ika1)
                ibs4 = fText.Substring(0, ia)
                fText = fText.Substring(ia + 1)
                ia = fText.IndexOf(ika1)
                ibs5 = fText.Substring(0, ia)
                fText = fText.Substring(ia + 1)
                ibs6 = fText
            End If

            ' These run whether or not the split happened, so a bad or unreadable file always
            ' leaves all six boxes empty.
            TextBox9.Text = ibs1
            TextBox10.Text = ibs2
            TextBox11.Text = ibs3
            TextBox12.Text = ibs4
            TextBox13.Text = ibs5
            TextBox14.Text = ibs6
        End If

    End Sub

    'すうじをかくにんしたりつたえたりするぷろぐらむ
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        ' Slots 1..6 match the question number, and slot 0 is unused. The key filter lets only
        ' digits in, so values are not negative. An empty box, pasted text or too many digits for
        ' an Integer gets the message, and no sheet is made.
        Dim tarr(6) As Integer

        '指定数を取得
        If Not Integer.TryParse(Me.TextBox1.Text, tarr(1)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub
        ' Each box is checked in turn, and the first one that fails stops the handler. Earlier
        ' slots of tarr may already be filled, but tarr is local, so nothing outside changes.
        If Not Integer.TryParse(Me.TextBox2.Text, tarr(2)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(Me.TextBox3.Text, tarr(3)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(Me.TextBox4.Text, tarr(4)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(Me.TextBox5.Text, tarr(5)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(Me.TextBox6.Text, tarr(6)) Then MessageBox.Show("1～81の数字を入力して下さい。") : Exit Sub

        '疑問符切り替え
        hireinum = 0 : Eqnum = 0
        ' SikiAtai is called with one number per question. Its results are then read from shared
        ' fields (miti, monst0, stkota0 to stkota2, mkota0) and copied into slot igo of the
        ' per-question arrays. The read must follow the call and come before the next call
        ' overwrites them.
        For igo As Integer = 1 To 6
            SikiAtai(tarr(igo))
            ' miti(10) is put back to 0 right after it is checked. A 20 left by one question is
            ' therefore counted again for a later question only if that later call sets it once
            ' more.
            If miti(10) = 20 Then hireinum += 1 '疑問符があれば切り替える
            miti(10) = 0
            ' miti(1) is copied into moniti(igo) before it is cleared. The clear therefore affects
            ' only what the next SikiAtai call starts from, not the stored value.
            If miti(1) = 3 Then Eqnum += 1 '方程式がある場合、個数カウント。

            ' mondai, moniti and the other per-question arrays are indexed 1..6.
            mondai(igo) = monst0
            moniti(igo) = miti(1) '"moniti(igo)"に値を代入
            monstkota0(igo) = stkota0
            monstkota1(igo) = stkota1
            monstkota2(igo) = stkota2
            monkotas(igo) = mkota0
            miti(1) = 0
        Next

        ' Form103 is used through its default instance. Closing it disposes that instance, and the
        ' next reference creates a new one, so Show opens a fresh Form103 after the arrays above
        ' have been filled.
        Form103.Close()
        Form103.Show()

    End Sub

    'ダイスが実行されたときにすうじ6こをつくりだすぷろぐらむ + 疑問符切り替え実行
    Private Sub Button7_Click(sender As Object, e As EventArgs) Handles Button7.Click
        ' Each of the six expressions is parsed into the values it lists. Commas separate entries,
        ' and "a^b" expands to every integer from the smaller end to the larger. One listed value
        ' is then picked at random for each question and shown in Label16 to Label21. After that,
        ' the same SikiAtai pass as in Button2 runs on the picked numbers and Form103 is reopened.
        Dim moji1, moji2 As String
        Dim lb1, lb2, lb3, lq1, lq2, lq1_1, lq1_2 As Integer
        Dim srsu() As Integer
        Dim hensuu1, hensuu2 As String
        Const sw1 As String = ","
        Const sw2 As String = "^"
        Dim saisyouti, syoukount As Integer
        Dim rsu As Integer
        Dim taka(6) As Integer

        ' Values are stored from slot 1 upward, and slot 0 is left unused so that the random
        ' index, which starts at 1, can address them directly. The array holds up to 300 values
        ' per expression.
        ReDim srsu(300)
        moji1 = ""

        '____1_目式＋________________________________________________________________________________________________
        moji2 = TextBox9.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        ' lq1 starts as the comma count, which is the entry count minus one. Ranges add to it
        ' below, so that lq1 + 1 always equals the number of values stored so far.
        lq1 = lq1_1 - lq1_2

        ' syoukount is the count of values written so far. Each new value goes to slot syoukount +
        ' 1.
        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            ' IndexOf returns -1 when no comma remains, and that selects the last-entry branch
            ' further down.
            lb2 = moji2.IndexOf(sw1)

            ' Only an entry with at least one character before its comma is taken. A comma at
            ' position 0 matches neither branch, and the loop condition then ends the parse.
            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    ' A caret at position 0 is not treated as a range, so "^5" falls to the
                    ' single-value branch and its parse throws.
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    ' Swaps the two ends when they are written high to low. hensuu2 takes the old
                    ' low end, and hensuu1 is re-read from the text after the caret.
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    ' saisyouti walks upward from the low end. For "3^5" it writes 3, 4 and 5 into
                    ' the next three slots.
                    saisyouti = CInt(hensuu1)

                    ' hensuu1 and hensuu2 are strings here, and the bound works through implicit
                    ' string-to-number conversion, so non-numeric text throws. "3^7" runs 7 - 3 +
                    ' 1 = 5 times and stores 3,4,5,6,7 in order. A range written high to low,
                    ' such as "7^3", has its ends swapped above and stores the same values.
                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    ' The range already counted once as an entry, so only hi - lo more values are
                    ' added. "3^5" raises lq1 by 2 for the three values it stores.
                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    ' Both tests reject an empty entry, so an empty entry such as "2,,3" adds no
                    ' value. Any other text must parse as an Int32 or an exception is thrown.
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                ' Drops the entry just handled together with its comma. The next pass then sees
                ' the rest, so "2,3^5,9" becomes "3^5,9" and then "9".
                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                ' Reached only when no comma is left, so moji2 is the last entry. A plain "4^6"
                ' with no commas is handled here.
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    ' Each end goes through Int32.Parse and back to text, so leading zeros are
                    ' dropped and "07" becomes "7". Non-numeric text throws at this point.
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    ' Same adjustment as for a range before a comma. This keeps lq1 + 1 equal to
                    ' the total number of values.
                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        ' The last single value goes to slot lq1 + 1, which equals syoukount + 1
                        ' because of the lq1 bookkeeping. Trace "2,3^5,9": slot 1 gets 2, slots 2
                        ' to 4 get 3 to 5, lq1 becomes 2 + 5 - 3 = 4, and 9 lands in slot 5.
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' Random.Next excludes its upper bound, so lq1 + 2 lets every slot 1 to lq1 + 1 come. A
        ' single value "5" gives lq1 = 0 and Next(1, 2) = 1, which picks slot 1.
        rsu = rnd.Next(1, lq1 + 2)
        ' An empty box stores nothing and gives lq1 = 0. Next(1, 2) then picks slot 1, which holds
        ' 0, so the label shows 0 for that question.
        taka(1) = srsu(rsu)


        '____2_目式＋________________________________________________________________________________________________
        moji1 = ""

        ' Clears the values left by the previous expression before srsu is reused. Slots above 100
        ' are not cleared here.
        For hyo1 As Integer = 0 To 100
            srsu(hyo1) = 0
        Next

        ' Questions 2 to 6 repeat the same parse on TextBox10 to TextBox14, reusing srsu, lq1 and
        ' syoukount. A change to the parsing rules has to be made in all six copies.
        moji2 = TextBox10.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        lq1 = lq1_1 - lq1_2

        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            lb2 = moji2.IndexOf(sw1)

            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' The pick draws from the slots of this expression only, 1 through lq1 + 1. All of them
        ' were rewritten after the clear above.
        rsu = rnd.Next(1, lq1 + 2)
        taka(2) = srsu(rsu)

        '____3_目式＋________________________________________________________________________________________________
        moji1 = ""

        For hyo1 As Integer = 0 To 100
            srsu(hyo1) = 0
        Next

        ' Third expression. The parse is identical to the first and reads TextBox11.
        moji2 = TextBox11.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        lq1 = lq1_1 - lq1_2

        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            lb2 = moji2.IndexOf(sw1)

            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' Result of the third expression, stored in taka(3).
        rsu = rnd.Next(1, lq1 + 2)
        taka(3) = srsu(rsu)

        '____4_目式＋________________________________________________________________________________________________
        moji1 = ""

        For hyo1 As Integer = 0 To 100
            srsu(hyo1) = 0
        Next

        ' Fourth expression, read from TextBox12.
        moji2 = TextBox12.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        lq1 = lq1_1 - lq1_2

        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            lb2 = moji2.IndexOf(sw1)

            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' Picks uniformly among the values of the fourth expression. "1^4" gives four slots, and
        ' each has a one-in-four chance.
        rsu = rnd.Next(1, lq1 + 2)
        taka(4) = srsu(rsu)

        '____5_目式＋________________________________________________________________________________________________
        moji1 = ""

        For hyo1 As Integer = 0 To 100
            srsu(hyo1) = 0
        Next

        ' Fifth expression, read from TextBox13.
        moji2 = TextBox13.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        lq1 = lq1_1 - lq1_2

        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            lb2 = moji2.IndexOf(sw1)

            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' Result of the fifth expression, stored in taka(5).
        rsu = rnd.Next(1, lq1 + 2)
        taka(5) = srsu(rsu)

        '____6_目式＋________________________________________________________________________________________________
        moji1 = ""

        For hyo1 As Integer = 0 To 100
            srsu(hyo1) = 0
        Next

        ' Sixth expression, read from TextBox14.
        moji2 = TextBox14.Text

        '文字列から文字”,”を取り出し、その数を読みとる
        lq1_1 = moji2.Length
        lq1_2 = moji2.Replace(",", "").Length
        lq1 = lq1_1 - lq1_2

        syoukount = 0
        Do
            '文字”,”を取り出し、その数を読みとる
            lq1_1 = moji2.Length
            lq1_2 = moji2.Replace(",", "").Length
            lq2 = lq1_1 - lq1_2

            lb1 = moji2.Length
            lb2 = moji2.IndexOf(sw1)

            If 1 <= lb2 Then
                moji1 = moji2.Substring(0, lb2)

                '１個以上の場合
                If moji1.IndexOf(sw2) >= 1 Then
                    lb3 = moji1.IndexOf(sw2)
                    hensuu1 = moji1.Substring(0, lb3)
                    hensuu2 = moji1.Substring(lb3 + 1)
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = moji1.Substring(lb3 + 1)

                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else
                    If moji1 <> "" And moji1.Length > 0 Then
                        srsu(syoukount + 1) = Int32.Parse(moji1)
                        syoukount += 1
                    End If

                End If

                moji2 = moji2.Substring(lb2 + 1)
            End If

            '文字”,”がない場合の個数を変数にセット
            If lb2 < 0 Then
                If moji2.IndexOf(sw2) >= 1 Then
                    lb3 = moji2.IndexOf(sw2)
                    hensuu1 = CStr(Int32.Parse(moji2.Substring(0, lb3)))
                    hensuu2 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    If CInt(hensuu1) > CInt(hensuu2) Then hensuu2 = hensuu1 : hensuu1 = CStr(Int32.Parse(moji2.Substring(lb3 + 1)))
                    saisyouti = CInt(hensuu1)

                    For kaisuu0 As Double = 1 To hensuu2 - hensuu1 + 1
                        srsu(syoukount + 1) = saisyouti
                        syoukount += 1
                        saisyouti += 1
                    Next

                    lq1 = CInt(lq1 + hensuu2 - hensuu1)

                Else

                    If moji2 <> "" And moji2.Length > 0 Then
                        srsu(lq1 + 1) = Integer.Parse(moji2)
                    End If

                End If

            End If

        Loop Until lb2 <= 0

        ' Last pick. taka(1) to taka(6) now hold one value for each question, and they feed both
        ' the labels and the SikiAtai pass below.
        rsu = rnd.Next(1, lq1 + 2)
        taka(6) = srsu(rsu)


        'ラベルに数を表示
        Me.Label16.Text = taka(1)
        ' The labels show what was picked. TextBox_KeyPress blanks them on any key in an
        ' expression box, so shown numbers never sit next to an edited expression.
        Me.Label17.Text = taka(2)
        Me.Label18.Text = taka(3)
        Me.Label19.Text = taka(4)
        Me.Label20.Text = taka(5)
        Me.Label21.Text = taka(6)

        '疑問符切り替え
        hireinum = 0 : Eqnum = 0
        ' Same bookkeeping as in Button2, with the randomly picked numbers in place of the typed
        ' ones. The counters are reset first, so only this run's six questions are counted.
        For igo As Integer = 1 To 6
            SikiAtai(taka(igo))
            If miti(10) = 20 Then hireinum += 1 '疑問符があれば切り替える
            miti(10) = 0
            If miti(1) = 3 Then Eqnum += 1 '方程式がある場合、個数カウント。

            mondai(igo) = monst0
            moniti(igo) = miti(1) '"moniti(igo)"に値を代入
            monstkota0(igo) = stkota0
            monstkota1(igo) = stkota1
            monstkota2(igo) = stkota2
            monkotas(igo) = mkota0
            miti(1) = 0
        Next

        ' Reopens Form103 as a new default instance, the same way Button2 does.
        Form103.Close()
        Form103.Show()

    End Sub

    ''' <summary>
    ''' Cancels any key other than a digit or Backspace, so TextBox1 to TextBox6 can only be typed
    ''' into as unsigned whole numbers. The same rule is repeated for each of the six boxes.
    ''' </summary>
    Private Sub TextBox1_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox1.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-only filter for the second number box.
    ''' </summary>
    Private Sub TextBox2_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox2.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-only filter for the third number box.
    ''' </summary>
    Private Sub TextBox3_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox3.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-only filter for the fourth number box.
    ''' </summary>
    Private Sub TextBox4_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox4.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-only filter for the fifth number box.
    ''' </summary>
    Private Sub TextBox5_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox5.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Same digit-only filter for the sixth number box.
    ''' </summary>
    Private Sub TextBox6_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox6.KeyPress

        '0～9以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                   AndAlso e.KeyChar <> ControlChars.Back Then
            e.Handled = True
        End If
    End Sub
    ''' <summary>
    ''' Left and Right move focus around TextBox1 to TextBox6 as a ring. Left from the first box
    ''' wraps to TextBox6, and other keys pass through unchanged.
    ''' </summary>
    Private Sub TextBox1_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox1.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox6.Focus()
            Case Keys.Right
                TextBox2.Focus()
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Left goes back to TextBox1 and Right goes on to TextBox3.
    ''' </summary>
    Private Sub TextBox2_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox2.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox1.Focus()
            Case Keys.Right
                TextBox3.Focus()
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Left goes to TextBox2 and Right goes to TextBox4.
    ''' </summary>
    Private Sub TextBox3_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox3.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox2.Focus()
            Case Keys.Right
                TextBox4.Focus()
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Left goes to TextBox3 and Right goes to TextBox5.
    ''' </summary>
    Private Sub TextBox4_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox4.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox3.Focus()
            Case Keys.Right
                TextBox5.Focus()
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Left goes to TextBox4 and Right goes to TextBox6.
    ''' </summary>
    Private Sub TextBox5_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox5.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox4.Focus()
            Case Keys.Right
                TextBox6.Focus()
            Case Else
        End Select

    End Sub
    ''' <summary>
    ''' Right from the last box wraps back to TextBox1, which closes the ring.
    ''' </summary>
    Private Sub TextBox6_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox6.KeyDown

        Select Case e.KeyCode
            Case Keys.Left
                TextBox5.Focus()
            Case Keys.Right
                TextBox1.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' One handler serves all six expression boxes. It lets through only digits, comma, caret and
    ''' Backspace, which are the only characters Button7's parse accepts. This also keeps the
    ''' backslash used as a file separator by Button5 and Button6 out of typed text.
    ''' </summary>
    Private Sub TextBox_KeyPress(ByVal sender As Object, ByVal e As System.Windows.Forms.KeyPressEventArgs) Handles TextBox11.KeyPress, TextBox14.KeyPress, TextBox13.KeyPress, TextBox12.KeyPress, TextBox10.KeyPress, TextBox9.KeyPress

        '0～9、カンマ、^以外の入力は無効に
        If (e.KeyChar < "0"c OrElse "9"c < e.KeyChar) _
                    AndAlso (e.KeyChar <> ControlChars.Back AndAlso e.KeyChar <> ","c) _
                    AndAlso e.KeyChar <> "^"c Then
            e.Handled = True
        End If

        ' Runs on every key press in an expression box, including keys that were just rejected.
        ' Any picked numbers shown from an earlier Button7 run are therefore cleared.
        Me.Label16.Text = "" : Me.Label17.Text = "" : Me.Label18.Text = ""
        Me.Label19.Text = "" : Me.Label20.Text = "" : Me.Label21.Text = ""
    End Sub

    ''' <summary>
    ''' Up and Down move focus around TextBox9 to TextBox14 as a ring. Down from the last box wraps
    ''' to TextBox9. Left and Right are left alone, so they still move the caret inside the text.
    ''' </summary>
    Private Sub TextBox14_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox14.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox13.Focus()
            Case Keys.Down
                TextBox9.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Up goes to TextBox12 and Down goes to TextBox14.
    ''' </summary>
    Private Sub TextBox13_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox13.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox12.Focus()
            Case Keys.Down
                TextBox14.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Up goes to TextBox11 and Down goes to TextBox13.
    ''' </summary>
    Private Sub TextBox12_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox12.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox11.Focus()
            Case Keys.Down
                TextBox13.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Up goes to TextBox10 and Down goes to TextBox12.
    ''' </summary>
    Private Sub TextBox11_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox11.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox10.Focus()
            Case Keys.Down
                TextBox12.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Up goes to TextBox9 and Down goes to TextBox11.
    ''' </summary>
    Private Sub TextBox10_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox10.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox9.Focus()
            Case Keys.Down
                TextBox11.Focus()
            Case Else
        End Select

    End Sub

    ''' <summary>
    ''' Up from the first expression box wraps to TextBox14, which closes the ring.
    ''' </summary>
    Private Sub TextBox9_KeyDown(ByVal sender As Object, e As System.Windows.Forms.KeyEventArgs) Handles TextBox9.KeyDown

        Select Case e.KeyCode
            Case Keys.Up
                TextBox14.Focus()
            Case Keys.Down
                TextBox10.Focus()
            Case Else
        End Select

    End Sub

End Class
