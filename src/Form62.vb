''' <summary>
''' Builds a printable worksheet bitmap, with a question half and an answer half, from problem data
''' held on Form61, shows it in PictureBox1, and lets the user print it or copy it to the clipboard.
''' Form62_Load picks bold or regular font sets from Form61's radio buttons, copies Form61's arrays
''' into this form's public arrays, paints titles and name boxes on the 1310x1940 bitmap img, then
''' places each problem and answer at fixed coordinates by calling gyou2. The answer half is the
''' same layout shifted down by 1040 px. gyou2, and its twin gyou23 that targets the 300x600 field
''' img3, read a one-character markup in each string for superscripts, tall brackets, fractions,
''' roots and arcs, and wrap lines by a width budget. The fonts, pens and the Graphics objects g and
''' g3 are form-level and shared by every drawing method, so fonttype1 to fonttype4 must be set by
''' Form62_Load before gyou2 or gyou23 run.
''' </summary>
Public Class Form62
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The sheet itself. gyou2 and gkakko draw on it through g, and Form62_Load puts the question
    ''' half at y from 0 and the answer half at y from 1040. At the end of Form62_Load this same
    ''' object becomes PictureBox1.Image, which the print and clipboard handlers read.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Smaller drawing field used by kakko and gyou23 through g3. gyou2 declares its own local img3
    ''' and g3, so it never touches this pair.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New Font(
        "Times New Roman",
        23)

    Dim fnts As New Font(
       "ＭＳ Ｐ明朝",
       16)

    ''' <summary>
    ''' Regular body font. Form62_Load uses it as fonttype1 when Form61.RadioButton1 is not checked.
    ''' gyou2 also always draws the root sign of an &amp;...&amp; run in it, and gyou23 uses it for
    ''' the other characters of that run.
    ''' </summary>
    Dim fnt As New Font(
        "ＭＳ 明朝",
        20)

    ''' <summary>
    ''' Bold counterpart of fnt, used as fonttype1 when Form61.RadioButton1 is checked.
    ''' </summary>
    Dim fntb As New Font(
        "ＭＳ 明朝",
        20,
        FontStyle.Bold)

    ''' <summary>
    ''' Title fonts: fntTaitol1 is fonttype4 for the regular set and fntTaitol2, below, is fonttype4
    ''' for the bold set.
    ''' </summary>
    Dim fntTaitol1 As New Font(
        "ＭＳ 明朝",
        40)

    Dim fntTaitol2 As New Font(
        "ＭＳ 明朝",
        40,
        FontStyle.Bold)

    Dim fntn As New Font(
        "ＭＳ 明朝",
        20,
        FontStyle.Italic)

    ''' <summary>
    ''' Italic font used only for the body of a $...$ run in gyou2 and gyou23.
    ''' </summary>
    Dim fnti As New Font(
        "ＭＳ 明朝",
        20,
        FontStyle.Italic)

    ''' <summary>
    ''' Used by kakko and gkakko to draw the "{" that they then stretch.
    ''' </summary>
    Dim fntc As New Font(
        "Times New Roman",
        26)

    ''' <summary>
    ''' Italic font for lowercase letters: fonttype3 in the regular set, and used directly by gyou23
    ''' for letters inside an &amp;...&amp; run.
    ''' </summary>
    Dim fntcc As New Font(
        "Times New Roman",
        22,
        FontStyle.Italic)

    ''' <summary>
    ''' Bold italic version of fntcc, used as fonttype3 in the bold set.
    ''' </summary>
    Dim fntccb As New Font(
        "Times New Roman",
        22,
        FontStyle.Italic Or FontStyle.Bold)

    Dim fntg As New Font(
        "ＭＳ 明朝",
        16)

    Dim fntgi As New Font(
        "ＭＳ 明朝",
        16,
        FontStyle.Italic)

    Dim fntge As New Font(
        "Times New Roman",
       16,
       FontStyle.Italic)

    Dim fnt1 As New Font(
       "ＭＳ Ｐゴシック",
       20)

    ''' <summary>
    ''' Small font for superscript digits: fonttype2 in the regular set, and always used for "^"
    ''' inside an &amp;...&amp; run.
    ''' </summary>
    Dim fntt As New Font(
        "ＭＳ Ｐゴシック",
        12)

    ''' <summary>
    ''' Bold small font, used as fonttype2 in the bold set.
    ''' </summary>
    Dim fnttb As New Font(
        "ＭＳ Ｐゴシック",
        12,
        FontStyle.Bold)

    Dim fnte As New Font(
       "Times New Roman",
       32,
       FontStyle.Italic)

    ''' <summary>
    ''' The only pen the drawing code uses: fraction bars, root overlines, arcs, the name box and
    ''' the underline in layout 4.
    ''' </summary>
    Dim pen1b As New Pen(
        Color.Black,
        1)

    Dim pen2b As New Pen(
       Color.Black,
       2)

    Dim pen3b As New Pen(
       Color.Black,
       3)

    Dim pen4b As New Pen(
       Color.Black,
       4)

    Dim hpen As New Pen(
        Color.Black,
        1) '20180901

    Dim npen As New Pen(
        Color.Black,
        1)

    Dim pen1r As New Pen(
       Color.Red,
       1)

    Dim rnd As New Random

    ''' <summary>
    ''' Layout switches copied from Form61. Element 1 selects the sheet layout (1, 2, 22 or 4 are
    ''' handled). Element 10 adjusts spacing: it changes the answer indent pn2, and the value 3 also
    ''' widens the layout-4 rule by 30 px.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Used only by layout 4: for problem n, element n is drawn 60 px below the problem in the
    ''' answer half.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' Element 0 is the heading line drawn above the problems, and elements 1 to 10 are the ten
    ''' problems. In layout 4 each problem must hold three parts separated by two backslashes. Only
    ''' indices 0 to 100 are filled by Form62_Load.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' Answers. For problem n, elements n, n+10 and n+20 are up to three answer lines. Each is
    ''' drawn with "=" in front, and an empty string is skipped.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Chosen in Form62_Load from Form61.RadioButton1: fonttype1 for body text, fonttype2 for small
    ''' digits, fonttype3 for lowercase letters and fonttype4 for titles. They are Nothing until
    ''' Form62_Load runs.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Returns the string's byte count in Shift_JIS. gyou2 compares this with the character count
    ''' to tell a half-width character (1 byte, e.g. "a" gives 1) from a full-width one (2 bytes,
    ''' e.g. "あ" gives 2).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' e.g. sRight("abc", 5) gives "abc". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter; e.g.
    ''' sLeft("abcd", 2) gives "ab".
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function


    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '「印刷」ボタンが押されたとき

        Dim pd As New System.Drawing.Printing.PrintDocument()

        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage,
            New System.Drawing.Printing.PrintPageEventHandler(AddressOf Me.pd_PrintPage)

        '印刷ダイアログを表示する
        Dim dialog As New PrintDialog()
        ' Both dialogs share one PrintDocument, so the printer chosen here and the margins chosen
        ' in the page setup dialog both reach pd.Print.
        dialog.Document = pd

        Dim wPageSetupDialog As New PageSetupDialog

        wPageSetupDialog.Document = pd

        ' PageSettings here are pd's default page settings, so these 150 values, in hundredths of
        ' an inch (1.5 inches), are the margins the page setup dialog opens with and that
        ' e.MarginBounds reports in pd_PrintPage.
        wPageSetupDialog.PageSettings.Margins.Top = 150
        wPageSetupDialog.PageSettings.Margins.Bottom = 150
        wPageSetupDialog.PageSettings.Margins.Right = 150
        wPageSetupDialog.PageSettings.Margins.Left = 150

        ' Printing happens only when both dialogs return OK. Cancelling either one leaves nothing
        ' printed, and the handler added above is simply dropped with pd.
        If dialog.ShowDialog() = DialogResult.OK Then

            'ページ設定ダイアログの表示
            If wPageSetupDialog.ShowDialog() = DialogResult.OK Then
                ' Raises PrintPage once; pd_PrintPage sets HasMorePages to False, so the job is
                ' one page.
                pd.Print()
            End If

        End If
    End Sub

    '印刷のイベントハンドラ
    Private Sub pd_PrintPage(
        ByVal sender As System.Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' Draws the picture box image into the printable area. It takes the smaller of the two
        ' width and height ratios so that the whole image fits in both directions. Example: a
        ' 550x800 margin box and the 1310x1940 sheet give ratios 0.420 and 0.412, so the scale is
        ' 0.412 and the drawn size is about 540x800.
        Dim ms As Rectangle
        ms = e.MarginBounds
        ' PictureBox1.Image is set at the end of Form62_Load; if it were Nothing, the Width reads
        ' below would throw.
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(ms.Width / pimg.Width, ms.Height / pimg.Height)
        ' Keeps the margin box's top-left corner and only shrinks the size, so any spare room is
        ' left at the right or the bottom rather than being split around the image.
        ms = New Rectangle(ms.X, ms.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' The image is scaled to fit the margin rectangle, keeping the sheet's aspect ratio.
        ' Everything goes on one page.
        e.Graphics.DrawImage(PictureBox1.Image, ms)

        '次のページがない
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a stretched "{" on the field img3 through g3. The glyph is rendered on a 30x60 white
    ''' tile, and the tile is drawn at (xx-10, yy-13) with width 30 and height bai. For example, bai
    ''' 60 keeps the natural size and bai 120 doubles it. The tile's white background covers
    ''' whatever was already under that rectangle.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        ' This local img3 is only the tile and hides the form-level field; the destination is
        ' still the form-level g3.
        Dim img3 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img3)

        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        ' The tile and its Graphics are created on every call and disposed here, so nothing
        ' carries over between calls.
        g5.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Same tall "{" as kakko, but drawn on the sheet img through g.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img3 As New Bitmap(30, 60)
        Dim g5 As Graphics = Graphics.FromImage(img3)

        g5.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g5.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g5.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Lays out one marked-up string on the sheet, starting at (xx, yy). gx2 is the pen's x offset
    ''' in pixels and gx3 counts half-width units on the current line. The loop count is fixed at
    ''' the original length, and each pass removes one character from the front at the end. Runs
    ''' such as $...$, &amp;...&amp;, @...@, ¢...¢ and #a/b# cut their body out and append spaces,
    ''' so the remaining passes have characters to consume and finish on blank half-width steps. su
    ''' is the line width in full-width characters.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim pn As Integer
        Dim gx2 As Integer
        Dim gx3 As Integer
        Dim gx4 As Integer
        Dim sp As String
        Dim spe As Integer
        Dim x1 As String
        Dim x2 As String
        Dim gx5 As Integer
        Dim pnn As Integer
        Dim gx6 As Integer
        Dim gx7 As Integer
        Dim gx8 As Integer
        Dim pn3 As Integer
        Dim pn4 As Integer
        Dim pn5 As Integer
        Dim rr As Integer
        ' When True, plain denominator characters inside a fraction are drawn 4 px lower. Þ, ß and
        ' á set it, Ý clears it, and it persists through the rest of the call.
        Dim ikage As Boolean = False

        ' Local 50x100 tile used to render brackets before stretching them. It hides the
        ' form-level img3 and g3 inside this method.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        ' Line pitch: each wrap moves the baseline down 40 px.
        pn = 40
        ' The 12 px shift gives the raised superscripts (drawn at yy - 12) and fraction numerators
        ' room above the starting point passed by the caller.
        yy = 12 + yy

        gx2 = 0
        gx3 = 0

        For i = 1 To st.Length
            ' Þ and Ý are switches only: they draw nothing, but they are still consumed and still
            ' go through the wrap check.
            If Strings.Left(st, 1) = "Þ" Then
                ikage = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                ikage = False

            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gx2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gx2 = gx2 + 22 '11
                Else
                    gx2 = gx2 + 15 '13
                End If
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                '$次数$
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("$")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g.DrawString(x1, fnti, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + x1.Length * 32 '20180718
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a raised 2 or 3 (12 px up) in fonttype2. The identical branches
                ' further down this chain are never reached, because these come first.
                g.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' ~ and ¡ draw a small 3 or 4 on the baseline rather than raised; "^" below does
                ' the same with 2.
                g.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                'カッコ(
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + gx2 + 5, yy - 12, 50, 200)
                gx2 = gx2 + 11 '15
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                'カッコ(
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + gx2 + 3, yy - 12, 50, 200)
                gx2 = gx2 + 14 - 5 + 3
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                'カッコ(
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img3, xx + gx2 + 5, yy - 12, 50, 200)
                gx2 = gx2 + 11 '15
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                'カッコ(
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img3, xx + gx2 + 3, yy - 12, 50, 200)
                gx2 = gx2 + 14 - 5 + 3
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                '&atan=&
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("&")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g.DrawString(ChrW(&H221A), fnt, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 19 '20
                gx3 = gx3 + 1
                x2 = x1
                For j = 1 To x1.Length
                    If Strings.Left(x2, 1) >= "a" And Strings.Left(x2, i) < "{" Then
                        g.DrawString(Strings.Left(x2, 1), fonttype3, Brushes.Black, xx + gx2, yy - 6 + 3)
                        If Strings.Left(x2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            gx2 = gx2 + 18 '4.5## 
                        Else
                            gx2 = gx2 + 18 '10'15 13
                        End If
                        gx3 = gx3 + 1
                    ElseIf Strings.Left(x2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + gx2, yy)
                        gx2 = gx2 + 10
                        gx3 = gx3 + 1
                    ElseIf Strings.Left(x2, 1) >= "'" And Strings.Left(x2, 1) < ":" Then 'd,s,g,y
                        g.DrawString(Strings.Left(x2, 1), fonttype1, Brushes.Black, xx + gx2, yy - 6 + 7)
                        gx2 = gx2 + 15 'pn 15 ' 13
                        gx3 = gx3 + 1
                    Else
                        g.DrawString(Strings.Left(x2, 1), fonttype1, Brushes.Black, xx + gx2, yy - 6 + 7)
                        gx2 = gx2 + 23 'pn 18 '
                        gx3 = gx3 + 1
                    End If
                    x2 = x2.Remove(0, 1)
                Next
                ' The overline's left end is estimated from the body length at 16 px per
                ' character, not from the actual steps. For "&ab&" starting at offset G: the sign
                ' takes the pen to G+19, the letters to G+55, and the line runs from G+33 to G+60,
                ' 1 px below the baseline.
                g.DrawLine(pen1b, xx + gx2 - x1.Length * 16 + 10, yy + 1, xx + gx2 + 5, yy + 1) '20180719

            ElseIf Strings.Left(st, 1) = "@" Then
                ' @body@: the body is drawn as one string in fonttype1 and advances 16 px per
                ' character.
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("@")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g.DrawString(x1, fonttype1, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + x1.Length * 16
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢body¢: draws the body, then an arc from 185 to 355 degrees inside a box 10 px
                ' high starting 2 px above the baseline. Because GDI+ angles run clockwise, that
                ' is the upper half, so the arc bows over the text. The box is 24 px wide for a
                ' two-character body and 36 px wide otherwise.
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("¢")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g.DrawString(x1, fonttype1, Brushes.Black, xx + gx2 + 3, yy)
                If x1.Length = 2 Then
                    g.DrawArc(pen1b, xx + gx2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + gx2 + 8, yy - 2, 36, 10, 185, 170) '15-18
                End If

                gx2 = gx2 + x1.Length * 16
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks "+" 2 px up and "-" 8 px down at one position and advances 17 px.
                g.DrawString("+", fonttype1, Brushes.Black, xx + gx2 + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + gx2 + 3, yy + 8)
                gx2 = gx2 + 17 '10
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy) 'ー12
                gx2 = gx2 + 12 ' 10
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' #num/den# fraction. The numerator runs up to "/" and the denominator up to the
                ' closing "#", and each cut pads the string so the remaining passes still have
                ' characters. A missing "/" or closing "#" makes IndexOf return -1, and
                ' Strings.Left then throws.
                st = st.Remove(0, 1) & "  "
                spe = st.IndexOf("/")
                x1 = Strings.Left(st, spe)
                st = st.Remove(0, spe + 1) & "                   　  "
                spe = st.IndexOf("#")
                x2 = Strings.Left(st, spe)
                st = st.Remove(0, spe) & "                    　 "
                gx2 = gx2 + 2
                ' A numerator of "0" draws only "0" and ignores the denominator. A denominator of
                ' "1" draws the numerator inline. Both jump straight to the wrap check.
                If x1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + gx2, yy) 'pn - 2 21
                    gx2 = gx2 + 15 'pn ' 13
                    gx3 = gx3 + 1
                    GoTo a

                ElseIf x2 = "1" Then
                    g.DrawString(x1, fonttype1, Brushes.Black, xx + gx2, yy) 'pn - 2 21
                    gx2 = gx2 + x1.Length * 15 'pn ' 13
                    gx3 = gx3 + x1.ToString.Length
                    GoTo a
                ElseIf x1.ToString.Length < x2.ToString.Length Then

                    ' The shorter numerator is shifted right by 7 px per missing character so it
                    ' sits over the middle of the denominator. Example: "#1/12#" gives gx4 = 7;
                    ' the bar is rr = 2*13+5 = 31, drawn from +5 to +44, and the pen then advances
                    ' 43 px.
                    gx4 = (x2.ToString.Length - x1.ToString.Length) * 7
                    '15 24 7
                    gx5 = xx + gx2 + 5
                    pnn = 0
                    gx6 = 0
                    pn5 = 0
                    pn4 = 0
                    gx8 = 0

                    ' Numerator characters step 14 px, superscripts 10 px and √ 17 px, all 12 px
                    ' above the baseline. gx5 is an absolute x, not an offset.
                    For k = 0 To x1.Length - 1
                        'やたTは根号

                        If x1.Substring(k, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, gx5 + gx4, yy - 12)
                            gx6 = gx5 + 15 + 5
                            gx5 = gx5 + 15 + 2

                            pnn = 6
                            pn4 = 2
                            gx7 = gx5
                            ' Characters from √ to the end of the numerator; this sets the
                            ' overline length 15*pn3-7 used below.
                            pn3 = x1.Length - x1.IndexOf("√")

                        ElseIf x1.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, gx5 + gx4, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, gx5 + gx4, yy - 4)
                            gx5 = gx5 + 14

                        ElseIf x1.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, gx5 + gx4 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 
                        ElseIf x1.Substring(k, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, gx5 + gx4 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 

                        ElseIf x1.Substring(k, 1) >= "a" And x1.Substring(k, 1) <= "z" Then
                            g.DrawString(x1.Substring(k, 1), fonttype3, Brushes.Black, gx5 + gx4, yy - 12 - 5 + 2) ' 20180906
                            gx5 = gx5 + 14 '15pn 19  kakko 6 ' 20180906
                        Else
                            g.DrawString(x1.Substring(k, 1), fonttype1, Brushes.Black, gx5 + gx4, yy - 12)
                            gx5 = gx5 + 14 'pn 19  kakko 6
                        End If
                        ' After a √, each later + or - records in gx8 the x just before that sign.
                        ' In this branch gx8 is not used to end the overline, which instead always
                        ' runs to the end of the numerator.
                        If pnn = 6 Then
                            If x1.Substring(k, 1) = "+" Or x1.Substring(k, 1) = "-" Then
                                gx8 = gx5 + 5 - 14
                            End If
                        End If

                    Next

                    ' The overline is drawn whenever the numerator holds a root sign.
                    If x1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, gx7 + gx4, yy - 11, gx7 + gx4 + (15 * pn3 - 7), yy - 11)
                    End If
                    '弦の長い方
                    For k = 0 To x2.Length - 1
                        If x2.Substring(k, 1) >= "a" And x2.Substring(k, 1) <= "z" Then
                            g.DrawString(x2.Substring(k, 1), fonttype3, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 12 - 5 + 2) '20180906
                        ElseIf x2.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 5 + 5 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf x2.Substring(k, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 5 + 5 + 15 * k, 23 + yy - 12 + 2)

                        ElseIf x2.Substring(k, 1) = "ß" Then '20180828
                            ' ß and á draw a root sign in the denominator with a short overline of
                            ' 10 px or 25 px. They also switch ikage on, which lowers later plain
                            ' denominator characters in this and any following fraction.
                            g.DrawString(ChrW(&H221A), fonttype1, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 8)
                            ikage = True
                            g.DrawLine(pen1b, xx + gx2 + 15 + 15 * (k + 1), 25 + yy - 9, xx + gx2 + 15 + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf x2.Substring(k, 1) = "á" Then '20180828
                            g.DrawString(ChrW(&H221A), fonttype1, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 8)
                            ikage = True
                            g.DrawLine(pen1b, xx + gx2 + 15 + 15 * (k + 1), 25 + yy - 9, xx + gx2 + 15 + 15 * (k + 1) + 25, 25 + yy - 9)
                        ElseIf ikage Then
                            g.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 8)

                        Else
                            g.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 12)
                        End If
                    Next
                    ' Bar length: 13 px per denominator character plus 5. The pen then moves past
                    ' the bar with 12 px of spacing, and gx3 counts the fraction as one unit wider
                    ' than its denominator.
                    rr = x2.ToString.Length * 13 + 5 ' 18
                    g.DrawLine(pen1b, xx + gx2 + 5, 25 + yy - 12, xx + gx2 + rr + 13, 25 + yy - 12) '1 3
                    gx2 = gx2 + rr + 7 + 5
                    gx3 = gx3 + x2.ToString.Length + 1
                Else
                    ' Numerator at least as long as the denominator: the denominator is the one
                    ' shifted right, by 7 px per character of difference, plus pn4 = 2 when the
                    ' numerator holds a √.
                    gx4 = (x1.ToString.Length - x2.ToString.Length) * 7
                    '15 24 7
                    gx5 = xx + gx2 + 5
                    pnn = 0
                    gx6 = 0
                    pn5 = 0
                    pn4 = 0
                    gx8 = 0

                    For k = 0 To x1.Length - 1
                        If x1.Substring(k, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, gx5, yy - 12)
                            gx6 = gx5 + 15 + 5
                            gx5 = gx5 + 15 + 2

                            pnn = 6
                            pn4 = 2

                        ElseIf x1.Substring(k, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, gx5, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, gx5, yy - 4)
                            gx5 = gx5 + 14
                        ElseIf x1.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, gx5 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 
                        ElseIf x1.Substring(k, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, gx5 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 
                        ElseIf x1.Substring(k, 1) >= "a" And x1.Substring(k, 1) <= "z" Then
                            g.DrawString(x1.Substring(k, 1), fonttype3, Brushes.Black, gx5, yy - 12 - 5)
                            gx5 = gx5 + 14 'pn 19
                        Else
                            g.DrawString(x1.Substring(k, 1), fonttype1, Brushes.Black, gx5, yy - 12)
                            gx5 = gx5 + 14 'pn 19
                        End If
                        If pnn = 6 Then
                            If x1.Substring(k, 1) = "+" Or x1.Substring(k, 1) = "-" Then
                                gx8 = gx5 + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline starts just after the √ (gx6). It ends before the last + or -
                    ' that follows the root, or at the numerator's end + 5 if there is none.
                    ' Example "#√3+1/2#" at left edge X: the √ is at X+5, gx6 = X+25, the + gives
                    ' gx8 = X+41, pn5 = X+69, so the line runs from X+25 to X+41.
                    If pnn = 6 Then '20180828
                        pn5 = gx5 + 5
                        If pn5 > gx8 And gx8 > 0 Then
                            g.DrawLine(pen1b, gx6, yy - 11, gx8, yy - 11)
                        Else
                            g.DrawLine(pen1b, gx6, yy - 11, pn5, yy - 11)
                        End If
                    End If

                    For k = 0 To x2.Length - 1
                        If x2.Substring(k, 1) >= "a" And x2.Substring(k, 1) <= "z" Then
                            g.DrawString(x2.Substring(k, 1), fonttype3, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12 - 5 + 2)
                        ElseIf x2.Substring(k, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12 + 2)
                        ElseIf x2.Substring(k, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12 + 2)

                        ElseIf x2.Substring(k, 1) = "ß" Then '20180828
                            g.DrawString(ChrW(&H221A), fonttype1, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 8)
                            ikage = True
                            g.DrawLine(pen1b, xx + gx2 + 15 + gx4 + pn4 + 15 * (k + 1), 25 + yy - 9, xx + gx2 + 15 + gx4 + pn4 + 15 * (k + 1) + 10, 25 + yy - 9)
                        ElseIf x2.Substring(k, 1) = "á" Then '20180828
                            g.DrawString(ChrW(&H221A), fonttype1, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 8)
                            ikage = True
                            g.DrawLine(pen1b, xx + gx2 + 15 + gx4 + pn4 + 15 * (k + 1), 25 + yy - 9, xx + gx2 + 15 + gx4 + pn4 + 15 * (k + 1) + 25, 25 + yy - 9)

                        ElseIf ikage Then
                            g.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 8)

                        Else
                            g.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12) '20180906
                        End If
                    Next
                    ' Bar length from the numerator: 14 px per character plus 5, plus pnn = 6 when
                    ' a root is present. For "√3+1" that gives rr = 61, a bar from X+5 to X+74,
                    ' and a 74 px advance.
                    rr = x1.ToString.Length * 14 + 5
                    g.DrawLine(pen1b, xx + gx2 + 5, 25 + yy - 12, xx + gx2 + rr + 7 + pnn, 25 + yy - 12)
                    gx2 = gx2 + rr + 7 + 5 + pnn - 5
                    gx3 = gx3 + x1.ToString.Length + 1
                End If

            Else
                ' Any other character is drawn in fonttype1. A half-width character (byte count
                ' equals length) steps 14 px and counts 1 unit. A full-width one steps 28 px and
                ' counts 2, except "°", which steps 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gx2, yy) '20181017
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    gx2 = gx2 + 14
                    gx3 = gx3 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then 'ー9 します
                        gx2 = gx2 + 12  '12
                    Else
                        gx2 = gx2 + 28 'pn + 9
                    End If
                    gx3 = gx3 + 2
                End If
            End If

