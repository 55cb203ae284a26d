' Builds a quiz sheet on a 1310×1940 bitmap when the form loads, shows it in PictureBox1, and lets
' the user print it or copy it to the clipboard. Form12_Load first chooses the font set that the
' fonttype fields hold and copies the question arrays from Form11. It then calls gyou2 many times
' to lay out the questions in the upper part and a copy with answers from y 1040 down. gyou2 reads
' one marked-up string a character at a time, turning control characters into exponents, roots,
' arcs, tall brackets and stacked fractions, and wraps lines by a cell and pixel budget. gyou23
' and kakko do the same kinds of drawing onto the smaller img3 bitmap.
Imports System.Drawing.Printing
Public Class Form12
    Dim memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself. Every gyou2 and gkakko call draws through g into img, and Form12_Load
    ''' hands img to PictureBox1, which printing and the clipboard copy then read. Its 1310×1940
    ''' size fixes the layout coordinates in Form12_Load, such as the answer half starting at y
    ''' 1040.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' A smaller 300×600 target that only gyou23 and kakko draw on; Form12_Load puts img, not img3,
    ''' into PictureBox1.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' fntc draws the brace glyph in kakko and gkakko, fnti the italic $…$ groups, and fnt the √
    ''' sign of an &amp; root group; fnt and fntb are also the two body faces Form12_Load can assign
    ''' to fonttype1.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)

    Dim fnt As New Font("ＭＳ 明朝", 20)

    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)

    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)

    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)

    Dim fnte As New Font("Times New Roman", 32, System.Drawing.FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every line and arc in this form: fraction bars, root overbars, ¢ arcs, the name
    ''' box and the underlines of layout 4.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1) '黒の等幅1のペンを作成
    Dim pen2b As Pen = New Pen(Color.Black, 2) '黒の等幅2のペンを作成
    Dim pen3b As Pen = New Pen(Color.Black, 3) '黒の等幅3のペンを作成
    Dim pen4b As Pen = New Pen(Color.Black, 4) '黒の等幅4のペンを作成
    Dim hpen As Pen = New Pen(Color.Black, 1)


    Dim npen As Pen = New Pen(Color.Black, 1)

    Dim pen1r As Pen = New Pen(Color.Red, 1) '赤の等幅1のペンを作成


    Dim rnd As New Random
    ''' <summary>
    ''' Only moniti(1) and moniti(10) are read here. moniti(1) chooses the layout: 1 draws questions
    ''' with up to three answers each, and 4 splits each question into three parts. moniti(10) equal
    ''' to 2 or 3 changes the answer indent dd2, and 3 also lengthens the layout-4 underlines
    ''' through dtate.
    ''' </summary>
    Public moniti(100) As Integer ' 問題の種類　1 ：　選択式　　2 ：　記述式　5 ：　五択式
    ''' <summary>
    ''' Read only by layout 4 in the answer half, where monkotas(n) is written 60 pixels below
    ''' question n's top row.
    ''' </summary>
    Public monkotas(100) As String ' 五択式　4抢@　について　\で区切ってあるときの処理１：１から４のどれか
    ''' <summary>
    ''' Has slots 0 to 120, but Form12_Load copies only 0 to 100 from Form11. Index 0 is the heading
    ''' and 1 to 10 are the questions in both layouts. In layout 4 each question must hold two
    ''' backslashes, which split it into three parts.
    ''' </summary>
    Public mondai(120) As String ' 問題のタイトル　0から10 11から20 21から30 移動例 0から121
    ''' <summary>
    ''' In layout 1 the answer half writes monstkota(n), monstkota(n+10) and monstkota(n+20) for
    ''' question n, 50 pixels apart, each prefixed by "="; question 10 uses entries 10, 20 and 30.
    ''' Unset entries are Nothing, which Visual Basic's &lt;&gt; treats as equal to "", so they are
    ''' skipped like empty ones.
    ''' </summary>
    Public monstkota(100) As String ' 選択式　1a2a3a4a\には自分が選んだところ不正解なら×ここ正解なら○ BorderColor.A
    Public monnum As Integer ' 何問目か

    ''' <summary>
    ''' Set in Form12_Load before any drawing. fonttype1 is the body face, fonttype2 the small
    ''' digits, fonttype3 the italic lowercase letters and fonttype4 the titles. gyou2 and gyou23
    ''' read them for every character, so calling either before Form12_Load has set them hands
    ''' DrawString a null font, and DrawString throws.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS: a half-width character such as "A" takes 1
    ''' and a full-width one such as "あ" takes 2. gyou2 and gyou23 compare this with the character
    ''' count to decide whether a character uses one cell or two of the line budget.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length:
    ''' sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A negative iLength moves the
    ''' start index past the end, so Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' sLeft("abcde", 2) gives "ab" and sLeft("ab", 5) gives "ab". A negative iLength reaches
    ''' Substring as a negative length, and Substring throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Printing runs only if the user confirms both dialogs in turn, first the printer dialog and
    ''' then page setup; cancelling either one leaves the document unprinted. Both dialogs are bound
    ''' to doc, so the printer and page settings chosen in them are the ones doc.Print uses when it
    ''' raises PrintPage.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click


        ' The handler is attached before any dialog opens. Print then raises PrintPage for each
        ' page until a handler leaves HasMorePages False.
        Dim doc As New System.Drawing.Printing.PrintDocument()
        'PrintPageイベントハンドラを追加
        AddHandler doc.PrintPage, AddressOf pd_PrintPage

        Dim pdia As New PrintDialog()
        pdia.Document = doc
        Dim pdlg1 As New PageSetupDialog()
        pdlg1.Document = doc

        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They are set
        ' before the page setup dialog opens, so they appear there as its starting values and the
        ' user can still change them.
        pdlg1.PageSettings.Margins.Top = 150
        pdlg1.PageSettings.Margins.Bottom = 150

        pdlg1.PageSettings.Margins.Right = 150
        pdlg1.PageSettings.Margins.Left = 150

        If pdia.ShowDialog() = DialogResult.OK Then
            If pdlg1.ShowDialog() = DialogResult.OK Then
                doc.Print()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the whole sheet to fit the margin rectangle, keeping its 1310:1940 proportion, so the
    ''' quiz is not squeezed in either direction. PictureBox1.Image is set in Form12_Load, before
    ''' the button can be clicked.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
       ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        '余白内に印刷
        Dim r As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' In Visual Basic, / on integers yields a Double, so neither ratio is truncated to zero.
        ' Example: a 550×800 margin area gives min(550/1310 ≈ 0.420, 800/1940 ≈ 0.412) = 0.412.
        ' The sheet then prints at 540×800, filling the height and leaving 10 units of width
        ' unused.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        ' The rectangle keeps the margin corner as its origin, so the scaled sheet sits at the top
        ' left of the printable area rather than centred.
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '画像の内容を印刷
        e.Graphics.DrawImage(PictureBox1.Image, r)


        ' Leaving it False ends the job after this first call, so the whole sheet always lands on
        ' a single page.
        e.HasMorePages = False 'ここは実際はページ数は取得できないのでしてない
    End Sub

    '---------- 括弧 ２段の括弧 --------------------------------------------------------

    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        ' Renders "{" in fntc on a 30×60 tile filled white, then stretches the tile onto g3 at
        ' (xx-10, yy-13), 30 wide and bai high. bai therefore sets the brace height: 60 draws it
        ' at natural size and 120 doubles it. The white fill makes the whole tile opaque, so
        ' whatever g3 already holds in that rectangle is covered. The tile and its Graphics are
        ' disposed before the method returns.
        Dim mimg As Bitmap = New Bitmap(30, 60)
        Dim mg As Graphics = Graphics.FromImage(mimg)
        Dim brush As Brush = Brushes.White
        mg.FillRectangle(brush, 0, 0, 30, 60)

        mg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(mimg, xx - 10, yy - 13, 30, bai)

        mg.Dispose()
        mimg.Dispose()
        Exit Sub
    End Sub
    '---------- 括弧 ２段の括弧 --------------------------------------------------------

    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        ' The same brace drawing as kakko, but onto g, the main sheet, so the result appears in
        ' PictureBox1 and in print. The (-10, -13) offset and the bai height rule are identical.
        Dim mimg As Bitmap = New Bitmap(30, 60)
        Dim mg As Graphics = Graphics.FromImage(mimg)
        Dim brush As Brush = Brushes.White
        mg.FillRectangle(brush, 0, 0, 30, 60)

        mg.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(mimg, xx - 10, yy - 13, 30, bai)

        mg.Dispose()
        mimg.Dispose()
        Exit Sub
    End Sub
    '-------------------------------
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' su 1行を何に文字にするか　30は　30文字　　1文字15です
        Dim b As Integer ' 行の文字数のカウント　su以上ならカウントを終了し　次の行にします
        Dim a As Integer ' 行の中の幅　次の文字を書くx座標
        Dim c As Integer ' 行の間隔
        Dim d As Integer ' 一行の幅　xx2である
        Dim st1 As String
        Dim st2 As String
        ' Holds the text between a pair of group markers ($, &, @ or ¢), which is drawn and
        ' consumed in a single pass.
        Dim katamari As String
        ' Scratch values for the marker branches. In the $, &, @ and ¢ groups tatesen1 is the
        ' index of the closing marker, and tatesen2 finds the closing "#" of a fraction. Inside a
        ' fraction, tatesen1 is the numerator's running x, tatesen2 the root bar's start and later
        ' the bar length, tatesen3 the centring shift, tatesen4 becomes 6 once a √ is seen,
        ' tatesen5 marks a following + or -, tatesen6 is the denominator's 2-pixel root shift and
        ' tatesen7 the numerator's end.
        Dim tatesen1 As Integer
        Dim tatesen2 As Integer
        Dim tatesen3 As Integer
        Dim tatesen4 As Integer
        Dim tatesen5 As Integer
        Dim tatesen6 As Integer
        Dim tatesen7 As Integer
        Dim kongoux As Integer ' 根号の横線を始めるx座標
        Dim kongousu As Integer ' 根号から後の文字数
        ' Set by Þ and cleared by Ý, and also set by ß or á inside a fraction denominator. While
        ' it is True, plain denominator characters are drawn at yy+15 instead of yy+11. It lasts
        ' for the whole call, so it carries into later fractions until a Ý clears it.
        Dim ue As Boolean

        ' One 50×100 tile is reused for every tall bracket; each use refills it white first so the
        ' previous glyph does not show through.
        Dim mimg As Bitmap = New Bitmap(50, 100)
        Dim mg As Graphics = Graphics.FromImage(mimg)

        ' Walks st one leading character per pass, drawing at xx+a on row yy and removing that
        ' character at the end of the pass. a is the pen x in pixels and b the number of
        ' half-width cells used; su is the line width in full-width characters. Marker characters
        ' either draw a glyph in place or swallow a whole delimited group in one pass. Rows are c
        ' = 40 pixels apart, starting 12 below the yy passed in.
        ue = False
        c = 40
        yy = 12 + yy
        a = 0
        b = 0
        ' The bound st.Length is read once, when the loop starts, so the number of passes equals
        ' the input length. Groups consumed in one pass shorten st faster than the count, which is
        ' why their branches append spaces. The leftover passes then draw blanks instead of
        ' calling Remove on an empty string, which would throw.
        For t = 1 To st.Length
            ' Þ and Ý draw nothing and add nothing to a or b; they only switch ue for later
            ' fraction denominators.
            If Strings.Left(st, 1) = "Þ" Then
                ue = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    ue = False

                Else

                    If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, t) < "{") Then

                        ' Lowercase letters use fonttype3, the italic face, 4 pixels above the row
                        ' used for other text. m and w are wider and get 22 pixels, every other
                        ' letter 15, and each counts as one cell.
                        g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)

                        If (Strings.Left(st, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                            a = a + 22

                        Else
                            a = a + 15
                        End If
                        b = b + 1


                    Else
                        If Strings.Left(st, 1) = "$" Then
                            ' Takes everything up to the next "$" as one group and draws it italic
                            ' in fnti, moving 32 pixels per character. Example, st "$ab$x" (length
                            ' 5): the marker is dropped and 3 spaces are added, tatesen1 is 2,
                            ' katamari is "ab", and st becomes "$x" plus 7 spaces. The closing "$"
                            ' is removed at the end of the pass, "x" comes next, and the three
                            ' leftover passes read spaces. Without a closing "$", IndexOf returns
                            ' -1 and Strings.Left throws.
                            st = st.Remove(0, 1) + "   "
                            tatesen1 = st.IndexOf("$")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                            katamari = Strings.Left(st, tatesen1)
                            st1 = ""
                            For i = 1 To katamari.Length + 2
                                st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                            Next
                            st = st.Remove(0, tatesen1) + st1
                            g.DrawString(katamari, fnti, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                            a = a + katamari.Length * 32
                            b = b + katamari.Length

                        Else

                            ' Ò and Ó draw a small fonttype2 "2" or "3" raised 12 pixels as an
                            ' exponent, while ~ and ¡ draw "3" and "4" in the same small face on
                            ' the text row. Each moves a by 12 and counts as one cell.
                            If Strings.Left(st, 1) = "Ò" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                a = a + 12
                                b = b + 1
                            Else

                                If Strings.Left(st, 1) = "Ó" Then
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                    a = a + 12
                                    b = b + 1
                                Else


                                    If Strings.Left(st, 1) = "~" Then
                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                        a = a + 12
                                        b = b + 1
                                    Else

                                        If Strings.Left(st, 1) = "¡" Then
                                            g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                            a = a + 12
                                            b = b + 1
                                        Else

                                            If Strings.Left(st, 1) = "Í" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                ' Í, Ì, Ú and Ù draw (, ), { and } through the tile.
                                                ' The 50×100 tile is stretched to 50×200, doubling
                                                ' the glyph's height. The stretched tile is opaque
                                                ' white, so anything already on the sheet in those
                                                ' 50×200 pixels is covered. Opening brackets advance
                                                ' 11 pixels and closing ones 14-5+3 = 12.
                                                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                mg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                g.DrawImage(mimg, xx + a + 5, yy - 12, 50, 200)
                                                a = a + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ì" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                    mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    mg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    g.DrawImage(mimg, xx + a + 3, yy - 12, 50, 200)
                                                    a = a + 14 - 5 + 3
                                                    b = b + 1
                                                Else


                                                    If Strings.Left(st, 1) = "Ú" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                        mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        mg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        g.DrawImage(mimg, xx + a + 5, yy - 12, 50, 200)
                                                        a = a + 11
                                                        b = b + 1
                                                    Else
                                                        If Strings.Left(st, 1) = "Ù" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                            mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            mg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            g.DrawImage(mimg, xx + a + 3, yy - 12, 50, 200)
                                                            a = a + 14 - 5 + 3
                                                            b = b + 1
                                                        Else


                                                            If Strings.Left(st, 1) = "&" Then  ' 外積 根号  　　形は　　&3** complex*&
                                                                ' Treats the text up to the next "&" as a radicand.
                                                                ' A √ in fnt is drawn and a moves 19; each radicand
                                                                ' character then advances by its class: lowercase
                                                                ' 18, "^" (a small fntt "2") 10, characters from "'"
                                                                ' to "9" in binary order 15, and others 23. The
                                                                ' overbar on yy+1 starts 16 pixels per character
                                                                ' back from the end, plus 10, and ends 5 past it.
                                                                ' Example "&3&": the √ ends at a0+19, "3" at a0+34,
                                                                ' and the bar runs from xx+a0+28 to xx+a0+39.
                                                                st = st.Remove(0, 1) + "   "
                                                                tatesen1 = st.IndexOf("&")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                                katamari = Strings.Left(st, tatesen1)
                                                                st1 = ""
                                                                For i = 1 To katamari.Length + 2
                                                                    st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                                Next
                                                                st = st.Remove(0, tatesen1) + st1
                                                                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                                a = a + 19
                                                                b = b + 1
                                                                st2 = katamari
                                                                ' st2 is trimmed from the front on every pass, so
                                                                ' Strings.Left(st2, 1) is always the radicand
                                                                ' character being placed.
                                                                For s = 1 To katamari.Length
                                                                    If (Strings.Left(st2, 1) >= "a") And (Strings.Left(st2, t) < "{") Then

                                                                        g.DrawString(Strings.Left(st2, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)

                                                                        If (Strings.Left(st2, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                                                                            a = a + 18

                                                                        Else
                                                                            a = a + 18
                                                                        End If
                                                                        b = b + 1
                                                                    Else
                                                                        If Strings.Left(st2, 1) = "^" Then
                                                                            g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                            a = a + 10
                                                                            b = b + 1
                                                                        Else
                                                                            If (Strings.Left(st2, 1) >= "'") And (Strings.Left(st2, 1) < ":") Then
                                                                                'ー　　　　　　　　　　　＾　や＿や棒線　（　）など
                                                                                g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 15
                                                                                b = b + 1

                                                                            Else
                                                                                g.DrawString(Strings.Left(st2, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                                                                                a = a + 23
                                                                                b = b + 1
                                                                            End If
                                                                        End If
                                                                    End If
                                                                    st2 = st2.Remove(0, 1)
                                                                Next
                                                                g.DrawLine(pen1b, xx + a - katamari.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
                                                            Else
                                                                If Strings.Left(st, 1) = "@" Then  '   今までのため
                                                                    ' Draws the text up to the next "@" unchanged in
                                                                    ' fonttype1 as one string, reserving 16 pixels and
                                                                    ' one cell per character, so its characters skip
                                                                    ' every other marker test.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    tatesen1 = st.IndexOf("@")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                                    katamari = Strings.Left(st, tatesen1)
                                                                    st1 = ""
                                                                    For i = 1 To katamari.Length + 2
                                                                        st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                                    Next
                                                                    st = st.Remove(0, tatesen1) + st1
                                                                    g.DrawString(katamari, fonttype1, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                                    a = a + katamari.Length * 16
                                                                    b = b + katamari.Length
                                                                Else
                                                                    If Strings.Left(st, 1) = "¢" Then  '   今までのため
                                                                        ' Works like @ but adds an arc over the group. The
                                                                        ' arc's box starts 8 pixels in and 2 above the row,
                                                                        ' is 10 high, and is 24 wide for a two-character
                                                                        ' group or 36 for any other length. GDI+ measures
                                                                        ' angles clockwise from the positive x axis with y
                                                                        ' pointing down, so a sweep from 185° through 170°
                                                                        ' to 355° is the upper half of the ellipse, a cap
                                                                        ' over the letters.
                                                                        st = st.Remove(0, 1) + "   "
                                                                        tatesen1 = st.IndexOf("¢")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                                        katamari = Strings.Left(st, tatesen1)
                                                                        st1 = ""
                                                                        For i = 1 To katamari.Length + 2
                                                                            st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                                        Next
                                                                        st = st.Remove(0, tatesen1) + st1
                                                                        g.DrawString(katamari, fonttype1, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                                        If katamari.Length = 2 Then
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                        Else
                                                                            g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                        End If
                                                                        a = a + katamari.Length * 16
                                                                        b = b + katamari.Length
                                                                    Else
                                                                        If Strings.Left(st, 1) = "Æ" Then  ' 上付き文字の　+とーを縦に表すマクロ　上付きdの中でつかえない
                                                                            ' Stacks + above - in one slot, 10 pixels apart
                                                                            ' vertically and 17 pixels wide, counted as one
                                                                            ' cell.
                                                                            g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                            g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                            a = a + 17
                                                                            b = b + 1
                                                                        Else


                                                                            If Strings.Left(st, 1) = "^" Then  '二乗
                                                                                ' Draws a small fonttype2 "2" on the text row,
                                                                                ' unlike Ò, which raises it 12 pixels.
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                                                                                a = a + 12
                                                                                b = b + 1

                                                                            Else
                                                                                If Strings.Left(st, 1) = "Ò" Then
                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                    a = a + 12
                                                                                    b = b + 1
                                                                                Else

                                                                                    If Strings.Left(st, 1) = "Ó" Then
                                                                                        g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                        a = a + 12
                                                                                        b = b + 1
                                                                                    Else

                                                                                        If Strings.Left(st, 1) = "#" Then ' 割り算
                                                                                            ' A fraction is written #numerator/denominator#. The
                                                                                            ' opening # is dropped, st1 takes the text up to
                                                                                            ' "/", st2 the text up to the closing "#", and st is
                                                                                            ' left starting at that closing "#", which the end
                                                                                            ' of the pass removes. The appended spaces cover the
                                                                                            ' passes the group uses up. Both "/" and the closing
                                                                                            ' "#" must be present, or IndexOf returns -1 and
                                                                                            ' Strings.Left throws.
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            tatesen1 = st.IndexOf("/")  ' 割り算の上の欄　/までで文字列を取り出す
                                                                                            st1 = Strings.Left(st, tatesen1)
                                                                                            st = st.Remove(0, tatesen1 + 1) + "                   　  "
                                                                                            tatesen2 = st.IndexOf("#")  ' 割り算の下の欄　#までで文字列を取り出す
                                                                                            st2 = Strings.Left(st, tatesen2)
                                                                                            st = st.Remove(0, tatesen2) + "                    　 "  ' 文字列を前に移動しstには次の文字列が入っている
                                                                                            a = a + 2
                                                                                            ' Two short cases skip the stacked form. A numerator
                                                                                            ' of "0" prints just "0", and a denominator of "1"
                                                                                            ' prints the numerator inline at 15 pixels per
                                                                                            ' character. So "#0/5#" shows 0, "#3/1#" shows 3,
                                                                                            ' and because the "0" test comes first, "#0/1#" also
                                                                                            ' shows 0.
                                                                                            If st1 = "0" Then
                                                                                                g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                                a = a + 15
                                                                                                b = b + 1
                                                                                            Else
                                                                                                If st2 = "1" Then
                                                                                                    g.DrawString(st1, fonttype1, Brushes.Black, xx + a, yy)
                                                                                                    a = a + st1.Length * 15
                                                                                                    b = b + st1.ToString.Length
                                                                                                Else

                                                                                                    ' When the numerator is shorter, it is shifted right
                                                                                                    ' by tatesen3, 7 pixels per missing character, to
                                                                                                    ' sit centred over the denominator. Example
                                                                                                    ' "#1/12#": tatesen3 is 7, "1" is drawn at xx+a+12
                                                                                                    ' on yy-12, and "12" at xx+a+5 and xx+a+20 on yy+11.
                                                                                                    ' The bar is 2*13+5 = 31 long and ends at xx+a+44 on
                                                                                                    ' yy+13; a then grows by 31+12 = 43 and b by 3.
                                                                                                    If st1.ToString.Length < st2.ToString.Length Then
                                                                                                        tatesen3 = (st2.ToString.Length - st1.ToString.Length) * 7

                                                                                                        tatesen1 = xx + a + 5
                                                                                                        tatesen4 = 0
                                                                                                        tatesen2 = 0
                                                                                                        tatesen7 = 0
                                                                                                        tatesen6 = 0
                                                                                                        tatesen5 = 0
                                                                                                        For i2 = 0 To st1.Length - 1
                                                                                                            ' A √ in the numerator is drawn, and the next glyph
                                                                                                            ' moves 17 pixels on. kongoux and kongousu record
                                                                                                            ' where the overbar starts and how many characters
                                                                                                            ' it must cover, the √ included. tatesen4 is set to
                                                                                                            ' 6 as the flag that a root has been seen.
                                                                                                            If st1.Substring(i2, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 12)
                                                                                                                tatesen2 = tatesen1 + 15 + 5
                                                                                                                tatesen1 = tatesen1 + 15 + 2
                                                                                                                tatesen4 = 6
                                                                                                                tatesen6 = 2
                                                                                                                kongoux = tatesen1  ' 長い線を閉じる終わりのxの値
                                                                                                                kongousu = st1.Length - st1.IndexOf("√")
                                                                                                            Else
                                                                                                                If st1.Substring(i2, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 4)
                                                                                                                    tatesen1 = tatesen1 + 14

                                                                                                                Else
                                                                                                                    If st1.Substring(i2, 1) = "^" Then
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tatesen1 + tatesen3 + 4, yy - 12)
                                                                                                                        tatesen1 = tatesen1 + 10

                                                                                                                    Else
                                                                                                                        ' Lowercase numerator letters use fonttype3 and sit
                                                                                                                        ' 3 pixels higher than other numerator characters. √
                                                                                                                        ' advances 17 and ^ 10; every other numerator
                                                                                                                        ' character advances 14.
                                                                                                                        If st1.Substring(i2, 1) >= "a" And st1.Substring(i2, 1) <= "z" Then
                                                                                                                            g.DrawString(st1.Substring(i2, 1), fonttype3, Brushes.Black, tatesen1 + tatesen3, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(st1.Substring(i2, 1), fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 12)
                                                                                                                        End If

                                                                                                                        tatesen1 = tatesen1 + 14

                                                                                                                    End If
                                                                                                                End If
                                                                                                                ' After a root, each + or - sets tatesen5 to 5
                                                                                                                ' pixels past the sign's left edge (tatesen1 has
                                                                                                                ' already moved 14 past it), the point where the
                                                                                                                ' root's bar should stop. A later sign overwrites an
                                                                                                                ' earlier one.
                                                                                                                If tatesen4 = 6 Then
                                                                                                                    If st1.Substring(i2, 1) = "+" Or st1.Substring(i2, 1) = "-" Then
                                                                                                                        tatesen5 = tatesen1 + 5 - 14   ' 　Æで描かれるー　より1後ろいところがトルコード tatesen7と 比べる

                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If

                                                                                                        Next
                                                                                                        ' Draws the root bar on yy-11, starting just after
                                                                                                        ' the √ and shifted by the same tatesen3 as the
                                                                                                        ' numerator. It covers 15 pixels per character of
                                                                                                        ' kongousu, less 7. Example: numerator "√3" over a
                                                                                                        ' three-character denominator gives tatesen3 = 7 and
                                                                                                        ' kongousu = 2, so a 23-pixel bar starts 7 pixels
                                                                                                        ' right of kongoux.
                                                                                                        If st1.IndexOf("√") >= 0 Then
                                                                                                            g.DrawLine(pen1b, kongoux + tatesen3, yy - 11, kongoux + tatesen3 + 15 * kongousu - 7, yy - 11)  'tatesen3 は 分子を中央に寄せる幅

                                                                                                        End If

                                                                                                        ' Denominator characters sit on yy+11 at a fixed
                                                                                                        ' 15-pixel pitch from xx+a+5. Lowercase letters use
                                                                                                        ' fonttype3 3 pixels higher, and ^ gives a small 2.
                                                                                                        ' ß and á draw a √ with a 10- or 25-pixel bar and
                                                                                                        ' switch ue on, so the characters after them drop 4
                                                                                                        ' pixels under that root.
                                                                                                        For i2 = 0 To st2.Length - 1
                                                                                                            If st2.Substring(i2, 1) >= "a" And st2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If st2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If st2.Substring(i2, 1) = "ß" Then  '     Greekの　ルート
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                        ue = True
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (i2 + 1) + 10, 25 + yy - 9)

                                                                                                                    Else
                                                                                                                        If st2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                            ue = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + 15 * (i2 + 1), 25 + yy - 9, xx + a + 15 + 15 * (i2 + 1) + 25, 25 + yy - 9)

                                                                                                                        Else
                                                                                                                            If ue = False Then
                                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' In this case the bar is sized from the
                                                                                                        ' denominator, 13 pixels per character plus 5, and
                                                                                                        ' the line drawn extends 13 pixels past that. b
                                                                                                        ' counts one cell beyond the denominator's length.
                                                                                                        tatesen2 = st2.ToString.Length * 13 + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + tatesen2 + 13, 25 + yy - 12)
                                                                                                        a = a + tatesen2 + 7 + 5
                                                                                                        b = b + st2.ToString.Length + 1

                                                                                                    Else
                                                                                                        ' When the numerator is as long as the denominator
                                                                                                        ' or longer, the numerator starts at xx+a+5
                                                                                                        ' unshifted. tatesen3, 7 pixels per extra numerator
                                                                                                        ' character, instead moves the denominator right;
                                                                                                        ' equal lengths give 0.
                                                                                                        tatesen3 = (st1.ToString.Length - st2.ToString.Length) * 7
                                                                                                        tatesen1 = xx + a + 5
                                                                                                        tatesen4 = 0
                                                                                                        tatesen2 = 0
                                                                                                        tatesen7 = 0
                                                                                                        tatesen6 = 0
                                                                                                        tatesen5 = 0
                                                                                                        For i2 = 0 To st1.Length - 1
                                                                                                            ' Here tatesen2 keeps the overbar start, 20 pixels
                                                                                                            ' right of the √'s left edge. tatesen6 = 2 moves the
                                                                                                            ' whole denominator 2 pixels further right to match
                                                                                                            ' the wider numerator.
                                                                                                            If st1.Substring(i2, 1) = "√" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, tatesen1, yy - 12)
                                                                                                                tatesen2 = tatesen1 + 15 + 5
                                                                                                                tatesen1 = tatesen1 + 15 + 2
                                                                                                                tatesen4 = 6
                                                                                                                tatesen6 = 2

                                                                                                            Else
                                                                                                                If st1.Substring(i2, 1) = "Æ" Then
                                                                                                                    g.DrawString("+", fonttype1, Brushes.Black, tatesen1, yy - 14)
                                                                                                                    g.DrawString("-", fonttype1, Brushes.Black, tatesen1, yy - 4)

                                                                                                                    tatesen1 = tatesen1 + 14

                                                                                                                Else
                                                                                                                    If st1.Substring(i2, 1) = "^" Then                  ' そら剥きの　^より2上がる 
                                                                                                                        g.DrawString("2", fonttype2, Brushes.Black, tatesen1 + 4, yy - 12)
                                                                                                                        tatesen1 = tatesen1 + 10
                                                                                                                    Else
                                                                                                                        If st1.Substring(i2, 1) >= "a" And st1.Substring(i2, 1) <= "z" Then
                                                                                                                            g.DrawString(st1.Substring(i2, 1), fonttype3, Brushes.Black, tatesen1, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(st1.Substring(i2, 1), fonttype1, Brushes.Black, tatesen1, yy - 12)
                                                                                                                        End If
                                                                                                                        tatesen1 = tatesen1 + 14

                                                                                                                    End If
                                                                                                                End If
                                                                                                                If tatesen4 = 6 Then
                                                                                                                    If st1.Substring(i2, 1) = "+" Or st1.Substring(i2, 1) = "-" Then
                                                                                                                        tatesen5 = tatesen1 + 5 - 14   ' 　Æで描かれるー　より1後ろいところがトルコード
                                                                                                                    End If
                                                                                                                End If

                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Ends the root bar on yy-11 at tatesen5 if a + or -
                                                                                                        ' followed the root, so that only the radicand is
                                                                                                        ' covered; otherwise it ends at tatesen7, 5 past the
                                                                                                        ' numerator's end. Example "√3+1": the √ at x0
                                                                                                        ' starts the bar at x0+20, "3" and "+" take 14 each
                                                                                                        ' so tatesen5 = x0+36, "1" ends at x0+59 and
                                                                                                        ' tatesen7 = x0+64. The bar runs from x0+20 to
                                                                                                        ' x0+36, over the 3 alone.
                                                                                                        If tatesen4 = 6 Then
                                                                                                            tatesen7 = tatesen1 + 5
                                                                                                            If tatesen7 > tatesen5 And tatesen5 > 0 Then
                                                                                                                g.DrawLine(pen1b, tatesen2, yy - 11, tatesen5, yy - 11)  '           これで行きセンの長いところと短いところのあわせができた
                                                                                                            Else
                                                                                                                g.DrawLine(pen1b, tatesen2, yy - 11, tatesen7, yy - 11)  '           これで行きセンの長いところと短いところのあわせができた

                                                                                                            End If
                                                                                                        End If
                                                                                                        ' Uses the same denominator rules as the
                                                                                                        ' shorter-numerator case, plus the tatesen3 centring
                                                                                                        ' shift and the tatesen6 root shift.
                                                                                                        For i2 = 0 To st2.Length - 1
                                                                                                            If st2.Substring(i2, 1) >= "a" And st2.Substring(i2, 1) <= "z" Then
                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype3, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                            Else
                                                                                                                If st2.Substring(i2, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If st2.Substring(i2, 1) = "ß" Then
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 8)
                                                                                                                        ue = True
                                                                                                                        g.DrawLine(pen1b, xx + a + 15 + tatesen3 + tatesen6 + 15 * (i2 + 1), 25 + yy - 9, xx + a + 15 + tatesen3 + tatesen6 + 15 * (i2 + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If st2.Substring(i2, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 8)
                                                                                                                            ue = True
                                                                                                                            g.DrawLine(pen1b, xx + a + 15 + tatesen3 + tatesen6 + 15 * (i2 + 1), 25 + yy - 9, xx + a + 15 + tatesen3 + tatesen6 + 15 * (i2 + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If ue = False Then
                                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If

                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next

                                                                                                        ' Here the bar follows the numerator: 14 pixels per
                                                                                                        ' character plus 5, drawn out to xx+a+tatesen2+7,
                                                                                                        ' and 6 pixels longer when a root was seen. a
                                                                                                        ' advances by the same tatesen2+7+tatesen4, because
                                                                                                        ' the +5 and -5 cancel. Example "#12/34#": tatesen2
                                                                                                        ' is 33, the line ends at xx+a+40, and a grows by
                                                                                                        ' 40.
                                                                                                        tatesen2 = st1.ToString.Length * 14 + 5
                                                                                                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + tatesen2 + 7 + tatesen4, 25 + yy - 12)

                                                                                                        a = a + tatesen2 + 7 + 5 + tatesen4 - 5
                                                                                                        b = b + st1.ToString.Length + 1

                                                                                                    End If

                                                                                                End If
                                                                                            End If


                                                                                        Else
                                                                                            ' Every other character is drawn in fonttype1 on the
                                                                                            ' row. A character that takes one Shift_JIS byte is
                                                                                            ' half-width: 14 pixels and one cell. Anything wider
                                                                                            ' counts as two cells and takes 28 pixels, except
                                                                                            ' "°", which takes 12. Two full-width characters
                                                                                            ' therefore use the same b budget as four half-width
                                                                                            ' ones.
                                                                                            g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                            If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                                a = a + 14
                                                                                                b = b + 1
                                                                                            Else
                                                                                                If Strings.Left(st, 1) = "°" Then
                                                                                                    a = a + 12
                                                                                                Else
                                                                                                    a = a + 28
                                                                                                End If
                                                                                                b = b + 2
                                                                                            End If

                                                                                        End If

                                                                                    End If
                                                                                End If
                                                                            End If

                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Wraps once the cell count reaches twice su or the pen passes 27 pixels per allowed
            ' character. Example su = 30: the line breaks after 60 cells, for instance 30
            ' full-width characters, or once a exceeds 810 pixels, whichever comes first. Groups
            ' handled in one pass are never split, so a long group can run past the limit before
            ' the break.
            If b >= su * 2 Or a > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just placed. If it is 。, ，, , or ｡
                ' it is drawn at the end of the current line. The current character is then
                ' removed and a space appended, so the Remove below deletes the punctuation and
                ' the pass count still matches the string.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then ' 次の行頭が句読点なら　この行の終わりに書く
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                d = a 'aはこの行完了後の幅　不等幅なので単位は5ミリ
                b = 0
                ' The next row starts 40 pixels lower at offset 0. Nothing limits how many rows a
                ' string takes, so long text keeps going down the bitmap.
                yy = yy + c
                a = 0
            End If

            st = st.Remove(0, 1) 'stの先頭を一文字ずつ消して処理している
        Next
        mg.Dispose()
        mimg.Dispose()
        '----------------------------------------------------------------------
    End Sub



    '-----------------------------------------
    '   g3を用いた　text id
    '----------------------------------------
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

        ' su 1行を何に文字にするか　30は　30文字　　1文字15です
        Dim b As Integer ' 行の文字数のカウント　su以上ならカウントを終了し　次の行にします
        Dim a As Integer ' 行の中の幅　次の文字を書くx座標
        Dim c As Integer ' 行の間隔
        Dim d As Integer ' 一行の幅　xx2である
        Dim st1 As String
        Dim st2 As String
        Dim katamari As String
        Dim tatesen1 As Integer
        Dim tatesen2 As Integer
        Dim tatesen3 As Integer
        Dim tatesen4 As Integer
        Dim tatesen5 As Integer
        Dim tatesen6 As Integer
        Dim tatesen7 As Integer

        Dim mimg As Bitmap = New Bitmap(50, 100)
        Dim mg As Graphics = Graphics.FromImage(mimg)

        ' Uses the same walk, wrap rule and marker handling as gyou2, but every glyph goes to g3
        ' on img3 instead of the sheet. Þ and Ý have no branch here, so under binary comparison
        ' they fall through to the default branch and are drawn as ordinary characters. The &
        ' radicand uses fntcc and fnt rather than fonttype3 and fonttype1. Fraction denominators
        ' treat only lowercase letters specially.
        c = 40
        yy = 12 + yy
        a = 0
        b = 0
        For t = 1 To st.Length
            ' With a single character, >= "a" and <= "z" selects only a to z under binary
            ' comparison, so accented and full-width letters fall through to the default branch.
            If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, 1) <= "z") Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)

                If (Strings.Left(st, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                    a = a + 22

                Else
                    a = a + 15
                End If
                b = b + 1


            Else
                If Strings.Left(st, 1) = "$" Then
                    ' Consumes and pads the $ group as in gyou2: the closing "$" must exist, the
                    ' group is drawn italic in fnti, and a moves 32 pixels per character.
                    st = st.Remove(0, 1) + "   "
                    tatesen1 = st.IndexOf("$")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                    katamari = Strings.Left(st, tatesen1)
                    st1 = ""
                    For i = 1 To katamari.Length + 2
                        st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                    Next
                    st = st.Remove(0, tatesen1) + st1
                    g3.DrawString(katamari, fnti, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                    a = a + katamari.Length * 32
                    b = b + katamari.Length

                Else

                    If Strings.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                        a = a + 12
                        b = b + 1
                    Else

                        If Strings.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                            a = a + 12
                            b = b + 1
                        Else


                            If Strings.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                                a = a + 12
                                b = b + 1
                            Else

                                If Strings.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                                    a = a + 12
                                    b = b + 1
                                Else

                                    ' Uses the same opaque 50×200 stretched tile as gyou2; on the
                                    ' 600-pixel-high img3, one tile covers a third of the height.
                                    If Strings.Left(st, 1) = "Í" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                        mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        mg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(mimg, xx + a + 5, yy - 12, 50, 200)
                                        a = a + 11
                                        b = b + 1
                                    Else
                                        If Strings.Left(st, 1) = "Ì" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                            mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            mg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(mimg, xx + a + 3, yy - 12, 50, 200)
                                            a = a + 14 - 5 + 3
                                            b = b + 1
                                        Else


                                            If Strings.Left(st, 1) = "Ú" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                mg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(mimg, xx + a + 5, yy - 12, 50, 200)
                                                a = a + 11
                                                b = b + 1
                                            Else
                                                If Strings.Left(st, 1) = "Ù" Then  ' ( 27文字目より　　括弧に改行のコードを入れ　アスタリスクに改行をトルコードを入れる
                                                    mg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    mg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(mimg, xx + a + 3, yy - 12, 50, 200)
                                                    a = a + 14 - 5 + 3
                                                    b = b + 1
                                                Else

                                                    ' Radicand letters here use the fixed fntcc and
                                                    ' other characters fnt, so the font set chosen in
                                                    ' Form12_Load does not change this group. Widths and
                                                    ' the overbar follow the same numbers as in gyou2.
                                                    If Strings.Left(st, 1) = "&" Then  ' 外積 根号  　　形は　　&3** complex*&
                                                        st = st.Remove(0, 1) + "   "
                                                        tatesen1 = st.IndexOf("&")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                        katamari = Strings.Left(st, tatesen1)
                                                        st1 = ""
                                                        For i = 1 To katamari.Length + 2
                                                            st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                        Next
                                                        st = st.Remove(0, tatesen1) + st1
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                        a = a + 19
                                                        b = b + 1
                                                        st2 = katamari
                                                        For s = 1 To katamari.Length
                                                            If (Strings.Left(st2, 1) >= "a") And (Strings.Left(st2, t) < "{") Then
                                                                g3.DrawString(Strings.Left(st2, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                                                                If (Strings.Left(st2, 1) = "m") Or (Strings.Left(st, 1) = "w") Then
                                                                    a = a + 18

                                                                Else
                                                                    a = a + 18
                                                                End If
                                                                b = b + 1
                                                            Else
                                                                If Strings.Left(st2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                                                                    a = a + 10
                                                                    b = b + 1
                                                                Else
                                                                    If (Strings.Left(st2, 1) >= "'") And (Strings.Left(st2, 1) < ":") Then
                                                                        'ー　　　　　　　　　　　＾　や＿や棒線　（　）など
                                                                        g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                                                                        a = a + 15
                                                                        b = b + 1

                                                                    Else
                                                                        g3.DrawString(Strings.Left(st2, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)

                                                                        a = a + 23
                                                                        b = b + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            st2 = st2.Remove(0, 1)
                                                        Next
                                                        g3.DrawLine(pen1b, xx + a - katamari.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
                                                    Else


                                                        If Strings.Left(st, 1) = "@" Then  '   今までのため
                                                            st = st.Remove(0, 1) + "   "
                                                            tatesen1 = st.IndexOf("@")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                            katamari = Strings.Left(st, tatesen1)
                                                            st1 = ""
                                                            For i = 1 To katamari.Length + 2
                                                                st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                            Next
                                                            st = st.Remove(0, tatesen1) + st1
                                                            g3.DrawString(katamari, fonttype1, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                            a = a + katamari.Length * 16
                                                            b = b + katamari.Length
                                                        Else
                                                            If Strings.Left(st, 1) = "¢" Then  '   今までのため
                                                                st = st.Remove(0, 1) + "   "
                                                                tatesen1 = st.IndexOf("¢")  ' 水平の線　１番目  少し短い線か 長い線かを決める
                                                                katamari = Strings.Left(st, tatesen1)
                                                                st1 = ""
                                                                For i = 1 To katamari.Length + 2
                                                                    st1 = st1 + " "              'katamariの終わりが＊＊＊ときは　初めの＞が残る
                                                                Next
                                                                st = st.Remove(0, tatesen1) + st1
                                                                g3.DrawString(katamari, fonttype1, Brushes.Black, xx + a + 3, yy)   ' 組み合わせの文字　＊＊＊
                                                                If katamari.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                a = a + katamari.Length * 16
                                                                b = b + katamari.Length
                                                            Else
                                                                If Strings.Left(st, 1) = "Æ" Then  ' 上付き文字の　+とーを縦に表すマクロ　上付きdの中でつかえない
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                                                                    a = a + 17
                                                                    b = b + 1
                                                                Else


                                                                    If Strings.Left(st, 1) = "^" Then  '二乗
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                                                                        a = a + 12
                                                                        b = b + 1

                                                                    Else
                                                                        If Strings.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                            a = a + 12
                                                                            b = b + 1
                                                                        Else

                                                                            If Strings.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                                                                                a = a + 12
                                                                                b = b + 1
                                                                            Else

                                                                                ' Fraction parsing, the "0" and "1" short cases and
                                                                                ' the stacked pixel rules match gyou2, and the same
                                                                                ' closing markers are required.
                                                                                If Strings.Left(st, 1) = "#" Then ' 割り算
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    tatesen1 = st.IndexOf("/")  ' 割り算の上の欄　/までで文字列を取り出す
                                                                                    st1 = Strings.Left(st, tatesen1)
                                                                                    st = st.Remove(0, tatesen1 + 1) + "                   　  "
                                                                                    tatesen2 = st.IndexOf("#")  ' 割り算の下の欄　#までで文字列を取り出す
                                                                                    st2 = Strings.Left(st, tatesen2)
                                                                                    st = st.Remove(0, tatesen2) + "                    　 "  ' 文字列を前に移動しstには次の文字列が入っている
                                                                                    a = a + 2
                                                                                    If st1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                                                                                        a = a + 15
                                                                                        b = b + 1
                                                                                    Else
                                                                                        If st2 = "1" Then
                                                                                            g3.DrawString(st1, fonttype1, Brushes.Black, xx + a, yy)
                                                                                            a = a + st1.Length * 15
                                                                                            b = b + st1.ToString.Length
                                                                                        Else

                                                                                            If st1.ToString.Length < st2.ToString.Length Then
                                                                                                tatesen3 = (st2.ToString.Length - st1.ToString.Length) * 7

                                                                                                tatesen1 = xx + a + 5
                                                                                                tatesen4 = 0
                                                                                                tatesen2 = 0
                                                                                                tatesen7 = 0
                                                                                                tatesen6 = 0
                                                                                                tatesen5 = 0
                                                                                                For i2 = 0 To st1.Length - 1
                                                                                                    If st1.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 12)
                                                                                                        tatesen2 = tatesen1 + 15 + 5
                                                                                                        tatesen1 = tatesen1 + 15 + 2
                                                                                                        tatesen4 = 6
                                                                                                        tatesen6 = 2
                                                                                                    Else

                                                                                                        If st1.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 4)
                                                                                                            tatesen1 = tatesen1 + 14

                                                                                                        Else
                                                                                                            If st1.Substring(i2, 1) = "^" Then     ' そら剥きの　^より2上がる 
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tatesen1 + tatesen3 + 4, yy - 12)
                                                                                                                tatesen1 = tatesen1 + 10

                                                                                                            Else
                                                                                                                If st1.Substring(i2, 1) >= "a" And st1.Substring(i2, 1) <= "z" Then
                                                                                                                    g3.DrawString(st1.Substring(i2, 1), fonttype3, Brushes.Black, tatesen1 + tatesen3, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(st1.Substring(i2, 1), fonttype1, Brushes.Black, tatesen1 + tatesen3, yy - 12)
                                                                                                                End If

                                                                                                                tatesen1 = tatesen1 + 14

                                                                                                            End If
                                                                                                        End If
                                                                                                        If tatesen4 = 6 Then
                                                                                                            If st1.Substring(i2, 1) = "+" Or st1.Substring(i2, 1) = "-" Then
                                                                                                                tatesen5 = tatesen1 + 5 - 14   ' 　Æで描かれるー　より1後ろいところがトルコード tatesen7と 比べる

                                                                                                            End If
                                                                                                        End If

                                                                                                    End If

                                                                                                Next
                                                                                                ' Equivalent to gyou2's kongoux form. tatesen2 - 3
                                                                                                ' is the x just after the √ (its left edge plus 17),
                                                                                                ' and the bar covers 15 pixels per character from
                                                                                                ' the √ to the end, less 7.
                                                                                                If st1.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, tatesen2 - 3 + tatesen3, yy - 11, tatesen2 - 3 + tatesen3 + 15 * (st1.Length - st1.IndexOf("√")) - 7, yy - 11)
                                                                                                End If

                                                                                                ' Denominators here branch only on lowercase
                                                                                                ' letters; ^, ß and á are drawn as plain fonttype1
                                                                                                ' characters, and ue is not involved.
                                                                                                For i2 = 0 To st2.Length - 1
                                                                                                    If st2.Substring(i2, 1) >= "a" And st2.Substring(i2, 1) <= "z" Then
                                                                                                        g3.DrawString(st2.Substring(i2, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else


                                                                                                        g3.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * i2, 23 + yy - 12)
                                                                                                    End If

                                                                                                Next
                                                                                                tatesen2 = st2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + tatesen2 + 13, 25 + yy - 12)
                                                                                                a = a + tatesen2 + 7 + 5
                                                                                                b = b + st2.ToString.Length + 1

                                                                                            Else
                                                                                                tatesen3 = (st1.ToString.Length - st2.ToString.Length) * 7
                                                                                                tatesen1 = xx + a + 5
                                                                                                tatesen4 = 0
                                                                                                tatesen2 = 0
                                                                                                tatesen7 = 0
                                                                                                tatesen6 = 0
                                                                                                tatesen5 = 0

                                                                                                For i2 = 0 To st1.Length - 1
                                                                                                    If st1.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, tatesen1, yy - 12)
                                                                                                        tatesen2 = tatesen1 + 15 + 5
                                                                                                        tatesen1 = tatesen1 + 15 + 2
                                                                                                        tatesen4 = 6
                                                                                                        tatesen6 = 2

                                                                                                    Else
                                                                                                        If st1.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, tatesen1, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, tatesen1, yy - 4)

                                                                                                            tatesen1 = tatesen1 + 14
                                                                                                        Else
                                                                                                            If st1.Substring(i2, 1) = "^" Then                  ' そら剥きの　^より2上がる 
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, tatesen1 + 4, yy - 12)
                                                                                                                tatesen1 = tatesen1 + 10
                                                                                                            Else
                                                                                                                If st1.Substring(i2, 1) >= "a" And st1.Substring(i2, 1) <= "z" Then
                                                                                                                    g3.DrawString(st1.Substring(i2, 1), fonttype3, Brushes.Black, tatesen1, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(st1.Substring(i2, 1), fonttype1, Brushes.Black, tatesen1, yy - 12)
                                                                                                                End If
                                                                                                                tatesen1 = tatesen1 + 14

                                                                                                            End If
                                                                                                        End If
                                                                                                        If tatesen4 = 6 Then
                                                                                                            If st1.Substring(i2, 1) = "+" Or st1.Substring(i2, 1) = "-" Then
                                                                                                                tatesen5 = tatesen1 + 5 - 14   ' 　Æで描かれるー　より1後ろいところがトルコード
                                                                                                            End If
                                                                                                        End If

                                                                                                    End If
                                                                                                Next

                                                                                                ' Chooses the root bar's end between tatesen5 and
                                                                                                ' tatesen7 exactly as gyou2 does, so a + or - after
                                                                                                ' the root cuts the bar short.
                                                                                                If tatesen4 = 6 Then
                                                                                                    tatesen7 = tatesen1 + 5
                                                                                                    If tatesen7 > tatesen5 And tatesen5 > 0 Then
                                                                                                        g3.DrawLine(pen1b, tatesen2, yy - 11, tatesen5, yy - 11)  '           これで行きセンの長いところと短いところのあわせができた
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, tatesen2, yy - 11, tatesen7, yy - 11)  '           これで行きセンの長いところと短いところのあわせができた

                                                                                                    End If
                                                                                                End If
                                                                                                For i2 = 0 To st2.Length - 1
                                                                                                    If st2.Substring(i2, 1) >= "a" And st2.Substring(i2, 1) <= "z" Then
                                                                                                        g3.DrawString(st2.Substring(i2, 1), fonttype3, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 12 - 5 + 2)
                                                                                                    Else


                                                                                                        g3.DrawString(st2.Substring(i2, 1), fonttype1, Brushes.Black, xx + a + 5 + tatesen3 + tatesen6 + 15 * i2, 23 + yy - 12)
                                                                                                    End If


                                                                                                Next
                                                                                                tatesen2 = st1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + tatesen2 + 7 + tatesen4, 25 + yy - 12)

                                                                                                a = a + tatesen2 + 7 + 5 + tatesen4 - 5
                                                                                                b = b + st1.ToString.Length + 1

                                                                                            End If

                                                                                        End If
                                                                                    End If


                                                                                Else
                                                                                    g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                                                                                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                                                                                        a = a + 14
                                                                                        b = b + 1
                                                                                    Else
                                                                                        If Strings.Left(st, 1) = "°" Then
                                                                                            a = a + 12
                                                                                        Else
                                                                                            a = a + 28
                                                                                        End If
                                                                                        b = b + 2
                                                                                    End If

                                                                                End If

                                                                            End If
                                                                        End If
                                                                    End If
                                                                End If
                                                            End If
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    End If
                                End If
                            End If
                        End If
                    End If
                End If
            End If
            ' Uses the same wrap rule as gyou2. On the 300-pixel-wide img3, su = 11 already allows
            ' 27*11 = 297 pixels before a line ends.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then ' 次の行頭が句読点なら　この行の終わりに書く
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                d = a 'aはこの行完了後の幅　不等幅なので単位は5ミリ
                b = 0
                yy = yy + c
                a = 0
            End If

            st = st.Remove(0, 1) 'stの先頭を一文字ずつ消して処理している
        Next
        mg.Dispose()
        mimg.Dispose()
        '----------------------------------------------------------------------
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once, when the form opens, in a fixed order. Fonts come first,
    ''' because every gyou2 call reads fonttype1 to 3; Form11's arrays come next, because the
    ''' layouts read them. Then the white fill, the two titles and name boxes, and the layout-1 or
    ''' layout-4 blocks are drawn. PictureBox1 receives the image only at the end.
    ''' </summary>
    Private Sub Form12_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 picks the bold set (fntb, fnttb, fntccb, fntTaitol2); otherwise the regular
        ' set (fnt, fntt, fntcc, fntTaitol1) is used. The roles are the same in both sets: body,
        ' small digits, italic letters, title.
        If Form11.RadioButton1.Checked = True Then
            fonttype1 = fntb

            fonttype2 = fnttb

            fonttype3 = fntccb
            fonttype4 = fntTaitol2

        Else  '   これは　講義全集用　普通
            fonttype1 = fnt

            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        ' Copies indices 0 to 100 of each array; the mondai slots above 100 are not copied.
        For i = 0 To 100
            mondai(i) = Form11.mondai(i)
            moniti(i) = Form11.moniti(i)
            monstkota(i) = Form11.monstkota(i)
            monkotas(i) = Form11.monkotas(i)
        Next

        ' 描画処理
        Dim dd1 As Integer  '  1行目の行番号
        Dim dd2 As Integer  '  2行のyyの差
        Dim st As String
        Dim stg As String
        Dim std As String
        Dim sth As String
        Dim no As Integer
        Dim no2 As Integer
        ' The fill covers the whole sheet so that it shows and prints on white; a newly created
        ' 32-bit ARGB bitmap starts out transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a "小テスト" title with TextBox1's text at x 190; otherwise TextBox2's
        ' text alone is drawn at x 100. RadioButton3 adds the class and name line with its 550×60
        ' box at the top right.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60) '  名前の線 （をつくる
        End If


        ' dd1 = 1040 places the answer copy in the lower part of the 1940-pixel sheet; every
        ' answer-half call adds it to the question-half y. dd2 is how far right of a question's x
        ' its answers start: 350 by default, 400 when moniti(10) is 2 and 300 when it is 3.
        dd1 = 1040
        dd2 = 350
        If moniti(10) = 2 Then dd2 = 400
        If moniti(10) = 3 Then dd2 = 300
        'タイトル

        If Form11.RadioButton40.Checked = True Then
            ' The answer half repeats the title with "解答" appended, and the same optional name
            ' box, shifted down by dd1.
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + dd1)
        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + dd1)
        End If

        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + dd1)
            g.DrawRectangle(pen1b, 740, 30 + dd1, 550, 60) '  名前の線 （をつくる
        End If


        '''   選択問題　　選択問題　　選択問題　　選択問題　　選択問題　　
        If moniti(1) = 1 Then    ' 選択問題

            ' The heading mondai(0) wraps at su = 20, that is 40 cells or 540 pixels. Questions
            ' then pair up per row: odd n goes in the left column at y 75n+75, even n in the right
            ' column at x 650 and y 75n. So 1 and 2 share y 150, 3 and 4 share y 300, and so on
            ' down to 9 at y 750, where question 10 joins it on the right.
            gyou2(0, 90, mondai(0), 20)

            For no = 1 To 9
                If no Mod 2 = 0 Then '  2で割った余りが0なら控え橋の偶数番号なら　　奇数は　else
                    ' StrConv with vbWide turns the number into full-width digits, which gyou2
                    ' counts as two cells and 28 pixels each.
                    gyou2(650, 75 * no, "(" + StrConv(no.ToString, vbWide) + ")  " + mondai(no), 30)
                Else

                    gyou2(0, 75 * no + 75, "(" + StrConv(no.ToString, vbWide) + ")  " + mondai(no), 30)
                End If

            Next
            gyou2(650, 750, "(10)  " + mondai(10), 30)


        End If
        '   解答の 選択問題　　選択問題　　選択問題　　選択問題　　選択問題　　選択問題　
        If moniti(1) = 1 Then    ' 選択問題

            ' The answer copy uses su = 35, so a line holds 70 cells or 945 pixels, instead of 60
            ' and 810 in the question half.
            gyou2(0, 90 + dd1, mondai(0), 20)

            For no = 1 To 9

                If no Mod 2 = 0 Then '  2で割った余りが0なら控え橋の偶数番号なら　　奇数は　else
                    gyou2(650, 75 * no + dd1, "(" + StrConv(no.ToString, vbWide) + ")  " + mondai(no), 35)

                    ' Up to three answers per question, from monstkota(n), monstkota(n+10) and
                    ' monstkota(n+20), go dd2 to the right of the question, at 0, 50 and 100
                    ' pixels below its first row. The right column adds 650 to that x.
                    If monstkota(no) <> "" Then
                        gyou2(dd2 + 650, 75 * no + dd1, "=" + monstkota(no), 35)
                    End If
                    If monstkota(no + 10) <> "" Then
                        gyou2(dd2 + 650, 75 * no + dd1 + 50, "=" + monstkota(no + 10), 35)
                    End If


                    If monstkota(no + 20) <> "" Then
                        gyou2(dd2 + 650, 75 * no + dd1 + 100, "=" + monstkota(no + 20), 35)
                    End If


                Else
                    ' Odd questions use the left column, so their answers start at x dd2 itself,
                    ' 350 by default.
                    gyou2(0, 75 * no + 75 + dd1, "(" + StrConv(no.ToString, vbWide) + ")  " + mondai(no), 35)
                    If monstkota(no) <> "" Then

                        gyou2(dd2 + 0, 75 * no + 75 + dd1, "=" + monstkota(no), 35)
                    End If
                    If monstkota(no + 10) <> "" Then
                        gyou2(dd2 + 0, 75 * no + 75 + dd1 + 50, "=" + monstkota(no + 10), 35)
                    End If
                    If monstkota(no + 20) <> "" Then
                        gyou2(dd2 + 0, 75 * no + 75 + dd1 + 100, "=" + monstkota(no + 20), 35)
                    End If

                End If
            Next
            gyou2(650, 750 + dd1, "(10)  " + mondai(10), 35)
            ' Question 10 reads entries 10, 20 and 30, the same n, n+10, n+20 pattern as the loop.
            If monstkota(10) <> "" Then
                gyou2(dd2 + 650, 750 + dd1, "=" + monstkota(10), 35)
            End If
            If monstkota(20) <> "" Then
                gyou2(dd2 + 650, 750 + dd1 + 50, "=" + monstkota(20), 35)
            End If

            If monstkota(30) <> "" Then
                gyou2(dd2 + 650, 750 + dd1 + 100, "=" + monstkota(30), 35)
            End If

        End If

        Dim dtate As Integer
        ' When moniti(10) is 3, the layout-4 underlines are 30 pixels longer in both halves.
        If moniti(10) = 3 Then dtate = 30 Else dtate = 0

        '''   五択繰り返し問題　2段問題　与党問題　五択繰り返し問題　2段問題　与党問題　五択繰り返し問題　2段問題　与党問題
        If moniti(1) = 4 Then '  繰り返し五択問題

            ' Layout 4 draws questions 1 to 10 in one loop with the same two-column pairing as
            ' layout 1: odd n at y 75n+75 on the left, even n at y 75n at x 650.
            gyou2(0, 90, mondai(0), 20)
            For no = 1 To 10

                stg = ""
                std = ""
                st = ""
                sth = mondai(no)
                ' Each mondai(n) must contain at least two backslashes. The text before the first
                ' becomes stg, the text between the first two becomes std, and the rest becomes
                ' st; for example "AB\C\DE" gives stg "AB", std "C" and st "DE". With fewer
                ' backslashes, IndexOf returns -1 and Substring throws.
                no2 = sth.IndexOf("\")
                stg = sth.Substring(0, no2)
                sth = sth.Substring(no2 + 1)
                no2 = sth.IndexOf("\")
                std = sth.Substring(0, no2)
                st = sth.Substring(no2 + 1)
                If no Mod 2 = 0 Then '  2で割った余りが0なら控え橋の偶数番号なら　　奇数は　else

                    ' Only question 10 gets a half-width label. "(10)" takes 4 × 14 = 56 pixels,
                    ' the same as "(", a full-width digit and ")" at 14 + 28 + 14, so all labels
                    ' end at the same x.
                    If no = 10 Then
                        gyou2(650, 75 * no, "(" + no.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * no, "(" + StrConv(no.ToString, vbWide) + ")", 30)
                    End If


                    gyou2(750, 75 * no + 30, std, 15)
                    gyou2(790, 75 * no, stg, 15)
                    gyou2(790, 75 * no + 30, st, 15)
                    g.DrawLine(pen1b, 750, 75 * no + 72, 930 + dtate, 75 * no + 72)
                Else
                    gyou2(0, 75 * no + 75, "(" + StrConv(no.ToString, vbWide) + ")", 30)
                    gyou2(100, 75 * no + 75 + 30, std, 15)
                    gyou2(140, 75 * no + 75, stg, 15)
                    gyou2(140, 75 * no + 75 + 30, st, 15)

                    g.DrawLine(pen1b, 100, 75 * no + 75 + 72, 280 + dtate, 75 * no + 75 + 72)

                End If

            Next


        End If
        '五択繰り返し問題　2段問題　与党問題　五択繰り返し問題　2段問題　与党問題　五択繰り返し問題　2段問題　与党問題
        dd2 = 0
        ' dd2 was reset to 0 just above, so this block keeps the question block's x positions and
        ' only dd1 moves it down.
        If moniti(1) = 4 Then '  繰り返し五択問題

            gyou2(0, 90 + dd1, mondai(0), 20)

            For no = 1 To 10
                stg = ""
                std = ""
                st = ""
                sth = mondai(no)
                no2 = sth.IndexOf("\")
                stg = sth.Substring(0, no2)
                sth = sth.Substring(no2 + 1)
                no2 = sth.IndexOf("\")
                std = sth.Substring(0, no2)
                st = sth.Substring(no2 + 1)


                If no Mod 2 = 0 Then '  2で割った余りが0なら控え橋の偶数番号なら　　奇数は　else
                    If no = 10 Then
                        gyou2(650, 75 * no + dd1, "(" + no.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * no + dd1, "(" + StrConv(no.ToString, vbWide) + ")", 30)
                    End If

                    gyou2(750 + dd2, 75 * no + 30 + dd1, std, 15)
                    gyou2(750 + dd2 + 40, 75 * no + dd1, stg, 15)
                    gyou2(750 + dd2 + 40, 75 * no + 30 + dd1, st, 15)
                    ' 650 + 100 and 650 + 100 + 180 give the same 750-to-930 line as the question
                    ' half.
                    g.DrawLine(pen1b, 650 + dd2 + 100, 75 * no + 72 + dd1, 650 + dd2 + 100 + 180 + dtate, 75 * no + 72 + dd1)
                    ' The answer adds monkotas(n) under st, 60 pixels below the question's top
                    ' row.
                    gyou2(750 + dd2 + 40, 75 * no + 60 + dd1, monkotas(no), 15)
                Else
                    gyou2(0 + dd2, 75 * no + 75 + dd1, "(" + StrConv(no.ToString, vbWide) + ")", 30)

                    gyou2(100 + dd2, 75 * no + 75 + 30 + dd1, std, 15)

                    gyou2(100 + dd2 + 40, 75 * no + 75 + dd1, stg, 15)
                    gyou2(100 + dd2 + 40, 75 * no + 75 + 30 + dd1, st, 15)

                    g.DrawLine(pen1b, 100 + dd2, 75 * no + 75 + 72 + dd1, 280 + dd2 + dtate, 75 * no + 75 + 72 + dd1)
                    gyou2(140 + dd2, 75 * no + 75 + 60 + dd1, monkotas(no), 15)

                End If

            Next


        End If

        ' Assigned last, so PictureBox1 shows only the finished sheet. pd_PrintPage and
        ' PictureBox1_Click both read the image back from PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Offers to copy the displayed sheet to the clipboard; answering No leaves the clipboard
    ''' unchanged.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        Dim dlgRes As DialogResult
        ' クリップボードにコピーするかどうか問い合わせる

        dlgRes = MessageBox.Show("クリックボードにコピーしますか？", _
            "", _
            MessageBoxButtons.YesNo, _
            MessageBoxIcon.Information)

        If (dlgRes = DialogResult.Yes) Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    ' The second argument, True, keeps the data on the clipboard after the
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
