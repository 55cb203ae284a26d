''' <summary>
''' Draws a two-part test sheet from the problem arrays and settings held by Form81: the upper half
''' shows six problems and the lower half, 1040 px down, repeats them with answers. Form86_Load
''' picks a font set, copies the arrays and lays out the sheet by the mode in moniti(1). It calls
''' gyou2 to render an inline markup of fractions, roots and powers, GyouIti to measure where "="
''' falls so rows line up, and gkakko for braces. Everything paints through the shared g onto img,
''' which PictureBox1 shows, Button1 prints to fit one page, and a click copies to the clipboard.
''' </summary>
Public Class Form86
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)  'pictureboxに設定する画像(縦長に設定)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the sheet. Form86_Load draws it through g and shows it in PictureBox1, whose image
    ''' the print and clipboard copy read. Its 1310×1940 size matches the picture box.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)   'ウィンドウに表示されている画像
    ''' <summary>
    ''' g stays bound to img for the form's whole life. gyou2 and gkakko draw through this field
    ''' rather than through a parameter, so every element they lay out lands on img and nowhere
    ''' else.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)  'ペイントするためのGraphicsオブジェクト
    Dim img2 As New Bitmap(600, 600)   'ウィンドウに表示されている画像
    Dim g2 As Graphics = Graphics.FromImage(img2)  'ペイントするためのGraphicsオブジェクト
    ''' <summary>
    ''' img3 and its g3 are where gyou23 and kakko draw. GDI+ keeps nothing drawn outside a bitmap,
    ''' so only the first 300 px across and 600 px down survive on this image.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)   'ウィンドウに表示されている画像
    Dim g3 As Graphics = Graphics.FromImage(img3)  'ペイントするためのGraphicsオブジェクト
    Dim pic As New Bitmap(600, 600)   'ウィンドウに表示されている画像
    Dim pg As Graphics = Graphics.FromImage(pic)  'ペイントするためのGraphicsオブジェクト
    ''' <summary>
    ''' These fonts are created once with the form. Form86_Load copies one of two sets into
    ''' fonttype1 to fonttype4. Some layout branches use fnti, fnt, fntt, fntcc or fntc directly, so
    ''' the bold setting does not reach them.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' fntb, fnttb, fntccb and fntTaitol2 make up the bold set; fnt, fntt, fntcc and fntTaitol1
    ''' make up the regular one. Each pair shares family and size, and every advance in the layout
    ''' code is a fixed pixel count, so switching sets never moves anything.
    ''' </summary>
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' pen1b draws every rule, fraction bar, root overbar, arc and rectangle on the sheet.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New System.Random()
    ''' <summary>
    ''' VB takes the upper bound here, so these arrays hold 101 entries (0 to 100); mondai holds
    ''' 121.
    ''' </summary>
    Public moniti As Integer() = New Integer(100) {}
    ''' <summary>
    ''' monkotas(n) is problem n's short answer. Mode 4 draws it whole under the problem, while
    ''' modes 5 to 7 split it at one "\" into two parts.
    ''' </summary>
    Public monkotas As String() = New String(100) {}
    ''' <summary>
    ''' mondai(n) is problem n's text in gyou2's markup. Modes 4 to 7 also need it to hold "\"
    ''' separators, which Form86_Load cuts into separate rows.
    ''' </summary>
    Public mondai As String() = New String(120) {}
    ''' <summary>
    ''' monstkota(n) is answer working for problem n: whole lines in modes 1 and 3, and
    ''' "\"-separated fields in modes 5 to 7.
    ''' </summary>
    Public monstkota As String() = New String(100) {}
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 (body text), fonttype2 (small digits for powers), fonttype3 (italic letters) and
    ''' fonttype4 (titles) are assigned only in Form86_Load. gyou2, gyou23 and GyouIti read them, so
    ''' running those before Load sets them hands DrawString a null Font, which throws
    ''' ArgumentNullException.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Shift_JIS byte count: 1 for a half-width character, 2 for a full-width one. The layout
    ''' routines use it to tell character widths apart.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        'バイト数を返す（Shift－JIS）
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        '第２引数に指定した文字数分、文字列を取得する(Right関数)
        '第２引数の変数が、第１引数の文字列以上の文字数でも対応（定義しない場合は、第１引数の値を戻す）
        If (iLength > stTarget.Length) Then
            ' Assigning the function name returns that value when End Function is reached, so
            ' sRight("ab", 5) gives "ab".
            sRight = stTarget
        Else
            ' For "abcde" and 2 this takes Substring(3), giving "de". An iLength equal to the
            ' length returns the whole string through this branch.
            Return stTarget.Substring(stTarget.Length - iLength)

        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is longer. Callers
    ''' pass IndexOf results, so a delimiter that is not found (-1) throws here.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        '第２引数に指定した文字数分、文字列を取得する(Left関数)
        '第２引数の変数が、第１引数の文字列以上の文字数でも対応（定義しない場合は、第１引数の値を戻す）
        If (iLength > stTarget.Length) Then
            ' sLeft("xy", 9) returns "xy" unchanged.
            sLeft = stTarget
        Else
            ' sLeft("1/2", 1) gives "1". A length of zero gives an empty string, which is what two
            ' adjacent markers such as "$$" produce.
            Return stTarget.Substring(0, iLength)

        End If
    End Function
    ''' <summary>
    ''' Builds one PrintDocument and binds both the print dialog and the page setup dialog to it, so
    ''' the printer choice and the margins both end up on the document that Print uses.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()


        ' The handler is attached before any dialog opens. Print then raises PrintPage, and
        ' pd_PrintPage supplies the only page.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdl As New PrintDialog()
        pdl.Document = pd

        ' Setting Document makes psd.PageSettings the document's DefaultPageSettings. The margins
        ' set below are therefore the ones that e.MarginBounds reports in pd_PrintPage.
        Dim psd As New PageSetupDialog()
        psd.Document = pd

        ' Margins are in hundredths of an inch, so 150 is 1.5 in on each side. They are set before
        ' the page setup dialog opens so that it shows them.
        psd.PageSettings.Margins.Top = 150
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150

        ' Printing needs OK in both the print dialog and the page setup dialog; cancelling either
        ' prints nothing.
        If pdl.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then

                '印刷開始
                pd.Print()
            End If
        End If
    End Sub
    Private Sub pd_PrintPage(sender As Object, e As Printing.PrintPageEventArgs)
        ' MarginBounds is the area inside the 1.5 in margins, in hundredths of an inch, the
        ' printer Graphics' default unit.
        Dim m As Rectangle = e.MarginBounds
        ' The image is read from the picture box at print time. It is the same object the
        ' clipboard copy reads.
        Dim pimg As Image = Me.PictureBox1.Image
        ' VB's / operator yields Double, so the ratios are not truncated. For a 650×900 margin box
        ' the ratios are 650/1310 ≈ 0.496 and 900/1940 ≈ 0.464, and the smaller one wins, so the
        ' height fills the box.
        Dim scale As Double = Math.Min(m.Width / pimg.Width, m.Height / pimg.Height)
        ' The sheet keeps the margin box's top-left corner and is not centred. At scale 0.464 it
        ' becomes 608×900, leaving 42 units free on the right.
        m = New Rectangle(m.X, m.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' The whole sheet, questions and answers, is scaled to fit the margin rectangle, keeping
        ' its proportions. HasMorePages false ends the job after this one page.
        e.Graphics.DrawImage(Me.PictureBox1.Image, m)

        e.HasMorePages = (false)
    End Sub
    ''' <summary>
    ''' Draws a "{" stretched to 30 × bai px onto g3. The white background of the 30×60 scratch
    ''' image is stretched with it and covers whatever is already underneath.
    ''' </summary>
    Sub kakko(xx As Integer,yy As Integer,bai As Integer)
        ' A fresh 30×60 bitmap per call holds one "{" on opaque white. It is disposed, with its
        ' Graphics, before the method returns.
        Dim img1 As New Bitmap(30, 60)   'ウィンドウに表示されている画像
        Dim g1 As Graphics = Graphics.FromImage(img1)  'ペイントするためのGraphicsオブジェクト
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height scales, because the width stays 30: bai = 60 draws the glyph at its own
        ' size, and bai = 150 stretches it 2.5 times. The corner lands 10 px left of and 13 px
        ' above (xx, yy).
        g3.DrawImage(img1, xx-10, yy-13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko but onto the page through g. Modes 5 to 7 pass 150 so the brace spans both
    ''' rows.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)   'ウィンドウに表示されている画像
        Dim g1 As Graphics = Graphics.FromImage(img1)  'ペイントするためのGraphicsオブジェクト
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The white fill covers whatever g already holds inside the 30 × bai box at (xx − 10, yy −
        ' 13). A brace must therefore be drawn before any text that overlaps that box.
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one markup string on the page through g, left to right from (xx, yy + 12), wrapping
    ''' by su. Single marker characters draw superscripts, tall brackets and stacked signs. Paired
    ''' markers enclose roots, fractions and styled runs, so every opening marker in st needs its
    ''' closing partner.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' i2 is the pen's x offset from xx on the current line, and su2 is the width used so far,
        ' in half-width units. Both reset on each wrap, while yy grows by yy2.
        Dim i2 As Integer, su2 As Integer, yy2 As Integer, sg As String, ns As String, sup As Integer
        ' bun is the running x across a fraction's numerator, rs the centring shift, and d and p
        ' the places where a numerator root's overbar starts. uc, ue, d, bun2 and tn are zeroed at
        ' the start of each fraction.
        Dim p As Integer, h As Integer, uc As Integer, ue As Integer, rs As Integer, bun As Integer, d As Integer, bun2 As Integer
        Dim sn As String, eq As String, namae As String, wuo As Integer, tn As Integer, sn2 As String
        ' One scratch bitmap serves all four tall-bracket markers in this call. Each use refills
        ' it white first, so no earlier glyph carries over.
        Dim img1 As New Bitmap(50, 100)   'ウィンドウに表示されている画像
        Dim g1 As Graphics = Graphics.FromImage(img1)  'ペイントするためのGraphicsオブジェクト
        ' fla starts False on every call and then holds across the whole string. A marker early in
        ' st therefore changes denominators in every later fraction of that call.
        Dim fla As Boolean

        fla = False
        yy2 = 40
        ' All text sits 12 px below the given y. Numerators go back up by 12 and denominators go
        ' down by 11.
        yy = 12 + yy
        i2 = 0
        su2 = 0
        ' Each pass handles the token at the head of st, and the Remove at the bottom drops one
        ' character. The pass count is fixed at st's starting length, so every branch that eats
        ' more than one character appends spaces to keep st from running out before the last pass.
        For i As Integer = 1 To st.Length

            ' "Þ" and "Ý" draw nothing. They set and clear fla, which drops plain denominator
            ' characters by 4 px in later fractions.
            If Strings.Left(st, 1) = "Þ" Then
                ' Neither marker moves i2 or su2, yet each still uses up one pass like any other
                ' character.
                fla = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fla = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                ' Lower-case letters use the italic fonttype3, raised 4 px. "m" and "w" take 22
                ' px; other letters take 15.
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i2 = i2 + 22
                Else
                    i2 = i2 + 15
                End If
                ' A letter counts one unit even at 22 px. A run of "m" therefore reaches the pixel
                ' limit before the unit limit: with su = 30, 37 of them pass 810 px.
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' After this step st starts at the closing "$", which the Remove at the bottom
                ' drops, so the whole segment costs one pass. The 3 + body length + 2 appended
                ' spaces draw as blanks at the end. If there is no closing "$", IndexOf gives -1
                ' and sLeft throws ArgumentOutOfRangeException.
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("$")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                ' "$...$" draws in the italic fnti and advances 32 px per character.
                g.DrawString(sn, fnti, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + sn.Length * 32
                ' su2 counts one unit per body character, whatever that character's Shift_JIS
                ' width.
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' "Ò" and "Ó" draw a small "2" or "3" raised 12 px. "~", "¡" and "^" draw a small
                ' "3", "4" or "2" on the text line.
                g.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket is drawn on a 50×100 scratch image and stretched to 50×200, twice
                ' the line height, so it spans a fraction's numerator and denominator. The scratch
                ' image is opaque white, so anything already drawn in that 50×200 box is covered;
                ' only later drawing shows on top of it.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The stretched image starts at yy − 12, the row on which fractions draw their
                ' numerators, so a bracket's top lines up with a numerator.
                g.DrawImage(img1, xx + i2 + 5, yy - 12, 50, 200)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + i2 + 3, yy - 12, 50, 200)
                ' A closing bracket advances 14 − 5 + 3 = 12 px, one more than an opening one. It
                ' is also placed 2 px further left (x + 3 against x + 5).
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' "Ú" and "Ù" use the same scratch image, stretch and advances as "Í" and "Ì",
                ' with curly glyphs.
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img1, xx + i2 + 5, yy - 12, 50, 200)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img1, xx + i2 + 3, yy - 12, 50, 200)
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("&")
                ' sn is the radicand. A missing second "&" makes IndexOf return −1, and sLeft
                ' throws just as it does for "$".
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                ' In "&radicand&" the √ is drawn in fnt. Radicand letters take 18 px, "^" draws a
                ' small "2", characters from "'" up to "9" take 15 px, and others take 23 px. The
                ' overbar is placed back from the end at 16 px per radicand character: for
                ' radicand "3" with √ at x, the bar runs from x + 28 to x + 39.
                g.DrawString("√", fnt, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 19
                su2 = su2 + 1
                eq = sn
                ' The radicand is walked one character at a time through eq, so each character
                ' gets its own font and advance instead of one DrawString for the whole radicand.
                For s As Integer = 1 To sn.Length
                    If Strings.Left(eq, 1) >= "a" And Strings.Left(eq, i) < "{" Then
                        g.DrawString(Strings.Left(eq, 1), fonttype3, Brushes.Black, xx + i2, yy - 6 + 3)
                        If Strings.Left(eq, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i2 = i2 + 18
                        Else
                            i2 = i2 + 18
                        End If
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) = "^" Then
                        ' This small "2" uses fntt directly, so it stays in regular weight even
                        ' when the bold set is chosen.
                        g.DrawString("2", fntt, Brushes.Black, xx + i2, yy)
                        i2 = i2 + 10
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) >= "'" And Strings.Left(eq, 1) < ":" Then
                        ' Digits sit 1 px below the √ text line (yy + 1) and letters 3 px above it
                        ' (yy − 3). The "'" to "9" range also takes in ( ) * + , - . and /.
                        g.DrawString(Strings.Left(eq, 1), fonttype1, Brushes.Black, xx + i2, yy - 6 + 7)
                        i2 = i2 + 15
                        su2 = su2 + 1
                    Else
                        ' Anything outside those ranges, such as a full-width character, takes 23
                        ' px.
                        g.DrawString(Strings.Left(eq, 1), fonttype1, Brushes.Black, xx + i2, yy - 6 + 7)
                        i2 = i2 + 23
                        su2 = su2 + 1
                    End If
                    eq = eq.Remove(0, 1)
                Next s
                g.DrawLine(pen1b, xx + i2 - sn.Length * 16 + 10, yy + 1, xx + i2 + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("@")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                ' "@...@" draws the segment as one string in fonttype1, advancing 16 px per
                ' character.
                g.DrawString(sn, fonttype1, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("¢")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                ' "¢...¢" draws the text with a shallow arc above it (185° to 355°). The arc is 24
                ' px wide for two characters and 36 px otherwise, and the text advances 16 px per
                ' character.
                g.DrawString(sn, fonttype1, Brushes.Black, xx + i2 + 3, yy)
                If sn.Length = 2 Then
                    ' For a three-character segment the arc spans i2 + 8 to i2 + 44, and i2 then
                    ' moves on by 48 px. For two characters it spans i2 + 8 to i2 + 32, and i2
                    ' moves 32.
                    g.DrawArc(pen1b, xx + i2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i2 + 8, yy - 2, 36, 10, 185, 170)
                End If

                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' "Æ" stacks "+" over "-", 10 px apart.
                g.DrawString("+", fonttype1, Brushes.Black, xx + i2 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + i2 + 3, yy + 8)
                i2 = i2 + 17
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' "#numerator/denominator#" fraction. Both parts are cut out here. The padding,
                ' which includes one full-width space counted as two units, covers the passes the
                ' parts used. A "/" or closing "#" that is not found makes sLeft throw.
                st = st.Remove(0, 1) + "  "
                wuo = st.IndexOf("/")
                sn = sLeft(st, wuo)
                st = st.Remove(0, wuo + 1) + "                   　  "
                ' For "#1/12#x" the first IndexOf finds "/" at 1, so sn = "1". The second finds
                ' "#" at 2 in "12#x…", so ns = "12". st is left starting at the closing "#", which
                ' the Remove at the bottom drops, so the whole fraction costs one pass.
                wuo = st.IndexOf("#")
                ns = sLeft(st, wuo)
                st = st.Remove(0, wuo) + "                    　 "
                ' Every fraction, including the two simple cases just below, starts 2 px after the
                ' current pen position.
                i2 = i2 + 2
                ' A numerator of "0" draws just "0". A denominator of "1" draws the numerator
                ' inline with no bar.
                If sn = "0" Then
                    ' The denominator is ignored here, and the pen moves 15 px.
                    g.DrawString("0", fonttype1, Brushes.Black, xx + i2, yy)
                    i2 = i2 + 15
                    su2 = su2 + 1
                ElseIf (ns = "1") Then
                    g.DrawString(sn, fonttype1, Brushes.Black, xx + i2, yy)
                    ' An inline numerator takes 15 px per character, one more than the 14 px a
                    ' plain character gets elsewhere.
                    i2 = i2 + sn.Length * 15
                    su2 = su2 + sn.ToString.Length
                ElseIf (sn.ToString.Length < ns.ToString.Length) Then
                    ' The shorter part moves right by 7 px per character of length difference,
                    ' half the 14 px step, to centre it. For "1" over "12", rs = 7.
                    rs = (ns.ToString.Length - sn.ToString.Length) * 7
                    ' bun starts 5 px past the pen, and each numerator character then adds its own
                    ' width to it.
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    For q As Integer = 0 To sn.Length - 1
                        If sn.Substring(q, 1) = "√" Then
                            ' Numerator glyphs sit at yy − 12, above the fraction bar, which is
                            ' drawn at yy + 13.
                            g.DrawString("√", fonttype1, Brushes.Black, bun + rs, yy - 12)
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            ' Root in the numerator. d marks where its overbar starts, uc = 6
                            ' lengthens the fraction bar, ue = 2 moves the denominator right, and
                            ' h counts the characters from "√" to the end.
                            uc = 6
                            ue = 2
                            p = bun
                            h = sn.Length - sn.IndexOf("√")
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            ' A stacked ± in the numerator puts "+" at yy − 14 and "−" at yy − 4,
                            ' and advances 14 px.
                            g.DrawString("+", fonttype1, Brushes.Black, bun + rs, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bun + rs, yy - 4)
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            ' Small "2" and "3" in the numerator are drawn 4 px right of bun and
                            ' advance only 10 px.
                            g.DrawString("2", fonttype2, Brushes.Black, bun + rs + 4, yy - 12)
                            bun = bun + 10
                        ElseIf sn.Substring(q, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, bun + rs + 4, yy - 12)
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                                ' Numerator letters sit 3 px above digits, at yy − 15, in the
                                ' italic fonttype3.
                                g.DrawString(sn.Substring(q, 1), fonttype3, Brushes.Black, bun + rs, yy - 12 - 5 + 2)

                            Else

                                g.DrawString(sn.Substring(q, 1), fonttype1, Brushes.Black, bun + rs, yy - 12)
                            End If
                            bun = bun + 14
                        End If
                        ' tn records the x just after a "+" or "-" that follows the root, so the
                        ' root's overbar can stop before that sign instead of covering the whole
                        ' numerator.
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    ' This overbar is drawn whenever the numerator holds a "√".
                    ' Its length is 15 px per character from the root on, less 7. For "2√3", h = 2
                    ' and the bar is 23 px.
                    If sn.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, p + rs, yy - 11, p + rs + 15 * h - 7, yy - 11)
                    End If
                    ' In this branch the denominator is the longer part and gets no rs or ue
                    ' shift. Its characters sit at a fixed 15 px pitch from xx + i2 + 5, so for
                    ' "12" they land at +5 and +20.
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then
                            g.DrawString(ns.Substring(w, 1), fonttype3, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 12 - 5 + 2)
                        ElseIf ns.Substring(w, 1) = "^" Then
                            ' Small powers in a denominator go 5 px further right and 2 px lower
                            ' than an ordinary denominator character.
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 5 + 5 + 15 * w, 23 + yy - 12 + 2)
                        ElseIf ns.Substring(w, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 5 + 5 + 15 * w, 23 + yy - 12 + 2)
                        ElseIf ns.Substring(w, 1) = "ß" Then
                            ' For "ß" or "á" at w = 0 the √ is at +5, and its overbar runs from
                            ' +30 to +40 or to +55. Setting fla here lowers every later plain
                            ' denominator character, in this fraction and in any that follow, from
                            ' yy + 11 to yy + 15.
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 8)
                            fla = True
                            g.DrawLine(pen1b, xx + i2 + 15 + 15 * (w + 1), 25 + yy - 9, xx + i2 + 15 + 15 * (w + 1) + 10, 25 + yy - 9)
                        ElseIf ns.Substring(w, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 8)
                            fla = True
                            g.DrawLine(pen1b, xx + i2 + 15 + 15 * (w + 1), 25 + yy - 9, xx + i2 + 15 + 15 * (w + 1) + 25, 25 + yy - 9)
                        Else
                            If fla = False Then
                                g.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 12)
                            Else
                                g.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 8)
                            End If

                        End If
                    Next w
                    ' The bar width comes from the denominator: 13 px per character plus 5, and
                    ' the bar runs from +5 to wuo + 13. For a denominator of "12", wuo = 31, the
                    ' bar runs from x + 5 to x + 44, and the next token starts 43 px on.
                    wuo = ns.ToString.Length * 13 + 5
                    g.DrawLine(pen1b, xx + i2 + 5, 25 + yy - 12, xx + i2 + wuo + 13, 25 + yy - 12)
                    i2 = i2 + wuo + 7 + 5
                    ' su2 charges the denominator's length plus one, whatever the numerator's
                    ' length.
                    su2 = su2 + ns.ToString.Length + 1
                Else
                    ' Here the denominator is the shorter part, so rs shifts it and not the
                    ' numerator.
                    rs = (sn.ToString.Length - ns.ToString.Length) * 7
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    For q As Integer = 0 To sn.Length - 1
                        ' In this branch the numerator is drawn unshifted from bun, and a root
                        ' records only d, where its overbar starts.
                        If sn.Substring(q, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, bun, yy - 12)
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            uc = 6
                            ue = 2
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, bun, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, bun, yy - 4)
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, bun + 4, yy - 12)
                            bun = bun + 10
                        ElseIf sn.Substring(q, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, bun + 4, yy - 12)
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                                ' Numerator letters here go at yy − 17, 2 px above where the
                                ' shorter-numerator branch puts them.
                                g.DrawString(sn.Substring(q, 1), fonttype3, Brushes.Black, bun, yy - 12 - 5)
                            Else
                                g.DrawString(sn.Substring(q, 1), fonttype1, Brushes.Black, bun, yy - 12)
                            End If
                            bun = bun + 14
                        End If
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    ' The overbar for a numerator root runs from d to tn when a sign after the
                    ' root was recorded. Otherwise it runs to 5 px past the last numerator
                    ' character.
                    If uc = 6 Then
                        bun2 = bun + 5
                        If bun2 > tn And tn > 0 Then
                            g.DrawLine(pen1b, d, yy - 11, tn, yy - 11)
                        Else
                            g.DrawLine(pen1b, d, yy - 11, bun2, yy - 11)
                        End If

                    End If
                    ' ue adds 2 px when the numerator has a root, so the denominator moves right
                    ' along with the wider numerator.
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then
                            g.DrawString(ns.Substring(w, 1), fonttype3, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 12 - 5 + 2)
                        ElseIf ns.Substring(w, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 5 + 5 + rs + ue + 15 * w, 23 + yy - 12 + 2)
                        ElseIf ns.Substring(w, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 5 + 5 + rs + ue + 15 * w, 23 + yy - 12 + 2)
                        ElseIf ns.Substring(w, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 8)
                            fla = True
                            g.DrawLine(pen1b, xx + i2 + 15 + rs + ue + 15 * (w + 1), 25 + yy - 9, xx + i2 + 15 + rs + ue + 15 * (w + 1) + 10, 25 + yy - 9)
                        ElseIf ns.Substring(w, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 8)
                            fla = True
                            g.DrawLine(pen1b, xx + i2 + 15 + rs + ue + 15 * (w + 1), 25 + yy - 9, xx + i2 + 15 + rs + ue + 15 * (w + 1) + 25, 25 + yy - 9)
                        Else
                            If fla = False Then
                                g.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 12)
                            Else
                                g.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 8)
                            End If

                        End If
                    Next w
                    ' When the numerator is at least as long, the bar is 14 px per numerator
                    ' character plus 5, plus uc (6) when the numerator has a root. For "12" over
                    ' "3", wuo = 33, the bar runs from x + 5 to x + 40, rs = 7 centres the "3",
                    ' and i2 moves 40 px.
                    wuo = sn.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + i2 + 5, 25 + yy - 12, xx + i2 + wuo + 7 + uc, 25 + yy - 12)
                    i2 = i2 + wuo + 7 + 5 + uc - 5
                    ' su2 charges the numerator's length plus one.
                    su2 = su2 + sn.ToString.Length + 1
                End If


            Else

                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i2, yy)
                ' Width comes from the Shift_JIS byte count. A one-byte character advances 14 px
                ' and counts one unit; a two-byte character advances 28 px and counts two. "°"
                ' falls in the two-byte branch but moves only 12 px. The full-width "(１)" labels
                ' are measured this way.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                    i2 = i2 + 14
                    su2 = su2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i2 = i2 + 12
                    Else
                        i2 = i2 + 28
                    End If
                    su2 = su2 + 2
                End If
            End If
            ' A line breaks once su2 reaches 2 × su half-width units or i2 passes 27 × su pixels.
            ' With su = 30 that is 60 units (30 full-width characters) or 810 px. Lines are 40 px
            ' apart.
            If su2 >= su * 2 Or i2 > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one is still at the
                ' head. Punctuation that would start the new line is drawn at the end of this one
                ' instead. The added space and the Remove here drop the current character, and the
                ' Remove below then drops the punctuation, so the pass count stays balanced.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sup = i2
                su2 = 0
                yy = yy + yy2
                ' The new line starts back at xx, with no hanging indent under a "(１)" label.
                i2 = 0

            End If
            st = st.Remove(0, 1)
        Next i
        ' The scratch Graphics is disposed before its bitmap. The form's g stays open for later
        ' calls.
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2, but most tokens are drawn onto g3 (the 300×600 image). It has no
    ''' "Þ"/"Ý" markers and no roots in denominators.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i2 As Integer, su2 As Integer, yy2 As Integer, sg As String, ns As String, sup As Integer
        Dim p As Integer, h As Integer, uc As Integer, ue As Integer, rs As Integer, bun As Integer, d As Integer, bun2 As Integer
        Dim sn As String, eq As String, namae As String, wuo As Integer, tn As Integer, sn2 As String
        Dim img1 As New Bitmap(50, 100)   'ウィンドウに表示されている画像
        Dim g1 As Graphics = Graphics.FromImage(img1)  'ペイントするためのGraphicsオブジェクト
        ' The 40 px pitch and the 12 px drop match gyou2, so a string takes the same relative
        ' positions on g3 that it would on the page.
        yy2 = 40
        yy = 12 + yy
        i2 = 0
        su2 = 0
        For i As Integer = 1 To st.Length

            ' Unlike gyou2, the letter test here compares only the first character with "a" and
            ' "z".
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + i2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i2 = i2 + 22
                Else
                    i2 = i2 + 15
                End If
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("$")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                g3.DrawString(sn, fnti, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + sn.Length * 32
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + i2 + 5, yy - 12, 50, 200)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + i2 + 3, yy - 12, 50, 200)
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + i2 + 5, yy - 12, 50, 200)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + i2 + 3, yy - 12, 50, 200)
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("&")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                ' The radicand uses fntcc for letters and fnt for other characters. These are
                ' fixed fonts rather than fonttype3 and fonttype1, so the bold setting does not
                ' reach them here.
                g3.DrawString("√", fnt, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 19
                su2 = su2 + 1
                eq = sn
                For s As Integer = 1 To sn.Length
                    If Strings.Left(eq, 1) >= "a" And Strings.Left(eq, i) < "{" Then
                        g3.DrawString(Strings.Left(eq, 1), fntcc, Brushes.Black, xx + i2, yy - 6 + 3)
                        If Strings.Left(eq, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i2 = i2 + 18
                        Else
                            i2 = i2 + 18
                        End If
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + i2, yy)
                        i2 = i2 + 10
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) >= "'" And Strings.Left(eq, 1) < ":" Then
                        g3.DrawString(Strings.Left(eq, 1), fnt, Brushes.Black, xx + i2, yy - 6 + 7)
                        i2 = i2 + 15
                        su2 = su2 + 1
                    Else
                        g3.DrawString(Strings.Left(eq, 1), fnt, Brushes.Black, xx + i2, yy - 6 + 7)
                        i2 = i2 + 23
                        su2 = su2 + 1

                    End If
                    eq = eq.Remove(0, 1)
                Next s
                g3.DrawLine(pen1b, xx + i2 - sn.Length * 16 + 10, yy + 1, xx + i2 + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("@")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                g3.DrawString(sn, fonttype1, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("¢")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                g3.DrawString(sn, fonttype1, Brushes.Black, xx + i2 + 3, yy)
                If sn.Length = 2 Then
                    g3.DrawArc(pen1b, xx + i2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + i2 + 8, yy - 2, 36, 10, 185, 170)
                End If

                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + i2 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + i2 + 3, yy + 8)
                i2 = i2 + 17
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + i2 + 3, yy - 12)
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                wuo = st.IndexOf("/")
                sn = sLeft(st, wuo)
                st = st.Remove(0, wuo + 1) + "                   　  "
                wuo = st.IndexOf("#")
                ns = sLeft(st, wuo)
                st = st.Remove(0, wuo) + "                    　 "
                i2 = i2 + 2
                If sn = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + i2, yy)
                    i2 = i2 + 15
                    su2 = su2 + 1
                ElseIf (ns = "1") Then
                    g3.DrawString(sn, fonttype1, Brushes.Black, xx + i2, yy)
                    i2 = i2 + sn.Length * 15
                    su2 = su2 + sn.ToString.Length
                ElseIf (sn.ToString.Length < ns.ToString.Length) Then
                    rs = (ns.ToString.Length - sn.ToString.Length) * 7
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    For q As Integer = 0 To sn.Length - 1
                        If sn.Substring(q, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bun + rs, yy - 12)
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            uc = 6
                            ue = 2
                            p = bun
                            h = sn.Length - sn.IndexOf("√")
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bun + rs, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bun + rs, yy - 4)
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bun + rs + 4, yy - 12)
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                                g3.DrawString(sn.Substring(q, 1), fonttype3, Brushes.Black, bun + rs, yy - 12 - 5 + 2)

                            Else

                                g3.DrawString(sn.Substring(q, 1), fonttype1, Brushes.Black, bun + rs, yy - 12)
                            End If
                            bun = bun + 14
                        End If
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    If sn.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, p + rs, yy - 11, p + rs + 15 * h - 7, yy - 11)
                    End If
                    ' The denominator tells only lower-case letters from everything else, so "^",
                    ' "~", "ß" and "á" are drawn as plain glyphs here.
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then
                            g3.DrawString(ns.Substring(w, 1), fonttype3, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + 15 * w, 23 + yy - 12)
                        End If
                    Next w
                    wuo = ns.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + i2 + 5, 25 + yy - 12, xx + i2 + wuo + 13, 25 + yy - 12)
                    i2 = i2 + wuo + 7 + 5
                    su2 = su2 + ns.ToString.Length + 1
                Else
                    rs = (sn.ToString.Length - ns.ToString.Length) * 7
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    For q As Integer = 0 To sn.Length - 1
                        If sn.Substring(q, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, bun, yy - 12)
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            uc = 6
                            ue = 2
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, bun, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, bun, yy - 4)
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, bun + 4, yy - 12)
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                                ' Numerator letters sit at yy − 15 in both fraction branches here,
                                ' whereas gyou2 raises them to yy − 17 when the numerator is the
                                ' longer part.
                                g3.DrawString(sn.Substring(q, 1), fonttype3, Brushes.Black, bun, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sn.Substring(q, 1), fonttype1, Brushes.Black, bun, yy - 12)
                            End If
                            bun = bun + 14
                        End If
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    If uc = 6 Then
                        bun2 = bun + 5
                        If bun2 > tn And tn > 0 Then
                            g3.DrawLine(pen1b, d, yy - 11, tn, yy - 11)
                        Else
                            g3.DrawLine(pen1b, d, yy - 11, bun2, yy - 11)
                        End If

                    End If
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then
                            g3.DrawString(ns.Substring(w, 1), fonttype3, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(ns.Substring(w, 1), fonttype1, Brushes.Black, xx + i2 + 5 + rs + ue + 15 * w, 23 + yy - 12)
                        End If
                    Next w
                    wuo = sn.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + i2 + 5, 25 + yy - 12, xx + i2 + wuo + 7 + uc, 25 + yy - 12)
                    i2 = i2 + wuo + 7 + 5 + uc - 5
                    su2 = su2 + sn.ToString.Length + 1
                End If


            Else

                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + i2, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                    i2 = i2 + 14
                    su2 = su2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i2 = i2 + 12
                    Else
                        i2 = i2 + 28
                    End If
                    su2 = su2 + 2
                End If
            End If
            If su2 >= su * 2 Or i2 > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + i2, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sup = i2
                su2 = 0
                yy = yy + yy2
                i2 = 0

            End If
            st = st.Remove(0, 1)
        Next i
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Applies gyou2's width rules without drawing and returns the x offset, relative to the start
    ''' of its line, at which the last "=" was met, or 0 if there is none. Callers use it to line up
    ''' "=" signs across answer lines.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim i2 As Integer, su2 As Integer, yy2 As Integer, sg As String, ns As String, sup As Integer
        Dim p As Integer, h As Integer, uc As Integer, ue As Integer, rs As Integer, bun As Integer, d As Integer, bun2 As Integer
        ' namae here is an Integer, not the String that gyou2 declares under the same name. It
        ' holds the i2 value of the most recent "=".
        Dim sn As String, eq As String, namae As Integer, wuo As Integer, tn As Integer, sn2 As String
        Dim img1 As New Bitmap(50, 100)   'ウィンドウに表示されている画像
        Dim g1 As Graphics = Graphics.FromImage(img1)  'ペイントするためのGraphicsオブジェクト
        Dim fla As Boolean

        fla = False
        yy2 = 40
        yy = 12 + yy
        i2 = 0
        su2 = 0
        For i As Integer = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                fla = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fla = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i2 = i2 + 22
                Else
                    i2 = i2 + 15
                End If
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' "=" here records the position, then advances i2 by the 14 px that gyou2
                ' gives it.
                namae = i2
                i2 = i2 + 14
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("$")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                i2 = i2 + sn.Length * 32
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket branches draw only on this method's own scratch image, never on g or
                ' g3, so measuring leaves the sheet untouched.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                i2 = i2 + 11
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                i2 = i2 + 14 - 5 + 3
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("&")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                i2 = i2 + 19
                su2 = su2 + 1
                eq = sn
                For s As Integer = 1 To sn.Length
                    If Strings.Left(eq, 1) >= "a" And Strings.Left(eq, i) < "{" Then
                        If Strings.Left(eq, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            i2 = i2 + 18
                        Else
                            i2 = i2 + 18
                        End If
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) = "^" Then
                        i2 = i2 + 10
                        su2 = su2 + 1
                    ElseIf Strings.Left(eq, 1) >= "'" And Strings.Left(eq, 1) < ":" Then
                        i2 = i2 + 15
                        su2 = su2 + 1
                    Else
                        i2 = i2 + 23
                        su2 = su2 + 1
                    End If
                    eq = eq.Remove(0, 1)
                Next s
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("@")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                wuo = st.IndexOf("¢")
                sn = sLeft(st, wuo)
                sn2 = ""
                For s As Integer = 1 To sn.Length + 2
                    sn2 = sn2 + " "
                Next s
                st = st.Remove(0, wuo) + sn2
                If sn.Length = 2 Then
                Else
                End If

                i2 = i2 + sn.Length * 16
                su2 = su2 + sn.Length

            ElseIf Strings.Left(st, 1) = "Æ" Then
                i2 = i2 + 17
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                i2 = i2 + 12
                su2 = su2 + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                wuo = st.IndexOf("/")
                sn = sLeft(st, wuo)
                ' The same padding as in gyou2 keeps the pass count identical to the drawing pass,
                ' and with it every wrap decision.
                st = st.Remove(0, wuo + 1) + "                   　  "
                wuo = st.IndexOf("#")
                ns = sLeft(st, wuo)
                st = st.Remove(0, wuo) + "                    　 "
                i2 = i2 + 2
                If sn = "0" Then
                    i2 = i2 + 15
                    su2 = su2 + 1
                ElseIf (ns = "1") Then
                    i2 = i2 + sn.Length * 15
                    su2 = su2 + sn.ToString.Length
                ElseIf (sn.ToString.Length < ns.ToString.Length) Then
                    ' In this branch the advance depends only on the denominator's length, so the
                    ' numerator and denominator loops below change nothing in the result.
                    rs = (ns.ToString.Length - sn.ToString.Length) * 7
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    For q As Integer = 0 To sn.Length - 1
                        If sn.Substring(q, 1) = "√" Then
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            uc = 6
                            ue = 2
                            p = bun
                            h = sn.Length - sn.IndexOf("√")
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                            Else

                            End If
                            bun = bun + 14
                        End If
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    If sn.IndexOf("√") > 0 Then

                    End If
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then

                        ElseIf ns.Substring(w, 1) = "^" Then

                        ElseIf ns.Substring(w, 1) = "ß" Then
                            fla = True

                        ElseIf ns.Substring(w, 1) = "á" Then
                            fla = True

                        Else
                            If fla = False Then

                            Else

                            End If

                        End If
                    Next w
                    wuo = ns.ToString.Length * 13 + 5
                    i2 = i2 + wuo + 7 + 5
                    su2 = su2 + ns.ToString.Length + 1
                Else
                    rs = (sn.ToString.Length - ns.ToString.Length) * 7
                    bun = xx + i2 + 5
                    uc = 0
                    d = 0
                    bun2 = 0
                    ue = 0
                    tn = 0
                    ' Here the numerator loop matters only through uc, which adds 6 px to the
                    ' advance when the numerator holds a "√". The other values it computes do not
                    ' reach the result.
                    For q As Integer = 0 To sn.Length - 1
                        If sn.Substring(q, 1) = "√" Then
                            d = bun + 15 + 5
                            bun = bun + 15 + 2
                            uc = 6
                            ue = 2
                        ElseIf sn.Substring(q, 1) = "Æ" Then
                            bun = bun + 14
                        ElseIf sn.Substring(q, 1) = "^" Then
                            bun = bun + 10
                        Else
                            If sn.Substring(q, 1) >= "a" And sn.Substring(q, 1) <= "z" Then
                            Else

                            End If
                            bun = bun + 14
                        End If
                        If uc = 6 Then
                            If sn.Substring(q, 1) = "+" Or sn.Substring(q, 1) = "-" Then
                                tn = bun + 5 - 14
                            End If
                        End If
                    Next q
                    If uc = 6 Then
                        bun2 = bun + 5
                        If bun2 > tn And tn > 0 Then

                        Else

                        End If

                    End If
                    For w As Integer = 0 To ns.Length - 1
                        If ns.Substring(w, 1) >= "a" And ns.Substring(w, 1) <= "z" Then

                        ElseIf ns.Substring(w, 1) = "^" Then

                        ElseIf ns.Substring(w, 1) = "ß" Then
                            fla = True

                        ElseIf ns.Substring(w, 1) = "á" Then
                            fla = True

                        Else
                            If fla = False Then

                            Else

                            End If

                        End If
                    Next w
                    wuo = sn.ToString.Length * 14 + 5
                    i2 = i2 + wuo + 7 + 5 + uc - 5
                    su2 = su2 + sn.ToString.Length + 1
                End If


            Else

                ' "=" excepted, characters that gyou2 draws plainly advance here by the same
                ' Shift_JIS rule.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then

                    i2 = i2 + 14
                    su2 = su2 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        i2 = i2 + 12
                    Else
                        i2 = i2 + 28
                    End If
                    su2 = su2 + 2
                End If
            End If
            ' Wrapping resets i2, so an "=" on a wrapped line is measured from that line's start,
            ' not from xx.
            If su2 >= su * 2 Or i2 > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sup = i2
                su2 = 0
                yy = yy + yy2
                i2 = 0

            End If
            st = st.Remove(0, 1)
        Next i
        g1.Dispose()
        img1.Dispose()
        ' An "=" as the very first character also yields 0, the same value as a string without
        ' one.
        Return (namae)
    End Function
    ''' <summary>
    ''' Runs when the form loads and draws the whole sheet. It reads settings and data from Form81,
    ''' clears img, draws both titles and name boxes, then runs the block for moniti(1) twice: for
    ''' the question half with a1 = 0 and for the answer half with a1 = 1040. Each mode block has
    ''' its own If, so only the matching mode draws problems; any other code leaves just the titles
    ''' and name boxes.
    ''' </summary>
    Private Sub Form86_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim a1 As Integer, yy1 As Integer, i6 As Integer, wuo As Integer
        ' moninum(1) to moninum(6) are the six problem numbers. Each one indexes the copied arrays
        ' directly.
        Dim i5 As Integer, moninum(6) As Integer, i7 As Integer, w1 As String, img16 As Bitmap, g16 As Graphics, w2 As String, w3 As String, math As Integer
        Dim sn As String, i2 As Integer, i3 As Integer, i4 As Integer, namae As String, sn1 As String, sn2 As String, sn3 As String, sn4 As String, sn5 As String
        Dim sn10 As String, sn11 As String, sn12 As String, sn13 As String, sn14 As String, sn15 As String, sn16 As String, sn17 As String, sn18 As String, sn19 As String
        Dim sn20 As String, sn21 As String, sn22 As String, sn23 As String, w4 As String, w11 As String, w12 As String, w13 As String
        Dim img17 As Bitmap, g17 As Graphics, img18 As Bitmap, g18 As Graphics, img19 As Bitmap, g19 As Graphics, img20 As Bitmap, g20 As Graphics
        ' RadioButton1 switches all four fonts to the bold set.
        If Form81.RadioButton1.Checked = True Then
            fonttype1 = fntb
            fonttype2 = fnttb
            fonttype3 = fntccb
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt
            fonttype3 = fntcc
            fonttype4 = fntTaitol1
        End If

        ' Indexes 0 to 100 are copied, and mondai's slots above 100 stay Nothing. mondai(0) holds
        ' the heading line drawn above the problems.
        For q As Integer = 0 To 100
            mondai(q) = Form81.mondai(q)
            moniti(q) = Form81.moniti(q)
            monstkota(q) = Form81.monstkota(q)
            monkotas(q) = Form81.monkotas(q)
        Next q
        ' The text boxes convert to Integer implicitly, so non-numeric text throws
        ' InvalidCastException. Slot 0 is not used. Each value indexes the problem arrays and must
        ' fall within them.
        moninum(1) = Form81.TextBox3.Text
        moninum(2) = Form81.TextBox4.Text
        moninum(3) = Form81.TextBox5.Text
        moninum(4) = Form81.TextBox6.Text
        moninum(5) = Form81.TextBox7.Text
        moninum(6) = Form81.TextBox8.Text
        ' Codes 2 and 22 use the mode 1 layout.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' A new Bitmap starts fully transparent, so this fill gives the sheet the white background
        ' that the display, the print and the clipboard copy all show.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 builds the title as "小テスト" plus TextBox1's text; otherwise TextBox2 is the
        ' whole title. The answer half adds "解答".
        If Form81.RadioButton40.Checked = True Then

            ' The question-half title starts at (190, 10) in the title font. The fixed-title form
            ' below starts at x 100.
            g.DrawString("小テスト" + Form81.TextBox1.Text, fonttype4, Brushes.Black, 10 + 180, 10)
        Else
            g.DrawString(Form81.TextBox2.Text, fonttype4, Brushes.Black, 10 + 90, 10)
        End If
        ' The name box is drawn on both halves only when RadioButton3 is checked.
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 50 + 750, 50)
            ' The name box spans x 740 to 1290 and y 30 to 90, with its label starting at (800,
            ' 50).
            g.DrawRectangle(pen1b, 10 + 730, 30, 550, 60)
        End If


        ' a1 is the answer half's vertical offset. Questions occupy y below 1040, and answers
        ' repeat the layout from y = 1040 on the same 1940 px image.
        a1 = 1040
        yy1 = 70
        If Form81.RadioButton40.Checked = True Then

            ' The answer title appends "解答" and sits 1040 px lower, at y 1050.
            g.DrawString("小テスト" + Form81.TextBox1.Text + "解答", fonttype4, Brushes.Black, 10 + 180, 10 + a1)
        Else
            g.DrawString(Form81.TextBox2.Text + "解答", fonttype4, Brushes.Black, 10 + 90, 10 + a1)
        End If
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 50 + 750, 50 + a1)
            g.DrawRectangle(pen1b, 10 + 730, 30 + a1, 550, 60)
        End If


        If moniti(1) = 1 Then
            ' The heading wraps at su = 20, that is, 40 half-width units or 540 px.
            gyou2(0, 90, mondai(0), 20)

            ' Six problems in two columns. Odd i go on the left at y = 125i + 25 (150, 400, 650);
            ' even i go on the right at x 650, y = 125i − 100 (150, 400, 650). Each pair shares a
            ' row, 250 px below the pair before.
            For i As Integer = 1 To 6

                If i Mod 2 = 0 Then
                    ' For i = 2 the text becomes "(２)  " followed by the problem. StrConv with
                    ' vbWide makes the digit full-width, so the label costs one unit more than an
                    ' ASCII digit would.
                    gyou2(650, i * 125 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 30)

                Else
                    gyou2(0, i * 125 + 125 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 30)
                End If

            Next i

        End If




        If moniti(1) = 1 Then
            ' The answer half wraps problem text at su = 35 (70 units, 945 px) instead of 30, so a
            ' long problem can break at a different point than it does on the question half.
            gyou2(0, 90 + a1, mondai(0), 20)
            For i As Integer = 1 To 6

                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 35)
                    ' The answer lines for problem n are monstkota(n), n + 10 and n + 20, each
                    ' drawn with "=" in front and 50 px below the one before. An empty string
                    ' skips its line. n must be at most 80, since the arrays end at index 100.
                    If monstkota(moninum(i)) <> "" Then

                        ' Answer lines get an "=" in front. In VB, Nothing compares equal to "",
                        ' so these checks also skip entries that were never set.
                        gyou2(yy1 + 650, i * 125 + a1 - 100 + 50, "=" + monstkota(moninum(i)), 35)
                    End If
                    If monstkota(moninum(i) + 10) <> "" Then

                        gyou2(yy1 + 650, i * 125 + a1 + 50 - 100 + 50, "=" + monstkota(moninum(i) + 10), 35)
                    End If
                    If monstkota(moninum(i) + 20) <> "" Then

                        gyou2(yy1 + 650, i * 125 + a1 + 100 - 100 + 50, "=" + monstkota(moninum(i) + 20), 35)
                    End If
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 35)
                    If monstkota(moninum(i)) <> "" Then

                        gyou2(yy1, i * 125 + 125 + a1 - 100 + 50, "=" + monstkota(moninum(i)), 35)
                    End If
                    If monstkota(moninum(i) + 10) <> "" Then

                        gyou2(yy1, i * 125 + 125 + a1 + 50 - 100 + 50, "=" + monstkota(moninum(i) + 10), 35)
                    End If
                    If monstkota(moninum(i) + 20) <> "" Then

                        gyou2(yy1, i * 125 + 125 + a1 + 100 - 100 + 50, "=" + monstkota(moninum(i) + 20), 35)
                    End If
                End If

            Next i

        End If



        ' a1 goes back to 0 because the mode 4 block starts with its question half. Each mode
        ' block sets a1 for the half it is drawing.
        a1 = 0

        ' When moniti(10) is 3, the mode 4 bar is 30 px longer.
        If moniti(10) = 3 Then
            i6 = 30
        Else
            i6 = 0
        End If

        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)

            For i As Integer = 1 To 6
                sn1 = ""
                sn2 = ""
                sn3 = ""
                sn = mondai(moninum(i))
                ' Mode 4 problems need two "\" separators. sn1 goes on the top row 40 px in, sn2
                ' and sn3 on the row 30 px below with sn2 40 px left of sn3, and a 180 px line
                ' runs under them at +72. Without two separators, Substring gets −1 and throws.
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn2 = sn.Substring(0, wuo)
                ' sn3 is everything after the second "\". Any further "\" stays inside it and
                ' reaches gyou2 as a plain character.
                sn3 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(750, i * 125 + a1 - 100 + 30, sn2, 15)
                    gyou2(790, i * 125 + a1 - 100, sn1, 15)
                    gyou2(790, i * 125 + a1 - 100 + 30, sn3, 15)
                    ' With i6 = 30 this bar runs from 750 to 960 instead of 750 to 930. In the
                    ' left column it runs from 100 to 310 instead of 280.
                    g.DrawLine(pen1b, 750, i * 125 + a1 - 100 + 72, 930 + i6, i * 125 + a1 - 100 + 72)
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(100, i * 125 + 125 - 100 + a1 + 30, sn2, 15)
                    gyou2(140, i * 125 + 125 - 100 + a1, sn1, 15)
                    gyou2(140, i * 125 + 125 - 100 + a1 + 30, sn3, 15)
                    g.DrawLine(pen1b, 100, i * 125 + 125 - 100 + 72, 280 + i6, i * 125 + 125 - 100 + 72)
                End If

            Next i

        End If

        ' yy1 = 0 replaces mode 1's 70, so mode 4's answer half uses the question half's x
        ' positions: 650 + 100 = 750 and 750 + 40 = 790.
        yy1 = 0
        a1 = 1040
        If moniti(1) = 4 Then

            gyou2(0, 90 + a1, mondai(0), 20)

            For i As Integer = 1 To 6
                sn1 = ""
                sn2 = ""
                sn3 = ""
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn2 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + yy1, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(650 + yy1 + 100, i * 125 + a1 - 100 + 30, sn2, 15)
                    gyou2(650 + yy1 + 100 + 40, i * 125 + a1 - 100, sn1, 15)
                    gyou2(650 + yy1 + 100 + 40, i * 125 + a1 - 100 + 30, sn3, 15)
                    g.DrawLine(pen1b, 650 + yy1 + 100, i * 125 + a1 - 100 + 72, 650 + yy1 + 100 + 180 + i6, i * 125 + a1 - 100 + 72)
                    ' The answer monkotas(n) goes on the row 60 px down, under sn1.
                    gyou2(650 + yy1 + 100 + 40, i * 125 + a1 - 100 + 60, monkotas(moninum(i)), 15)
                Else
                    gyou2(0 + yy1, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gyou2(100 + yy1, i * 125 + 125 - 100 + a1 + 30, sn2, 15)
                    gyou2(100 + yy1 + 40, i * 125 + 125 - 100 + a1, sn1, 15)
                    gyou2(100 + yy1 + 40, i * 125 + 125 - 100 + a1 + 30, sn3, 15)
                    g.DrawLine(pen1b, 100 + yy1, i * 125 + a1 + 125 - 100 + 72, 100 + yy1 + 180 + i6, i * 125 + a1 + 125 - 100 + 72)
                    gyou2(100 + yy1 + 40, i * 125 + a1 + 125 - 100 + 60, monkotas(moninum(i)), 15)
                End If

            Next i

        End If
        i2 = 0
        i4 = 20
        a1 = 0
        ' Mode 3's question half matches mode 1's, including the wrap at su = 30.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)

            For i As Integer = 1 To 6

                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 30)

                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 30)


                End If

            Next i

        End If
        a1 = 1040
        If moniti(1) = 3 Then
            yy1 = 300
        End If
        ' These apply in every mode, so in modes 5 to 7 yy1 is 0, 350 or 420, and every answer
        ' column moves right by that much.
        If moniti(2) = 2 Then
            yy1 = 350
        End If
        If moniti(2) = 3 Then
            yy1 = 420
        End If

        If moniti(1) = 3 Then
            gyou2(0, 90 + a1, mondai(0), 20)

            For i As Integer = 1 To 6

                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 35)
                    If monstkota(moninum(i)) <> "" Then

                        ' Unlike mode 1, the first answer line gets no "=" and shares the
                        ' problem's row. The next two lines sit 50 and 100 px lower.
                        gyou2(yy1 + 650, i * 125 + a1 - 100, monstkota(moninum(i)), 35)
                        ' i2 is not reset per problem. When monstkota(n) is empty, the previous
                        ' problem's offset (or 0) is used.
                        i2 = GyouIti(yy1 + 650, i * 125 + a1 - 100, monstkota(moninum(i)), 35)

                    End If
                    If monstkota(moninum(i) + 10) <> "" Then

                        ' GyouIti's result is measured from the line start and ignores its xx and
                        ' yy arguments. The positions passed here only mirror the gyou2 call.
                        i4 = GyouIti(yy1 + 650, i * 125 + a1 - 100, monstkota(moninum(i) + 10), 35)
                        ' Moving the line by i2 − i4 puts its "=" under the first line's "=". If
                        ' the first "=" is at 45 px and this one at 15 px, this line is drawn 30
                        ' px further right.
                        gyou2(yy1 + 650 + i2 - i4, i * 125 + a1 - 100 + 50, monstkota(moninum(i) + 10).ToString, 35)
                    End If
                    If monstkota(moninum(i) + 20) <> "" Then

                        i4 = GyouIti(yy1 + 650, i * 125 + a1 - 100, monstkota(moninum(i) + 20), 35)
                        gyou2(yy1 + 650 + i2 - i4, i * 125 + a1 - 100 + 100, monstkota(moninum(i) + 20), 35)
                    End If
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")  " + mondai(moninum(i)), 35)
                    If monstkota(moninum(i)) <> "" Then

                        gyou2(yy1, i * 125 + 125 + a1 - 100, monstkota(moninum(i)), 35)
                        i2 = GyouIti(yy1, i * 125 + 125 + a1 - 100, monstkota(moninum(i)), 35)

                    End If
                    If monstkota(moninum(i) + 10) <> "" Then

                        i4 = GyouIti(yy1, i * 125 + 125 + a1 - 100, monstkota(moninum(i) + 10), 35)
                        gyou2(yy1 + i2 - i4, i * 125 + 125 + a1 - 100 + 50, monstkota(moninum(i) + 10), 35)
                    End If
                    If monstkota(moninum(i) + 20) <> "" Then

                        i4 = GyouIti(yy1, i * 125 + 125 + a1 - 100, monstkota(moninum(i) + 20), 35)
                        gyou2(yy1 + i2 - i4, i * 125 + 125 + a1 - 100 + 100, monstkota(moninum(i) + 20), 35)
                    End If
                End If

            Next i

        End If
        a1 = 0
        If moniti(1) = 5 Then
            ' Modes 5 to 7 wrap the heading at su = 25, that is, 50 units or 675 px.
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
               
                sn = mondai(moninum(i))
                ' In modes 5 to 7 each problem is two rows split at "\", drawn 55 px apart and
                ' grouped by a 150 px brace from gkakko.
                wuo = sn.IndexOf("\")
                ' Only the first "\" splits here: sn1 is the text before it and sn3 everything
                ' after. A problem without one makes Substring get −1 and throw.
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    ' The brace image covers x 710 to 740 and runs from 3 px above to 147 px below
                    ' the problem's row. The two rows start at 736 + yy1.
                    gkakko(720, i * 125 + a1 + 10 - 100, 150)
                    ' yy1, set from moniti(2), shifts the question rows here as well as the answer
                    ' rows.
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)

                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                End If

            Next i
            a1 = 1040
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                ' monkotas(n) is split once and shown as "first,second" below the working.
                sn = monkotas(moninum(i))
                ' monkotas(n) needs one "\"; any further ones stay inside sn11.
                wuo = sn.IndexOf("\")
                sn10 = sn.Substring(0, wuo)
                sn11 = sn.Substring(wuo + 1)
                sn = monstkota(moninum(i))
                wuo = sn.IndexOf("\")
                ' monstkota(n) needs four "\" separators and gives five fields. The second field
                ' goes to sn14 and the third to sn13; sn14 is drawn 20 px left of sn13 on the same
                ' row.
                sn12 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn14 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn13 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn15 = sn.Substring(0, wuo)
                sn16 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, i * 125 + a1 - 100, "(10)", 35)
                    Else
                        gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    End If
                    gkakko(720, i * 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)
                    ' The answer pair goes 400 px right of the problem rows and 210 px below the
                    ' problem's row, written as "sn10,sn11".
                    gyou2(86 + yy1 + 650 + 400, i * 125 + a1 - 100 + 210, sn10 + "," + sn11, 20)
                    ' The working block sits 220 px right of the problem rows, on rows +0, +30 and
                    ' +60, with a 200 px rule at +70 under the third row.
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100, sn12, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 30, sn13, 20)
                    gyou2(86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 30, sn14, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 60, sn15, 20)
                    ' sn16 is drawn only when it differs from sn15 with its outer spaces trimmed.
                    If sn15.Trim <> sn16 Then
                        gyou2(86 + yy1 + 650 + 250 + 70, i * 125 + a1 - 100 + 90, sn16, 20)
                    End If
                    ' monstkota(n + 10) and monstkota(n + 20) are drawn without an empty check. An
                    ' empty string draws nothing, but an entry that is Nothing fails on st.Length
                    ' inside gyou2.
                    gyou2(86 + yy1 + 650 + 250, i * 125 + a1 - 100 + 120, monstkota(moninum(i) + 10), 20)
                    gyou2(86 + yy1 + 650 + 250 + 70, i * 125 + a1 - 100 + 150, monstkota(moninum(i) + 20), 20)
                    g.DrawLine(pen1b, 86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 70, 86 + yy1 + 650 + 400, i * 125 + a1 - 100 + 70)
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                    gyou2(86 + yy1 + 400, i * 125 + 125 + a1 - 100 + 210, sn10 + "," + sn11, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100, sn12, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 30, sn13, 20)
                    gyou2(86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 30, sn14, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 60, sn15, 20)
                    If sn15.Trim <> sn16 Then
                        gyou2(86 + yy1 + 250 + 70, i * 125 + 125 + a1 - 100 + 90, sn16, 20)
                    End If
                    gyou2(86 + yy1 + 250, i * 125 + 125 + a1 - 100 + 120, monstkota(moninum(i) + 10), 20)
                    gyou2(86 + yy1 + 250 + 70, i * 125 + 125 + a1 - 100 + 150, monstkota(moninum(i) + 20), 20)
                    g.DrawLine(pen1b, 86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 70, 86 + yy1 + 400, i * 125 + 125 + a1 - 100 + 70)
                End If

            Next i
        End If

        ' a1 is still 0 here, because the mode 5 block changes it only when it runs.
        If moniti(1) = 6 Then
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, i * 125 + a1 - 100, "(10)", 35)
                    Else
                        gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    End If


                    gkakko(720, i * 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                End If

            Next i
            a1 = 1040
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                sn = monkotas(moninum(i))
                wuo = sn.IndexOf("\")
                sn10 = sn.Substring(0, wuo)
                sn11 = sn.Substring(wuo + 1)
                ' Mode 6's working has three fields from two "\" separators: sn12, sn13 and sn16,
                ' on rows +0, +30 and +60.
                sn = monstkota(moninum(i))
                wuo = sn.IndexOf("\")
                sn12 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn13 = sn.Substring(0, wuo)
                sn16 = sn.Substring(wuo + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, i * 125 + a1 - 100, "(10)", 35)
                    Else
                        gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    End If


                    gkakko(720, i * 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)
                    ' The answer pair sits 130 px below the problem row here, against 210 px in
                    ' mode 5.
                    gyou2(86 + yy1 + 650 + 400, i * 125 + a1 - 100 + 130, sn10 + "," + sn11, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100, sn12, 20)
                    ' Rows sn13 and sn16 are moved by i2 − i4 so that their "=" lines up with
                    ' sn12's.
                    i2 = GyouIti(86 + yy1 + 650 + 220, i * 125 + a1 - 100, sn12, 20)

                    i4 = GyouIti(86 + yy1 + 650 + 220, i * 125 + a1 - 100, sn13, 20)

                    ' If sn13 has no "=", i4 is 0 and the row moves right by the whole of i2.
                    gyou2(86 + yy1 + 650 + 220 + i2 - i4, i * 125 + a1 - 100 + 30, sn13, 20)
                    i4 = GyouIti(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 60, sn16, 20)
                    gyou2(86 + yy1 + 650 + 220 + i2 - i4, i * 125 + a1 - 100 + 60, sn16, 20)
                    ' monstkota(n + 10) follows on row +90 without alignment.
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 90, monstkota(moninum(i) + 10), 20)
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                    gyou2(86 + yy1 + 400, i * 125 + 125 + a1 - 100 + 130, sn10 + "," + sn11, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100, sn12, 20)
                    i2 = GyouIti(86 + yy1 + 220, i * 125 + a1 - 100, sn12, 20)
                    i4 = GyouIti(86 + yy1 + 220, i * 125 + a1 - 100 + 125 + 30, sn13, 20)
                    gyou2(86 + yy1 + 220 + i2 - i4, i * 125 + 125 + a1 - 100 + 30, sn13, 20)
                    i4 = GyouIti(86 + yy1 + 220, i * 125 + a1 - 100 + 125 + 60, sn16, 20)

                    gyou2(86 + yy1 + 220 + i2 - i4, i * 125 + 125 + a1 - 100 + 60, sn16, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 90, monstkota(moninum(i) + 10), 20)
                End If
            Next i
        End If

        ' a1 is still 0 here, because the mode 5 and 6 blocks change it only when they run.
        If moniti(1) = 7 Then
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, i * 125 + a1 - 100, "(10)", 35)
                    Else
                        gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    End If


                    gkakko(720, i * 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)
                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                End If

            Next i
            a1 = 1040
            gyou2(0, 90 + a1, mondai(0), 25)
            For i As Integer = 1 To 6
                sn = mondai(moninum(i))
                wuo = sn.IndexOf("\")
                sn1 = sn.Substring(0, wuo)
                sn3 = sn.Substring(wuo + 1)
                sn = monkotas(moninum(i))
                wuo = sn.IndexOf("\")
                sn10 = sn.Substring(0, wuo)
                sn11 = sn.Substring(wuo + 1)
                sn = monstkota(moninum(i))
                wuo = sn.IndexOf("\")
                sn12 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn13 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn14 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn15 = sn.Substring(0, wuo)
                sn16 = sn.Substring(wuo + 1)
                ' Mode 7 takes a second five-field block from monstkota(n + 10). It is drawn 100
                ' px below the first, with its own line at +170.
                sn = monstkota(moninum(i) + 10)
                wuo = sn.IndexOf("\")
                sn17 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn18 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn19 = sn.Substring(0, wuo)
                sn = sn.Substring(wuo + 1)
                wuo = sn.IndexOf("\")
                sn20 = sn.Substring(0, wuo)
                ' Both five-field strings need at least four "\"; any further ones stay inside the
                ' last field.
                sn21 = sn.Substring(wuo + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, i * 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(720, i * 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1 + 650, i * 125 + a1 - 100 + 55, sn3, 20)
                    ' The answer pair goes 350 px right and 200 px below the problem row, under
                    ' both working blocks.
                    gyou2(86 + yy1 + 650 + 350, i * 125 + a1 - 100 + 200, sn10 + "," + sn11, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100, sn12, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 30, sn13, 20)
                    gyou2(86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 30, sn14, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 60, sn15, 20)
                    ' sn16 and sn21 sit 250 px right of their block and 20 px up.
                    gyou2(86 + yy1 + 650 + 220 + 250, i * 125 + a1 - 100 + 60 - 20, sn16, 20)
                    ' Each block's rule is 250 px long, from +200 to +450, drawn at +70 for the
                    ' first block and +170 for the second.
                    g.DrawLine(pen1b, 86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 70, 86 + yy1 + 650 + 450, i * 125 + a1 - 100 + 70)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 100, sn17, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 130, sn18, 20)
                    gyou2(86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 130, sn19, 20)
                    gyou2(86 + yy1 + 650 + 220, i * 125 + a1 - 100 + 160, sn20, 20)
                    gyou2(86 + yy1 + 650 + 220 + 250, i * 125 + a1 - 100 + 160 - 20, sn21, 20)
                    g.DrawLine(pen1b, 86 + yy1 + 650 + 200, i * 125 + a1 - 100 + 170, 86 + yy1 + 650 + 450, i * 125 + a1 - 100 + 170)

                Else
                    gyou2(0, i * 125 + 125 + a1 - 100, "(" + StrConv(i.ToString, vbWide) + ")", 35)
                    gkakko(70, i * 125 + 125 + a1 - 100 + 10, 150)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100, sn1, 20)
                    gyou2(86 + yy1, i * 125 + 125 + a1 - 100 + 55, sn3, 20)
                    gyou2(86 + yy1 + 350, i * 125 + 125 + a1 - 100 + 200, sn10 + "," + sn11, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100, sn12, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 30, sn13, 20)
                    gyou2(86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 30, sn14, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 60, sn15, 20)
                    gyou2(86 + yy1 + 220 + 250, i * 125 + 125 + a1 - 100 + 60 - 20, sn16, 20)
                    g.DrawLine(pen1b, 86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 70, 86 + yy1 + 450, i * 125 + 125 + a1 - 100 + 70)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 100, sn17, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 130, sn18, 20)
                    gyou2(86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 130, sn19, 20)
                    gyou2(86 + yy1 + 220, i * 125 + 125 + a1 - 100 + 160, sn20, 20)
                    gyou2(86 + yy1 + 220 + 250, i * 125 + 125 + a1 - 100 + 160 - 20, sn21, 20)
                    g.DrawLine(pen1b, 86 + yy1 + 200, i * 125 + 125 + a1 - 100 + 170, 86 + yy1 + 450, i * 125 + 125 + a1 - 100 + 170)

                End If

            Next i
        End If

        ' img is assigned last, so the picture box shows the finished sheet.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks first, and on Yes puts the displayed sheet on the clipboard as an image.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ret = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