a:
            ' Wrap check, run after every character: gx3 reaches 2*su units or gx2 passes 27*su
            ' px. With su = 30 that means 60 half-width units or 810 px. Before wrapping, a
            ' following 。 ， , or ｡ is drawn at the end of this line and consumed, so these marks
            ' never start a new line.
            If gx3 >= su * 2 Or gx2 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gx2, yy)
                    ' Appending a space before removing the current character keeps the pass count
                    ' balanced. The punctuation mark then becomes the first character and is
                    ' removed at the end of this pass.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                gx4 = gx2
                gx3 = 0
                yy = yy + pn
                gx2 = 0

            End If
            ' Every pass removes exactly one character, and each run handler leaves its closing
            ' marker at the front for this line to delete.
            st = st.Remove(0, 1)
        Next
        ' Only the local tile is disposed; the shared sheet g stays valid for later calls.
        g3.Dispose()
        img3.Dispose()

    End Sub

    ''' <summary>
    ''' Takes the same markup as gyou2 but draws onto the 300x600 field img3 through g3.
    ''' Þ and Ý are not markers here.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' Unlike gyou2, the &...& body uses fntcc and fnt directly instead of the fonttype set.
        ' Fraction numerators and denominators do not handle "~", and denominators do not handle ß
        ' or á.
        Dim pn As Integer
        Dim gx2 As Integer
        Dim gx3 As Integer
        Dim gx4 As Integer
        Dim sp As String
        Dim spe As Integer
        Dim x1 As String
        Dim x2 As String
        Dim gx5 As Integer
        Dim pnn As Integer
        Dim gx6 As Integer
        Dim gx7 As Integer
        Dim gx8 As Integer
        Dim pn3 As Integer
        Dim pn4 As Integer
        Dim pn5 As Integer
        Dim rr As Integer

        ' A separate tile, img4 and g4, is needed because g3 is the destination here. Rendering
        ' brackets on g3 itself would draw them straight onto the field.
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)

        pn = 40
        yy = 12 + yy

        gx2 = 0
        gx3 = 0

        For i = 1 To st.Length
            ' Lowercase a to z in fonttype3, with a wider 22 px step for m and w.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + gx2, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    gx2 = gx2 + 22 '11
                Else
                    gx2 = gx2 + 15 '13
                End If
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                '$次数$
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("$")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g3.DrawString(x1, fnti, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + x1.Length * 32 '20180718
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                'カッコ(
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + gx2 + 5, yy - 12, 50, 200)
                gx2 = gx2 + 11 '15
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then

                'カッコ(
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + gx2 + 3, yy - 12, 50, 200)
                gx2 = gx2 + 14 - 5 + 3
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                'カッコ(
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + gx2 + 5, yy - 12, 50, 200)
                gx2 = gx2 + 11 '15
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                'カッコ(
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + gx2 + 3, yy - 12, 50, 200)
                gx2 = gx2 + 14 - 5 + 3
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                '&atan=&
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("&")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g3.DrawString(ChrW(&H221A), fnt, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + 19 '20
                gx3 = gx3 + 1
                x2 = x1
                For j = 1 To x1.Length
                    If Strings.Left(x2, 1) >= "a" And Strings.Left(x2, i) < "{" Then
                        g3.DrawString(Strings.Left(x2, 1), fntcc, Brushes.Black, xx + gx2, yy - 6 + 3)
                        If Strings.Left(x2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            gx2 = gx2 + 18 '4.5## 
                        Else
                            gx2 = gx2 + 18 '10'15 13
                        End If
                        gx3 = gx3 + 1
                    ElseIf Strings.Left(x2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + gx2, yy)
                        gx2 = gx2 + 10
                        gx3 = gx3 + 1
                    ElseIf Strings.Left(x2, 1) >= "'" And Strings.Left(x2, 1) < ":" Then 'd,s,g,y
                        g3.DrawString(Strings.Left(x2, 1), fnt, Brushes.Black, xx + gx2, yy - 6 + 7)
                        gx2 = gx2 + 15 'pn 15 ' 13
                        gx3 = gx3 + 1
                    Else
                        g3.DrawString(Strings.Left(x2, 1), fnt, Brushes.Black, xx + gx2, yy - 6 + 7)
                        gx2 = gx2 + 23 'pn 18 '
                        gx3 = gx3 + 1
                    End If
                    x2 = x2.Remove(0, 1)
                Next
                ' Overline 1 px below the baseline, ending 5 px past the last body character.
                g3.DrawLine(pen1b, xx + gx2 - x1.Length * 16 + 10, yy + 1, xx + gx2 + 5, yy + 1) '20180719

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("@")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g3.DrawString(x1, fonttype1, Brushes.Black, xx + gx2 + 3, yy)
                gx2 = gx2 + x1.Length * 16
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' ¢body¢: the body with an upper half-ellipse arc above it, 24 px wide for two
                ' characters and 36 px otherwise.
                st = st.Remove(0, 1) & "   "
                spe = st.IndexOf("¢")
                x1 = Strings.Left(st, spe)
                sp = ""
                For j = 1 To x1.Length + 2
                    sp &= " "
                Next
                st = st.Remove(0, spe) & sp
                g3.DrawString(x1, fonttype1, Brushes.Black, xx + gx2 + 3, yy)
                If x1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + gx2 + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + gx2 + 8, yy - 2, 36, 10, 185, 170) '15-18
                End If


                gx2 = gx2 + x1.Length * 16
                gx3 = gx3 + x1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + gx2 + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + gx2 + 3, yy + 8)
                gx2 = gx2 + 17 '10
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy) 'ー12
                gx2 = gx2 + 12 ' 10
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + gx2 + 3, yy - 12)
                gx2 = gx2 + 12 ' 12
                gx3 = gx3 + 1
            ElseIf Strings.Left(st, 1) = "#" Then

                ' #num/den# fraction parsed as in gyou2. The padding keeps the fixed pass count
                ' supplied with characters.
                st = st.Remove(0, 1) & "  "
                spe = st.IndexOf("/")
                x1 = Strings.Left(st, spe)
                st = st.Remove(0, spe + 1) & "                   　  "
                spe = st.IndexOf("#")
                x2 = Strings.Left(st, spe)
                st = st.Remove(0, spe) & "                    　 "
                gx2 = gx2 + 2
                If x1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + gx2, yy) 'pn - 2 21
                    gx2 = gx2 + 15 'pn ' 13
                    gx3 = gx3 + 1
                    GoTo a

                ElseIf x2 = "1" Then
                    g3.DrawString(x1, fonttype1, Brushes.Black, xx + gx2, yy) 'pn - 2 21
                    gx2 = gx2 + x1.Length * 15 'pn ' 13
                    gx3 = gx3 + x1.ToString.Length

                ElseIf x1.ToString.Length < x2.ToString.Length Then

                    ' The shorter numerator is centred over the denominator by shifting it 7 px
                    ' per character of difference.
                    gx4 = (x2.ToString.Length - x1.ToString.Length) * 7
                    '15 24 7
                    gx5 = xx + gx2 + 5
                    pnn = 0
                    gx6 = 0
                    pn5 = 0
                    pn4 = 0
                    gx8 = 0

                    For k = 0 To x1.Length - 1
                        'やたTは根号

                        If x1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, gx5 + gx4, yy - 12)
                            gx6 = gx5 + 15 + 5
                            gx5 = gx5 + 15 + 2

                            pnn = 6
                            pn4 = 2
                            gx7 = gx5
                            pn3 = x1.Length - x1.IndexOf("√")

                        ElseIf x1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, gx5 + gx4, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, gx5 + gx4, yy - 4)
                            gx5 = gx5 + 14


                        ElseIf x1.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, gx5 + gx4 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 

                        ElseIf x1.Substring(k, 1) >= "a" And x1.Substring(k, 1) <= "z" Then
                            g3.DrawString(x1.Substring(k, 1), fonttype3, Brushes.Black, gx5 + gx4, yy - 12 - 5 + 2) ' 20180906
                            gx5 = gx5 + 14 '15pn 19  kakko 6 ' 20180906
                        Else
                            g3.DrawString(x1.Substring(k, 1), fonttype1, Brushes.Black, gx5 + gx4, yy - 12)
                            gx5 = gx5 + 14 'pn 19  kakko 6
                        End If
                        If pnn = 6 Then
                            If x1.Substring(k, 1) = "+" Or x1.Substring(k, 1) = "-" Then
                                gx8 = gx5 + 5 - 14
                            End If
                        End If

                    Next

                    ' The root overline spans from just after √ to roughly the numerator's end: 15
                    ' px per character from √ onward, minus 7.
                    If x1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, gx7 + gx4, yy - 11, gx7 + gx4 + (15 * pn3 - 7), yy - 11)
                    End If
                    '弦の長い方
                    For k = 0 To x2.Length - 1
                        If x2.Substring(k, 1) >= "a" And x2.Substring(k, 1) <= "z" Then
                            g3.DrawString(x2.Substring(k, 1), fonttype3, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 12 - 5 + 2) '20180906
                        Else
                            g3.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + 15 * k, 23 + yy - 12)
                        End If
                    Next
                    rr = x2.ToString.Length * 13 + 5 ' 18
                    g3.DrawLine(pen1b, xx + gx2 + 5, 25 + yy - 12, xx + gx2 + rr + 13, 25 + yy - 12) '1 3
                    gx2 = gx2 + rr + 7 + 5
                    gx3 = gx3 + x2.ToString.Length + 1
                Else
                    gx4 = (x1.ToString.Length - x2.ToString.Length) * 7
                    '15 24 7
                    gx5 = xx + gx2 + 5
                    pnn = 0
                    gx6 = 0
                    pn5 = 0
                    pn4 = 0
                    gx8 = 0

                    For k = 0 To x1.Length - 1
                        If x1.Substring(k, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, gx5, yy - 12)
                            gx6 = gx5 + 15 + 5
                            gx5 = gx5 + 15 + 2

                            pnn = 6
                            pn4 = 2

                        ElseIf x1.Substring(k, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, gx5, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, gx5, yy - 4)
                            gx5 = gx5 + 14
                        ElseIf x1.Substring(k, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, gx5 + 4, yy - 12)
                            gx5 = gx5 + 10 'ー6 10 
                        ElseIf x1.Substring(k, 1) >= "a" And x1.Substring(k, 1) <= "z" Then
                            g3.DrawString(x1.Substring(k, 1), fonttype3, Brushes.Black, gx5, yy - 12 - 5 + 2)
                            gx5 = gx5 + 14 'pn 19
                        Else
                            g3.DrawString(x1.Substring(k, 1), fonttype1, Brushes.Black, gx5, yy - 12)
                            gx5 = gx5 + 14 'pn 19
                        End If
                        If pnn = 6 Then
                            If x1.Substring(k, 1) = "+" Or x1.Substring(k, 1) = "-" Then
                                gx8 = gx5 + 5 - 14
                            End If
                        End If
                    Next
                    ' As in gyou2, the overline ends before the last + or - after the root if
                    ' there is one, otherwise 5 px past the numerator.
                    If pnn = 6 Then '20180828
                        pn5 = gx5 + 5
                        If pn5 > gx8 And gx8 > 0 Then
                            g3.DrawLine(pen1b, gx6, yy - 11, gx8, yy - 11)
                        Else
                            g3.DrawLine(pen1b, gx6, yy - 11, pn5, yy - 11)
                        End If
                    End If

                    For k = 0 To x2.Length - 1
                        If x2.Substring(k, 1) >= "a" And x2.Substring(k, 1) <= "z" Then
                            g3.DrawString(x2.Substring(k, 1), fonttype3, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(x2.Substring(k, 1), fonttype1, Brushes.Black, xx + gx2 + 5 + gx4 + pn4 + 15 * k, 23 + yy - 12) '20180906
                        End If
                    Next
                    ' Bar length 14 px per numerator character plus 5, lengthened by 6 px when a
                    ' root is present.
                    rr = x1.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + gx2 + 5, 25 + yy - 12, xx + gx2 + rr + 7 + pnn, 25 + yy - 12)
                    gx2 = gx2 + rr + 7 + 5 + pnn - 5
                    gx3 = gx3 + x1.ToString.Length + 1
                End If

            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + gx2, yy) '20181017
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    gx2 = gx2 + 14
                    gx3 = gx3 + 1
                Else
                    If Strings.Left(st, 1) = "°" Then 'ー9 します
                        gx2 = gx2 + 12  '12
                    Else
                        gx2 = gx2 + 28 'pn + 9
                    End If
                    gx3 = gx3 + 2
                End If
            End If


a:
            ' The same wrap rule as gyou2: 2*su half-width units or 27*su px. Trailing 。 ， , or ｡
            ' is pulled onto the current line.
            If gx3 >= su * 2 Or gx2 > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + gx2, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If

                gx4 = gx2
                gx3 = 0
                yy = yy + pn
                gx2 = 0

            End If
            st = st.Remove(0, 1)
        Next
        ' Only the local tile is released; g3 and img3 stay open for later calls.
        g4.Dispose()
        img4.Dispose()

    End Sub
    ''' <summary>
    ''' Builds the whole sheet once when the form loads. It chooses fonts, copies the data, draws
    ''' the titles, then runs the question-half block and the answer-half block for whichever
    ''' moniti(1) layout is set. A layout value not handled here leaves only the titles and name
    ''' boxes.
    ''' </summary>
    Private Sub Form62_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        'ここ調整
        If Form61.RadioButton1.Checked = True Then
            ' Bold set. Each fonttype field must be set here before any gyou2 call, because gyou2
            ' draws with them.
            fonttype1 = fntb
            fonttype2 = fnttb '20180906
            fonttype3 = fntccb '20180906
            fonttype4 = fntTaitol2
        Else
            fonttype1 = fnt
            fonttype2 = fntt '20180906
            fonttype3 = fntcc '20180906
            fonttype4 = fntTaitol1
        End If

        ' Copies indices 0 to 100 of Form61's arrays, so Form61 must have arrays at least that
        ' long. mondai's extra elements 101 to 120 stay Nothing.
        For k = 0 To 100
            mondai(k) = Form61.mondai(k)
            moniti(k) = Form61.moniti(k)
            monstkota(k) = Form61.monstkota(k)
            monkotas(k) = Form61.monkotas(k)

        Next

        ' A new Bitmap starts transparent. Filling it white gives the printed page and the
        ' clipboard copy a white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40 checked, the title is the fixed prefix plus TextBox1 at x 190;
        ' otherwise it is TextBox2's text at x 100.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If


        ' Optional name line inside a 550x60 box at the top right.
        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        Dim pn1 As Integer
        Dim pn2 As Integer

        ' pn1 is the vertical offset of the answer half, so every answer-half y is the
        ' question-half y + 1040. pn2 is the x indent of answers from their problem. It is 350 by
        ' default, 400 for moniti(10) = 2 and 300 for 3. Layouts 2 and 22, and layout 1 with
        ' moniti(10) = 6, replace it with 70.
        pn1 = 1040
        pn2 = 350

        If moniti(10) = 2 Then
            pn2 = 400
        End If
        If moniti(10) = 3 Then
            pn2 = 300
        End If
        If moniti(10) = 4 Then
            pn2 = 350
        End If

        ' The answer-half title repeats the question title with a suffix, 1040 px lower.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + pn1)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + pn1)
        End If

        If Form61.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + pn1)
            g.DrawRectangle(pen1b, 740, 30 + pn1, 550, 60)
        End If
        Dim nn1 As Integer
        ' Layout 1, question half: the heading goes at y 90 with a 20-character budget. Odd
        ' problems sit in the left column at y = 75n+75 and even problems in the right column (x
        ' 650) at y = 75n, so problems 1 and 2 both start at y 150 and 3 and 4 at 300. Labels use
        ' full-width digits via StrConv.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For nn1 = 1 To 9
                If nn1 Mod 2 = 0 Then
                    gyou2(650, 75 * nn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)

                Else

                    gyou2(0, 75 * nn1 + 75, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)

                End If
            Next
            ' Problem 10 falls outside the 1-to-9 loop and is labelled with half-width digits.
            gyou2(650, 75 * 10, "(10)  " + mondai(10), 30)
        End If

        ' Layout 1, answer half: the same positions plus 1040, with a wider 35-character budget.
        ' Up to three answers follow each problem at the pn2 indent, 50 px apart. Example:
        ' moniti(10) = 2 and n = 3 put the problem at (0, 1340) and the answers at (400, 1340),
        ' (400, 1390) and (400, 1440).
        If moniti(1) = 1 Then
            gyou2(0, 90 + pn1, mondai(0), 20)
            For nn1 = 1 To 10
                If nn1 Mod 2 = 0 Then
                    If nn1 = 10 Then
                        gyou2(650, 75 * nn1 + pn1, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * nn1 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)
                    End If

                    ' With moniti(10) = 6 the answers start 50 px below the problem instead of
                    ' beside it, only the first two answer slots are drawn, and the indent becomes
                    ' 70.
                    If moniti(10) = 6 Then
                        pn2 = 70
                        If monstkota(nn1) <> "" Then
                            gyou2(pn2 + 650, 75 * nn1 + pn1 + 50, "=" + monstkota(nn1), 35)
                        End If
                        If monstkota(nn1 + 10) <> "" Then
                            gyou2(pn2 + 650, 75 * nn1 + pn1 + 100, "=" + monstkota(nn1 + 10), 35)
                        End If
                    Else
                        If monstkota(nn1) <> "" Then
                            gyou2(pn2 + 650, 75 * nn1 + pn1, "=" + monstkota(nn1), 35)
                        End If
                        If monstkota(nn1 + 10) <> "" Then
                            gyou2(pn2 + 650, 75 * nn1 + pn1 + 50, "=" + monstkota(nn1 + 10), 35)
                        End If
                        If monstkota(nn1 + 20) <> "" Then
                            gyou2(pn2 + 650, 75 * nn1 + pn1 + 100, "=" + monstkota(nn1 + 20), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * nn1 + 75 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)

                    If moniti(10) = 6 Then
                        pn2 = 70
                        If monstkota(nn1) <> "" Then
                            gyou2(pn2, 75 * nn1 + 75 + pn1 + 50, "=" + monstkota(nn1), 35)
                        End If

                        If monstkota(nn1 + 10) <> "" Then
                            gyou2(pn2, 75 * nn1 + 75 + pn1 + 100, "=" + monstkota(nn1 + 10), 35)
                        End If
                    Else
                        If monstkota(nn1) <> "" Then
                            gyou2(pn2, 75 * nn1 + 75 + pn1, "=" + monstkota(nn1), 35)
                        End If
                        If monstkota(nn1 + 10) <> "" Then
                            gyou2(pn2, 75 * nn1 + 75 + pn1 + 50, "=" + monstkota(nn1 + 10), 35)
                        End If
                        If monstkota(nn1 + 20) <> "" Then
                            gyou2(pn2, 75 * nn1 + 75 + pn1 + 100, "=" + monstkota(nn1 + 20), 35)
                        End If
                    End If
                End If
            Next
        End If

        ' Layout 2 has the same question half as layout 1.
        If moniti(1) = 2 Then
            gyou2(0, 90, mondai(0), 20)
            For nn1 = 1 To 9
                If nn1 Mod 2 = 0 Then
                    gyou2(650, 75 * nn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)
                Else
                    gyou2(0, 75 * nn1 + 75, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)
                End If
            Next
            gyou2(650, 75 * 10, "(10)  " + mondai(10), 30)
        End If


        ' Layout 2, answer half: the indent is 70 and up to three answers step 37 px down,
        ' starting 37 px below the problem, so they sit under it.
        If moniti(1) = 2 Then
            pn2 = 70
            gyou2(0, 90 + pn1, mondai(0), 20)
            For nn1 = 1 To 10
                If nn1 Mod 2 = 0 Then
                    If nn1 = 10 Then
                        gyou2(650, 75 * nn1 + pn1, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * nn1 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)
                    End If

                    If monstkota(nn1) <> "" Then
                        gyou2(pn2 + 650, 75 * nn1 + pn1 + 37, "=" + monstkota(nn1), 35)
                    End If
                    If monstkota(nn1 + 10) <> "" Then
                        gyou2(pn2 + 650, 75 * nn1 + pn1 + 74, "=" + monstkota(nn1 + 10), 35)
                    End If
                    If monstkota(nn1 + 20) <> "" Then
                        gyou2(pn2 + 650, 75 * nn1 + pn1 + 111, "=" + monstkota(nn1 + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * nn1 + 75 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)

                    If monstkota(nn1) <> "" Then
                        gyou2(pn2, 75 * nn1 + 75 + pn1 + 37, "=" + monstkota(nn1), 35)
                    End If
                    If monstkota(nn1 + 10) <> "" Then
                        gyou2(pn2, 75 * nn1 + 75 + pn1 + 74, "=" + monstkota(nn1 + 10), 35)
                    End If
                    If monstkota(nn1 + 20) <> "" Then
                        gyou2(pn2, 75 * nn1 + 75 + pn1 + 111, "=" + monstkota(nn1 + 20), 35)
                    End If

                End If
            Next
        End If


        ' Layout 22 has the same question half again.
        If moniti(1) = 22 Then
            gyou2(0, 90, mondai(0), 20)
            For nn1 = 1 To 9
                If nn1 Mod 2 = 0 Then
                    gyou2(650, 75 * nn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)
                Else
                    gyou2(0, 75 * nn1 + 75, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 30)
                End If
            Next
            gyou2(650, 75 * 10, "(10)  " + mondai(10), 30)
        End If

        ' Layout 22, answer half: two answer slots per problem at 50 and 100 px below the problem,
        ' indented 70 px.
        If moniti(1) = 22 Then
            pn2 = 70
            gyou2(0, 90 + pn1, mondai(0), 20)
            For nn1 = 1 To 10
                If nn1 Mod 2 = 0 Then
                    If nn1 = 10 Then
                        gyou2(650, 75 * nn1 + pn1, "(10)  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * nn1 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)
                    End If

                    If monstkota(nn1) <> "" Then
                        gyou2(pn2 + 650, 75 * nn1 + pn1 + 50, "=" + monstkota(nn1), 35)
                    End If
                    If monstkota(nn1 + 10) <> "" Then
                        gyou2(pn2 + 650, 75 * nn1 + pn1 + 100, "=" + monstkota(nn1 + 10), 35)
                    End If
                Else
                    gyou2(0, 75 * nn1 + 75 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")  " + mondai(nn1), 35)

                    If monstkota(nn1) <> "" Then
                        gyou2(pn2, 75 * nn1 + 75 + pn1 + 50, "=" + monstkota(nn1), 35)
                    End If
                    If monstkota(nn1 + 10) <> "" Then
                        gyou2(pn2, 75 * nn1 + 75 + pn1 + 100, "=" + monstkota(nn1 + 10), 35)
                    End If
                End If
            Next
        End If
        Dim pn5 As Integer
        Dim st1 As String
        Dim st2 As String
        Dim st3 As String
        Dim st4 As String
        Dim st5 As Integer
        ' pn5 lengthens the layout-4 rule by 30 px when moniti(10) = 3.
        If moniti(10) = 3 Then
            pn5 = 30
        Else
            pn5 = 0
        End If

        ' Layout 4: each problem is split at its two backslashes into st1, st2 and st3. A problem
        ' without two backslashes makes IndexOf return -1 and Substring throw. The label goes at
        ' the column edge, st2 at +100 on the lower row, st1 at +140 on the upper row and st3 at
        ' +140 on the lower row, with a rule 72 px down running from +100 to +280 (+pn5).
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For nn1 = 1 To 10
                st1 = ""
                st2 = ""
                st3 = ""
                st4 = mondai(nn1)

                st5 = st4.IndexOf("\")
                st1 = st4.Substring(0, st5)
                st4 = st4.Substring(st5 + 1)
                st5 = st4.IndexOf("\")
                st2 = st4.Substring(0, st5)
                st3 = st4.Substring(st5 + 1)

                If nn1 Mod 2 = 0 Then

                    If nn1 = 10 Then
                        ' Problem 10 keeps half-width digits in its label; the others are made
                        ' full-width.
                        gyou2(650, 75 * nn1, "(" + nn1.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * nn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")", 30)
                    End If

                    gyou2(750, 75 * nn1 + 30, st2, 15)
                    gyou2(750 + 40, 75 * nn1, st1, 15)
                    gyou2(750 + 40, 75 * nn1 + 30, st3, 15)
                    g.DrawLine(pen1b, 650 + 100, 75 * nn1 + 72, 650 + 100 + 180 + pn5, 75 * nn1 + 72) '20180905

                Else

                    gyou2(0, 75 * nn1 + 75, "(" + StrConv(nn1.ToString, vbWide, 0) + ")", 30)

                    gyou2(0 + 100, 75 * nn1 + 75 + 30, st2, 15)
                    gyou2(0 + 100 + 40, 75 * nn1 + 75, st1, 15)
                    gyou2(0 + 100 + 40, 75 * nn1 + 75 + 30, st3, 15)
                    g.DrawLine(pen1b, 0 + 100, 75 * nn1 + 75 + 72, 0 + 280 + pn5, 75 * nn1 + 75 + 72) '20180905
                End If
            Next
        End If

        ' Layout 4's answer half starts at the column edges with no indent, undoing any pn2 value
        ' left by the code above.
        pn2 = 0

        ' Layout 4, answer half: the same block shifted down 1040, plus monkotas(n) drawn 60 px
        ' below the problem, under the rule.
        If moniti(1) = 4 Then
            gyou2(0, 90 + pn1, mondai(0), 20)
            For nn1 = 1 To 10
                st1 = ""
                st2 = ""
                st3 = ""
                st4 = mondai(nn1)

                st5 = st4.IndexOf("\")
                st1 = st4.Substring(0, st5)
                st4 = st4.Substring(st5 + 1)
                st5 = st4.IndexOf("\")
                st2 = st4.Substring(0, st5)
                st3 = st4.Substring(st5 + 1)

                If nn1 Mod 2 = 0 Then

                    If nn1 = 10 Then
                        gyou2(650, 75 * nn1 + pn1, "(" + nn1.ToString + ")", 30)
                    Else
                        gyou2(650, 75 * nn1 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")", 30)
                    End If

                    gyou2(750 + pn2, 75 * nn1 + 30 + pn1, st2, 15)
                    gyou2(750 + pn2 + 40, 75 * nn1 + pn1, st1, 15)
                    gyou2(750 + pn2 + 40, 75 * nn1 + 30 + pn1, st3, 15)
                    g.DrawLine(pen1b, 650 + pn2 + 100, 75 * nn1 + 72 + pn1, 650 + pn2 + 100 + 180 + pn5, 75 * nn1 + 72 + pn1) '20180905
                    gyou2(750 + pn2 + 40, 75 * nn1 + 60 + pn1, monkotas(nn1), 15)

                Else

                    gyou2(0 + pn2, 75 * nn1 + 75 + pn1, "(" + StrConv(nn1.ToString, vbWide, 0) + ")", 30)

                    gyou2(100 + pn2, 75 * nn1 + 75 + 30 + pn1, st2, 15)
                    gyou2(100 + pn2 + 40, 75 * nn1 + 75 + pn1, st1, 15)
                    gyou2(100 + pn2 + 40, 75 * nn1 + 75 + 30 + pn1, st3, 15)
                    g.DrawLine(pen1b, 100 + pn2, 75 * nn1 + 75 + 72 + pn1, 280 + pn2 + pn5, 75 * nn1 + 75 + 72 + pn1) '20180905
                    gyou2(140 + pn2, 75 * nn1 + 75 + 60 + pn1, monkotas(nn1), 15)
                End If

            Next


        End If


        ' Assigns the bitmap object itself, not a copy, so the print handler and the clipboard
        ' copy both read this img.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' After a Yes answer, copies the picture box image to the clipboard. Passing True asks for the
    ''' data to stay on the clipboard after the application exits. The confirmation message is shown
    ''' after any Yes answer.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)

        'キャンセルされたら、発生させない
        If (result = DialogResult.Yes) Then
            'ピクチャーBOXのイメージをコピー
            With PictureBox1
                If .Image IsNot Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If


    End Sub
End Class
