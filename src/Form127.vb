Imports System.Drawing.Printing

''' <summary>
''' Builds a printable quiz sheet in one bitmap. The questions fill the upper half and the answers
''' with working start 1040 px down. The sheet is shown in PictureBox1 and can be printed or copied
''' to the clipboard.
''' </summary>
Public Class Form127
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img, drawn through g, is the sheet itself. Its 1310x1940 size matches PictureBox1 and the y
    ''' offsets used in Form127_Load.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' g lives as long as the form, and gyou2, gkakko and Form127_Load all paint through it onto
    ''' img. Every call draws onto the same bitmap, so anything drawn later covers earlier ink where
    ''' the two overlap. That includes the opaque white tiles of the bracket markers and of gkakko.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the target of g3, used by gyou23 and kakko.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Each font is built once per form instance. fonttype1 to fonttype4 only point at members of
    ''' this set, so the weight chosen in Form127_Load reaches every drawing call that reads
    ''' fonttype1 to fonttype4. Calls that name fnt, fnti, fntt or fntcc directly keep those fonts
    ''' whichever set is chosen.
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
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every rule, fraction bar, root overline, arc and name box in the code shown
    ''' here. The other pens are set up alongside it.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random()
    ''' <summary>
    ''' Slots 0 to 120 are copied from Form121 in Form127_Load. Slot 0 of mondai is overwritten with
    ''' each section heading.
    ''' </summary>
    Public moniti(120) As Integer
    ''' <summary>
    ''' monkotas holds two kinds of answer. For a vertical problem in slots 1 to 4 it is the answer
    ''' drawn at x + 90, 60 px below the row. For the simultaneous-equation layouts it is a
    ''' "first\second" pair, printed as "first,second".
    ''' </summary>
    Public monkotas(120) As String
    ''' <summary>
    ''' mondai holds problem text in gyou2's marker form. Slots 1 to 4 hold either a plain problem
    ''' or "first\second\third" for the vertical layout. Slot 5 holds one equation or proportion,
    ''' and slot 6 holds "equation1\equation2".
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(120) As String
    ''' <summary>
    ''' monstkota0 to monstkota2 hold the working lines. For slots 1 to 5 each entry is one line of
    ''' text. For slot 6 the layouts split monstkota0 at "\", and cases 7 and 8 also split
    ''' monstkota1 and monstkota2.
    ''' </summary>
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 to fonttype4 are set in Form127_Load from the regular or the bold set. Every
    ''' drawing routine reads them, so they must be set before gyou2, gyou23 or GyouIti runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Returns the Shift_JIS byte count. The drawing routines use it to tell half-width characters
    ''' (1 byte) from full-width ones (2 bytes). For example, "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. sRight("12345",
    ''' 2) gives "45". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' An iLength of 0 passes this test, and Substring then returns an empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. sLeft("12345",
    ''' 2) gives "12". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Substring(0, 0) returns an empty string, so an iLength of 0 gives "". Any iLength at or
        ' past the end returns the string unchanged.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Opens the print dialog and, only after OK there, the page setup dialog, with both bound to
    ''' the same PrintDocument. Printing starts only when both dialogs return OK. Cancelling either
    ''' one ends the click with nothing printed.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' A new PrintDocument is built on every click, so the printer choice and any margin edits
        ' from an earlier click do not carry over. The PrintPage handler is attached to this
        ' instance only.
        Dim pd As New System.Drawing.Printing.PrintDocument
        '印刷ページのイベントハンドラを追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        'プリントダイアログ
        Dim pdg As New PrintDialog
        ' Because the dialog is bound to pd, the printer picked there is written to pd's
        ' PrinterSettings, which Print then uses.
        pdg.Document = pd

        'ページ設定ダイアログ
        Dim psdg As New PageSetupDialog
        ' Once Document is set, psdg.PageSettings refers to pd's default page settings. The
        ' margins written next and any edits made in the page setup dialog therefore reach the
        ' pages pd prints.
        psdg.Document = pd
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches per side. They are set before
        ' the dialogs open, so they appear as the defaults.
        psdg.PageSettings.Margins.Top = 150
        psdg.PageSettings.Margins.Bottom = 150
        psdg.PageSettings.Margins.Right = 150
        psdg.PageSettings.Margins.Left = 150
        'ダイアログを表示する
        If pdg.ShowDialog() = DialogResult.OK Then
            'ダイアログで選択されたプリンタ設定を、
            'PrintDocumentオブジェクトに適用されるようにする
            If psdg.ShowDialog() = DialogResult.OK Then
                '印刷を開始する
                pd.Print()
            End If
        End If

    End Sub
    ''' <summary>
    ''' pd.Print calls this for each page. It fits the whole sheet inside the margin rectangle and
    ''' reports no further page, so every print job is a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' MarginBounds uses hundredths of an inch, the same unit as the margins set in
        ' Button1_Click.
        Dim rect As System.Drawing.Rectangle = e.MarginBounds
        ' The sheet is read back from PictureBox1, which holds img once Form127_Load has assigned
        ' it.
        Dim pimg As Image = PictureBox1.Image
        ' In VB, / between integers returns Double, so nothing is truncated before Min. For a 527
        ' x 869 area, 527 / 1310 ≈ 0.402 and 869 / 1940 ≈ 0.448. The smaller ratio, 0.402, is
        ' chosen so that neither side overflows.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' Only the size changes: the rectangle keeps the margin's top-left corner, so any spare
        ' space falls to the right or the bottom. With a scale of 0.402, the sheet prints at 527 x
        ' 780.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' DrawImage scales the whole sheet to fit MarginBounds, keeping its proportions. On A4
        ' portrait (827x1169) with the default margins, the target is 527x869, a ratio of 0.61
        ' against the sheet's 0.68. The sheet therefore fills the width.
        e.Graphics.DrawImage(PictureBox1.Image, rect)

        '次のページはない
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a "{" on a 30x60 white tile and stretches it to height bai on g3. The -10 and -13
    ''' offsets move the glyph's ink onto (xx, yy).
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' A fresh 30 x 60 tile is made on each call and disposed at the end, so nothing carries
        ' over from one brace to the next.
        Dim p As New Bitmap(30, 60)
        Dim gg = System.Drawing.Graphics.FromImage(p)
        ' A new bitmap starts transparent. Filling it white gives the glyph a solid ground, and
        ' that white also covers whatever lay under the destination rectangle on g3.
        gg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The width stays 30 while the height becomes bai, so the 60 px tile is stretched
        ' vertically only. A bai of 150 makes it 2.5 times taller.
        g3.DrawImage(p, xx - 10, yy - 13, 30, bai)
        ' gg draws onto p, so gg is released first.
        gg.Dispose()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko but draws on the sheet through g. Callers pass 150 so the brace spans two
    ''' equations placed 55 px apart.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' The tile is built and disposed per call, exactly as in kakko.
        Dim p As New Bitmap(30, 60)
        Dim gg = System.Drawing.Graphics.FromImage(p)
        gg.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gg.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The white tile blanks a 30 x bai area starting at (xx - 10, yy - 13), which reaches xx +
        ' 20. Form127_Load draws the two equations, which start at xx + 16, after the brace. Their
        ' first characters therefore sit on top of the tile's right edge instead of being hidden
        ' by it.
        g.DrawImage(p, xx - 10, yy - 13, 30, bai)
        gg.Dispose()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st onto the main sheet through g, starting at (xx, yy). Marker characters in st select
    ''' special layouts: raised or lowered small digits, tall brackets, radicals, fractions and
    ''' arcs. su sets where lines wrap. Each marker that opens a run needs its closing partner later
    ''' in st.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' One 50 x 100 tile serves every bracket and brace marker in this call. Each use refills
        ' it with white before drawing its glyph, so an earlier glyph never shows through.
        Dim p As New Bitmap(50, 100)
        Dim gg = System.Drawing.Graphics.FromImage(p)

        ' hen starts False on every call, so a lowering set by "Þ", "ß" or "á" in one string does
        ' not reach the next string.
        Dim hen As Boolean = False
        ' hen0 is the pen's x offset from xx, in pixels. Every marker adds its own width, and a
        ' wrap sets it back to 0.
        Dim hen0 As Integer
        ' xtuki is the line pitch applied on each wrap.
        Dim xtuki As Integer = 40
        Dim xw As Integer
        ' All drawing is offset 12 px below the given yy. A caller's yy of 90 puts the first line
        ' at 102.
        yy = 12 + yy
        hen0 = 0
        Dim gyy As Integer
        Dim make1, make2 As String

        Dim myjijinx As Integer

        ' hen0x counts width units on the current line. Half-width characters and most markers add
        ' 1, double-byte characters add 2, and runs add their length. The wrap test compares hen0x
        ' against su * 2.
        Dim hen0x As Integer = 0
        ' hen0y receives the pen offset of the line being left at each wrap.
        Dim hen0y As Integer
        ' kub counts the characters from a numerator's √ to the end of that numerator. It sets the
        ' overline length in the shorter-numerator fraction branch.
        Dim kub As Integer
        Dim mojigx As String
        Dim cntx As Integer
        Dim j3 As Integer
        Dim ciout As Integer
        Dim hirue As Integer
        Dim histr As String
        Dim maxhirue As Integer
        ' fbln marks where a numerator's root overline starts in the shorter-numerator branch, and
        ' where it ends in the longer-numerator branch.
        Dim fbln As Integer

        ' The loop count is fixed at the starting length of st, and every pass removes exactly one
        ' character at the bottom. A token that swallows several characters in one pass must
        ' append padding, so st never runs out before the last pass; st.Remove(0, 1) on an empty
        ' string throws ArgumentOutOfRangeException. The padding is drawn as trailing spaces, and
        ' those spaces still count toward line wrapping.
        For i As Integer = 1 To st.Length

            ' "Þ" and "Ý" draw nothing and advance nothing. They only set hen, which lowers
            ' denominator text by 4 px.
            If Strings.Left(st, 1) = "Þ" Then
                '位取り表示の始まり
                hen = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                '位取り表示の終わり
                hen = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Lowercase letters use fonttype3 (Times italic), 4 px above the baseline. "m" and
                ' "w" advance 22 px and the other letters 15; GyouIti uses the same widths.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + hen0, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    hen0 += 22
                Else
                    hen0 += 15
                End If

                hen0x += 1
            ElseIf Strings.Left(st, 1) = "$" Then '上に2　ｎ をてーぶる
                ' The marker is cut and three spaces are added. After the next Remove, st starts
                ' at the closing "$", which the Remove at the bottom of the loop drops. Net change
                ' in length: minus 1, plus 3, minus j3, plus j3 + 2, minus 1, which leaves st 3
                ' characters longer.
                st = st.Remove(0, 1) & "   "
                ' A closing "$" must follow. With none, IndexOf gives -1 and Strings.Left(st, -1)
                ' throws ArgumentException. The same rule holds for "&", "@", "¢" and "#" below.
                j3 = st.IndexOf("$")
                ' A worked case: for st "$n$+1", the first Remove gives "n$+1   ", so j3 = 1 and
                ' mojigx = "n". make2 is three spaces, so the next Remove leaves "$+1" followed by
                ' six spaces. The Remove at the bottom of the loop then drops the "$".
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' The run is drawn in fnti, which the RadioButton1 font choice does not change.
                g.DrawString(mojigx, fnti, Brushes.Black, xx + hen0 + 3, yy)
                ' Each character of a "$" run advances 32 px, twice the 16 px of an "@" run. It
                ' counts one unit toward the wrap limit, so "$n$" moves the pen 32 px and adds 1
                ' to hen0x.
                hen0 += mojigx.Length * 32
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '2　上
                ' Small raised digits use fonttype2, 12 px above the baseline. "~" and "¡" place
                ' small digits on the baseline. Every one of these advances 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3　上 分数に使う
                g.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "~" Then '3 下
                g.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4 下
                g.DrawString("4", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "Í" Then '( の表示　上
                ' The shared tile still holds the previous bracket glyph, so it is refilled white
                ' before each new glyph is drawn.
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' Opening glyphs are drawn 7 px left of the tile edge and closing glyphs 4 px
                ' left. Together with the destination shifts (+5 for opening, +3 for closing),
                ' these offsets decide where the stretched bracket lands relative to the pen.
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The glyph is rendered on a 50x100 tile and stretched to 50x200, which doubles
                ' its height so it can span a stacked fraction. The tile is opaque white, so it
                ' blanks a 50x200 area from yy - 12 downward and to the right of the pen. Anything
                ' drawn there earlier is covered, and that includes text from other gyou2 calls.
                g.DrawImage(p, xx + hen0 + 5, yy - 12, 50, 200)
                ' The pen moves only 11 px, although the stretched tile is 50 px wide. The text
                ' that follows is therefore drawn on top of the tile's white right-hand part,
                ' which keeps that text visible.
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ') の表示　上
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(p, xx + hen0 + 3, yy - 12, 50, 200)
                ' The closing bracket advances 14 - 5 + 3 = 12 px, one more than the 11 px of the
                ' opening bracket. GyouIti must keep the same numbers.
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{ の表示　上
                ' Braces reuse the bracket scheme: the same tile, the same 50 x 200 stretch and
                ' the same advances, 11 px for "Ú" and 12 px for "Ù".
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(p, xx + hen0 + 5, yy - 12, 50, 200)
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}の表示　上
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(p, xx + hen0 + 3, yy - 12, 50, 200)
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "&" Then '√  上に2 横にn つき

                ' This uses the same padding scheme as "$": net growth of three characters, and a
                ' closing "&" is required.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("&")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' The radical sign always uses fnt, so it stays regular even when Form121 selects
                ' bold fonts.
                g.DrawString("√", fnt, Brushes.Black, xx + hen0 + 3, yy)
                ' The radical sign alone advances 19 px and counts one unit before its contents
                ' are laid out.
                hen0 += 19
                hen0x += 1

                ' Each pass reads the first character of histr, so pp only counts the passes.
                ' Inside a root, letters take 18 px. "^" becomes a small 2 in fntt that takes 10
                ' px. Characters that compare between "'" and ":", which include the digits, take
                ' 15 px, and everything else takes 23 px.
                histr = mojigx
                For pp As Integer = 1 To mojigx.Length

                    If Strings.Left(histr, 1) >= "a" And Strings.Left(histr, i) < "{" Then
                        g.DrawString(Strings.Left(histr, 1), fonttype3, Brushes.Black, xx + hen0, yy - 6 + 3)
                        If Strings.Left(histr, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            hen0 += 18
                        Else
                            hen0 += 18
                        End If

                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) = "^" Then '上に2をてーぶる
                        ' The small 2 uses fntt, from the regular set, even when the bold set is
                        ' chosen.
                        g.DrawString("2", fntt, Brushes.Black, xx + hen0, yy)
                        hen0 += 10
                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) >= "'" And Strings.Left(histr, 1) < ":" Then '上に2

                        ' These widths inside a root (18, 10, 15 and 23) differ from the widths
                        ' outside a root (15 or 22, 12, 14 and 28). GyouIti repeats both sets, so
                        ' they must be changed together.
                        g.DrawString(Strings.Left(histr, 1), fonttype1, Brushes.Black, xx + hen0, yy - 6 + 7)
                        hen0 += 15
                        hen0x += 1

                    Else
                        g.DrawString(Strings.Left(histr, 1), fonttype1, Brushes.Black, xx + hen0, yy - 6 + 7)
                        hen0 += 23
                        hen0x += 1

                    End If
                    ' Dropping the first character here moves the next pass on to the following
                    ' character of the run.
                    histr = histr.Remove(0, 1)
                Next
                ' The overline runs at yy + 1, from hen0 - len * 16 + 10 to hen0 + 5. With pen H
                ' before a one-digit root, the √ takes 19 px and the digit 15, so the line spans H
                ' + 28 to H + 39.
                g.DrawLine(pen1b, xx + hen0 - mojigx.Length * 16 + 10, yy + 1, xx + hen0 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then '上のn だけ []中はてーぶるにある

                st = st.Remove(0, 1) & "   "
                ' A closing "@" must follow, or Strings.Left gets -1 and throws. The padding rule
                ' is the same as for "$".
                j3 = st.IndexOf("@")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' An "@" run is drawn as one string in fonttype1 and reserves 16 px per character.
                g.DrawString(mojigx, fonttype1, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "¢" Then '上のn だけ 30度変わる []中はてーぶるにある

                st = st.Remove(0, 1) & "   "
                ' A closing "¢" is required. The run is padded the same way as "$" and "@", so st
                ' gains three characters overall.
                j3 = st.IndexOf("¢")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                g.DrawString(mojigx, fonttype1, Brushes.Black, xx + hen0 + 3, yy)
                ' The arc is 24 px wide for two-character runs and 36 px otherwise. GDI+ measures
                ' angles clockwise from the positive x axis, so a start of 185° and a sweep of
                ' 170° trace the upper half of a 10 px tall ellipse just above the text.
                If mojigx.Length = 2 Then
                    g.DrawArc(pen1b, xx + hen0 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + hen0 + 8, yy - 2, 36, 10, 185, 170)
                End If

                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then '+一　こういう書き方をする
                ' "±" is built by stacking "+" 2 px up and "-" 8 px down in the same cell, which
                ' advances 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + hen0 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + hen0 + 3, yy + 8)

                hen0 += 17
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "^" Then '上に2　分数の中で使う
                ' At top level, "^" draws a small 2 on the baseline at yy, unlike "Ò", which
                ' raises it 12 px. Both advance 12 px.
                g.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '上に2　分数の中で使う 上げない 2
                g.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '上に3　分数の中で使う 上げない 2
                g.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "#" Then '$の中の字が２あるとき　ネストができない
                ' This parses "#numerator/denominator#". A "/" and then a closing "#" must follow,
                ' or Strings.Left gets -1 and throws. The long space padding after each cut keeps
                ' st from emptying before the loop ends.
                st = st.Remove(0, 1) & "  "
                j3 = st.IndexOf("/")
                ' A worked case: for "#1/12#+x", the first cut leaves "1/12#+x  ", so j3 = 1 and
                ' make1 = "1". After the next Remove and the padding, st starts "12#+x", so j3 = 2
                ' and make2 = "12". The last cut leaves st starting at the closing "#", which the
                ' Remove at the bottom of the loop drops.
                make1 = Strings.Left(st, j3)
                st = st.Remove(0, j3 + 1) & "                   　  "
                j3 = st.IndexOf("#")
                make2 = Strings.Left(st, j3)
                st = st.Remove(0, j3) & "                    　 "
                ' Every fraction, including the "0" and "/1" shortcuts, starts 2 px right of the
                ' pen.
                hen0 += 2

                ' These checks run in this order, so "#0/1#" prints a lone 0. With a denominator
                ' of "1", the numerator is written inline at 15 px per character.
                If make1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + hen0, yy)
                    hen0 += 15
                    hen0x += 1
                ElseIf make2 = "1" Then
                    ' With a denominator of "1", the numerator is drawn in a single DrawString
                    ' call, so any marker characters inside it are printed as they stand.
                    g.DrawString(make1, fonttype1, Brushes.Black, xx + hen0, yy)
                    hen0 += make1.Length * 15
                    hen0x += make1.ToString.Length
                Else

                    ' When the numerator is shorter, it is shifted right by xw, which is half a 14
                    ' px cell for each extra denominator character. For "#1/12#", xw = 7. The bar
                    ' then uses xw = 2 * 13 + 5 = 31, runs from +5 to +44, and the pen advances 31
                    ' + 12 = 43.
                    If make1.ToString.Length < make2.ToString.Length Then

                        xw = (make2.ToString.Length - make1.ToString.Length) * 7

                        ' myjijinx is an absolute x, not an offset from xx. It starts 5 px inside
                        ' the fraction and moves per numerator character.
                        myjijinx = xx + hen0 + 5
                        ' These locals live across passes of the outer loop. Without this reset, a
                        ' root flag, maxhirue or fbln left over from an earlier fraction in the
                        ' same string would move this fraction's overline.
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0

                        ' The numerator row is drawn 12 px above yy, the bar at yy + 13 and the
                        ' denominator row at yy + 11. All numerator characters are also shifted
                        ' right by xw.
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                'ルート
                                g.DrawString("√", fonttype1, Brushes.Black, myjijinx + xw, yy - 12)
                                ' gyy records the point 3 px past the pen after the radical. In
                                ' this branch the overline starts at fbln instead.
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                ' hirue = 6 flags that a root appeared, which lets the sign check
                                ' below track maxhirue. cntx is set as well, but this branch
                                ' places its denominator without it.
                                hirue = 6
                                cntx = 2

                                ' fbln is the pen position just after the radical, so the overline
                                ' begins where the root's contents begin.
                                fbln = myjijinx
                                ' kub counts the characters from the √ to the end of the
                                ' numerator. The overline length is 15 * kub - 7, so "2√3" gives
                                ' kub = 2 and a 23 px line.
                                kub = make1.Length - make1.IndexOf("√")
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする
                                ' "Æ" in a numerator stacks "+" at yy - 14 and "-" at yy - 4 in
                                ' one 14 px cell.
                                g.DrawString("+", fonttype1, Brushes.Black, myjijinx + xw, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, myjijinx + xw, yy - 4)

                                myjijinx += 14

                            ElseIf make1.Substring(cout, 1) = "^" Then
                                ' "^" draws a small 2 at the numerator height, 4 px right of the
                                ' pen, and advances only 10 px.
                                g.DrawString("2", fonttype2, Brushes.Black, myjijinx + xw + 4, yy - 12)
                                myjijinx += 10
                            Else
                                If make1.Substring(cout, 1) >= "a" And make1.Substring(cout, 1) <= "z" Then
                                    ' Letters use fonttype3 and sit 3 px higher than other
                                    ' numerator characters (yy - 15 against yy - 12).
                                    g.DrawString(make1.Substring(cout, 1), fonttype3, Brushes.Black, myjijinx + xw, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(make1.Substring(cout, 1), fonttype1, Brushes.Black, myjijinx + xw, yy - 12)
                                End If

                                myjijinx += 14
                            End If

                            ' After a √ (hirue = 6), each later "+" or "-" moves maxhirue to 5 px
                            ' into that sign's cell. The overline can then stop at the sign
                            ' instead of running to the end of the numerator.
                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        ' A worked case: for the numerator "√3+1" starting at S,
                                        ' the √ moves the pen to S + 17, "3" to S + 31 and "+" to
                                        ' S + 45. That gives maxhirue = S + 45 + 5 - 14 = S + 36.
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next

                        ' The overline is drawn whenever the numerator has a √, first character
                        ' included. It starts at fbln, just after the radical.
                        If make1.IndexOf("√") >= 0 Then
                            ' A worked case: for "2√3", fbln = S + 14 + 17 = S + 31 and kub = 2.
                            ' With no sign after the root, the line runs from S + 31 + xw to S +
                            ' 54 + xw, which is 23 px long.
                            g.DrawLine(pen1b, fbln + xw, yy - 11, If(maxhirue > 0, maxhirue + xw, fbln + xw + (15 * kub) - 7), yy - 11)
                        End If

                        ' Denominator characters sit on a fixed 15 px grid from x + 5 whatever
                        ' their real width, with letters 3 px higher than digits.
                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) >= "a" And make2.Substring(cout, 1) <= "z" Then
                                g.DrawString(make2.Substring(cout, 1), fonttype3, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 12 - 5 + 2)
                            ElseIf make2.Substring(cout, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 12 + 2)
                            ElseIf make2.Substring(cout, 1) = "ß" Then '上に2 √2+√3
                                ' "ß" draws a radical at yy + 15, 4 px lower than plain
                                ' denominator text.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 8)
                                ' hen set here stays True for the rest of this call, until a "Ý"
                                ' arrives. Every later denominator character in the same string,
                                ' in any fraction, therefore sits 4 px lower (yy - 8 instead of yy
                                ' - 12).
                                hen = True
                                ' The short overline runs 10 px, starting 25 px past the radical's
                                ' cell, at yy + 16. It is meant to cover the one character that
                                ' follows.
                                g.DrawLine(pen1b, xx + hen0 + 15 + 15 * (cout + 1), 25 + yy - 9, xx + hen0 + 15 + 15 * (cout + 1) + 10, 25 + yy - 9)
                            ElseIf make2.Substring(cout, 1) = "á" Then '上に2 π+1にするには面倒　小文字にはおけないから
                                g.DrawString("√", fonttype1, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 8)
                                hen = True
                                ' "á" uses the same radical but a 25 px overline, so it covers a
                                ' wider term after the root.
                                g.DrawLine(pen1b, xx + hen0 + 15 + 15 * (cout + 1), 25 + yy - 9, xx + hen0 + 15 + 15 * (cout + 1) + 25, 25 + yy - 9)
                            Else
                                'z≦1より1≦z≦3
                                If hen = False Then
                                    ' Plain denominator characters are drawn at yy + 11, or at yy
                                    ' + 15 once hen is set by "Þ", "ß" or "á".
                                    g.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 12)
                                Else
                                    g.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' From here on, xw is the bar width, no longer the centering shift.
                        xw = (make2.ToString.Length * 13) + 5
                        ' A worked case: for "#1/12#", xw becomes 2 * 13 + 5 = 31. The bar runs
                        ' from x + 5 to x + 44, measured from the pen.
                        g.DrawLine(pen1b, xx + hen0 + 5, 25 + yy - 12, xx + hen0 + xw + 13, 25 + yy - 12)
                        hen0 += xw + 7 + 5
                        ' A fraction counts the denominator's length plus one toward the wrap
                        ' limit, so "#1/12#" adds 3 units.
                        hen0x += make2.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long as the denominator, the
                        ' denominator moves right by xw + cntx. cntx is 2 when the numerator holds
                        ' a √, to clear the radical sign.
                        xw = (make1.ToString.Length - make2.ToString.Length) * 7

                        ' The same reset is needed here for the same reason: these locals carry
                        ' over between fractions in one string.
                        myjijinx = xx + hen0 + 5
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0
                        ' In this branch the numerator starts unshifted at x + 5, and the
                        ' denominator is moved right instead.
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                'ルート
                                g.DrawString("√", fonttype1, Brushes.Black, myjijinx, yy - 12)
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                hirue = 6
                                cntx = 2
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする
                                g.DrawString("+", fonttype1, Brushes.Black, myjijinx, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, myjijinx, yy - 4)

                                myjijinx += 14
                            ElseIf make1.Substring(cout, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, myjijinx + 4, yy - 12)
                                myjijinx += 10
                            Else
                                If make1.Substring(cout, 1) >= "a" And make1.Substring(cout, 1) <= "z" Then
                                    ' Letters here sit 5 px above other numerator characters, at
                                    ' yy - 17, which is 2 px higher than in the shorter-numerator
                                    ' branch.
                                    g.DrawString(make1.Substring(cout, 1), fonttype3, Brushes.Black, myjijinx, yy - 12 - 5)
                                Else
                                    g.DrawString(make1.Substring(cout, 1), fonttype1, Brushes.Black, myjijinx, yy - 12)
                                End If

                                myjijinx += 14
                            End If

                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next

                        Select Case hirue
                            Case 6
                                'ルート
                                fbln = myjijinx + 5
                                ' The vinculum ends at maxhirue when a sign followed the √ and
                                ' maxhirue lies left of fbln. Otherwise it runs to fbln, 5 px past
                                ' the last numerator character.
                                If fbln > maxhirue And maxhirue > 0 Then
                                    ' For the numerator "√3+1", maxhirue = S + 36 and fbln = S +
                                    ' 64. The line therefore stops at S + 36, over the "3",
                                    ' instead of running across "+1".
                                    g.DrawLine(pen1b, gyy, yy - 11, maxhirue, yy - 11)
                                Else
                                    g.DrawLine(pen1b, gyy, yy - 11, fbln, yy - 11)
                                End If
                        End Select

                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) >= "a" And make2.Substring(cout, 1) <= "z" Then
                                ' Each denominator character sits at x + 5 + xw + cntx + 15 * its
                                ' index. For "#12/5#", the "5" lands at x + 12.
                                g.DrawString(make2.Substring(cout, 1), fonttype3, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 12 - 5 + 2)
                            ElseIf make2.Substring(cout, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 12 + 2)
                            ElseIf make2.Substring(cout, 1) = "ß" Then '上に2 √2+√3
                                g.DrawString("√", fonttype1, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 8)
                                hen = True
                                g.DrawLine(pen1b, xx + hen0 + 15 + xw + cntx + 15 * (cout + 1), 25 + yy - 9, xx + hen0 + 15 + xw + cntx + (15 * (cout + 1)) + 10, 25 + yy - 9)
                            ElseIf make2.Substring(cout, 1) = "á" Then '上に2 π+1にするには面倒　小文字にはおけないから
                                g.DrawString("√", fonttype1, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 8)
                                hen = True
                                g.DrawLine(pen1b, xx + hen0 + 15 + xw + cntx + 15 * (cout + 1), 25 + yy - 9, xx + hen0 + 15 + xw + cntx + (15 * (cout + 1)) + 25, 25 + yy - 9)
                            Else
                                If hen = False Then
                                    g.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 12)
                                Else
                                    g.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar is 14 px per numerator character plus 5, lengthened by hirue (6)
                        ' when a root is present. For "#12/5#", the denominator shift is (2 - 1) *
                        ' 7 = 7 and the bar is 2 * 14 + 5 = 33. The line goes from +5 to +40, and
                        ' the pen advances 33 + 7 + 5 + 0 - 5 = 40.
                        xw = (make1.ToString.Length * 14) + 5
                        ' A worked case: for "#√2/3#", make1 has 2 characters, so xw = 33 and
                        ' hirue = 6. The bar runs from x + 5 to x + 46, and the pen advances 33 +
                        ' 7 + 5 + 6 - 5 = 46.
                        g.DrawLine(pen1b, xx + hen0 + 5, 25 + yy - 12, xx + hen0 + xw + 7 + hirue, 25 + yy - 12)
                        hen0 += xw + 7 + 5 + hirue - 5
                        ' The fraction counts the numerator's length plus one toward the wrap
                        ' limit.
                        hen0x += make1.ToString.Length + 1
                    End If

                End If
            Else
                ' A half-width character (one Shift_JIS byte) takes 14 px and 1 unit. A
                ' double-byte character takes 28 px and 2 units. "°" is double-byte in Shift_JIS
                ' but advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + hen0, yy)
                ' A single character's string length is 1, so this test is true exactly when
                ' Shift_JIS encodes it in one byte. Half-width katakana, including "｡", therefore
                ' take the 14 px path.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    hen0 += 14
                    hen0x += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        hen0 += 12
                    Else
                        hen0 += 28
                    End If
                    hen0x += 2
                End If
            End If

            ' A line breaks when the half-width unit count reaches su * 2 or the pixel offset
            ' passes 27 * su. With su = 30 that is 60 units or 810 px, whichever comes first.
            ' Full-width characters count 2 units, so su is about the number of full-width
            ' characters per line.
            If hen0x >= su * 2 Or hen0 > 27 * su Then

                ' If the next character is a comma or full stop, it is drawn at the end of the
                ' current line and skipped, so no line starts with punctuation. Two characters are
                ' consumed in this pass, so a space is appended to keep st long enough for the
                ' fixed loop count.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation goes at the current pen position, right after the last
                    ' character, before the pen moves to the next line.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + hen0, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hen0y = hen0
                hen0x = 0
                ' Each wrapped line sits 40 px lower, and the pen returns to xx.
                yy = yy + xtuki
                hen0 = 0
            End If
            ' Exactly one character leaves st per pass here, which matches the fixed loop count.
            ' Markers that used up more characters have already padded st to make up for it.
            st = st.Remove(0, 1)
        Next

        ' The tile and its Graphics are released together once the string is fully drawn.
        gg.Dispose()
        p.Dispose()
    End Sub

    ''' <summary>
    ''' Uses the same marker grammar as gyou2 but draws mostly through g3 onto the 300x600 img3.
    ''' Denominators here have no "ß" or "á" handling, and there are no "Þ"/"Ý" toggles. Wrapping
    ''' and padding follow the same rules as gyou2.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        ' The tile plays the same role as in gyou2, but it is stamped onto g3.
        Dim p As New Bitmap(50, 100)
        Dim gg = System.Drawing.Graphics.FromImage(p)

        ' Wrapped lines step down 40 px, as in gyou2.
        Dim xtuki As Integer = 40
        Dim xw As Integer
        Dim hen0 As Integer
        ' The 12 px offset matches gyou2, so the same marker strings land at matching offsets on
        ' img3.
        yy = 12 + yy
        hen0 = 0
        Dim gyy As Integer
        Dim make1, make2 As String

        Dim myjijinx As Integer

        Dim hen0x As Integer = 0
        Dim hen0y As Integer
        Dim mojigx As String
        Dim cntx As Integer
        Dim j3 As Integer
        Dim ciout As Integer
        Dim hirue As Integer
        Dim histr As String
        Dim maxhirue As Integer
        Dim fbln As Integer

        For i As Integer = 1 To st.Length

            ' This test compares both sides against the first character only, accepting "a" to "z"
            ' inclusive.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + hen0, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    hen0 += 22
                Else
                    hen0 += 15
                End If

                hen0x += 1
            ElseIf Strings.Left(st, 1) = "$" Then '上に2　ｎ をてーぶる
                ' This uses the same padding as gyou2: net three characters longer, and a closing
                ' "$" is required.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("$")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' The run uses fnti, so the font choice does not change it, as in gyou2.
                g3.DrawString(mojigx, fnti, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += mojigx.Length * 32
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '2　上
                ' Raised and baseline small digits use fonttype2 and advance 12 px, as in gyou2.
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3　上
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "~" Then '3 下
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4 下
                g3.DrawString("4", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1


            ElseIf Strings.Left(st, 1) = "Í" Then '( の表示　上

                ' Brackets use the same tile, the same 50 x 200 stretch and the same advances as
                ' gyou2, drawn onto g3.
                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(p, xx + hen0 + 5, yy - 12, 50, 200)
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ') の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(p, xx + hen0 + 3, yy - 12, 50, 200)
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{ の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(p, xx + hen0 + 5, yy - 12, 50, 200)
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(p, xx + hen0 + 3, yy - 12, 50, 200)
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "&" Then '√  上に2 横にn つき

                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("&")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' Inside a root here, letters use fntcc and other characters use fnt. Unlike
                ' gyou2, the bold choice therefore never reaches a root's contents on img3.
                g3.DrawString("√", fnt, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 19
                hen0x += 1

                histr = mojigx
                For pp As Integer = 1 To mojigx.Length
                    If Strings.Left(histr, 1) >= "a" And Strings.Left(histr, i) < "{" Then
                        ' Root letters advance 18 px and sit at yy - 3, as in gyou2.
                        g3.DrawString(Strings.Left(histr, 1), fntcc, Brushes.Black, xx + hen0, yy - 6 + 3)
                        If Strings.Left(histr, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            hen0 += 18
                        Else
                            hen0 += 18
                        End If

                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) = "^" Then '上に2をてーぶる
                        g3.DrawString("2", fntt, Brushes.Black, xx + hen0, yy)
                        hen0 += 10
                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) >= "'" And Strings.Left(histr, 1) < ":" Then '上に2

                        g3.DrawString(Strings.Left(histr, 1), fnt, Brushes.Black, xx + hen0, yy - 6 + 7)
                        hen0 += 15
                        hen0x += 1

                    Else
                        g3.DrawString(Strings.Left(histr, 1), fnt, Brushes.Black, xx + hen0, yy - 6 + 7)
                        hen0 += 23
                        hen0x += 1

                    End If
                    histr = histr.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + hen0 - mojigx.Length * 16 + 10, yy + 1, xx + hen0 + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then '上のn だけ []中はてーぶるにある

                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("@")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' An "@" run is one string in fonttype1, with 16 px reserved per character.
                g3.DrawString(mojigx, fonttype1, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "¢" Then '上のn だけ 30度変わる []中はてーぶるにある

                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("¢")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' The arc follows the same 24 px or 36 px rule as in gyou2.
                g3.DrawString(mojigx, fonttype1, Brushes.Black, xx + hen0 + 3, yy)
                If mojigx.Length = 2 Then
                    g3.DrawArc(pen1b, xx + hen0 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + hen0 + 8, yy - 2, 36, 10, 185, 170)
                End If

                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then '+一　こういう書き方をする
                ' "±" is stacked from "+" and "-" in a 17 px cell, as in gyou2.
                g3.DrawString("+", fonttype1, Brushes.Black, xx + hen0 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + hen0 + 3, yy + 8)

                hen0 += 17
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "^" Then '上に2　分数の中で使う
                ' "^" puts a small 2 on the baseline and advances 12 px.
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '上に2　分数の中で使う 上げない 2
                g3.DrawString("2", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '上に3　分数の中で使う 上げない 2
                g3.DrawString("3", fonttype2, Brushes.Black, xx + hen0 + 3, yy - 12)
                hen0 += 12
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "#" Then '$の中の字が２あるとき　ネストができない
                ' A "/" and a closing "#" are required. The space padding keeps the fixed loop
                ' count from running past the end of st.
                st = st.Remove(0, 1) & "  "
                j3 = st.IndexOf("/")
                make1 = Strings.Left(st, j3)
                st = st.Remove(0, j3 + 1) & "                   　  "
                j3 = st.IndexOf("#")
                make2 = Strings.Left(st, j3)
                st = st.Remove(0, j3) & "                    　 "
                ' Every fraction starts 2 px right of the pen, as in gyou2.
                hen0 += 2

                ' The shortcuts are checked in the same order as in gyou2: a lone "0" first, then
                ' a denominator of "1".
                If make1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + hen0, yy)
                    hen0 += 15 '幅
                    hen0x += 1
                ElseIf make2 = "1" Then
                    g3.DrawString(make1, fonttype1, Brushes.Black, xx + hen0, yy)
                    hen0 += make1.Length * 15
                    hen0x += make1.ToString.Length
                Else
                    If make1.ToString.Length < make2.ToString.Length Then
                        ' A shorter numerator is shifted right by 7 px per extra denominator
                        ' character, as in gyou2.
                        xw = (make2.ToString.Length - make1.ToString.Length) * 7

                        myjijinx = xx + hen0 + 5
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0

                        ' The numerator walk matches gyou2's, except that kub and fbln are not
                        ' recorded.
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                'ルート
                                g3.DrawString("√", fonttype1, Brushes.Black, myjijinx + xw, yy - 12)
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                hirue = 6
                                cntx = 2
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする
                                g3.DrawString("+", fonttype1, Brushes.Black, myjijinx + xw, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, myjijinx + xw, yy - 4)

                                myjijinx += 14

                            ElseIf make1.Substring(cout, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, myjijinx + xw + 4, yy - 12)
                                myjijinx += 10
                            Else
                                If make1.Substring(cout, 1) >= "a" And make1.Substring(cout, 1) <= "z" Then
                                    g3.DrawString(make1.Substring(cout, 1), fonttype3, Brushes.Black, myjijinx + xw, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(make1.Substring(cout, 1), fonttype1, Brushes.Black, myjijinx + xw, yy - 12)
                                End If

                                myjijinx += 14
                            End If

                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next
                        ' The overline is drawn only when hirue shows a root. It runs from gyy +
                        ' xw to maxhirue + xw when a sign followed the root. Otherwise it ends 5
                        ' px past the last numerator character, plus xw. For "√2" over a longer
                        ' denominator, it runs from S + 20 + xw to S + 36 + xw.
                        If hirue = 6 Then g3.DrawLine(pen1b, gyy + xw, yy - 11, If(maxhirue > 0, maxhirue, myjijinx + 5) + xw, yy - 11)

                        ' Denominators here tell only letters from everything else. "^", "ß" and
                        ' "á" are drawn as ordinary text.
                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) >= "a" And make2.Substring(cout, 1) <= "z" Then
                                g3.DrawString(make2.Substring(cout, 1), fonttype3, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + (15 * cout), 23 + yy - 12)
                            End If
                        Next
                        ' The bar width rule matches gyou2: 13 px per denominator character plus
                        ' 5.
                        xw = (make2.ToString.Length * 13) + 5
                        g3.DrawLine(pen1b, xx + hen0 + 5, 25 + yy - 12, xx + hen0 + xw + 13, 25 + yy - 12)
                        hen0 += xw + 7 + 5
                        hen0x += make2.ToString.Length + 1
                    Else
                        ' With a numerator at least as long as the denominator, the denominator is
                        ' shifted by xw + cntx, as in gyou2.
                        xw = (make1.ToString.Length - make2.ToString.Length) * 7

                        myjijinx = xx + hen0 + 5
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                'ルート
                                g3.DrawString("√", fonttype1, Brushes.Black, myjijinx, yy - 12)
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                hirue = 6
                                cntx = 2
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする
                                g3.DrawString("+", fonttype1, Brushes.Black, myjijinx, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, myjijinx, yy - 4)

                                myjijinx += 14
                            ElseIf make1.Substring(cout, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, myjijinx + 4, yy - 12)
                                myjijinx += 10
                            Else
                                If make1.Substring(cout, 1) >= "a" And make1.Substring(cout, 1) <= "z" Then
                                    g3.DrawString(make1.Substring(cout, 1), fonttype3, Brushes.Black, myjijinx, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(make1.Substring(cout, 1), fonttype1, Brushes.Black, myjijinx, yy - 12)
                                End If

                                myjijinx += 14
                            End If

                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next

                        ' The overline uses the same maxhirue and fbln rule as gyou2's matching
                        ' branch.
                        Select Case hirue
                            Case 6
                                'ルート
                                fbln = myjijinx + 5
                                If fbln > maxhirue And maxhirue > 0 Then
                                    g3.DrawLine(pen1b, gyy, yy - 11, maxhirue, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, gyy, yy - 11, fbln, yy - 11)
                                End If
                        End Select

                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) >= "a" And make2.Substring(cout, 1) <= "z" Then
                                g3.DrawString(make2.Substring(cout, 1), fonttype3, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(make2.Substring(cout, 1), fonttype1, Brushes.Black, xx + hen0 + 5 + xw + cntx + (15 * cout), 23 + yy - 12)
                            End If
                        Next
                        ' The bar and advance formulas match gyou2, so "#12/5#" again advances 40
                        ' px.
                        xw = (make1.ToString.Length * 14) + 5
                        g3.DrawLine(pen1b, xx + hen0 + 5, 25 + yy - 12, xx + hen0 + xw + 7 + hirue, 25 + yy - 12)
                        hen0 += xw + 7 + 5 + hirue - 5
                        hen0x += make1.ToString.Length + 1
                    End If

                End If
            Else
                ' The default width rule matches gyou2: 14 px per byte-long character, 12 px for
                ' "°" and 28 px for other double-byte characters.
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + hen0, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    hen0 += 14
                    hen0x += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        hen0 += 12
                    Else
                        hen0 += 28
                    End If
                    hen0x += 2

                End If
            End If

            ' The wrap rule matches gyou2: su * 2 units or 27 * su px.
            If hen0x >= su * 2 Or hen0 > 27 * su Then


                ' Trailing punctuation is pulled up onto the ending line, as in gyou2.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + hen0, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hen0y = hen0
                hen0x = 0
                yy = yy + xtuki
                hen0 = 0
            End If
            ' One character leaves st per pass, which keeps step with the fixed loop count.
            st = st.Remove(0, 1)
        Next

        ' The tile and its Graphics are released at the end.
        gg.Dispose()
        p.Dispose()
    End Sub
    ''' <summary>
    ''' This applies the same width rules as gyou2 but draws nothing visible, and returns the pen
    ''' offset (relative to xx) of the last "=" it meets. It returns 0 when st has no "=". The
    ''' result depends only on st and su, because xx and yy feed only locals that never reach
    ''' shita1. Any width changed in gyou2 must be changed here as well, or equals signs in worked
    ''' answers will no longer line up.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        ' shita1 starts at 0 and is overwritten at each "=", so the last one wins. A wrap resets
        ' hen0, so an "=" on a wrapped line reports its offset within that wrapped line.
        Dim shita1 As Integer

        ' The tile and gg only receive drawing on this local bitmap, which is disposed at the end,
        ' so nothing reaches img or img3.
        Dim p As New Bitmap(50, 100)
        Dim gg = System.Drawing.Graphics.FromImage(p)
        ' hen follows the same toggles as in gyou2, but no width here depends on it.
        Dim hen As Boolean = False
        Dim hen0 As Integer
        Dim xtuki As Integer = 40
        Dim xw As Integer
        ' yy is adjusted as in gyou2, but no width or result depends on it.
        yy = 12 + yy
        hen0 = 0
        Dim gyy As Integer
        Dim make1, make2 As String

        Dim myjijinx As Integer

        Dim hen0x As Integer = 0
        Dim hen0y As Integer
        Dim kub As Integer
        Dim mojigx As String
        Dim cntx As Integer
        Dim j3 As Integer
        Dim ciout As Integer
        Dim hirue As Integer
        Dim histr As String
        Dim maxhirue As Integer
        Dim fbln As Integer

        ' The loop runs a fixed number of passes and consumes characters exactly as gyou2 does, so
        ' wraps fall at the same characters in both.
        For i As Integer = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                '位取り表示の始まり
                hen = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                '位取り表示の終わり
                hen = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Letters take 22 px for "m" and "w" and 15 px for the rest, matching gyou2.
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    hen0 += 22
                Else
                    hen0 += 15
                End If

                hen0x += 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' gyou2 draws "=" at exactly this offset, because its default branch draws first
                ' and then advances.
                shita1 = hen0
                ' Only the half-width "=" is recognised here. A full-width "＝" falls to the
                ' default branch, is measured as 28 px and leaves shita1 unchanged.
                hen0 += 14
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "$" Then '上に2　ｎ をてーぶる
                ' The "$" padding matches gyou2 exactly, so st stays the same length in both
                ' routines and the wrap checks agree.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("$")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' Each character of a "$" run advances 32 px, as in gyou2. An "=" inside the run
                ' is consumed with it and never sets shita1.
                hen0 += mojigx.Length * 32
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then '2　上
                ' Small digits advance 12 px, as in gyou2.
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '3　上
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "~" Then '3 下
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "¡" Then '4 下
                hen0 += 12
                hen0x += 1


            ElseIf Strings.Left(st, 1) = "Í" Then '( の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The advances of 11 px for opening glyphs and 12 px for closing glyphs are what
                ' matter here. The tile drawing only touches the local bitmap.
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ì" Then ') の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "Ú" Then '{ の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                hen0 += 11
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}の表示　上

                gg.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gg.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                hen0 += 14 - 5 + 3
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "&" Then '√  上に2 横にn つき

                ' Any "=" inside a root run is consumed with the run, so it cannot set shita1.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("&")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                ' The radical advances 19 px, as in gyou2.
                hen0 += 19
                hen0x += 1

                histr = mojigx
                For pp As Integer = 1 To mojigx.Length
                    ' The inner root widths (18, 10, 15 and 23 px) copy gyou2's widths.
                    If Strings.Left(histr, 1) >= "a" And Strings.Left(histr, i) < "{" Then

                        If Strings.Left(histr, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            hen0 += 18
                        Else
                            hen0 += 18
                        End If

                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) = "^" Then '上に2をてーぶる

                        hen0 += 10
                        hen0x += 1
                    ElseIf Strings.Left(histr, 1) >= "'" And Strings.Left(histr, 1) < ":" Then '上に2

                        hen0 += 15
                        hen0x += 1

                    Else

                        hen0 += 23
                        hen0x += 1

                    End If
                    histr = histr.Remove(0, 1)
                Next

            ElseIf Strings.Left(st, 1) = "@" Then '上のn だけ []中はてーぶるにある

                ' An "@" run advances 16 px per character.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("@")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2
                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length

            ElseIf Strings.Left(st, 1) = "¢" Then '上のn だけ 30度変わる []中はてーぶるにある

                ' A "¢" run advances 16 px per character, as in gyou2. The arc itself takes no
                ' width.
                st = st.Remove(0, 1) & "   "
                j3 = st.IndexOf("¢")
                mojigx = Strings.Left(st, j3)
                make2 = ""
                For ciout = 1 To (mojigx.Length + 2)
                    make2 += " "
                Next
                st = st.Remove(0, j3) & make2

                hen0 += mojigx.Length * 16
                hen0x += mojigx.Length


            ElseIf Strings.Left(st, 1) = "Æ" Then '+一　こういう書き方をする
                ' "±" takes 17 px.
                hen0 += 17
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "^" Then '上に2　分数の中で使う

                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ò" Then '上に2　分数の中で使う 上げない 2
                hen0 += 12
                hen0x += 1
            ElseIf Strings.Left(st, 1) = "Ó" Then '上に3　分数の中で使う 上げない 2
                hen0 += 12
                hen0x += 1

            ElseIf Strings.Left(st, 1) = "#" Then '$の中の字が２あるとき　ネストができない
                ' The fraction is parsed and padded as in gyou2. An "=" inside the numerator or
                ' denominator is consumed and never sets shita1.
                st = st.Remove(0, 1) & "  "
                j3 = st.IndexOf("/")
                make1 = Strings.Left(st, j3)
                st = st.Remove(0, j3 + 1) & "                   　  "
                j3 = st.IndexOf("#")
                make2 = Strings.Left(st, j3)
                st = st.Remove(0, j3) & "                    　 "
                ' The 2 px lead before a fraction matches gyou2.
                hen0 += 2

                ' The "0" and "/1" shortcuts advance 15 px per character, as in gyou2.
                If make1 = "0" Then

                    hen0 += 15 '幅
                    hen0x += 1
                ElseIf make2 = "1" Then
                    hen0 += make1.Length * 15
                    hen0x += make1.ToString.Length
                Else

                    ' Only hen0 and hen0x leave this branch. The myjijinx, gyy, fbln and maxhirue
                    ' work repeats gyou2's, but none of it changes the result.
                    If make1.ToString.Length < make2.ToString.Length Then

                        xw = (make2.ToString.Length - make1.ToString.Length) * 7

                        myjijinx = xx + hen0 + 5
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0

                        ' The numerator widths (17 px for √, 14 px for "Æ" and plain characters,
                        ' 10 px for "^") mirror gyou2.
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                hirue = 6
                                cntx = 2

                                fbln = myjijinx
                                kub = make1.Length - make1.IndexOf("√")
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする

                                myjijinx += 14

                            ElseIf make1.Substring(cout, 1) = "^" Then

                                myjijinx += 10
                            Else
                                myjijinx += 14
                            End If

                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next

                        ' hen is set on "ß" and "á" to keep step with gyou2's state, though no
                        ' width here depends on it.
                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) = "ß" Then '上に2 √2+√3
                                hen = True
                            ElseIf make2.Substring(cout, 1) = "á" Then '上に2 π+1にするには面倒　小文字にはおけないから
                                hen = True
                            End If
                        Next
                        ' The advance is 13 px per denominator character plus 17, so "#1/12#"
                        ' gives 43 px, matching gyou2.
                        xw = (make2.ToString.Length * 13) + 5

                        hen0 += xw + 7 + 5
                        hen0x += make2.ToString.Length + 1
                    Else
                        ' With a numerator at least as long as the denominator, the advance is 14
                        ' px per numerator character plus 12, plus 6 when a root is present.
                        xw = (make1.ToString.Length - make2.ToString.Length) * 7

                        myjijinx = xx + hen0 + 5
                        hirue = 0
                        gyy = 0
                        fbln = 0
                        cntx = 0
                        maxhirue = 0
                        For cout = 0 To make1.Length - 1
                            If make1.Substring(cout, 1) = "√" Then
                                gyy = myjijinx + 15 + 5
                                myjijinx += 15 + 2

                                hirue = 6
                                cntx = 2
                            ElseIf make1.Substring(cout, 1) = "Æ" Then '+一　こういう書き方をする

                                myjijinx += 14
                            ElseIf make1.Substring(cout, 1) = "^" Then

                                myjijinx += 10
                            Else
                                myjijinx += 14
                            End If

                            Select Case hirue
                                Case 6
                                    'ルート
                                    If make1.Substring(cout, 1) = "+" Or make1.Substring(cout, 1) = "-" Then
                                        maxhirue = myjijinx + 5 - 14
                                    End If
                            End Select
                        Next

                        Select Case hirue
                            Case 6
                                'ルート
                                fbln = myjijinx + 5
                        End Select

                        For cout = 0 To make2.Length - 1
                            If make2.Substring(cout, 1) = "ß" Then '上に2 √2+√3
                                hen = True
                            ElseIf make2.Substring(cout, 1) = "á" Then '上に2 π+1にするには面倒　小文字にはおけないから
                                hen = True
                            End If
                        Next
                        xw = (make1.ToString.Length * 14) + 5

                        ' For "#12/5#" this gives 33 + 7 + 5 + 0 - 5 = 40 px, as in gyou2.
                        hen0 += xw + 7 + 5 + hirue - 5
                        hen0x += make1.ToString.Length + 1
                    End If

                End If
            Else
                ' The default widths are 14 px for one-byte characters, 12 px for "°" and 28 px
                ' for other double-byte characters.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    hen0 += 14
                    hen0x += 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        hen0 += 12
                    Else
                        hen0 += 28
                    End If
                    hen0x += 2
                End If
            End If

            ' The wrap test must match gyou2's, or a wrapped line's "=" offset would differ from
            ' where gyou2 draws it.
            If hen0x >= su * 2 Or hen0 > 27 * su Then

                ' Trailing punctuation is consumed with the line here too, keeping the character
                ' count in step with gyou2.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                hen0y = hen0
                hen0x = 0
                yy = yy + xtuki
                hen0 = 0
            End If
            ' One character leaves st per pass, as in gyou2.
            st = st.Remove(0, 1)
        Next
        ' The local tile is released before the offset is returned.
        gg.Dispose()
        p.Dispose()
        ' Callers place a line at x + (first line's result) - (this line's result), so every "="
        ' falls in the same column. For "2x+3=7", "2", "x", "+" and "3" give 14 + 15 + 14 + 14 =
        ' 57. For "2x=4" the result is 14 + 15 = 29, so the second line is shifted 28 px right.
        Return shita1
    End Function

    ''' <summary>
    ''' Builds the whole sheet once, when the form loads. It reads choices and question data from
    ''' Form121's default instance, so that form must already hold them.
    ''' </summary>
    Private Sub Form127_Load(sender As Object, e As System.EventArgs) Handles Me.Load
        ' nag1 is a vertical offset that Form127_Load reassigns several times. It is -20 for
        ' question rows, 1040 and then 1020 for the answer half, -30 for problems 5 and 6, and
        ' 1010 for their answers.
        Dim nag1 As Integer


        ' RadioButton1 selects the bold font set for body text, small digits, letters and titles.
        If Form121.RadioButton1.Checked = True Then
            ' The bold set covers body text, small digits, letters and titles. fnti, fntt inside
            ' roots, and fnt for the radical stay regular.
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            ' The regular set is used whenever RadioButton1 is not checked.
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        ' These locals hold the pieces of "\"-separated strings between splitting and drawing.
        Dim switemp, itemp, makezs2, makezs1, make2 As String
        ' slash1 is reused for two things. It holds the index of a "\" while strings are split,
        ' and the reference "=" offset from GyouIti while lines are aligned.
        Dim slash1 As Integer

        Dim g1 As Integer
        Dim makey As Integer
        Dim srmo As Integer

        ' kubunn holds the "=" offset of the line being aligned, which GyouIti returns.
        Dim kubunn As Integer
        Dim hen0 As Integer
        Dim nag2 As Integer
        Dim gyoused As String
        Dim kum1 As Integer
        Dim make1, make3, make4 As String
        Dim make5, make6, make7, make8, make9 As String
        Dim ans1, ans2 As String
        Dim ban0, ban1 As String


        ' Form121's arrays must have at least 121 elements.
        For cout = 0 To 120
            mondai(cout) = Form121.mondai(cout)
            moniti(cout) = Form121.moniti(cout)
            monstkota0(cout) = Form121.monstkota0(cout)
            monstkota1(cout) = Form121.monstkota1(cout)
            monstkota2(cout) = Form121.monstkota2(cout)
            monkotas(cout) = Form121.monkotas(cout)
        Next


        ' makey is the row pitch of 125 px, and srmo is the 100 px subtracted from every row. g1
        ' is the last slot of the simultaneous-equation loop.
        g1 = 6
        makey = 125
        srmo = 100


        ' Slot 0 was just copied from Form121 and is now overwritten. From here on it serves as
        ' the heading text passed to gyou2.
        mondai(0) = "次の計算をしなさい。"
        ' A new Bitmap starts fully transparent, so the sheet is filled with white before any
        ' drawing.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)


        ' RadioButton40 picks the title. Checked, it is a fixed prefix plus TextBox8, drawn at x
        ' 190. Otherwise it is TextBox7, drawn at x 100. Both use the 40 pt fonttype4.
        If Form121.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form121.TextBox8.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form121.TextBox7.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name box spans x 740 to 1290 and y 30 to 90, to the right of the title.
        If Form121.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' nag1 = -20 raises every question row 20 px. kum1 = -50 raises rows 3 and 4 a further 50
        ' px.
        nag1 = -20
        ' kum1 is recomputed for every problem inside the loop below.
        kum1 = 0

        ' The heading is drawn at y 90, which puts it at 102 after gyou2's offset. With su 20 it
        ' wraps at 40 units or 540 px.
        gyou2(0, 90, mondai(0), 20)

        ' Slots 1 to 4 form a two-by-two grid. moniti 1 draws the problem as one line of text, and
        ' moniti 4 draws the vertical layout. Any other value draws nothing for that slot in this
        ' loop.
        For cout = 1 To 4
            If cout > 2 Then
                kum1 = -50
            Else
                kum1 = 0
            End If

            If moniti(cout) = 1 Then


                ' Odd-numbered problems go in the left column (x 0) and even ones in the right
                ' column (x 650) on the same row. Problems 1 and 2 both land at y 125 + 125 - 100
                ' - 20 = 130 before gyou2's 12 px. Problems 3 and 4 land at 330.
                If cout Mod 2 = 0 Then
                    ' StrConv turns the number full-width, so "(1)" becomes "(１)". The wide digit
                    ' counts 2 units and 28 px.
                    gyou2(650, (makey * cout) - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 30)
                Else
                    ' With su 30, a problem line wraps at 60 units or 810 px.
                    gyou2(0, (makey * cout) + makey - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 30)
                End If
            End If

            ' mondai must hold two "\" here, giving three parts; otherwise Substring gets -1 and
            ' throws. make1 goes at x + 90 on top, and itemp (x + 50) and make2 (x + 90) go 30 px
            ' lower.
            If moniti(cout) = 4 Then            '割り算を縦に

                make1 = ""
                itemp = ""
                make2 = ""

                ' A worked case: "84\4\21" splits into make1 "84", drawn at the top at x + 90,
                ' itemp "4", drawn 30 px lower at x + 50, and make2 "21", drawn 30 px lower at x +
                ' 90.
                gyoused = mondai(cout)
                slash1 = gyoused.IndexOf("\")

                make1 = gyoused.Substring(0, slash1)
                gyoused = gyoused.Substring(slash1 + 1)
                slash1 = gyoused.IndexOf("\")
                itemp = gyoused.Substring(0, slash1)
                make2 = gyoused.Substring(slash1 + 1)

                If cout Mod 2 = 0 Then
                    gyou2(650, (makey * cout) - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")", 30)

                    ' The parts use su 15, so each wraps at 30 units or 405 px.
                    gyou2(650 + 50, (makey * cout) - srmo + nag1 + kum1 + 30, itemp, 15)
                    gyou2(650 + 90, (makey * cout) - srmo + nag1 + kum1, make1, 15)
                    gyou2(650 + 90, (makey * cout) - srmo + nag1 + kum1 + 30, make2, 15)

                    ' hen0 is 0 here, so the rule runs from x + 50 to x + 260, 72 px below the
                    ' row.
                    g.DrawLine(pen1b, 650 + 50, (makey * cout) - srmo + nag1 + kum1 + 72, 650 + 260 + hen0, (makey * cout) - srmo + nag1 + kum1 + 72)

                Else
                    ' The left column uses the same offsets from x 0, with the row y including the
                    ' extra makey.
                    gyou2(0, (makey * cout) + makey - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")", 30)
                    gyou2(0 + 50, (makey * cout) + makey - srmo + nag1 + kum1 + 30, itemp, 15)
                    gyou2(0 + 90, (makey * cout) + makey - srmo + nag1 + kum1, make1, 15)
                    gyou2(0 + 90, (makey * cout) + makey - srmo + nag1 + kum1 + 30, make2, 15)

                    g.DrawLine(pen1b, 0 + 50, (makey * cout) + makey - srmo + nag1 + kum1 + 72, 0 + 260 + hen0, (makey * cout) + makey - srmo + nag1 + kum1 + 72)
                End If
            End If
        Next


        ' The answer half starts 1040 px down, so the answer title sits at y 1050 and its name box
        ' at 1070.
        nag1 = 1040
        ' nag2 is the 70 px indent of the answer working lines, measured from the column's left
        ' edge.
        nag2 = 70
        kum1 = 0

        If Form121.RadioButton40.Checked = True Then
            ' The answer title is the question title with a suffix appended, drawn 1040 px lower.
            g.DrawString("小テスト" & Form121.TextBox8.Text & "解答", fonttype4, Brushes.Black, 190, 10 + nag1 + kum1)
        Else
            g.DrawString(Form121.TextBox7.Text & "解答", fonttype4, Brushes.Black, 100, 10 + nag1 + kum1)
        End If
        If Form121.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + nag1 + kum1)
            g.DrawRectangle(pen1b, 740, 30 + nag1 + kum1, 550, 60)
        End If

        ' The answer heading is drawn at 90 + 1040 = 1130, which becomes 1142 after gyou2's
        ' offset.
        gyou2(0, 90 + nag1 + kum1, mondai(0), 20)

        ' Answer rows are raised 20 px like the question rows, which puts them at a base of 1020.
        nag1 = nag1 - 20

        For cout = 1 To 4
            If cout > 2 Then
                kum1 = -50
            Else
                kum1 = 0
            End If

            ' Answer rows sit at y 1170 for problems 1 and 2 and at 1370 for problems 3 and 4. The
            ' working lines go 50, 100 and 150 px below each row, so row 1's lines fall at 1220,
            ' 1270 and 1320.
            If moniti(cout) = 1 Then

                If cout Mod 2 = 0 Then
                    ' Answers use su 35, which wraps at 70 units or 945 px. The right-column label
                    ' has one trailing space and the left-column label two, so the right-column
                    ' text starts 14 px further left.
                    gyou2(650, (makey * cout) + nag1 + kum1 - srmo, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ") " & mondai(cout), 35)

                    If monstkota0(cout) <> "" Then
                        ' monstkota0 to monstkota2 each draw one line, prefixed with "=" and
                        ' indented 70 px, at +50, +100 and +150 below the problem. The positions
                        ' are fixed, so an empty middle entry leaves a gap.
                        gyou2(nag2 + 650, (makey * cout) + nag1 + kum1 - srmo + 50, "=" & monstkota0(cout), 35)
                    End If

                    If monstkota1(cout) <> "" Then
                        gyou2(nag2 + 650, (makey * cout) + nag1 + kum1 + 50 - srmo + 50, "=" & monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        gyou2(nag2 + 650, (makey * cout) + nag1 + kum1 + 100 - srmo + 50, "=" & monstkota2(cout), 35)
                    End If
                Else
                    gyou2(0, (makey * cout) + makey + nag1 + kum1 - srmo, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 35)

                    ' Each working line gets a half-width "=" in front, which adds 14 px before
                    ' the line's own text.
                    If monstkota0(cout) <> "" Then
                        gyou2(nag2, (makey * cout) + makey + nag1 + kum1 - srmo + 50, "=" & monstkota0(cout), 35)
                    End If
                    If monstkota1(cout) <> "" Then
                        gyou2(nag2, (makey * cout) + makey + nag1 + kum1 + 50 - srmo + 50, "=" & monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        gyou2(nag2, (makey * cout) + makey + nag1 + kum1 + 100 - srmo + 50, "=" & monstkota2(cout), 35)
                    End If
                End If
            End If
            ' A vertical problem is redrawn on the answer half with its rule, and monkotas adds
            ' the answer beneath it.
            If moniti(cout) = 4 Then

                If cout > 2 Then
                    kum1 = -50
                Else
                    kum1 = 0
                End If

                If moniti(cout) = 4 Then '割り算を縦に

                    make1 = ""
                    itemp = ""
                    make2 = ""

                    ' The split needs the same two "\" as in the question loop.
                    gyoused = mondai(cout)
                    slash1 = gyoused.IndexOf("\")

                    make1 = gyoused.Substring(0, slash1)
                    gyoused = gyoused.Substring(slash1 + 1)
                    slash1 = gyoused.IndexOf("\")
                    itemp = gyoused.Substring(0, slash1)
                    make2 = gyoused.Substring(slash1 + 1)

                    If cout Mod 2 = 0 Then
                        ' The answer copy reuses the question's offsets, shifted down by nag1.
                        ' Problem 2's row lands at 1170 and its answer at 1230.
                        gyou2(650, (makey * cout) - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")", 30)

                        gyou2(650 + 50, (makey * cout) - srmo + nag1 + kum1 + 30, itemp, 15)
                        gyou2(650 + 90, (makey * cout) - srmo + nag1 + kum1, make1, 15)
                        gyou2(650 + 90, (makey * cout) - srmo + nag1 + kum1 + 30, make2, 15)

                        g.DrawLine(pen1b, 650 + 50, (makey * cout) - srmo + nag1 + kum1 + 72, 650 + 260 + hen0, (makey * cout) - srmo + nag1 + kum1 + 72)

                        ' The answer for a vertical layout is drawn at x + 90, 60 px below the
                        ' row.
                        gyou2(650 + 90, (makey * cout) - srmo + nag1 + kum1 + 60, monkotas(cout), 15)

                    Else
                        gyou2(0, (makey * cout) + makey - srmo + nag1 + kum1, "(" & StrConv(cout.ToString(), VbStrConv.Wide, 0) & ")", 30)
                        gyou2(0 + 50, (makey * cout) + makey - srmo + nag1 + kum1 + 30, itemp, 15)
                        gyou2(0 + 90, (makey * cout) + makey - srmo + nag1 + kum1, make1, 15)
                        gyou2(0 + 90, (makey * cout) + makey - srmo + nag1 + kum1 + 30, make2, 15)

                        g.DrawLine(pen1b, 0 + 50, (makey * cout) + makey - srmo + nag1 + kum1 + 72, 0 + 260 + hen0, (makey * cout) + makey - srmo + nag1 + kum1 + 72)

                        ' In the left column the answer also goes at x + 90, 60 px below the row.
                        gyou2(0 + 90, (makey * cout) + makey - srmo + nag1 + kum1 + 60, monkotas(cout), 15)

                    End If
                End If
            End If

        Next

        ' Adds problem 5 (equation or proportion) and problem 6 (simultaneous equations). The
        ' question heading goes at y 580, and the answer heading at 600 + nag1, which is 1620
        ' while nag1 is still 1020.
        If Form121.RadioButton5.Checked = True Then
            ' The row pitch and offset are reset to the same values before slots 5 and 6 are
            ' placed.
            g1 = 6
            makey = 125

            srmo = 100 '戻る幅

            ' A full-width colon anywhere after the first character switches the heading to the
            ' proportion wording. A colon at index 0 does not count.
            If mondai(5).IndexOf("：") > 0 Then
                mondai(0) = "次の比例式のxの値を求めなさい。"
                ' The question heading is drawn at y 580, or 592 after gyou2's offset. The same
                ' heading goes on the answer half.
                gyou2(0, 580, mondai(0), 30)
                gyou2(0, 600 + nag1, mondai(0), 30)

            Else
                mondai(0) = "次の方程式を解きなさい。"
                gyou2(0, 580, mondai(0), 30)
                gyou2(0, 600 + nag1, mondai(0), 30)

            End If

            ' The simultaneous-equation heading goes in the right column at the same heights.
            mondai(0) = "次の連立方程式を解きなさい。"
            gyou2(650, 580, mondai(0), 30)
            gyou2(650, 600 + nag1, mondai(0), 30)
            ' nag1 = -30 lifts problems 5 and 6 to y 620.
            nag1 = -30

            ' This runs once. Problem 5 is odd, so it goes in the left column at y 625 + 125 - 100
            ' - 30 = 620 with the label "(１)".
            For cout = 5 To 5
                If cout Mod 2 = 0 Then
                    gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 35)
                Else
                    ' The label shows cout - 4, so slot 5 prints as "(１)".
                    gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 35)
                End If

            Next

            ' nag1 = 1010 places the answer copy of problem 5 at 625 + 125 + 1010 - 100 = 1660.
            nag1 = 1010

            For cout = 5 To 5
                If cout Mod 2 = 0 Then
                    gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 35)
                    If monstkota0(cout) <> "" Then
                        gyou2(nag2 + 650, (makey * cout) + nag1 - srmo + 50, monstkota0(cout), 35)
                        ' slash1 holds the "=" offset of the first working line. The later lines
                        ' are shifted by slash1 - kubunn so that their "=" sits under it. The y
                        ' arguments given to GyouIti do not change its result.
                        slash1 = GyouIti(nag2 + 650, ((makey - 50) * cout) + nag1, monstkota0(cout), 35)
                    End If
                    If monstkota1(cout) <> "" Then
                        kubunn = GyouIti(nag2 + 650, ((makey - 50) * cout) + nag1, monstkota1(cout), 35)
                        gyou2(nag2 + 650 + slash1 - kubunn, (makey * cout) + nag1 + 50 - srmo + 50, monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        kubunn = GyouIti(nag2 + 650, ((makey - 50) * cout) + nag1, monstkota2(cout), 35)
                        gyou2(nag2 + 650 + slash1 - kubunn, (makey * cout) + nag1 + 100 - srmo + 50, monstkota2(cout), 35)
                    End If
                Else
                    ' The working lines go at 1710, 1760 and 1810, each 50 px apart. Unlike slots
                    ' 1 to 4, they get no "=" prefix.
                    gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")  " & mondai(cout), 35)
                    If monstkota0(cout) <> "" Then
                        ' The first working line is drawn unshifted at the 70 px indent, and its
                        ' "=" becomes the reference for the lines below it.
                        gyou2(nag2, (makey * cout) + makey + nag1 - srmo + 50, monstkota0(cout), 35)
                        slash1 = GyouIti(nag2, ((makey - 50) * cout) + nag1, monstkota0(cout), 35)
                    End If
                    If monstkota1(cout) <> "" Then
                        kubunn = GyouIti(nag2, ((makey - 50) * cout) + nag1, monstkota1(cout), 35)
                        ' A worked case: if monstkota0 is "2x+3=7" (offset 57) and monstkota1 is
                        ' "2x=4" (offset 29), the second line starts at 70 + 57 - 29 = 98. Its "="
                        ' then sits under the first line's "=".
                        gyou2(nag2 + slash1 - kubunn, (makey * cout) + makey + nag1 + 50 - srmo + 50, monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        kubunn = GyouIti(nag2, ((makey - 50) * cout) + nag1, monstkota2(cout), 35)
                        gyou2(nag2 + slash1 - kubunn, (makey * cout) + makey + nag1 + 100 - srmo + 50, monstkota2(cout), 35)
                    End If
                End If

            Next
            ' g1 is 6, so only problem 6 is drawn. mondai(6) must be "equation1\equation2".
            ' Problem 6 is even, so it goes at x 650, y 750 - 30 - 100 = 620, the same row as
            ' problem 5, with the label "(２)".
            For cout = 6 To g1
                nag1 = -30
                nag2 = 0
                gyoused = mondai(cout)
                ' The first "\" splits slot 6 into the two equations. Without a "\", Substring
                ' gets -1 and throws.
                slash1 = gyoused.IndexOf("\")
                make1 = gyoused.Substring(0, slash1)
                make2 = gyoused.Substring(slash1 + 1)
                If cout Mod 2 = 0 Then
                    ' The label for slot 6 is "(２)", drawn with su 35.
                    gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                    ' The brace tile is placed at (710, 617) and stretched to 150 px. That spans
                    ' the first equation at 620 and the second at 675, both before gyou2's 12 px
                    ' offset.
                    gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                    ' Both equations start at x 736 with su 20, so each wraps at 40 units or 540
                    ' px.
                    gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                    gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)
                Else
                    gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                    gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                    gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                End If
                ' nag1 = 1010 redraws the system on the answer half at y 750 + 1010 - 100 = 1660,
                ' level with problem 5's answer.
                nag1 = 1010

                ' moniti selects one of the working layouts, 5 to 9. Any other value draws the
                ' system of equations with no working.
                Select Case moniti(cout)
                    Case 5
                        ' The equations are split again because every layout case redraws the
                        ' system next to its working.
                        gyoused = mondai(cout)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        ' monkotas must be "first\second", which is shown as "first,second".
                        gyoused = monkotas(cout)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        ' Case 5 needs four "\" in monstkota0, giving five parts. Fewer makes
                        ' Substring get -1 and throw.
                        gyoused = monstkota0(cout)
                        ' In case 5 the parts come in the order make3, make4, makezs1, makezs2,
                        ' switemp. Cases 7 and 8 use the order make3, makezs1, make4, makezs2,
                        ' switemp.
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)
                        If cout Mod 2 = 0 Then
                            ' A slot of 10 gets the half-width label "(10)". Other slots get cout
                            ' - 4 in full width, which is "(２)" for slot 6.
                            If cout = 10 Then
                                gyou2(650, (makey * cout) + nag1 - srmo, "(10)", 35)
                            Else
                                gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            End If

                            ' The brace and the two equations repeat the question layout at the
                            ' answer height.
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' The answer pair goes 400 px to the right of the equations and 210 px
                            ' down, at 1870 for slot 6.
                            gyou2(86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 210, ban0 & "," & ban1, 20)

                            ' The elimination rows start 220 px right of the equations: make3 at
                            ' +0, makezs1 at +30 and makezs2 at +60. For slot 6 that is x 956 and
                            ' y 1660, 1690 and 1720.
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            ' make4 starts 20 px left of the other rows, so its leading character
                            ' stands in a column of its own.
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            ' switemp is drawn only when it differs from the trimmed makezs2, so
                            ' the same line is not printed twice.
                            If makezs2.Trim() <> switemp Then
                                gyou2(86 + (nag2 + 650) + 250 + 70, (makey * cout) + nag1 - srmo + 90, switemp, 20)
                            End If

                            ' monstkota1 goes at +250 and 120 px down, and monstkota2 at +320 and
                            ' 150 px down, both whole and unaligned.
                            gyou2(86 + (nag2 + 650) + 250, (makey * cout) + nag1 - srmo + 120, monstkota1(cout), 20)
                            gyou2(86 + (nag2 + 650) + 250 + 70, (makey * cout) + nag1 - srmo + 150, monstkota2(cout), 20)

                            ' The rule at +70 sits under the second row. The row placed at +60
                            ' actually starts at +72 because gyou2 adds 12, so the rule falls just
                            ' above makezs2.
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 70)
                        Else
                            ' The odd-slot branch repeats the same layout from the left column's x
                            ' 86.
                            gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 210, ban0 & "," & ban1, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)
                            If makezs2.Trim() <> switemp Then
                                gyou2(86 + (nag2) + 250 + 70, (makey * cout) + makey + nag1 - srmo + 90, switemp, 20)
                            End If
                            gyou2(86 + (nag2) + 250, (makey * cout) + makey + nag1 - srmo + 120, monstkota1(cout), 20)
                            gyou2(86 + (nag2) + 250 + 70, (makey * cout) + makey + nag1 - srmo + 150, monstkota2(cout), 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 70)

                        End If

                    ' monstkota0 must hold two "\" (three parts), all aligned on the "=" of make3.
                    ' They are measured and drawn with su 20, so the offsets agree even when a
                    ' part wraps past 40 half-width units or 540 px.
                    Case 6
                        gyoused = mondai(cout)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        ' Case 6 expects monstkota0 in the form "make3\makezs1\switemp". Fewer
                        ' than two "\" makes Substring throw.
                        gyoused = monstkota0(cout)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)
                        If cout Mod 2 = 0 Then
                            If cout = 10 Then
                                gyou2(650, (makey * cout) + nag1 - srmo, "(10)", 35)
                            Else
                                gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            End If
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' The answer pair goes 400 px to the right and 130 px down, at 1790
                            ' for slot 6.
                            gyou2(86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 130, ban0 & "," & ban1, 20)

                            ' make3 is drawn unshifted at +220. Its "=" sets the column the other
                            ' lines align to.
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)

                            ' make3 is the reference line. makezs1 and switemp are shifted by
                            ' slash1 - kubunn so that their "=" sits under the "=" of make3.
                            slash1 = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, makezs1, 20)

                            ' makezs1 goes 30 px down. A worked case: with make3 "2x+3=7" (57) and
                            ' makezs1 "2x=4" (29), it starts 28 px further right.
                            gyou2(86 + (nag2 + 650) + 220 + slash1 - kubunn, (makey * cout) + nag1 - srmo + 30, makezs1, 20)

                            kubunn = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, switemp, 20)
                            gyou2(86 + (nag2 + 650) + 220 + slash1 - kubunn, (makey * cout) + nag1 - srmo + 60, switemp, 20)


                            ' monstkota1 goes 90 px down at +220 with no alignment.
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 90, monstkota1(cout), 20)
                        Else
                            gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 130, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            ' The y passed to GyouIti differs from the drawing y here, which
                            ' leaves its result unchanged.
                            slash1 = GyouIti(86 + (nag2) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 220 + slash1 - kubunn, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)

                            kubunn = GyouIti(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, switemp, 20)
                            gyou2(86 + (nag2) + 220 + slash1 - kubunn, (makey * cout) + makey + nag1 - srmo + 60, switemp, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 90, monstkota1(cout), 20)
                        End If
                    ' Case 7 draws two stacked steps of the same shape: rows at +0 to +60 with a
                    ' rule at +70, then rows at +100 to +160 with a rule at +170. monstkota0 and
                    ' monstkota1 each need four "\". monstkota2 must be "a\b" or empty.
                    Case 7
                        gyoused = mondai(cout)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        ' monstkota0 must be "make3\makezs1\make4\makezs2\switemp", with four "\"
                        ' and five parts.
                        gyoused = monstkota0(cout)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        ' monstkota1 must be "make5\make6\make7\make8\make9", with four "\", for
                        ' the second step.
                        gyoused = monstkota1(cout)
                        slash1 = gyoused.IndexOf("\")
                        make5 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make6 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make7 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make8 = gyoused.Substring(0, slash1)
                        make9 = gyoused.Substring(slash1 + 1)

                        ' An empty monstkota2 leaves ans1 and ans2 blank, so nothing is drawn
                        ' under the system. A non-empty value needs one "\".
                        If monstkota2(cout) <> "" Then
                            gyoused = monstkota2(cout)
                            slash1 = gyoused.IndexOf("\")
                            ans1 = gyoused.Substring(0, slash1)
                            ans2 = gyoused.Substring(slash1 + 1)
                        Else

                            ans1 = ""
                            ans2 = ""
                        End If

                        If cout Mod 2 = 0 Then

                            gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' The answer pair goes 350 px to the right and 200 px down, below the
                            ' second rule at +170.
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 200, ban0 & "," & ban1, 20)

                            ' The first step's rows sit at +0, +30 and +60 from x + 220, with
                            ' make4 20 px further left on the +30 row.
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            ' switemp and make9 go 250 px right and 20 px up, between the rows of
                            ' their step.
                            gyou2(86 + (nag2 + 650) + 220 + 250, (makey * cout) + nag1 - srmo + 60 - 20, switemp, 20)

                            ' The first rule spans 250 px, from +200 to +450, at +70.
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 450, (makey * cout) + nag1 - srmo + 70)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 100, make5, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 160, make8, 20)
                            gyou2(86 + (nag2 + 650) + 220 + 250, (makey * cout) + nag1 - srmo + 160 - 20, make9, 20)
                            ' The second rule repeats the first 100 px lower, at +170.
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 170, 86 + (nag2 + 650) + 450, (makey * cout) + nag1 - srmo + 170)

                            ' ans1 and ans2 go under the system itself, at +130 and +160.
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 160, ans2, 20)
                        Else

                            gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 350, (makey * cout) + makey + nag1 - srmo + 200, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)


                            gyou2(86 + (nag2) + 220 + 250, (makey * cout) + makey + nag1 - srmo + 60 - 20, switemp, 20)

                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 450, (makey * cout) + makey + nag1 - srmo + 70)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 100, make5, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 160, make8, 20)
                            gyou2(86 + (nag2) + 220 + 250, (makey * cout) + makey + nag1 - srmo + 160 - 20, make9, 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 170, 86 + (nag2) + 450, (makey * cout) + makey + nag1 - srmo + 170)

                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 160, ans2, 20)
                        End If
                    ' Case 8 uses the layout of case 7 shifted 100 px right, and draws neither
                    ' switemp nor make9.
                    Case 8
                        gyoused = mondai(cout)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota1(cout)
                        slash1 = gyoused.IndexOf("\")
                        make5 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make6 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make7 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make8 = gyoused.Substring(0, slash1)
                        make9 = gyoused.Substring(slash1 + 1)

                        If monstkota2(cout) <> "" Then
                            gyoused = monstkota2(cout)
                            slash1 = gyoused.IndexOf("\")
                            ans1 = gyoused.Substring(0, slash1)
                            ans2 = gyoused.Substring(slash1 + 1)
                        Else

                            ans1 = ""
                            ans2 = ""
                        End If

                        If cout Mod 2 = 0 Then

                            gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' Case 8 keeps case 7's answer position at +350 and +200.
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 200, ban0 & "," & ban1, 20)

                            ' Every step row is 100 px further right than in case 7: +320, with
                            ' make4 at +300.
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            ' The rules span +300 to +550, also shifted 100 px from case 7.
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 550, (makey * cout) + nag1 - srmo + 70)

                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 100, make5, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 160, make8, 20)
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 170, 86 + (nag2 + 650) + 550, (makey * cout) + nag1 - srmo + 170)

                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 160, ans2, 20)
                        Else

                            gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 350, (makey * cout) + makey + nag1 - srmo + 200, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)


                            g.DrawLine(pen1b, 86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 550, (makey * cout) + makey + nag1 - srmo + 70)

                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 100, make5, 20)

                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 160, make8, 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 170, 86 + (nag2) + 550, (makey * cout) + makey + nag1 - srmo + 170)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 160, ans2, 20)
                        End If
                    ' Case 9 needs two "\" in monstkota0. monstkota1 and monstkota2 are used
                    ' whole, at x + 350, on rows 50 px apart.
                    Case 9
                        gyoused = mondai(cout)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        ' Case 9 splits monstkota0 into make3, makezs1 and switemp, which needs
                        ' two "\".
                        gyoused = monstkota0(cout)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        ' makezs2 and make9 are taken whole from monstkota1 and monstkota2.
                        makezs2 = monstkota1(cout)

                        make9 = monstkota2(cout)

                        If (cout Mod 2 = 0) Then

                            If cout = 10 Then
                                gyou2(650, (makey * cout) + nag1 - srmo, "(10)", 35)
                            Else
                                gyou2(650, (makey * cout) + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            End If

                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' make3 goes 160 px right of the equations, at x 896 for slot 6, and
                            ' serves as the reference line for alignment.
                            gyou2(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo, make3, 20)
                            slash1 = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo + 50, makezs1, 35)
                            ' Measured and drawn with su 35, so the alignment holds even for lines
                            ' longer than 20 units.
                            gyou2(86 + (nag2 + 650) + slash1 - kubunn + 160, (makey * cout) + nag1 - srmo + 50, makezs1, 35)

                            kubunn = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo + 100, switemp, 35)
                            gyou2(86 + (nag2 + 650) + slash1 - kubunn + 160, (makey * cout) + nag1 - srmo + 100, switemp, 35)

                            ' makezs2 and make9 form a right-hand column at +350, on the same rows
                            ' as makezs1 and switemp.
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 50, makezs2, 35)
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 100, make9, 35)

                            ' The answer pair goes under that column, 150 px down.
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 150, ban0 & "," & ban1, 35)
                        Else
                            gyou2(0, (makey * cout) + makey + nag1 - srmo, "(" & StrConv((cout - 4).ToString(), VbStrConv.Wide, 0) & ")", 35)
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            slash1 = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo + 50, makezs1, 35)
                            gyou2(86 + nag2 + slash1 - kubunn + 160, (makey * cout) + makey + nag1 - srmo + 50, makezs1, 35)

                            kubunn = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo + 100, switemp, 35)
                            gyou2(86 + nag2 + slash1 - kubunn + 160, (makey * cout) + makey + nag1 - srmo + 100, switemp, 35)

                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 50, makezs2, 35)
                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 100, make9, 35)

                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 150, ban0 & "," & ban1, 35)
                        End If

                End Select

            Next

        End If
        ' Draws only the simultaneous equations, using data from slot 6 placed where slot 5 goes:
        ' left column, y 620, with no "(n)" label.
        If Form121.RadioButton6.Checked = True Then
            g1 = 5
            makey = 125
            srmo = 100

            mondai(0) = "次の連立方程式を解きなさい。"
            ' The heading sits at y 580 in the left column, the same spot that the RadioButton5
            ' and RadioButton7 sections use.
            gyou2(0, 580, mondai(0), 30)
            ' nag1 still holds the value left by the sections above: 1020 after the answer loop,
            ' or 1010 if the RadioButton5 section ran.
            gyou2(0, (600) + nag1, mondai(0), 30)

            ' The loop runs once with cout 5 for placement and reads slot 6 through cout + 1. The
            ' left-column positions therefore hold slot 6's data.
            For cout = 5 To 5
                nag1 = -30
                nag2 = 0

                ' mondai(6) must contain a "\" that splits the two equations.
                gyoused = mondai(cout + 1)
                slash1 = gyoused.IndexOf("\")
                make1 = gyoused.Substring(0, slash1)
                make2 = gyoused.Substring(slash1 + 1)
                If cout Mod 2 = 0 Then
                    gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                    gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                    gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)
                Else
                    ' The brace tile lands at (60, 617) and the equations at x 86, y 620 and 675,
                    ' before gyou2's offset.
                    gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                    gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                    gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                End If
                ' nag1 = 1010 places the answer copy at 625 + 125 + 1010 - 100 = 1660.
                nag1 = 1010
                ' moniti(6) picks the same working layouts 5 to 9 as in the RadioButton5 section,
                ' here without the "(n)" label.
                Select Case moniti(cout + 1)
                    Case 5
                        gyoused = mondai(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        If (cout Mod 2 = 0) Then
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' The case 5 answer pair goes at x 86 + 400 and 210 px down on the
                            ' answer half.
                            gyou2(86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 210, ban0 & "," & ban1, 20)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            If makezs2.Trim() <> switemp Then
                                gyou2(86 + (nag2 + 650) + 250 + 70, (makey * cout) + nag1 - srmo + 90, switemp, 20)
                            End If

                            gyou2(86 + (nag2 + 650) + 250, (makey * cout) + nag1 - srmo + 120, monstkota1(cout + 1), 20)
                            gyou2(86 + (nag2 + 650) + 250 + 70, (makey * cout) + nag1 - srmo + 150, monstkota2(cout + 1), 20)

                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 70)
                        Else
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 210, ban0 & "," & ban1, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)
                            If makezs2.Trim() <> switemp Then
                                gyou2(86 + (nag2) + 250 + 70, (makey * cout) + makey + nag1 - srmo + 90, switemp, 20)
                            End If
                            gyou2(86 + (nag2) + 250, (makey * cout) + makey + nag1 - srmo + 120, monstkota1(cout + 1), 20)
                            gyou2(86 + (nag2) + 250 + 70, (makey * cout) + makey + nag1 - srmo + 150, monstkota2(cout + 1), 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 70)

                        End If
                    Case 6
                        gyoused = mondai(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)
                        If cout Mod 2 = 0 Then
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + (nag2 + 650) + 400, (makey * cout) + nag1 - srmo + 130, ban0 & "," & ban1, 20)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)

                            ' The alignment is measured from make3 and makezs1 exactly as in the
                            ' RadioButton5 section's case 6.
                            slash1 = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, makezs1, 20)

                            gyou2(86 + (nag2 + 650) + 220 + slash1 - kubunn, (makey * cout) + nag1 - srmo + 30, makezs1, 20)

                            kubunn = GyouIti(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, switemp, 20)
                            gyou2(86 + (nag2 + 650) + 220 + slash1 - kubunn, (makey * cout) + nag1 - srmo + 60, switemp, 20)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 90, monstkota1(cout + 1), 20)
                        Else
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 400, (makey * cout) + makey + nag1 - srmo + 130, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            slash1 = GyouIti(86 + (nag2) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 220 + slash1 - kubunn, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)

                            kubunn = GyouIti(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, switemp, 20)
                            gyou2(86 + (nag2) + 220 + slash1 - kubunn, (makey * cout) + makey + nag1 - srmo + 60, switemp, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 90, monstkota1(cout + 1), 20)
                        End If
                    Case 7
                        gyoused = mondai(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota1(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make5 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make6 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make7 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make8 = gyoused.Substring(0, slash1)
                        make9 = gyoused.Substring(slash1 + 1)

                        If monstkota2(cout + 1) <> "" Then
                            gyoused = monstkota2(cout + 1)
                            slash1 = gyoused.IndexOf("\")
                            ans1 = gyoused.Substring(0, slash1)
                            ans2 = gyoused.Substring(slash1 + 1)
                        Else

                            ans1 = ""
                            ans2 = ""
                        End If

                        If cout Mod 2 = 0 Then
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 200, ban0 & "," & ban1, 20)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo, make3, 20)
                            ' The case 7 step rows and rules repeat the RadioButton5 layout,
                            ' placed from cout 5's row.
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            gyou2(86 + (nag2 + 650) + 220 + 250, (makey * cout) + nag1 - srmo + 60 - 20, switemp, 20)

                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 450, (makey * cout) + nag1 - srmo + 70)

                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 100, make5, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2 + 650) + 220, (makey * cout) + nag1 - srmo + 160, make8, 20)
                            gyou2(86 + (nag2 + 650) + 220 + 250, (makey * cout) + nag1 - srmo + 160 - 20, make9, 20)
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 200, (makey * cout) + nag1 - srmo + 170, 86 + (nag2 + 650) + 450, (makey * cout) + nag1 - srmo + 170)

                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 160, ans2, 20)
                        Else

                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 350, (makey * cout) + makey + nag1 - srmo + 200, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)


                            gyou2(86 + (nag2) + 220 + 250, (makey * cout) + makey + nag1 - srmo + 60 - 20, switemp, 20)

                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 450, (makey * cout) + makey + nag1 - srmo + 70)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 100, make5, 20)

                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2) + 220, (makey * cout) + makey + nag1 - srmo + 160, make8, 20)
                            gyou2(86 + (nag2) + 220 + 250, (makey * cout) + makey + nag1 - srmo + 160 - 20, make9, 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 200, (makey * cout) + makey + nag1 - srmo + 170, 86 + (nag2) + 450, (makey * cout) + makey + nag1 - srmo + 170)

                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 160, ans2, 20)

                        End If
                    Case 8
                        gyoused = mondai(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make4 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs2 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota1(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make5 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make6 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make7 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        make8 = gyoused.Substring(0, slash1)
                        make9 = gyoused.Substring(slash1 + 1)

                        If monstkota2(cout + 1) <> "" Then
                            gyoused = monstkota2(cout + 1)
                            slash1 = gyoused.IndexOf("\")
                            ans1 = gyoused.Substring(0, slash1)
                            ans2 = gyoused.Substring(slash1 + 1)
                        Else

                            ans1 = ""
                            ans2 = ""
                        End If

                        If cout Mod 2 = 0 Then
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 200, ban0 & "," & ban1, 20)

                            ' Case 8 moves case 7's step rows 100 px right, as in the RadioButton5
                            ' section.
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 60, makezs2, 20)

                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 70, 86 + (nag2 + 650) + 550, (makey * cout) + nag1 - srmo + 70)

                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 100, make5, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2 + 650) + 320, (makey * cout) + nag1 - srmo + 160, make8, 20)
                            g.DrawLine(pen1b, 86 + (nag2 + 650) + 300, (makey * cout) + nag1 - srmo + 170, 86 + (nag2 + 650) + 550, (makey * cout) + nag1 - srmo + 170)

                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 160, ans2, 20)
                        Else

                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)
                            gyou2(86 + (nag2) + 350, (makey * cout) + makey + nag1 - srmo + 200, ban0 & "," & ban1, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 30, makezs1, 20)
                            gyou2(86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 30, make4, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 60, makezs2, 20)


                            g.DrawLine(pen1b, 86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 70, 86 + (nag2) + 550, (makey * cout) + makey + nag1 - srmo + 70)

                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 100, make5, 20)

                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 130, make6, 20)
                            gyou2(86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 130, make7, 20)
                            gyou2(86 + (nag2) + 320, (makey * cout) + makey + nag1 - srmo + 160, make8, 20)
                            g.DrawLine(pen1b, 86 + (nag2) + 300, (makey * cout) + makey + nag1 - srmo + 170, 86 + (nag2) + 550, (makey * cout) + makey + nag1 - srmo + 170)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 130, ans1, 20)
                            gyou2(86 + (nag2), (makey * cout) + makey + nag1 - srmo + 160, ans2, 20)
                        End If
                    Case 9

                        gyoused = mondai(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make1 = gyoused.Substring(0, slash1)
                        make2 = gyoused.Substring(slash1 + 1)

                        gyoused = monkotas(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        ban0 = gyoused.Substring(0, slash1)
                        ban1 = gyoused.Substring(slash1 + 1)

                        gyoused = monstkota0(cout + 1)
                        slash1 = gyoused.IndexOf("\")
                        make3 = gyoused.Substring(0, slash1)
                        gyoused = gyoused.Substring(slash1 + 1)
                        slash1 = gyoused.IndexOf("\")
                        makezs1 = gyoused.Substring(0, slash1)
                        switemp = gyoused.Substring(slash1 + 1)

                        makezs2 = monstkota1(cout + 1)
                        make9 = monstkota2(cout + 1)
                        If cout Mod 2 = 0 Then
                            gkakko(650 + 70, (makey * cout) + nag1 - srmo + 10, 150)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo, make1, 20)
                            gyou2(86 + (nag2 + 650), (makey * cout) + nag1 - srmo + 55, make2, 20)

                            ' Case 9 aligns makezs1 and switemp on make3's "=", as in the
                            ' RadioButton5 section.
                            gyou2(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo, make3, 20)
                            slash1 = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo + 50, makezs1, 35)
                            gyou2(86 + (nag2 + 650) + slash1 - kubunn + 160, (makey * cout) + nag1 - srmo + 50, makezs1, 35)

                            kubunn = GyouIti(86 + (nag2 + 650) + 160, (makey * cout) + nag1 - srmo + 100, switemp, 35)
                            gyou2(86 + (nag2 + 650) + slash1 - kubunn + 160, (makey * cout) + nag1 - srmo + 100, switemp, 35)

                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 50, makezs2, 35)
                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 100, make9, 35)

                            gyou2(86 + (nag2 + 650) + 350, (makey * cout) + nag1 - srmo + 150, ban0 & "," & ban1, 35)
                        Else
                            gkakko((nag2 + 70), (makey * cout) + makey + nag1 - srmo + 10, 150)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo, make1, 20)
                            gyou2(86 + nag2, (makey * cout) + makey + nag1 - srmo + 55, make2, 20)

                            gyou2(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            slash1 = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo, make3, 20)
                            kubunn = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo + 50, makezs1, 35)
                            gyou2(86 + nag2 + slash1 - kubunn + 160, (makey * cout) + makey + nag1 - srmo + 50, makezs1, 35)

                            kubunn = GyouIti(86 + nag2 + 160, (makey * cout) + makey + nag1 - srmo + 100, switemp, 35)
                            gyou2(86 + nag2 + slash1 - kubunn + 160, (makey * cout) + makey + nag1 - srmo + 100, switemp, 35)

                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 50, makezs2, 35)
                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 100, make9, 35)

                            gyou2(86 + nag2 + 350, (makey * cout) + makey + nag1 - srmo + 150, ban0 & "," & ban1, 35)
                        End If

                End Select

            Next

        End If


        ' Draws only the equation or proportion in slot 5.
        If Form121.RadioButton7.Checked = True Then

            ' This section draws only slot 5 in the left column, with no "(n)" label.
            g1 = 5
            makey = 125

            srmo = 100 '戻る幅

            ' The same colon test picks between the proportion heading and the equation heading.
            If mondai(5).IndexOf("：") > 0 Then
                mondai(0) = "次の比例式のxの値を求めなさい。"
                gyou2(0, 580, mondai(0), 30)
                ' nag1 still holds the value left by the earlier sections: 1020 after the answer
                ' loop, or 1010 if the RadioButton5 or RadioButton6 section ran.
                gyou2(0, 600 + nag1, mondai(0), 30)
            Else
                mondai(0) = "次の方程式を解きなさい。"
                gyou2(0, 580, mondai(0), 30)
                gyou2(0, 600 + nag1, mondai(0), 30)
            End If
            ' nag1 = -30 puts the question at y 620, as in the RadioButton5 section.
            nag1 = -30

            For cout = 5 To 5
                If cout Mod 2 = 0 Then
                    ' Six half-width spaces take 6 × 14 = 84 px, the same as "(１)  " (14 + 28 + 14
                    ' + 14 + 14). The equation therefore starts where a labelled one would.
                    gyou2(650, (makey * cout) + nag1 - srmo, "      " & mondai(cout), 35)
                Else
                    ' For slot 5 this lands at 625 + 125 - 30 - 100 = 620.
                    gyou2(0, (makey * cout) + makey + nag1 - srmo, "      " & mondai(cout), 35)
                End If

            Next

            ' nag1 = 1010 puts the answer copy at 1660 and its working lines at 1710, 1760 and
            ' 1810.
            nag1 = 1010

            For cout = 5 To 5
                If cout Mod 2 = 0 Then
                    gyou2(650, (makey * cout) + nag1 - srmo, "      " & mondai(cout), 35)
                    If monstkota0(cout) <> "" Then

                        gyou2(nag2 + 650, (makey * cout) + nag1 - srmo + 50, monstkota0(cout), 35)
                        ' The y argument only goes to GyouIti, which ignores it.
                        slash1 = GyouIti(nag2 + 650, (75 * cout) + nag1, monstkota0(cout), 35)
                    End If
                    If monstkota1(cout) <> "" Then
                        kubunn = GyouIti(nag2 + 650, (75 * cout) + nag1, monstkota1(cout), 35)
                        gyou2(nag2 + 650 + slash1 - kubunn, (makey * cout) + nag1 + 50 - srmo + 50, monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        kubunn = GyouIti(nag2 + 650, (75 * cout) + nag1, monstkota2(cout), 35)

                        gyou2(nag2 + 650 + slash1 - kubunn, (makey * cout) + nag1 + 100 - srmo + 50, monstkota2(cout), 35)
                    End If
                Else
                    ' The answer copy keeps the six-space indent, so its text lines up with the
                    ' question above it.
                    gyou2(0, (makey * cout) + makey + nag1 - srmo, "      " & mondai(cout), 35)
                    If monstkota0(cout) <> "" Then
                        ' The first working line is drawn unshifted at the 70 px indent and
                        ' provides the reference "=".
                        gyou2(nag2, (makey * cout) + makey + nag1 - srmo + 50, monstkota0(cout), 35)
                        slash1 = GyouIti(nag2, (75 * cout) + nag1, monstkota0(cout), 35)

                    End If
                    If monstkota1(cout) <> "" Then
                        ' The second and third working lines are shifted by slash1 - kubunn so
                        ' that their "=" falls under the first line's "=".
                        kubunn = GyouIti(nag2, (75 * cout) + nag1, monstkota1(cout), 35)
                        gyou2(nag2 + slash1 - kubunn, (makey * cout) + makey + nag1 + 50 - srmo + 50, monstkota1(cout), 35)
                    End If
                    If monstkota2(cout) <> "" Then
                        kubunn = GyouIti(nag2, (75 * cout) + nag1, monstkota2(cout), 35)
                        gyou2(nag2 + slash1 - kubunn, (makey * cout) + makey + nag1 + 100 - srmo + 50, monstkota2(cout), 35)

                    End If
                End If

            Next

        End If


        ' Button1 and the clipboard both read PictureBox1.Image, and this is the only place it is
        ' set.
        PictureBox1.Image = img

    End Sub
    ''' <summary>
    ''' Clicking the picture asks whether to copy it, and on Yes puts PictureBox1's image on the
    ''' clipboard.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The Yes/No box returns the button pressed. Only Yes leads to the copy.
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo,
                                                     MessageBoxIcon.Asterisk)
        If result = System.Windows.Forms.DialogResult.Yes Then
            ' Passing True to SetDataObject keeps the image on the clipboard after the application
            ' exits.
            With PictureBox1
                'OK の場合 クリップボードにコピー
                If .Image IsNot Nothing Then Clipboard.SetDataObject(.Image, True)
            End With
            ' The confirmation follows the copy step in the same Yes branch.
            MessageBox.Show("クリックボードにコピーしました。")

        End If
    End Sub
End Class
