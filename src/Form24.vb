Imports System.Text

Public Class Form24

    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public sheet-sized bitmap paired with gc below. Field initializers create both when the form
    ''' object is constructed, before Form24_Load runs.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The sheet image is the same 1310 x 1940 size as PictureBox1, so it shows at one-to-one
    ''' scale. Problems fill the top half and the answer copy starts 1040 px down.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Every drawing call in gyou2, gkakko and Form24_Load ends up on img through this Graphics.
    ''' Field initializers run in declaration order, so img already exists when FromImage is called
    ''' here.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the 300 x 600 target that kakko and gyou23 draw on through g3. Anything drawn past x
    ''' = 300 or y = 600 falls outside the bitmap and is clipped.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' fnt and fntb are the two body-text choices for fonttype1. fnt is also used directly for the
    ''' √ sign of &amp; runs, and gyou23 uses it for the digits and symbols under those roots. Those
    ''' parts stay non-bold even with the bold set.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' These are the two title fonts for fonttype4, used for the title at the top of each half of
    ''' the sheet.
    ''' </summary>
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti draws $ runs in both layout methods whichever font set is chosen, so those runs never
    ''' turn bold.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)

    ''' <summary>
    ''' fntc is the Times New Roman 26 pt face that kakko and gkakko draw their brace in.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' fntcc and fntccb are the italic-letter choices for fonttype3. gyou23 also uses fntcc
    ''' directly for letters under a √.
    ''' </summary>
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)

    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt and fnttb are the exponent-digit choices for fonttype2. fntt is also used directly for
    ''' the small 2 that ^ draws inside a root body, so that 2 ignores the bold setting.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, arc over a ¢ run and the name-box frame.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)
    Dim rnd As New Random


    ''' <summary>
    ''' Copied from Form21 in Form24_Load. Only moniti(1), which picks the layout, and moniti(10),
    ''' which widens the 式 bars, are read here.
    ''' </summary>
    Public moniti(100) As Integer        '' 1:並べる 2:たてに並べる
    ''' <summary>
    ''' Answer text per problem for the 式 layout. Form24_Load reads indices 7 to 10 and draws them
    ''' only on the answer half, passing them straight to gyou2, so a Nothing entry there makes
    ''' gyou2 throw.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) holds the instruction line and mondai(7) to mondai(10) the four problems. The
    ''' array has 121 slots, but only 0 to 100 are filled.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answer lines for layout 1: indices 7 to 10 hold the first line, 17 to 20 the second and 27
    ''' to 30 the third, one index per problem in each set.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Chosen in Form24_Load. fonttype1 is the body text, fonttype2 the small exponent digits,
    ''' fonttype3 the italic letters and fonttype4 the titles.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font


    ''' <summary>
    ''' Shift_JIS byte count: 1 for ASCII and half-width katakana, 2 for full-width characters.
    ''' gyou2 uses it to tell narrow characters from wide ones. Example: LenB("aあ") = 3. A Nothing
    ''' argument throws ArgumentNullException.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' GetByteCount counts the bytes the encoding would produce without building them. On .NET
        ' Core and later, Shift_JIS is available only after a CodePagesEncodingProvider has been
        ' registered; without that, GetEncoding throws.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes Substring throw, and Nothing throws on .Length.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' An iLength equal to the length takes the Substring(0) path and returns the whole string.
        ' Example: sRight("abcd", 2) gives Substring(2) = "cd".
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes Substring throw, and Nothing throws on .Length.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Example: sLeft("abcd", 2) gives Substring(0, 2) = "ab", while sLeft("ab", 5) takes the
        ' Else branch and gives "ab".
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function


    ''' <summary>
    ''' The print dialog and the page setup dialog share pd, so choices made in either apply to the
    ''' same document. Cancelling either dialog prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A new PrintDocument is made on each click, so the PrintPage handler added below is
        ' attached once to each document and handlers never pile up across clicks.
        Dim pd As New System.Drawing.Printing.PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'PrintDialogコントロールのインスタンスを作成
        Dim pdialog As New PrintDialog
        'PrintDocumentオブジェクトを指定する
        pdialog.Document = pd

        'PageSetupDialogコントロールのインスタンスを作成
        Dim psetdialog As New PageSetupDialog
        'PrintDocumentオブジェクトを指定する
        psetdialog.Document = pd
        '余白などをコード上で、指定する場合
        psetdialog.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They are set
        ' before the setup dialog opens, so they appear as its starting values.
        psetdialog.PageSettings.Margins.Bottom = 150
        psetdialog.PageSettings.Margins.Right = 150
        psetdialog.PageSettings.Margins.Left = 150

        'ダイアログボックスを表示する
        If pdialog.ShowDialog() = DialogResult.OK Then

            ' The page setup dialog opens only after the print dialog returns OK. The user
            ' therefore picks the printer first and then paper and margins for that same document.
            If psetdialog.ShowDialog() = DialogResult.OK Then

                ' Print raises PrintPage once per page. pd_PrintPage sets HasMorePages to False,
                ' so one page is produced.
                pd.Print()

            End If
        End If


    End Sub

    ''' <summary>
    ''' Prints the sheet image on a single page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '余白の内側に描画する
        Dim mrect As Rectangle = e.MarginBounds
        ' DrawImage with a Rectangle stretches the image to fill it, so mrect is first cut down to
        ' the sheet's 1310:1940 proportions inside the margin bounds. PictureBox1.Image is the img
        ' that Form24_Load assigns.
        Dim pimg As Image = Me.PictureBox1.Image
        ' Example: with a 550 x 800 margin rectangle, 550 / 1310 ≈ 0.420 and 800 / 1940 ≈ 0.412,
        ' so scale ≈ 0.412 and the sheet is drawn at about 540 x 800, limited by height. Taking
        ' the smaller ratio keeps both sides inside the margins.
        Dim scale As Double = Math.Min(mrect.Width / pimg.Width, mrect.Height / pimg.Height)
        ' The rectangle keeps the margin's top-left corner, so any spare width or height is left
        ' empty at the right or bottom rather than split between both sides.
        mrect = New Rectangle(mrect.X, mrect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(Me.PictureBox1.Image, mrect)
        e.HasMorePages = False

    End Sub
    ''' <summary>
    ''' Draws a { stretched to 30 px wide and bai px tall on g3, with its top-left corner at (xx -
    ''' 10, yy - 13). The source cell is 30 x 60, so bai = 60 keeps the natural height and 120
    ''' doubles it. The cell is filled white, so the whole 30 x bai box covers what lies under it.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' The local img and g hide the sheet fields of the same names, so the fill and the brace
        ' glyph go into this scratch cell, not onto the sheet.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' Example: kakko(50, 100, 120) draws a 30 x 120 brace whose top-left corner is at (40, 87)
        ' on img3.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        ' The cell and its Graphics are released on every call, so each call starts from a fresh
        ' white cell.
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same brace as kakko, drawn on the sheet through Me.g. The local g draws only into the
    ''' scratch cell.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' Example: gkakko(200, 300, 60) covers the 30 x 60 box from (190, 287) on the sheet with
        ' the brace at its natural height.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one markup string st on the sheet through g, starting at (xx, yy) and wrapping at
    ''' su. Plain characters are drawn one at a time; the marker characters handled below draw
    ''' exponents, brackets, roots and fractions. It needs fonttype1 to fonttype3 from Form24_Load:
    ''' before that they are Nothing and DrawString throws. The local img is a scratch cell for
    ''' brackets and hides the sheet field of the same name.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        ' This 50 x 100 scratch cell is shared by every bracket in the call. Each bracket branch
        ' repaints it white before drawing its glyph, so no earlier bracket shows through.
        Dim img As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img)
        ' sute is read only in the fraction denominator loops. After Þ, ß or á it moves plain
        ' denominator characters from yy + 11 to yy + 15, and Ý brings them back to yy + 11.
        Dim sute As Boolean = False
        ' dx is the pen position in pixels from xx, and it returns to 0 at each wrap.
        Dim dx As Integer
        Dim dgyou As Integer = 40
        ' dy counts wrap units on the current line: 1 per half-width character, 2 per full-width
        ' one, and per-token amounts for runs and fractions. It returns to 0 at each wrap.
        Dim dy As Integer
        ' dmojix and dmojiy are absolute sheet x positions used while laying out a numerator.
        ' dmojix is the next numerator slot, and dmojiy is where a root's overline stops.
        Dim dmojix As Integer = 0
        Dim dmojiy As Integer = 0
        ' dmojix2 is reused. It first holds the start of a numerator root's overline and later the
        ' computed width of the fraction bar.
        Dim dmojix2 As Integer
        Dim dmojiytoku As Integer


        ' All offsets below are measured from yy + 12. Numerators sit 12 px above that line,
        ' denominators 11 px below it, and fraction bars 13 px below it.
        yy = 12 + yy
        ' dx3 is 6 once a √ appears in the numerator and 0 otherwise, and it also acts as the flag
        ' that turns on dmojiy tracking. dx2 holds where a root's overline starts.
        Dim dx3 As Integer
        Dim dx2 As Integer
        ' dymoji becomes the end of the numerator plus 5 px, the default right end of a root's
        ' overline.
        Dim dymoji As Integer = 0

        Dim l As Integer
        Dim linei As Integer
        ' bun is the body of the current $, &, @ or ¢ run, and bun2 the matching run of padding
        ' spaces. Inside the & branch, bun2 is reused as a shrinking copy of the body.
        Dim bun As String
        Dim bun2 As String
        ' nufkot is the numerator and nufkot2 the denominator of the current #num/den# fraction.
        Dim nufkot As String
        Dim nufkot2 As String
        ' zei is the centring shift for the shorter row of a fraction, 7 px per character of
        ' difference. dd is an extra 2 px shift of the denominator when the numerator holds a
        ' root.
        Dim zei As Integer = 0
        Dim dd As Integer

        ' azx indexes the denominator characters, and each one sits 15 * azx px from the row's
        ' start.
        Dim azx As Integer
        ' st is passed ByVal, so the removals and padding in the loop change only this method's
        ' copy. A Nothing st throws at st.Length in the For line, and an empty st runs no passes
        ' and draws nothing.
        dx = 0
        dy = 0

        ' The pass count is fixed from st's length on entry, and every pass ends by removing one
        ' character. Each pass must therefore leave st at least one character long, or that Remove
        ' throws. The multi-character tokens below use up many characters in one pass and pad st
        ' with spaces to make up for it. Those spaces are later drawn as blanks, still advance dx
        ' by 14 px each and still count toward the wrap.
        For bunmm As Integer = 1 To st.Length
            ' Þ and Ý only switch sute: they draw nothing and advance neither dx nor dy. sute
            ' starts False on each call and stays as set for the rest of it. The ß and á
            ' denominator roots also set it.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                sute = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                sute = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, bunmm) < "{" Then
                ' Letters sit 4 px above the line, at yy - 4, in the italic fonttype3. Example:
                ' "mx" advances 22 + 15 = 37 px and adds 2 wrap units.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), Me.fonttype3, Brushes.Black, xx + dx, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    dx += 22
                Else
                    dx += 15
                End If
                ' Each letter counts as one half-width unit toward the wrap.
                dy += 1

            Else

                ' Every branch below tests only the first character of st. Each pass draws either
                ' one character or one whole token.
                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    ' The opening $ is dropped and three spaces are added before the search. A
                    ' closing $ must follow: with none, IndexOf gives -1 and Left throws. The body
                    ' ends at the first $ after the opening one, so $ runs cannot nest.
                    st = st.Remove(0, 1) & "   "
                    linei = st.IndexOf("$")
                    ' Example: once the opening $ of "$ab$c" is dropped and padded, st is "ab$c
                    ' ", linei = 2 and bun = "ab".
                    bun = Microsoft.VisualBasic.Left(st, linei)
                    bun2 = ""
                    For i2 As Integer = 1 To bun.Length + 2
                        bun2 = bun2 + " "
                    Next

                    ' This leaves the closing $ at the front for the Remove at the end of the
                    ' pass, and appends the body length plus two spaces. Example: "$ab$c" (5
                    ' passes) becomes "$c" plus 7 spaces, then "c" plus 7 spaces after the Remove.
                    ' Passes 3 to 5 then draw spaces.
                    st = st.Remove(0, linei) + bun2

                    ' The body is drawn as one string in fnti, 3 px right of the pen, and the
                    ' advance is a flat 32 px per character. Example: "ab" advances 64 px and adds
                    ' 2 wrap units.
                    g.DrawString(bun, fnti, Brushes.Black, xx + dx + 3, yy)

                    dx += bun.Length * 32
                    dy += bun.Length
                Else
                    ' Ò and Ó draw a small 2 or 3 raised 12 px above the line, 12 px wide. ~ and ¡
                    ' below draw a small 3 or 4 level with the line's top.
                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)

                        dx += 12
                        dy += 1

                    Else

                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                            dx += 12
                            dy += 1

                        Else

                            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy)
                                dx += 12
                                dy += 1

                            Else

                                If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                    g.DrawString("4", fonttype2, Brushes.Black, xx + dx + 3, yy)

                                    dx += 12
                                    dy += 1

                                Else
                                    ' The bracket is drawn into the 50 x 100 scratch bitmap and
                                    ' stretched to 50 x 200, so it stands twice the normal height
                                    ' and spans a two-row fraction. The scratch image is filled
                                    ' white first, which makes the whole 50 x 200 box opaque.
                                    ' Anything already on the sheet inside that box, including
                                    ' earlier lines below this one, is covered. Only drawing done
                                    ' after this call shows on top.
                                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then

                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                                        ' With yy already offset by 12, the box starts at the
                                        ' caller's original y. Example: at dx = 100 it covers xx +
                                        ' 105 to xx + 155 across and runs 200 px down from there.
                                        g.DrawImage(img, xx + dx + 5, yy - 12, 50, 200)

                                        dx += 8 + 3
                                        dy += 1

                                    Else

                                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g.DrawImage(img, xx + dx + 3, yy - 12, 50, 200)

                                            ' Closing brackets advance 14 - 5 + 3 = 12 px and
                                            ' opening ones 8 + 3 = 11 px. The glyph offsets (-7 or
                                            ' -4 in the scratch cell, +5 or +3 on the sheet) set
                                            ' the distance from the enclosed text.
                                            dx += 14 - 5 + 3

                                            dy += 1


                                        Else

                                            ' Ú and Ù repeat the ( and ) steps with { and }, using
                                            ' the same offsets and advances.
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then

                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                                                g.DrawImage(img, xx + dx + 5, yy - 12, 50, 200)

                                                dx += 8 + 3
                                                dy += 1


                                            Else

                                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                                                    g.DrawImage(img, xx + dx + 3, yy - 12, 50, 200)

                                                    dx += 14 - 5 + 3
                                                    dy += 1

                                                Else

                                                    ' &body& draws √ followed by the body under one
                                                    ' overline. It uses and pads st like the $ run, and
                                                    ' a missing closing & makes Left throw.
                                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        linei = st.IndexOf("&")
                                                        bun = Microsoft.VisualBasic.Left(st, linei)
                                                        bun2 = ""


                                                        For i2 As Integer = 1 To bun.Length + 2
                                                            bun2 = bun2 + " "
                                                        Next

                                                        st = st.Remove(0, linei) + bun2

                                                        ' Example: "&12&" draws √ at xx + dx + 3, then 1 and
                                                        ' 2 at 15 px each. The pen moves 19 + 30 = 49 px,
                                                        ' and dy grows by 3.
                                                        g.DrawString("√", fnt, Brushes.Black, xx + dx + 3, yy)
                                                        dx += 19
                                                        dy += 1
                                                        ' bun2 now holds a working copy of the body. Each
                                                        ' inner pass draws its first character and then
                                                        ' removes it.
                                                        bun2 = bun
                                                        ' Body characters advance by class: letters 18 px, ^
                                                        ' 10 px (a small 2), characters from ' to 9 15 px
                                                        ' (digits and marks such as ( ) + - . /), anything
                                                        ' else 23 px.
                                                        For l = 1 To bun.Length
                                                            ' As in the outer letter test, the prefix Left(bun2,
                                                            ' bunmm) is compared with "{". The first character
                                                            ' decides the result, so only a to z count as
                                                            ' letters here.
                                                            If Microsoft.VisualBasic.Left(bun2, 1) >= "a" And Microsoft.VisualBasic.Left(bun2, bunmm) < "{" Then
                                                                ' Letters under the root sit at yy - 3, 1 px lower
                                                                ' than letters outside a root.
                                                                g.DrawString(Microsoft.VisualBasic.Left(bun2, 1), Me.fonttype3, Brushes.Black, xx + dx, yy - 6 + 3)
                                                                If Microsoft.VisualBasic.Left(bun2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                    dx += 18
                                                                Else
                                                                    dx += 18

                                                                End If
                                                                dy += 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(bun2, 1) = "^" Then
                                                                    g.DrawString("2", fntt, Brushes.Black, xx + dx, yy)
                                                                    dx += 10
                                                                    dy += 1

                                                                Else

                                                                    If Microsoft.VisualBasic.Left(bun2, 1) >= "'" And Microsoft.VisualBasic.Left(bun2, 1) < ":" Then
                                                                        ' Other characters under the root sit at yy + 1, 1
                                                                        ' px below plain characters on the line.
                                                                        g.DrawString(Microsoft.VisualBasic.Left(bun2, 1), fonttype1, Brushes.Black, xx + dx, yy - 6 + 7)
                                                                        dx += 15
                                                                        dy += 1
                                                                    Else
                                                                        g.DrawString(Microsoft.VisualBasic.Left(bun2, 1), fonttype1, Brushes.Black, xx + dx, yy - 6 + 7)
                                                                        dx += 23
                                                                        dy += 1
                                                                    End If

                                                                End If
                                                            End If
                                                            ' The inner loop count is fixed from bun.Length, so
                                                            ' bun2 empties on the last inner pass.
                                                            bun2 = bun2.Remove(0, 1)

                                                        Next
                                                        ' The overline's left end is estimated at 16 px per
                                                        ' body character back from the current position, not
                                                        ' from the advances used above. Example: the body
                                                        ' "12" advances 30 px, and the bar runs from 22 px
                                                        ' before the end to 5 px after it.
                                                        g.DrawLine(Me.pen1b, xx + dx - bun.Length * 16 + 10, yy + 1, xx + dx + 5, yy + 1)
                                                    Else
                                                        ' @body@ draws the body as one string in fonttype1
                                                        ' and advances 16 px per character, whatever the
                                                        ' glyph widths.
                                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then

                                                            st = st.Remove(0, 1) & "   "
                                                            linei = st.IndexOf("@")
                                                            bun = Microsoft.VisualBasic.Left(st, linei)
                                                            bun2 = ""
                                                            For i2 As Integer = 1 To bun.Length + 2
                                                                bun2 = bun2 + " "
                                                            Next

                                                            st = st.Remove(0, linei) + bun2

                                                            ' Example: "@ab@" draws "ab" as one string in
                                                            ' fonttype1, advancing 32 px and adding 2 wrap
                                                            ' units.
                                                            g.DrawString(bun, fonttype1, Brushes.Black, xx + dx + 3, yy)

                                                            dx += bun.Length * 16
                                                            dy += bun.Length
                                                        Else


                                                            ' ¢body¢ draws the body with an arc above it. A 185°
                                                            ' start and a 170° sweep give the top half of the
                                                            ' ellipse, since GDI+ angles run clockwise with y
                                                            ' pointing down. A two-character body gets a 24 px
                                                            ' arc and any other length a 36 px arc.
                                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then


                                                                st = st.Remove(0, 1) & "   "
                                                                linei = st.IndexOf("¢")
                                                                bun = Microsoft.VisualBasic.Left(st, linei)
                                                                bun2 = ""
                                                                For i2 As Integer = 1 To bun.Length + 2
                                                                    bun2 = bun2 + " "
                                                                Next

                                                                st = st.Remove(0, linei) + bun2

                                                                ' Example: "¢AB¢" draws AB with a 24 x 10 arc whose
                                                                ' box starts at (xx + dx + 8, yy - 2), while "¢ABC¢"
                                                                ' gets the 36 px arc. Both advance 16 px per
                                                                ' character.
                                                                g.DrawString(bun, fonttype1, Brushes.Black, xx + dx + 3, yy)
                                                                If bun.Length = 2 Then
                                                                    g.DrawArc(pen1b, xx + dx + 8, yy - 2, 24, 10, 185, 170)

                                                                Else
                                                                    g.DrawArc(pen1b, xx + dx + 8, yy - 2, 36, 10, 185, 170)

                                                                End If
                                                                dx += bun.Length * 16
                                                                dy += bun.Length

                                                            Else
                                                                ' Æ stacks + above - in one 17 px cell.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                    g.DrawString("+", fonttype1, Brushes.Black, xx + dx + 3, yy - 2)
                                                                    g.DrawString("-", fonttype1, Brushes.Black, xx + dx + 3, yy + 8)

                                                                    dx += 17
                                                                    dy += 1

                                                                Else
                                                                    ' ^ draws a small 2 level with the line's top, as ~
                                                                    ' and ¡ do for 3 and 4.
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                        g.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy)
                                                                        dx += 12
                                                                        dy += 1

                                                                    Else


                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                                                                            dx += 12

                                                                            dy += 1


                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                g.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                                                                                dx += 12
                                                                                dy += 1
                                                                            Else
                                                                                ' #num/den# draws a stacked fraction. num ends at
                                                                                ' the first / and den at the next #, so neither may
                                                                                ' contain that character. A missing / or closing #
                                                                                ' gives IndexOf -1, and Left throws. The blanks
                                                                                ' appended at each step keep st long enough for the
                                                                                ' fixed pass count. Each long run holds one
                                                                                ' full-width space, which advances 28 px and counts
                                                                                ' 2 toward the wrap when it is reached.
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then      '24/5/1-2
                                                                                    ' Example trace for "#3/12#": the opening # goes,
                                                                                    ' linei = 1 gives nufkot = "3", and the text through
                                                                                    ' the / goes. linei = 2 then gives nufkot2 = "12",
                                                                                    ' and st is left starting with the closing # for the
                                                                                    ' pass's final Remove.
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    linei = st.IndexOf("/")
                                                                                    nufkot = Microsoft.VisualBasic.Left(st, linei)
                                                                                    st = st.Remove(0, linei + 1) & "                   　  "
                                                                                    linei = st.IndexOf("#")
                                                                                    nufkot2 = Microsoft.VisualBasic.Left(st, linei)
                                                                                    st = st.Remove(0, linei) & "                    　 "
                                                                                    ' The 2 px lead-in applies to all three fraction
                                                                                    ' forms below.
                                                                                    dx = dx + 2
                                                                                    ' A numerator of "0" prints only 0, and a
                                                                                    ' denominator of "1" prints the numerator inline.
                                                                                    ' Neither case draws a bar.
                                                                                    If nufkot = "0" Then
                                                                                        ' Example: "#0/5#" draws only the 0, advancing 2 +
                                                                                        ' 15 px and adding one wrap unit.
                                                                                        g.DrawString("0", fonttype1, Brushes.Black, xx + dx, yy)
                                                                                        dx += 15
                                                                                        dy += 1
                                                                                    Else
                                                                                        If nufkot2 = "1" Then
                                                                                            ' Example: "#7/1#" prints 7 inline. Longer
                                                                                            ' numerators advance 15 px per character and add one
                                                                                            ' wrap unit per character.
                                                                                            g.DrawString(nufkot, fonttype1, Brushes.Black, xx + dx, yy)
                                                                                            dx += nufkot.Length * 15
                                                                                            dy += nufkot.ToString.Length

                                                                                        Else
                                                                                            ' The numerator is shorter here. zei is 7 px, half
                                                                                            ' of a 14 px character, for each missing character,
                                                                                            ' and it shifts the numerator right to centre it.
                                                                                            ' Example: "3" over "12" gives zei = 7.
                                                                                            If nufkot.ToString.Length < nufkot2.ToString.Length Then
                                                                                                zei = (nufkot2.ToString.Length - nufkot.ToString.Length) * 7
                                                                                                ' dmojix is an absolute x on the sheet, starting 5
                                                                                                ' px into the fraction. Every numerator glyph in
                                                                                                ' this branch is drawn at dmojix plus zei.
                                                                                                dmojix = xx + dx + 5
                                                                                                ' Each fraction starts these locals from zero
                                                                                                ' because they keep their values from any earlier
                                                                                                ' fraction in the same call.
                                                                                                dx3 = 0
                                                                                                dx2 = 0
                                                                                                dymoji = 0
                                                                                                dd = 0
                                                                                                dmojiy = 0

                                                                                                ' Numerator slots are 17 px for √, 10 px for ^ and
                                                                                                ' 14 px for Æ and every other character, whatever
                                                                                                ' the glyph's real width.
                                                                                                For i2 As Integer = 0 To nufkot.Length - 1
                                                                                                    If nufkot.Substring(i2, 1) = "√" Then
                                                                                                        ' dmojix2, taken just past the 17 px √ slot, is
                                                                                                        ' where the root's overline starts.
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, dmojix + zei, yy - 12)
                                                                                                        dx2 = dmojix + 15 + 5
                                                                                                        dmojix = dmojix + 15 + 2
                                                                                                        dx3 = 6
                                                                                                        dd = 2

                                                                                                        dmojix2 = dmojix
                                                                                                        ' dmojiytoku is the number of characters from the √
                                                                                                        ' to the end of the numerator. The overline drawn
                                                                                                        ' after the loop spans 15 px per such character,
                                                                                                        ' less 7.
                                                                                                        dmojiytoku = nufkot.Length - nufkot.IndexOf("√")
                                                                                                    Else
                                                                                                        If nufkot.Substring(i2, 1) = "Æ" Then
                                                                                                            ' Æ keeps the inline offsets relative to the
                                                                                                            ' numerator row: + 2 px above it and - 8 px below
                                                                                                            ' it. It sits in a 14 px slot instead of 17.
                                                                                                            g.DrawString("+", fonttype1, Brushes.Black, dmojix + zei, yy - 14)
                                                                                                            g.DrawString("-", fonttype1, Brushes.Black, dmojix + zei, yy - 4)
                                                                                                            dmojix += 14
                                                                                                        Else
                                                                                                            If nufkot.Substring(i2, 1) = "^" Then
                                                                                                                ' The small 2 sits level with the numerator row, 4
                                                                                                                ' px right of the slot start.
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, dmojix + zei + 4, yy - 12)
                                                                                                                dmojix += 10
                                                                                                            Else
                                                                                                                If nufkot.Substring(i2, 1) >= "a" And nufkot.Substring(i2, 1) <= "z" Then
                                                                                                                    ' Numerator letters sit at yy - 15, 3 px above the
                                                                                                                    ' other characters of the row.
                                                                                                                    g.DrawString(nufkot.Substring(i2, 1), Me.fonttype3, Brushes.Black, dmojix + zei, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g.DrawString(nufkot.Substring(i2, 1), fonttype1, Brushes.Black, dmojix + zei, yy - 12)
                                                                                                                End If
                                                                                                                dmojix += 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If dx3 = 6 Then
                                                                                                        If nufkot.Substring(i2, 1) = "+" Or nufkot.Substring(i2, 1) = "-" Then
                                                                                                            dmojiy = dmojix + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If nufkot.IndexOf("√") >= 0 Then
                                                                                                    ' Example: "√3" over "123" gives zei = 7, dmojix2 =
                                                                                                    ' xx + dx + 22 and dmojiytoku = 2. The overline then
                                                                                                    ' runs from xx + dx + 29 to xx + dx + 52.
                                                                                                    g.DrawLine(Me.pen1b, dmojix2 + zei, yy - 11, dmojix2 + zei + 15 * dmojiytoku - 7, yy - 11)
                                                                                                End If

                                                                                                ' Denominator characters sit 23 px below the
                                                                                                ' numerator row at a fixed 15 px pitch, whatever
                                                                                                ' their glyph width. ß and á draw a √ with a 10 px
                                                                                                ' or 25 px overline and set sute. That drops every
                                                                                                ' later non-letter denominator character in this
                                                                                                ' call by 4 px.
                                                                                                For azx = 0 To nufkot2.Length - 1
                                                                                                    If nufkot2.Substring(azx, 1) >= "a" And nufkot2.Substring(azx, 1) <= "z" Then
                                                                                                        ' Denominator letters sit 3 px above the other
                                                                                                        ' denominator characters, the same lift as in the
                                                                                                        ' numerator.
                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), Me.fonttype3, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        If nufkot2.Substring(azx, 1) = "^" Then
                                                                                                            ' The small 2 in the denominator sits 2 px below the
                                                                                                            ' denominator row.
                                                                                                            g.DrawString("2", Me.fonttype2, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 12 + 2)

                                                                                                        Else

                                                                                                            If nufkot2.Substring(azx, 1) = "ß" Then
                                                                                                                ' Example: with ß first (azx = 0), the √ is drawn at
                                                                                                                ' xx + dx + 5, and a 10 px overline runs from xx +
                                                                                                                ' dx + 30 to xx + dx + 40 at yy + 16.
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 8)
                                                                                                                sute = True
                                                                                                                g.DrawLine(Me.pen1b, xx + dx + 15 + 15 * (azx + 1), 25 + yy - 9, xx + dx + 15 + 15 * (azx + 1) + 10, 25 + yy - 9)

                                                                                                            Else


                                                                                                                If nufkot2.Substring(azx, 1) = "á" Then
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 8)
                                                                                                                    sute = True
                                                                                                                    ' á differs from ß only in its 25 px overline, which
                                                                                                                    ' reaches further over the characters after it.
                                                                                                                    g.DrawLine(Me.pen1b, xx + dx + 15 + 15 * (azx + 1), 25 + yy - 9, xx + dx + 15 + 15 * (azx + 1) + 25, 25 + yy - 9)
                                                                                                                Else
                                                                                                                    If sute = False Then
                                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 12)
                                                                                                                    Else
                                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 8)
                                                                                                                    End If

                                                                                                                End If
                                                                                                            End If

                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' In this branch the bar and the advance follow the
                                                                                                ' denominator at 13 px per character plus 5.
                                                                                                ' Example: "12" gives dmojix2 = 31, a bar from xx +
                                                                                                ' dx + 5 to xx + dx + 44, and dx growing by 43.
                                                                                                dmojix2 = nufkot2.ToString.Length * 13 + 5
                                                                                                g.DrawLine(Me.pen1b, xx + dx + 5, 25 + yy - 12, xx + dx + dmojix2 + 13, 25 + yy - 12)

                                                                                                dx += dmojix2 + 7 + 5 '+ 再計算
                                                                                                ' dy grows by the longer row plus one, so a fraction
                                                                                                ' counts toward the wrap like its wider row.
                                                                                                dy += nufkot2.ToString.Length + 1

                                                                                            Else
                                                                                                ' The numerator is at least as long here, so zei
                                                                                                ' centres the denominator instead. Example: "12"
                                                                                                ' over "5" gives zei = 7 on the denominator row.
                                                                                                zei = (nufkot.ToString.Length - nufkot2.ToString.Length) * 7
                                                                                                ' dmojix again starts 5 px into the fraction. In
                                                                                                ' this branch the numerator is not shifted by zei;
                                                                                                ' only the denominator is.
                                                                                                dmojix = xx + dx + 5
                                                                                                dx3 = 0
                                                                                                dx2 = 0
                                                                                                dymoji = 0
                                                                                                dd = 0
                                                                                                dmojiy = 0

                                                                                                ' The slot widths match the other branch: √ 17 px, ^
                                                                                                ' 10 px and everything else 14 px.
                                                                                                For i2 As Integer = 0 To nufkot.Length - 1
                                                                                                    If nufkot.Substring(i2, 1) = "√" Then
                                                                                                        ' A √ in the numerator widens the bar by dx3 = 6 px
                                                                                                        ' and shifts the denominator right by dd = 2 px. dx2
                                                                                                        ' marks where the root's overline starts.
                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, dmojix, yy - 12)
                                                                                                        dx2 = dmojix + 15 + 5
                                                                                                        dmojix = dmojix + 15 + 2
                                                                                                        dx3 = 6
                                                                                                        dd = 2

                                                                                                    Else
                                                                                                        If nufkot.Substring(i2, 1) = "Æ" Then
                                                                                                            g.DrawString("+", fonttype1, Brushes.Black, dmojix, yy - 14)
                                                                                                            g.DrawString("-", fonttype1, Brushes.Black, dmojix, yy - 4)
                                                                                                            dmojix += 14
                                                                                                        Else
                                                                                                            If nufkot.Substring(i2, 1) = "^" Then
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, dmojix + 4, yy - 12)
                                                                                                                dmojix += 10
                                                                                                            Else
                                                                                                                If nufkot.Substring(i2, 1) >= "a" And nufkot.Substring(i2, 1) <= "z" Then
                                                                                                                    ' In this branch numerator letters sit at yy - 17, 2
                                                                                                                    ' px higher than in the shorter-numerator branch.
                                                                                                                    g.DrawString(nufkot.Substring(i2, 1), Me.fonttype3, Brushes.Black, dmojix, yy - 12 - 5)
                                                                                                                Else
                                                                                                                    g.DrawString(nufkot.Substring(i2, 1), fonttype1, Brushes.Black, dmojix, yy - 12)
                                                                                                                End If
                                                                                                                dmojix += 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    ' dmojiy is set 9 px left of the position after the
                                                                                                    ' sign, which is 5 px into the sign's 14 px cell.
                                                                                                    If dx3 = 6 Then
                                                                                                        If nufkot.Substring(i2, 1) = "+" Or nufkot.Substring(i2, 1) = "-" Then
                                                                                                            dmojiy = dmojix + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The root's overline runs from just past the √ to
                                                                                                ' the end of the numerator. It stops at dmojiy
                                                                                                ' instead when a + or - followed the root. dmojiy is
                                                                                                ' reassigned for every such sign, so the last sign
                                                                                                ' decides where the line ends.
                                                                                                If dx3 = 6 Then
                                                                                                    dymoji = dmojix + 5
                                                                                                    ' Example: numerator "√2+1" over "3" puts √ at slot
                                                                                                    ' start s and gives dx2 = s + 20. The + sets dmojiy
                                                                                                    ' = s + 36, and the loop ends with dymoji = s + 64,
                                                                                                    ' so the overline covers the 2 and stops 5 px into
                                                                                                    ' the + slot. A set dmojiy is always below dymoji,
                                                                                                    ' so the test comes down to whether a sign followed
                                                                                                    ' the root.
                                                                                                    If dymoji > dmojiy And dmojiy > 0 Then
                                                                                                        g.DrawLine(Me.pen1b, dx2, yy - 11, dmojiy, yy - 11)
                                                                                                    Else
                                                                                                        g.DrawLine(Me.pen1b, dx2, yy - 11, dymoji, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' Denominator slots start at xx + dx + 5 + zei + dd,
                                                                                                ' so a root in the numerator pushes the denominator
                                                                                                ' 2 px further right.
                                                                                                For azx = 0 To nufkot2.Length - 1
                                                                                                    If nufkot2.Substring(azx, 1) >= "a" And nufkot2.Substring(azx, 1) <= "z" Then
                                                                                                        ' Denominator letters, the small 2 and the ß and á
                                                                                                        ' roots keep the same vertical offsets as in the
                                                                                                        ' other branch; only the x origin changes.
                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), Me.fonttype3, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        If nufkot2.Substring(azx, 1) = "^" Then
                                                                                                            g.DrawString("2", Me.fonttype2, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 12 + 2)
                                                                                                        Else


                                                                                                            If nufkot2.Substring(azx, 1) = "ß" Then
                                                                                                                g.DrawString("√", fonttype1, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 8)
                                                                                                                sute = True
                                                                                                                g.DrawLine(Me.pen1b, xx + dx + 15 + zei + dd + 15 * (azx + 1), 25 + yy - 9, xx + dx + 15 + zei + dd + 15 * (azx + 1) + 10, 25 + yy - 9)

                                                                                                            Else


                                                                                                                If nufkot2.Substring(azx, 1) = "á" Then
                                                                                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 8)
                                                                                                                    sute = True
                                                                                                                    g.DrawLine(Me.pen1b, xx + dx + 15 + zei + dd + 15 * (azx + 1), 25 + yy - 9, xx + dx + 15 + zei + dd + 15 * (azx + 1) + 25, 25 + yy - 9)
                                                                                                                Else
                                                                                                                    If sute = False Then
                                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 12)
                                                                                                                    Else
                                                                                                                        g.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 8)

                                                                                                                    End If


                                                                                                                End If
                                                                                                            End If

                                                                                                        End If
                                                                                                    End If
                                                                                                Next

                                                                                                ' In this branch the bar and the advance follow the
                                                                                                ' numerator at 14 px per character plus 5, plus 6
                                                                                                ' with a root. Example: "12" without a root gives
                                                                                                ' dmojix2 = 33, a bar ending at xx + dx + 40, and dx
                                                                                                ' growing by 40.
                                                                                                dmojix2 = nufkot.ToString.Length * 14 + 5
                                                                                                ' Example: "√2+1" over "3" gives dmojix2 = 61 and
                                                                                                ' dx3 = 6. The bar runs from xx + dx + 5 to xx + dx
                                                                                                ' + 74, and dx grows by 74.
                                                                                                g.DrawLine(Me.pen1b, xx + dx + 5, 25 + yy - 12, xx + dx + dmojix2 + 7 + dx3, 25 + yy - 12)
                                                                                                dx += dmojix2 + 7 + 5 + dx3 - 5
                                                                                                dy += nufkot.ToString.Length + 1


                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Plain characters are drawn on the line itself at
                                                                                    ' yy, in fonttype1.
                                                                                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + dx, yy)
                                                                                    ' A character that takes one Shift_JIS byte counts
                                                                                    ' as half-width: 14 px and one wrap unit. Any other
                                                                                    ' character gets 28 px and two units, except °,
                                                                                    ' which gets only 12 px.
                                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then

                                                                                        dx = dx + 14
                                                                                        dy += 1

                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then

                                                                                            ' Example: for "30°", 3 and 0 take 14 px each and °
                                                                                            ' takes 12 px. That is 40 px and 4 wrap units in
                                                                                            ' all, since ° still counts 2.
                                                                                            dx = dx + 12
                                                                                        Else
                                                                                            dx = dx + 28
                                                                                        End If
                                                                                        dy += 2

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


            ' dy counts half-width units, so su is the line length in full-width characters. dx >
            ' 27 * su also ends the line. Example: su = 35 wraps after 70 half-width units or past
            ' 945 px, and su = 15 after 30 units or past 405 px. Lines are dgyou = 40 px apart.
            If dy >= su * 2 Or dx > 27 * su Then
                ' Mid(st, 2, 1) is the character after the one just drawn. If it is a full- or
                ' half-width period or comma, it is drawn at the end of this line instead of
                ' opening the next. The current character is removed here and a space appended to
                ' keep the length, so the Remove below drops the punctuation.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen position without advancing dx,
                    ' since dx is reset just below.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + dx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                dx2 = dx
                dy = 0
                ' Wrapping is tested only after a whole character or token, so a $, &, @, ¢ or #
                ' run is never split and can run past the limit before the next line starts. The
                ' next line starts back at xx.
                yy = yy + dgyou
                dx = 0
            End If
            ' This is the only removal every pass makes. Each token branch above leaves its
            ' closing marker in front, so this drops that marker.
            st = st.Remove(0, 1)

        Next
        ' The scratch cell and its Graphics are released here, after the last pass.
        g1.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out st with gyou2's markup and spacing, drawing through g3. It has no Þ/Ý switch,
    ''' and its denominators draw every character
    ''' plainly, with no ß/á roots.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' This is the same 50 x 100 scratch cell as in gyou2, used for the stretched brackets
        ' drawn onto img3.
        Dim img As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img)

        Dim dx As Integer
        Dim dgyou As Integer = 40
        Dim dy As Integer


        ' This is the same 12 px baseline offset as in gyou2, and every row offset below matches
        ' it.
        yy = 12 + yy
        Dim dx3 As Integer
        Dim dx2 As Integer
        Dim dymoji As Integer = 0

        Dim l As Integer
        Dim linei As Integer
        Dim bun As String
        Dim bun2 As String
        Dim nufkot As String
        Dim nufkot2 As String
        Dim zei As Integer = 0
        Dim dd As Integer
        Dim dmojix As Integer = 0
        Dim dmojiy As Integer = 0
        Dim dmojix2 As Integer

        Dim azx As Integer
        dx = 0
        dy = 0

        ' st is ByVal here too. The pass count, the padding of multi-character tokens and the
        ' Remove at the end of each pass work as in gyou2, so every pass must still leave at least
        ' one character.
        For bunmm As Integer = 1 To st.Length

            ' Here the letter test is a plain a to z range on the first character. With no Þ or Ý
            ' check, those two are drawn as ordinary characters.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + dx, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    dx += 22
                Else
                    dx += 15
                End If
                dy += 1

            Else

                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    linei = st.IndexOf("$")
                    bun = Microsoft.VisualBasic.Left(st, linei)
                    bun2 = ""
                    For i2 As Integer = 1 To bun.Length + 2
                        bun2 = bun2 + " "
                    Next

                    st = st.Remove(0, linei) + bun2

                    ' $ runs use fnti with the same 32 px per character advance as in gyou2.
                    g3.DrawString(bun, fnti, Brushes.Black, xx + dx + 3, yy)

                    dx += bun.Length * 32
                    dy += bun.Length
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)

                        dx += 12
                        dy += 1

                    Else

                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                            dx += 12
                            dy += 1

                        Else

                            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy)
                                dx += 12
                                dy += 1

                            Else

                                If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + dx + 3, yy)

                                    dx += 12
                                    dy += 1

                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then

                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                                        g3.DrawImage(img, xx + dx + 5, yy - 12, 50, 200)

                                        dx += 8 + 3
                                        dy += 1

                                    Else

                                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img, xx + dx + 3, yy - 12, 50, 200)

                                            dx += 14 - 5 + 3

                                            dy += 1


                                        Else

                                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then

                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                                                g3.DrawImage(img, xx + dx + 5, yy - 12, 50, 200)

                                                dx += 8 + 3
                                                dy += 1


                                            Else

                                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                                                    g3.DrawImage(img, xx + dx + 3, yy - 12, 50, 200)

                                                    dx += 14 - 5 + 3
                                                    dy += 1

                                                Else

                                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) & "   "
                                                        linei = st.IndexOf("&")
                                                        bun = Microsoft.VisualBasic.Left(st, linei)
                                                        bun2 = ""


                                                        For i2 As Integer = 1 To bun.Length + 2
                                                            bun2 = bun2 + " "
                                                        Next

                                                        st = st.Remove(0, linei) + bun2

                                                        g3.DrawString("√", fnt, Brushes.Black, xx + dx + 3, yy)
                                                        dx += 19
                                                        dy += 1
                                                        bun2 = bun
                                                        For l = 1 To bun.Length
                                                            ' The same bunmm-length prefix comparison as in
                                                            ' gyou2 decides which root-body characters count as
                                                            ' letters.
                                                            If Microsoft.VisualBasic.Left(bun2, 1) >= "a" And Microsoft.VisualBasic.Left(bun2, bunmm) < "{" Then
                                                                ' Letters under a root use fntcc, and other
                                                                ' characters fnt, instead of the selected font set,
                                                                ' so root bodies here never turn bold.
                                                                g3.DrawString(Microsoft.VisualBasic.Left(bun2, 1), fntcc, Brushes.Black, xx + dx, yy - 6 + 3)
                                                                If Microsoft.VisualBasic.Left(bun2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                    dx += 18
                                                                Else
                                                                    dx += 18

                                                                End If
                                                                dy += 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(bun2, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + dx, yy)
                                                                    dx += 10
                                                                    dy += 1

                                                                Else

                                                                    If Microsoft.VisualBasic.Left(bun2, 1) >= "'" And Microsoft.VisualBasic.Left(bun2, 1) < ":" Then
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(bun2, 1), fnt, Brushes.Black, xx + dx, yy - 6 + 7)
                                                                        dx += 15
                                                                        dy += 1
                                                                    Else
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(bun2, 1), fnt, Brushes.Black, xx + dx, yy - 6 + 7)
                                                                        dx += 23
                                                                        dy += 1
                                                                    End If

                                                                End If
                                                            End If
                                                            bun2 = bun2.Remove(0, 1)

                                                        Next
                                                        g3.DrawLine(Me.pen1b, xx + dx - bun.Length * 16 + 10, yy + 1, xx + dx + 5, yy + 1)
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then

                                                            st = st.Remove(0, 1) & "   "
                                                            linei = st.IndexOf("@")
                                                            bun = Microsoft.VisualBasic.Left(st, linei)
                                                            bun2 = ""
                                                            For i2 As Integer = 1 To bun.Length + 2
                                                                bun2 = bun2 + " "
                                                            Next

                                                            st = st.Remove(0, linei) + bun2

                                                            g3.DrawString(bun, fonttype1, Brushes.Black, xx + dx + 3, yy)

                                                            dx += bun.Length * 16
                                                            dy += bun.Length
                                                        Else


                                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then


                                                                st = st.Remove(0, 1) & "   "
                                                                linei = st.IndexOf("¢")
                                                                bun = Microsoft.VisualBasic.Left(st, linei)
                                                                bun2 = ""
                                                                For i2 As Integer = 1 To bun.Length + 2
                                                                    bun2 = bun2 + " "
                                                                Next

                                                                st = st.Remove(0, linei) + bun2

                                                                g3.DrawString(bun, fonttype1, Brushes.Black, xx + dx + 3, yy)
                                                                If bun.Length = 2 Then
                                                                    g3.DrawArc(pen1b, xx + dx + 8, yy - 2, 24, 10, 185, 170)

                                                                Else
                                                                    g3.DrawArc(pen1b, xx + dx + 8, yy - 2, 36, 10, 185, 170)

                                                                End If
                                                                dx += bun.Length * 16
                                                                dy += bun.Length

                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + dx + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + dx + 3, yy + 8)

                                                                    dx += 17
                                                                    dy += 1

                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy)
                                                                        dx += 12
                                                                        dy += 1

                                                                    Else


                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                                                                            dx += 12

                                                                            dy += 1


                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + dx + 3, yy - 12)
                                                                                dx += 12
                                                                                dy += 1
                                                                            Else
                                                                                ' Fractions are parsed and padded as in gyou2; the
                                                                                ' differences lie in how the rows are drawn.
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then      '24/5/1-2
                                                                                    st = st.Remove(0, 1) & "  "
                                                                                    linei = st.IndexOf("/")
                                                                                    nufkot = Microsoft.VisualBasic.Left(st, linei)
                                                                                    st = st.Remove(0, linei + 1) & "                   　  "
                                                                                    linei = st.IndexOf("#")
                                                                                    nufkot2 = Microsoft.VisualBasic.Left(st, linei)
                                                                                    st = st.Remove(0, linei) & "                    　 "
                                                                                    dx = dx + 2
                                                                                    If nufkot = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + dx, yy)
                                                                                        dx += 15
                                                                                        dy += 1
                                                                                    Else
                                                                                        If nufkot2 = "1" Then
                                                                                            g3.DrawString(nufkot, fonttype1, Brushes.Black, xx + dx, yy)
                                                                                            dx += nufkot.Length * 15
                                                                                            dy += nufkot.ToString.Length

                                                                                        Else
                                                                                            If nufkot.ToString.Length < nufkot2.ToString.Length Then
                                                                                                zei = (nufkot2.ToString.Length - nufkot.ToString.Length) * 7
                                                                                                dmojix = xx + dx + 5
                                                                                                dx3 = 0
                                                                                                dx2 = 0
                                                                                                dymoji = 0
                                                                                                dd = 0
                                                                                                dmojiy = 0

                                                                                                For i2 As Integer = 0 To nufkot.Length - 1
                                                                                                    If nufkot.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, dmojix + zei, yy - 12)
                                                                                                        dx2 = dmojix + 15 + 5
                                                                                                        dmojix = dmojix + 15 + 2
                                                                                                        dx3 = 6
                                                                                                        dd = 2

                                                                                                    Else
                                                                                                        If nufkot.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, dmojix + zei, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, dmojix + zei, yy - 4)
                                                                                                            dmojix += 14
                                                                                                        Else
                                                                                                            If nufkot.Substring(i2, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, dmojix + zei + 4, yy - 12)
                                                                                                                dmojix += 10
                                                                                                            Else
                                                                                                                If nufkot.Substring(i2, 1) >= "a" And nufkot.Substring(i2, 1) <= "z" Then
                                                                                                                    g3.DrawString(nufkot.Substring(i2, 1), fonttype3, Brushes.Black, dmojix + zei, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(nufkot.Substring(i2, 1), fonttype1, Brushes.Black, dmojix + zei, yy - 12)
                                                                                                                End If
                                                                                                                dmojix += 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If dx3 = 6 Then
                                                                                                        If nufkot.Substring(i2, 1) = "+" Or nufkot.Substring(i2, 1) = "-" Then
                                                                                                            dmojiy = dmojix + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If nufkot.IndexOf("√") >= 0 Then
                                                                                                    ' dx2 - 3 is the point just past the √ slot, the
                                                                                                    ' same start gyou2 gets from dmojix2. The length is
                                                                                                    ' again 15 px per character from the √ to the end,
                                                                                                    ' less 7.
                                                                                                    g3.DrawLine(Me.pen1b, dx2 - 3 + zei, yy - 11, dx2 - 3 + zei + 15 * (nufkot.Length - nufkot.IndexOf("√")) - 7, yy - 11)
                                                                                                End If
                                                                                                ' Denominator letters use fonttype3 and everything
                                                                                                ' else fonttype1, at the same 15 px pitch as in
                                                                                                ' gyou2.
                                                                                                For azx = 0 To nufkot2.Length - 1
                                                                                                    If nufkot2.Substring(azx, 1) >= "a" And nufkot2.Substring(azx, 1) <= "z" Then
                                                                                                        g3.DrawString(nufkot2.Substring(azx, 1), fonttype3, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + 15 * azx, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' Example: denominator "123" gives dmojix2 = 44, a
                                                                                                ' bar ending at xx + dx + 57, and dx growing by 56.
                                                                                                dmojix2 = nufkot2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(Me.pen1b, xx + dx + 5, 25 + yy - 12, xx + dx + dmojix2 + 13, 25 + yy - 12)

                                                                                                dx += dmojix2 + 7 + 5 '+ 再計算
                                                                                                dy += nufkot2.ToString.Length + 1

                                                                                            Else
                                                                                                zei = (nufkot.ToString.Length - nufkot2.ToString.Length) * 7
                                                                                                dmojix = xx + dx + 5
                                                                                                dx3 = 0
                                                                                                dx2 = 0
                                                                                                dymoji = 0
                                                                                                dd = 0
                                                                                                dmojiy = 0

                                                                                                For i2 As Integer = 0 To nufkot.Length - 1
                                                                                                    If nufkot.Substring(i2, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, dmojix, yy - 12)
                                                                                                        dx2 = dmojix + 15 + 5
                                                                                                        dmojix = dmojix + 15 + 2
                                                                                                        dx3 = 6
                                                                                                        dd = 2

                                                                                                    Else
                                                                                                        If nufkot.Substring(i2, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, dmojix, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, dmojix, yy - 4)
                                                                                                            dmojix += 14
                                                                                                        Else
                                                                                                            If nufkot.Substring(i2, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, dmojix + 4, yy - 12)
                                                                                                                dmojix += 10
                                                                                                            Else
                                                                                                                If nufkot.Substring(i2, 1) >= "a" And nufkot.Substring(i2, 1) <= "z" Then
                                                                                                                    ' Numerator letters sit at yy - 15 here, the same
                                                                                                                    ' height as in this method's other branch.
                                                                                                                    g3.DrawString(nufkot.Substring(i2, 1), fonttype3, Brushes.Black, dmojix, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(nufkot.Substring(i2, 1), fonttype1, Brushes.Black, dmojix, yy - 12)
                                                                                                                End If
                                                                                                                dmojix += 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If
                                                                                                    If dx3 = 6 Then
                                                                                                        If nufkot.Substring(i2, 1) = "+" Or nufkot.Substring(i2, 1) = "-" Then
                                                                                                            dmojiy = dmojix + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The overline follows the same rule as in gyou2: it
                                                                                                ' stops at the last + or - after the root, if there
                                                                                                ' is one.
                                                                                                If dx3 = 6 Then
                                                                                                    dymoji = dmojix + 5
                                                                                                    If dymoji > dmojiy And dmojiy > 0 Then
                                                                                                        g3.DrawLine(Me.pen1b, dx2, yy - 11, dmojiy, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(Me.pen1b, dx2, yy - 11, dymoji, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                For azx = 0 To nufkot2.Length - 1
                                                                                                    ' Denominator slots are shifted by zei, and by dd
                                                                                                    ' when the numerator holds a root, as in gyou2.
                                                                                                    If nufkot2.Substring(azx, 1) >= "a" And nufkot2.Substring(azx, 1) <= "z" Then
                                                                                                        g3.DrawString(nufkot2.Substring(azx, 1), fonttype3, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(nufkot2.Substring(azx, 1), fonttype1, Brushes.Black, xx + dx + 5 + zei + dd + 15 * azx, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next

                                                                                                ' Example: "abc" over "d" gives zei = 14 and dmojix2
                                                                                                ' = 47. The bar ends at xx + dx + 54, and dx grows
                                                                                                ' by 54.
                                                                                                dmojix2 = nufkot.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(Me.pen1b, xx + dx + 5, 25 + yy - 12, xx + dx + dmojix2 + 7 + dx3, 25 + yy - 12)
                                                                                                dx += dmojix2 + 7 + 5 + dx3 - 5
                                                                                                dy += nufkot.ToString.Length + 1


                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' LenB again chooses between 14 px with one unit and
                                                                                    ' 28 px (12 px for °) with two units.
                                                                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + dx, yy)
                                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then

                                                                                        dx = dx + 14
                                                                                        dy += 1

                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then

                                                                                            dx = dx + 12
                                                                                        Else
                                                                                            dx = dx + 28
                                                                                        End If
                                                                                        dy += 2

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


            ' Same wrap and punctuation rule as in gyou2, drawn through g3.
            If dy >= su * 2 Or dx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + dx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                dx2 = dx
                dy = 0
                yy = yy + dgyou
                dx = 0
            End If
            ' Each pass drops one character: either the marker the token branches left in front,
            ' or the plain character just drawn.
            st = st.Remove(0, 1)

        Next
        g1.Dispose()
        img.Dispose()
    End Sub

    ''' <summary>
    ''' Builds both halves of the sheet on img: the problems in the top half, and the same problems
    ''' with their answers 1040 px lower. Everything is read from Form21 here; nothing shown redraws
    ''' the sheet afterwards.
    ''' </summary>
    Private Sub Form24_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' kotae1, kotae2 and bun hold the three backslash-separated parts of a 式 problem, and
        ' linei the position of each backslash.
        Dim kotae1 As String
        Dim kotae2 As String
        Dim bun As String
        Dim linei As Integer
        ' RadioButton1 selects the bold font set.
        If Form21.RadioButton1.Checked = True Then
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

        ' Copies indices 0 to 100 only, so Form21's arrays need at least 101 entries. mondai
        ' entries 101 to 120 stay Nothing.
        For i2 = 0 To 100
            mondai(i2) = Form21.mondai(i2)
            moniti(i2) = Form21.moniti(i2)
            monstkota(i2) = Form21.monstkota(i2)
            monkotas(i2) = Form21.monkotas(i2)
        Next
        ' Layout 2 is drawn like layout 1 here. Only moniti(1) values 1 and 4 draw problems.
        If moniti(1) = 2 Then moniti(1) = 1
        ' A new Bitmap starts fully transparent. This white fill gives the sheet an opaque
        ' background in the picture box, the printout and the clipboard copy.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        If Form21.RadioButton40.Checked = True Then
            ' With RadioButton40 the title is "小テスト" plus TextBox1, at x = 190. Otherwise it is
            ' TextBox2 alone, at x = 100. The answer half repeats it with "解答" appended.
            g.DrawString("小テスト" & Form21.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form21.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        If Form21.RadioButton3.Checked = True Then
            ' Name box at the top right: a 550 x 60 frame at (740, 30), repeated 1040 px lower on
            ' the answer half.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' gox is the vertical offset of the answer half and goy the horizontal indent of the
        ' answer lines; the names do not follow x and y.
        Dim gox As Integer = 1040
        Dim goy As Integer = 70

        'もんだい/////////////////////////////////////////////////////////////////////////////////////////
        If Form21.RadioButton40.Checked = True Then
            ' The answer half's title is drawn 1040 px lower at the same x, with 解答 after it.
            g.DrawString("小テスト" & Form21.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + gox)
        Else
            g.DrawString(Form21.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + gox)
        End If

        If Form21.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + gox)
            g.DrawRectangle(pen1b, 740, 30 + gox, 550, 60)
        End If

        ' Layout 1 builds the problem half first, then the answer half with the same positions
        ' moved down by gox.
        If moniti(1) = 1 Then
            ' mondai(0) is the instruction line. Problems 1 to 4 come from mondai(7) to
            ' mondai(10), numbered with full-width digits that each take 28 px and two wrap units.
            gyou2(0, 90, mondai(0), 20)
            ' The problems are numbered (１) to (４) with full-width digits from StrConv, and two
            ' ASCII spaces separate the number from the problem text.
            For s = 1 To 4
                ' Odd problems go in the left column at y = 190 * s - 10, even ones at x = 650 and
                ' y = 190 * s - 200. So problems 1 and 2 share y = 180, and 3 and 4 share y = 560.
                If s Mod 2 = 0 Then
                    ' Problem lines wrap at su = 30 here, which is 60 units or past 810 px. The
                    ' answer half uses 35, so the same problem can wrap at a different place on
                    ' each half.
                    gyou2(650, 190 * s - 200, "(" & StrConv((s).ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(s + 6), 30)
                Else
                    gyou2(0, 190 * s + 190 - 200, "(" & StrConv((s).ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(s + 6), 30)
                End If
            Next
        End If
        ' The answer half repeats the same problem text, then adds up to three answer lines under
        ' each problem.
        If moniti(1) = 1 Then
            ' Example: the instruction line lands at y = 1130 on the answer half, 1040 px below
            ' its y = 90 on the problem half.
            gyou2(0, 90 + gox, mondai(0), 20)
            For s = 1 To 4
                If s Mod 2 = 0 Then
                    ' Example: on the answer half, problem 2 is at (650, 1220) and problem 4 at
                    ' (650, 1600).
                    gyou2(650, 190 * s + gox - 200, "(" & StrConv((s).ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(s + 6), 35)

                    ' Up to three answer lines per problem come from monstkota(s + 6), (s + 16)
                    ' and (s + 26). Each is prefixed with "=" and placed 50, 100 and 150 px below
                    ' the problem, indented by goy = 70. Entries equal to "" are skipped, and in
                    ' VB a Nothing string compares equal to "", so unset entries are skipped as
                    ' well.
                    If monstkota(s + 6) <> "" Then
                        ' Example: problem 2's answer lines go to x = 720 at y = 1270, 1320 and
                        ' 1370.
                        gyou2(goy + 650, 190 * s + gox - 200 + 50, "=" & monstkota(s + 6), 35)
                    End If
                    If monstkota(s + 10 + 6) <> "" Then
                        gyou2(goy + 650, 190 * s + gox + 50 - 200 + 50, "=" & monstkota(s + 10 + 6), 35)
                    End If
                    If monstkota(s + 20 + 6) <> "" Then
                        gyou2(goy + 650, 190 * s + gox + 100 - 200 + 50, "=" & monstkota(s + 20 + 6), 35)
                    End If

                Else
                    ' Example: problem 1 is at (0, 1220) with its answer lines at x = 70, y =
                    ' 1270, 1320 and 1370. Problem 3 sits 380 px lower.
                    gyou2(0, 190 * s + 190 + gox - 200, "(" & StrConv((s).ToString(), VbStrConv.Wide, 0) & ")" & "  " & mondai(s + 6), 35)
                    If monstkota(s + 6) <> "" Then
                        gyou2(goy, 190 * s + 190 + gox - 200 + 50, "=" & monstkota(s + 6), 35)
                    End If
                    If monstkota(s + 10 + 6) <> "" Then
                        gyou2(goy, 190 * s + 190 + gox + 50 - 200 + 50, "=" & monstkota(s + 10 + 6), 35)
                    End If
                    If monstkota(s + 20 + 6) <> "" Then
                        gyou2(goy, 190 * s + 190 + gox + 100 - 200 + 50, "=" & monstkota(s + 20 + 6), 35)
                    End If

                End If
            Next
        End If
        ' Reset so that the 式 block below draws on the problem half. The block is repeated for the
        ' answer half with gox = 1040.
        gox = 0
        goy = 0
        'もんだい/////////////////////////////////////////////////////////////////////////////////////////

        'もんだい/////////////////////////////////////////////////////////////////////////////////////////

        Dim sotomado As Integer
        ' moniti(10) = 3 lengthens the bars in the 式 layout by 30 px.
        If moniti(10) = 3 Then
            sotomado = 30
        Else
            sotomado = 0
        End If

        ' Each mondai(w + 6) must hold at least two backslashes: kotae1 is the text before the
        ' first, kotae2 the text between them, and bun the rest. With fewer, IndexOf gives -1 and
        ' Substring throws; a Nothing entry also throws.
        If moniti(1) = 4 Then '式
            ' The 式 layout draws the problem half first, with gox and goy both 0 here.
            gyou2(0, 90, mondai(0), 20)

            For w = 1 To 4
                kotae1 = ""
                kotae2 = ""
                bun = ""

                bun = mondai(w + 6)
                linei = bun.IndexOf("\")
                ' Example: "x+3\5\=8" gives kotae1 = "x+3", kotae2 = "5" and bun = "=8". Any later
                ' backslashes stay in bun and are drawn as characters.
                kotae1 = bun.Substring(0, linei)
                bun = bun.Substring(linei + 1)
                linei = bun.IndexOf("\")
                kotae2 = bun.Substring(0, linei)
                bun = bun.Substring(linei + 1)

                '2行ものもある、命令一行になるようにSPACEを空けて置くこと

                If w Mod 2 = 0 Then
                    ' Within one problem, the number goes at the left and kotae2 100 px right and
                    ' 30 px down. kotae1 goes 140 px right, level with the number, with bun under
                    ' it. A 180 px line (210 with sotomado) sits 72 px down. Each part wraps at su
                    ' = 15.
                    gyou2(650 + goy, 190 * w + gox - 200, "(" & StrConv(w.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + goy + 100, 190 * w + gox - 200 + 30, kotae2, 15)
                    gyou2(650 + goy + 100 + 40, 190 * w + gox - 200, kotae1, 15)
                    gyou2(650 + goy + 100 + 40, 190 * w + gox - 200 + 30, bun, 15)
                    ' Example: for w = 2 the number sits at (650, 180), kotae1 at (790, 180),
                    ' kotae2 at (750, 210) and bun at (790, 210). The line runs from x = 750 to
                    ' 930 at y = 252.
                    g.DrawLine(pen1b, 650 + goy + 100, 190 * w + gox - 200 + 72, 650 + goy + 100 + 180 + sotomado, 190 * w + gox - 200 + 72)
                Else
                    gyou2(0 + goy, 190 * w + 190 + gox - 200, "(" & StrConv(w.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(100 + goy, 190 * w + 190 - 200 + gox + 30, kotae2, 15)
                    gyou2(100 + goy + 40, 190 * w + 190 - 200 + gox, kotae1, 15)
                    gyou2(100 + goy + 40, 190 * w + 190 - 200 + gox + 30, bun, 15)
                    ' Example: for w = 1 the same parts sit at (0, 180), (140, 180), (100, 210)
                    ' and (140, 210), with the line from x = 100 to 280 at y = 252. w = 3 is 380
                    ' px lower.
                    g.DrawLine(pen1b, 100 + goy, 190 * w + gox + 190 - 200 + 72, 100 + goy + 180 + sotomado, 190 * w + gox + 190 - 200 + 72)
                End If

            Next
        End If

        ' These values switch to the answer half for the repeated 式 block.
        gox = 1040
        goy = 0
        'もんだい/////////////////////////////////////////////////////////////////////////////////////////

        'もんだい/////////////////////////////////////////////////////////////////////////////////////////
        If moniti(1) = 4 Then '式
            gyou2(0, 90 + gox, mondai(0), 20)

            For w = 1 To 4
                kotae1 = ""
                kotae2 = ""
                bun = ""

                ' The parse runs again here, so the two-backslash rule holds for the answer half
                ' too.
                bun = mondai(w + 6)
                linei = bun.IndexOf("\")
                kotae1 = bun.Substring(0, linei)
                bun = bun.Substring(linei + 1)
                linei = bun.IndexOf("\")
                kotae2 = bun.Substring(0, linei)
                bun = bun.Substring(linei + 1)

                '2行ものもある、命令一行になるようにSPACEを空けて置くこと

                If w Mod 2 = 0 Then
                    gyou2(650 + goy, 190 * w + gox - 200, "(" & StrConv(w.ToString(), VbStrConv.Wide, 0) & ")", 35)
                    gyou2(650 + goy + 100, 190 * w + gox - 200 + 30, kotae2, 15)
                    gyou2(650 + goy + 100 + 40, 190 * w + gox - 200, kotae1, 15)
                    gyou2(650 + goy + 100 + 40, 190 * w + gox - 200 + 30, bun, 15)
                    g.DrawLine(pen1b, 650 + goy + 100, 190 * w + gox - 200 + 72, 650 + goy + 100 + 180 + sotomado, 190 * w + gox - 200 + 72)
                    ' The answer half adds monkotas(w + 6) 60 px below the number row, under
                    ' kotae1 and bun.
                    gyou2(650 + goy + 100 + 40, 190 * w + gox - 200 + 60, monkotas(w + 6), 15)
                Else
                    gyou2(0 + goy, 190 * w + 190 + gox - 200, "(" & StrConv(w.ToString(), VbStrConv.Wide, 0) & ")", 35)

                    gyou2(100 + goy, 190 * w + 190 - 200 + gox + 30, kotae2, 15)
                    gyou2(100 + goy + 40, 190 * w + 190 - 200 + gox, kotae1, 15)
                    gyou2(100 + goy + 40, 190 * w + 190 - 200 + gox + 30, bun, 15)
                    g.DrawLine(pen1b, 100 + goy, 190 * w + gox + 190 - 200 + 72, 100 + goy + 180 + sotomado, 190 * w + gox + 190 - 200 + 72)
                    ' Example: for w = 1 the answer goes to (140, 1280), 60 px below the number
                    ' row at y = 1220.
                    gyou2(100 + goy + 40, 190 * w + gox + 190 - 200 + 60, monkotas(w + 6), 15)

                End If
            Next
        End If


        'もんだい/////////////////////////////////////////////////////////////////////////////////////////
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Copies the sheet image to the clipboard after a Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The prompt asks whether to copy the sheet to the clipboard, and only Yes goes on.
        Dim myResult As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

        '戻り値を調べる（ユーザーがどのボタンを押したか）
        If myResult = DialogResult.Yes Then
            '"はい"が選択された時
            With PictureBox1
                ' Nothing is copied when the picture box has no image.
                If Not (.Image Is Nothing) Then
                    ' True keeps the image on the clipboard after the program exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")


        End If
    End Sub
End Class
