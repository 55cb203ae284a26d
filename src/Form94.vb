Imports System.Drawing.Printing
Imports System.Text

Public Class Form94
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' canvas and img are 1310 x 1940, the same size as PictureBox1. img is the sheet that Load
    ''' draws on through g and then shows.
    ''' </summary>
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the target of g3, which kakko and gyou23 draw on.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' The fonts are created once and kept for the life of the form. Load copies four of them into
    ''' fonttype1 to fonttype4. Some are also passed directly, whichever set is chosen. fnti draws $
    ''' segments, fnt the root sign, fntt the 2 inside a root, and fntcc the letters of a root body
    ''' in gyou23. kakko and gkakko draw their brace in fntc.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Every bar, overline, arc and frame drawn on the sheet uses pen1b, the 1 px black pen.
    ''' </summary>
    Private pen1b As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Private pen2b As New System.Drawing.Pen(System.Drawing.Color.Black, 2)
    Private pen3b As New System.Drawing.Pen(System.Drawing.Color.Black, 3)
    Private pen4b As New System.Drawing.Pen(System.Drawing.Color.Black, 4)
    Private hpen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Private npen As New System.Drawing.Pen(System.Drawing.Color.Black, 1)
    Private pen1r As New System.Drawing.Pen(System.Drawing.Color.Red, 1)
    Private rnd As New Random()
    ''' <summary>
    ''' Load fills indices 0 to 100 from Form91. mondai has room up to 120, and entries above 100
    ''' stay Nothing.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    ''' <summary>
    ''' For problem I, Load reads monstkota(I + 6), monstkota(I + 16) and monstkota(I + 26) as
    ''' answer lines or \-separated answer fields. It reads monkotas(I + 6) as a further answer:
    ''' layout 4 draws it whole, and layouts 5 to 9 split it at one \ into a pair shown as "a,b".
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Load sets these to either the bold or the regular set, and every layout routine draws with
    ''' them; they are Nothing until Load has run.
    ''' </summary>
    Private fonttype1 As Font
    ''' <summary>
    ''' fonttype1 is the body font and fonttype2 the small font for exponents. fonttype3 is the
    ''' italic font for the letters a to z, and fonttype4 the title font.
    ''' </summary>
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Byte count in Shift_JIS: 1 for a half-width character, 2 for a full-width one. For example,
    ''' "a" gives 1 and "あ" gives 2. The layout routines compare it with Length to choose 14 px or
    ''' 28 px per character.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The layout routines call this on single characters, where a byte count equal to Length
        ' means a one-byte character. A new encoding lookup is made on every call.
        Return Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than that;
    ''' iLength must not be negative.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Example: sRight("abcde", 2) takes the substring from index 3 and gives "de".
        ' sRight("ab", 5) falls to the Else branch and returns "ab" unchanged.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter than that;
    ''' iLength must not be negative.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' Example: sLeft("abcde", 2) gives "ab". sLeft("ab", 5) returns "ab" unchanged, because
        ' Substring would throw for a length past the end.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function

    ''' <summary>
    ''' Shows the printer dialog and then page setup; cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A new PrintDocument is made on each click, so exactly one PrintPage handler is attached
        ' to it and none pile up across clicks.
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'プリンタの選択ダイアログ
        Dim dlgPrint As New PrintDialog()
        ' Both dialogs are given the same document. The printer picked in the first and the paper
        ' and margins picked in the second therefore both apply to pd when Print runs.
        dlgPrint.Document = pd
        'ページ設定ダイアログ
        Dim dlgPage As New PageSetupDialog()
        dlgPage.Document = pd

        '余白設定
        dlgPage.PageSettings.Margins.Top = 150
        ' All four margins, this one and the top one above, are in hundredths of an inch, so 150
        ' leaves 1.5 inches on each side. pd_PrintPage scales the sheet into whatever margin box
        ' remains.
        dlgPage.PageSettings.Margins.Bottom = 150
        dlgPage.PageSettings.Margins.Right = 150
        dlgPage.PageSettings.Margins.Left = 150
        ' The printer dialog comes first and the page setup dialog opens only after OK in it.
        ' Print is reached only when both return OK.
        If dlgPrint.ShowDialog() = DialogResult.OK Then
            If dlgPage.ShowDialog = DialogResult.OK Then
                ' Print raises PrintPage, where pd_PrintPage draws whatever PictureBox1 shows at
                ' that moment, which is the sheet Load built.
                pd.Print()
            End If
        End If
    End Sub

    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' The whole sheet is scaled to fit the margin box, width and height by the same factor,
        ' so it always fits on this single page.
        Dim rec As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Example: a margin box of 550 x 800 gives min(550 / 1310, 800 / 1940), about min(0.420,
        ' 0.412) = 0.412. The 1310 x 1940 sheet then prints at about 540 x 800, filling the full
        ' height.
        Dim scale As Double = Math.Min(rec.Width / pimg.Width, rec.Height / pimg.Height)
        ' CInt rounds each scaled size. The box keeps the margin's top-left corner, so any spare
        ' width or height is left at the right or the bottom rather than split evenly.
        rec = New Rectangle(rec.X, rec.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rec)
        e.HasMorePages = False '次のページはないと設定する
    End Sub
    ''' <summary>
    ''' Draws a { stretched to bai px tall onto img3 through g3, with its top-left corner at (xx -
    ''' 10, yy - 13). The glyph goes into a white 30 x 60 bitmap first so DrawImage can stretch it,
    ''' and that white strip covers whatever lay beneath it.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        ' Inside this method the local img and g hide the form's fields of the same names. The
        ' glyph goes into this scratch pair, which is disposed at the end, and only g3 touches
        ' img3.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' bai sets only the drawn height, while the width stays 30. With bai = 150 the 60 px strip
        ' is stretched 2.5 times vertically without getting wider.
        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but draws onto the sheet bitmap img.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        ' Load passes bai = 150 in every call, so each brace on the sheet is the 60 px strip
        ' stretched to 150 px.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Me.g is the sheet's Graphics; a plain g here would name the local scratch Graphics.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one markup string on the sheet bitmap through g, starting at (xx, yy + 12). sL is
    ''' the running x offset in pixels and sSU a width count: half-width characters add 1,
    ''' full-width ones add 2. A line wraps 40 px lower once sSU reaches su * 2 or sL passes 27 *
    ''' su. With su = 35 that means a count of 70, or more than 945 px.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        ' All counters are locals, so every call starts fresh. sL and sSU track the current line,
        ' sE holds a marker's index, shoku the text between two markers and hu_ka the padding
        ' built for it. sST and sS64 hold a fraction's numerator and denominator, and sd, sf, sc,
        ' sg, sk, sm, sn and SH hold its geometry.
        Dim sL, sSU, sS, sc, sd, sE, sf, SH, sI, sj, sk, sm, sn, sg, sp As Integer
        Dim ShL, ShSU As Integer
        Dim sST, sS64, shoku, hu_ka, hokan_i As String
        Dim hokan_j As Integer

        ' This scratch bitmap serves the four stretched-bracket branches. It is created once per
        ' call, cleared to white before each use and disposed after the loop.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        ' sss starts False on each call. A Þ or a denominator root in one string never lowers the
        ' characters of the next string.
        Dim sss As Boolean = False

        sS = 40
        ' Moving yy down 12 px means the raised parts, which draw at yy - 12, start at the y the
        ' caller passed. These are exponents, numerators and bracket tops. Ordinary characters
        ' then sit 12 px below that y.
        yy = 12 + yy : sL = 0 : sSU = 0

        ' The loop count is fixed from the length of st on entry, yet each pass removes only the
        ' front character. The segment branches below use up a whole segment in one pass and
        ' append spaces, so st never runs out before the last pass. Those trailing spaces then
        ' fall through to the plain-character branch.
        For sI = 1 To st.Length
            ' Þ and Ý only toggle sss, which lowers the plain characters of a later fraction
            ' denominator by 4 px. They draw nothing and add no width, but each still uses one
            ' pass.
            If Strings.Left(st, 1) = "Þ" Then
                sss = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sss = False
            Else
                ' Lowercase a to z are drawn in the italic formula font fonttype3. This test comes
                ' before all marker tests, so any new marker character must lie outside a to z.
                If Strings.Left(st, 1) >= "a" And Strings.Left(st, sI) < "{" Then
                    ' Letters are drawn in fonttype3, 4 px higher than plain characters (yy - 6 +
                    ' 2), and each counts 1 whatever its width.
                    g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sL, yy - 6 + 2)
                    ' m and w advance 22 px instead of 15 to make room for their wider glyphs.
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        sL = sL + 22
                    Else
                        sL = sL + 15
                    End If
                    ' The width limit can wrap a line before the count does. With su = 20 a line
                    ' wraps once sSU reaches 40 or sL passes 540. A run of 15 px letters reaches
                    ' 540 at the 36th letter, which is not past it, and passes it at the 37th,
                    ' while the count is still 37.
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "$" Then '斜体
                    st = st.Remove(0, 1)
                    st = st + "   "
                    ' The three spaces added before the search, plus the Length + 2 spaces added
                    ' after it, keep enough characters in st for the passes that remain. The
                    ' segment takes Length + 2 characters in one pass, but the loop still counts
                    ' them one by one. Example: "$ab$" takes 4 characters and leaves 3 extra
                    ' passes, while 3 + 4 spaces were added.
                    sE = st.IndexOf("$")
                    ' A closing $ is required. Without it IndexOf gives -1 and Strings.Left throws
                    ' for the negative length.
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    ' This leaves the closing marker at the front, and the Remove at the end of
                    ' the pass takes it off.
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    ' The whole segment is drawn in one call in fnti, which stays regular italic
                    ' even when Load chose the bold set. It reserves 32 px per character, so
                    ' "$ab$" advances 64 px and counts 2.
                    g.DrawString(shoku, fnti, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + shoku.Length * 32
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗

                    ' Ò and Ó draw their digit 12 px above the line. ~, ¡ and ^ draw theirs level
                    ' with it, in the same small font.
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗

                    g.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "~" Then  '3乗

                    g.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "¡" Then  '4乗
                    g.DrawString("4", fonttype2, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Í" Then '(

                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    ' The bracket is drawn into the reused 50 x 100 scratch bitmap, which is
                    ' cleared to white each time, and then stretched to 50 x 200. That doubles its
                    ' height so it can span a stacked fraction. The stretched image is opaque
                    ' white, so it erases a 50 x 200 px block of anything already drawn there;
                    ' where blocks overlap, the order of gyou2 calls matters.
                    g.DrawImage(img1, xx + sL + 5, yy - 12, 50, 200)
                    ' An opening bracket advances 11 px; a closing one advances 12 (14 - 5 + 3).
                    sL = sL + 11
                    sSU = sSU + 1

                ElseIf Strings.Left(st, 1) = "Ì" Then ')
                    ' Closing brackets place their glyph at -4 inside the scratch image instead of
                    ' -7, and the image 3 px right of sL instead of 5. Opening and closing pairs
                    ' therefore keep a similar gap to their contents.
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img1, xx + sL + 3, yy - 12, 50, 200)
                    sL = sL + 14 - 5 + 3
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then '{
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g.DrawImage(img1, xx + sL + 5, yy - 12, 50, 200)
                    sL = sL + 11
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then '}
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g.DrawImage(img1, xx + sL + 3, yy - 12, 50, 200)
                    sL = sL + 14 - 5 + 3
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "&" Then '平方根
                    ' The root segment uses the same marker extraction as $: the text between two
                    ' & becomes shoku, and a second & is required or Strings.Left throws.
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("&")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    ' The root sign is drawn in fnt, so it keeps the regular weight in bold mode.
                    ' It takes 19 px and a count of 1 before the body starts.
                    g.DrawString("√", fnt, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + 19
                    sSU = sSU + 1
                    ' hokan_i is used up from the front, one character per inner pass. shoku keeps
                    ' the whole body, because the bar length below is computed from its length.
                    hokan_i = shoku

                    ' Example for "&12&": the root sign adds 19 px, then 1 and 2 fall in the digit
                    ' range at 15 px each. sL grows by 49 and sSU by 3, and the bar is then drawn
                    ' from sL - 22 to sL + 5.
                    For hokan_j = 1 To shoku.Length
                        If Strings.Left(hokan_i, 1) >= "a" And Strings.Left(hokan_i, sI) < "{" Then
                            g.DrawString(Strings.Left(hokan_i, 1), fonttype3, Brushes.Black, xx + sL, yy - 6 + 3)
                            If Strings.Left(hokan_i, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                sL = sL + 18
                            Else
                                sL = sL + 18
                            End If
                            sSU = sSU + 1
                        ElseIf Strings.Left(hokan_i, 1) = "^" Then
                            g.DrawString("2", fntt, Brushes.Black, xx + sL, yy)
                            sL = sL + 10
                            sSU = sSU + 1
                        ElseIf Strings.Left(hokan_i, 1) >= "'" And Strings.Left(hokan_i, 1) < ":" Then
                            ' Characters from ' up to 9 in this range take 15 px. This covers the
                            ' digits and the punctuation that sorts between ' and :. Anything else
                            ' in a root body takes 23 px, and all of them are drawn 1 px lower (yy
                            ' - 6 + 7) than the plain text outside.
                            g.DrawString(Strings.Left(hokan_i, 1), fonttype1, Brushes.Black, xx + sL, yy - 6 + 7)
                            sL = sL + 15
                            sSU = sSU + 1
                        Else
                            ' Characters outside the letter, ^ and digit ranges, such as
                            ' full-width ones, get the wider 23 px slot inside a root. Outside a
                            ' root they would get 14 or 28 px by byte count.
                            g.DrawString(Strings.Left(hokan_i, 1), fonttype1, Brushes.Black, xx + sL, yy - 6 + 7)
                            sL = sL + 23
                            sSU = sSU + 1
                        End If
                        hokan_i = hokan_i.Remove(0, 1)
                    Next

                    ' The bar starts Length * 16 - 10 px before the end of the body and runs 5 px
                    ' past it. For a two-digit body 30 px wide, it runs from 22 px before the end
                    ' to 5 px after it.
                    g.DrawLine(pen1b, xx + sL - shoku.Length * 16 + 10, yy + 1, xx + sL + 5, yy + 1)
                ElseIf Strings.Left(st, 1) = "@" Then
                    ' @ marks a run drawn upright in one call in fonttype1, reserving 16 px per
                    ' character, so "@ab@" advances 32 px and counts 2. A closing @ is required.
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("@")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    g.DrawString(shoku, fonttype1, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + shoku.Length * 16
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    ' The text between two ¢ is drawn upright with an arc over it. The arc starts
                    ' 8 px in from the text's x and is 24 px wide when the text has exactly two
                    ' characters, 36 px otherwise.
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("¢")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    g.DrawString(shoku, fonttype1, Brushes.Black, xx + sL + 3, yy)
                    If shoku.Length = 2 Then
                        ' DrawArc measures angles clockwise from the positive x axis, so starting
                        ' at 185° and sweeping 170° traces the upper half of a 10 px tall ellipse
                        ' whose top is at yy - 2.
                        g.DrawArc(pen1b, xx + sL + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g.DrawArc(pen1b, xx + sL + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    ' The advance is 16 px per character, as for @. A three-character text moves
                    ' sL 48 px and sits under the 36 px arc.
                    sL = sL + shoku.Length * 16
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then  '+-
                    ' The + is drawn 2 px up and the - 8 px down at the same x, so together they
                    ' form one ± sign 17 px wide that counts 1.
                    g.DrawString("+", fonttype1, Brushes.Black, xx + sL + 3, yy - 2)
                    g.DrawString("-", fonttype1, Brushes.Black, xx + sL + 3, yy + 8)
                    sL = sL + 17
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "^" Then  '2乗
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗
                    g.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                    g.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "#" Then  'わり算
                    ' #num/den# draws a fraction. The / after the opening # is required, because
                    ' otherwise IndexOf gives -1 and Strings.Left throws.
                    st = st.Remove(0, 1)
                    st = st + "  "
                    sE = st.IndexOf("/")
                    sST = Strings.Left(st, sE)
                    ' Removing through the / leaves the denominator, the closing # and the rest of
                    ' the string at the front of st.
                    st = st.Remove(0, sE + 1)
                    ' This padding has a fixed length rather than one sized to the segment. It
                    ' must stay at least as long as the whole fraction segment minus one.
                    st = st + "                   　  "
                    ' The closing # is required as well. The text before it is the denominator,
                    ' and the # itself stays at the front for the Remove at the end of the pass.
                    sE = st.IndexOf("#")
                    sS64 = Strings.Left(st, sE)
                    st = st.Remove(0, sE)
                    st = st + "                    　 "
                    ' Every fraction form, including the two inline special cases below, starts 2
                    ' px right of the current position.
                    sL = sL + 2
                    ' Two cases are drawn inline, with no bar. A numerator of exactly "0" draws a
                    ' single 0, 15 px wide with a count of 1, and ignores the denominator
                    ' entirely.
                    If sST = "0" Then
                        g.DrawString("0", fonttype1, Brushes.Black, xx + sL, yy)
                        sL = sL + 15
                        sSU = sSU + 1
                    ElseIf sS64 = "1" Then
                        ' A denominator of exactly "1" draws only the numerator, 15 px per
                        ' character. "#7/1#" draws 7, advances 15 px and counts 1.
                        g.DrawString(sST, fonttype1, Brushes.Black, xx + sL, yy)
                        sL = sL + sST.Length * 15
                        sSU = sSU + sST.ToString.Length
                    ElseIf sST.ToString.Length < sS64.ToString.Length Then
                        ' Example: "#1/12#" gives sd = 7. The one-character numerator starts 7 px
                        ' right of xx + sL + 5, nearer the middle of the two-character denominator
                        ' below it.
                        sd = (sS64.ToString.Length - sST.ToString.Length) * 7
                        sf = xx + sL + 5
                        sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                        ' A literal √ in the numerator draws a root sign. ShL keeps the x where
                        ' its overbar starts, and ShSU the number of characters from the √ to the
                        ' end of the numerator, √ included.
                        For sp = 0 To sST.Length - 1  '帰着の事前処理
                            If sST.Substring(sp, 1) = "√" Then
                                ' Numerator tops sit at yy - 12, which is the caller's y. The bar
                                ' lies at yy + 13 and the denominator tops at yy + 11, each
                                ' measured from the shifted yy.
                                g.DrawString("√", fonttype1, Brushes.Black, sf + sd, yy - 12)
                                ' sc and sg are kept as in the other branch, but here the root's
                                ' overbar is drawn from ShL and ShSU after the loop.
                                sc = sf + 15 + 5
                                sf = sf + 15 + 2
                                sn = 6
                                sm = 2
                                ShL = sf
                                ShSU = sST.Length - sST.IndexOf("√")
                            ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                                g.DrawString("+", fonttype1, Brushes.Black, sf + sd, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sf + sd, yy - 4)
                                sf = sf + 14
                            ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, sf + sd + 4, yy - 12)
                                sf = sf + 10
                            ElseIf sST.Substring(sp, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, sf + sd + 4, yy - 12)
                                sf = sf + 10
                            Else
                                If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then
                                    g.DrawString(sST.Substring(sp, 1), fonttype3, Brushes.Black, sf + sd, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(sST.Substring(sp, 1), fonttype1, Brushes.Black, sf + sd, yy - 12)
                                End If
                                sf = sf + 14
                            End If
                            If sn = 6 Then
                                If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                    sg = sf + 5 - 14
                                End If
                            End If

                        Next
                        If sST.IndexOf("√") >= 0 Then
                            ' The overbar is 15 px per counted character, less 7. For "2√3", ShSU
                            ' is 2, so the bar is 23 px long.
                            g.DrawLine(pen1b, ShL + sd, yy - 11, ShL + sd + 15 * ShSU - 7, yy - 11)
                        End If
                        ' Each denominator character gets a fixed 15 px slot by its position sp,
                        ' whatever the character, so the third character starts at xx + sL + 35.
                        For sp = 0 To sS64.Length - 1  '帰着の事前処理
                            If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                                g.DrawString(sS64.Substring(sp, 1), fonttype3, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 12 - 5 + 2)
                            ElseIf sS64.Substring(sp, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + sL + 5 + 5 + 15 * sp, 23 + yy - 12 + 2)

                            ElseIf sS64.Substring(sp, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + sL + 5 + 5 + 15 * sp, 23 + yy - 12 + 2)
                            ElseIf sS64.Substring(sp, 1) = "ß" Then
                                ' ß and á draw a root sign in the denominator with a 10 px or 25
                                ' px bar, and set sss. From then on, plain denominator characters
                                ' drop 4 px to sit under it, and sss stays set for the rest of the
                                ' call unless Ý follows.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 8)
                                sss = True
                                g.DrawLine(pen1b, xx + sL + 15 + 15 * (sp + 1), 25 + yy - 9, xx + sL + 15 + 15 * (sp + 1) + 10, 25 + yy - 9)
                            ElseIf sS64.Substring(sp, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 8)
                                sss = True
                                g.DrawLine(pen1b, xx + sL + 15 + 15 * (sp + 1), 25 + yy - 9, xx + sL + 15 + 15 * (sp + 1) + 25, 25 + yy - 9)
                            Else
                                If sss = False Then
                                    g.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 12)
                                Else
                                    g.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar is 13 px per denominator character plus 5, drawn from xx + sL +
                        ' 5 to 13 px past SH. A two-character denominator gives a 39 px bar and
                        ' advances sL by 43.
                        SH = sS64.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + sL + 5, 25 + yy - 12, xx + sL + SH + 13, 25 + yy - 12)
                        sL = sL + SH + 7 + 5
                        sSU = sSU + sS64.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long, the denominator is shifted right
                        ' by sd, 7 px per extra numerator character, plus sm = 2 when the
                        ' numerator holds a root. With 12 over 5, sd = 7.
                        sd = (sST.ToString.Length - sS64.ToString.Length) * 7
                        sf = xx + sL + 5
                        sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                        ' Inside this loop sn = 6 marks that a √ was met. sc is where its overbar
                        ' begins, and sg records the x of each + or - after it.
                        For sp = 0 To sST.Length - 1  '帰着の事前処理
                            If sST.Substring(sp, 1) = "√" Then
                                ' In this branch the numerator is not shifted. sd is applied to
                                ' the denominator instead, which is the shorter part here.
                                g.DrawString("√", fonttype1, Brushes.Black, sf, yy - 12)
                                sc = sf + 15 + 5
                                sf = sf + 15 + 2
                                sn = 6
                                sm = 2
                            ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                                g.DrawString("+", fonttype1, Brushes.Black, sf, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, sf, yy - 4)
                                sf = sf + 14
                            ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                                g.DrawString("2", fonttype2, Brushes.Black, sf + 4, yy - 12)
                                sf = sf + 10
                            ElseIf sST.Substring(sp, 1) = "~" Then '三乗
                                g.DrawString("3", fonttype2, Brushes.Black, sf + 4, yy - 12)
                                sf = sf + 10
                            Else
                                If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then
                                    ' Numerator letters here sit at yy - 17. That is 2 px higher
                                    ' than in the branch where the numerator is shorter.
                                    g.DrawString(sST.Substring(sp, 1), fonttype3, Brushes.Black, sf, yy - 12 - 5)
                                Else
                                    g.DrawString(sST.Substring(sp, 1), fonttype1, Brushes.Black, sf, yy - 12)
                                End If
                                sf = sf + 14
                            End If
                            If sn = 6 Then
                                If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                    sg = sf + 5 - 14
                                End If
                            End If

                        Next
                        ' The root's overbar runs from sc to just before the last + or - after the
                        ' √ (sg), or to the end of the numerator (sk) when no sign follows.
                        If sn = 6 Then
                            sk = sf + 5
                            ' Trace for "#√3+1/2#", starting at X. √ sets sc = X + 20 and sf = X +
                            ' 17, 3 moves sf to X + 31, and + moves it to X + 45 and sets sg = X +
                            ' 36. 1 moves sf to X + 59, and sk = X + 64. Since sk > sg > 0, the
                            ' bar runs from X + 20 to X + 36, over the 3 only.
                            If sk > sg And sg > 0 Then
                                g.DrawLine(pen1b, sc, yy - 11, sg, yy - 11)
                            Else
                                g.DrawLine(pen1b, sc, yy - 11, sk, yy - 11)
                            End If

                        End If
                        ' With 12 over 5 the 5 starts at xx + sL + 12: 5, plus sd = 7, plus sm =
                        ' 0. A root in the numerator adds sm = 2 more.
                        For sp = 0 To sS64.Length - 1  '帰着の事前処理
                            If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                                g.DrawString(sS64.Substring(sp, 1), fonttype3, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 12 - 5 + 2)
                            ElseIf sS64.Substring(sp, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + sL + 5 + 5 + sd + sm + 15 * sp, 23 + yy - 12 + 2)
                            ElseIf sS64.Substring(sp, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + sL + 5 + 5 + sd + sm + 15 * sp, 23 + yy - 12 + 2)
                            ElseIf sS64.Substring(sp, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 8)
                                sss = True
                                g.DrawLine(pen1b, xx + sL + 15 + sd + sm + 15 * (sp + 1), 25 + yy - 9, xx + sL + 15 + sd + sm + 15 * (sp + 1) + 10, 25 + yy - 9)
                            ElseIf sS64.Substring(sp, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 8)
                                sss = True
                                g.DrawLine(pen1b, xx + sL + 15 + sd + sm + 15 * (sp + 1), 25 + yy - 9, xx + sL + 15 + sd + sm + 15 * (sp + 1) + 25, 25 + yy - 9)
                            Else
                                If sss = False Then
                                    g.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 12)
                                Else
                                    g.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' The bar is 14 px per numerator character plus 5, widened by sn (6) when
                        ' there is a root. For 12 over 5 it runs from xx + sL + 5 to xx + sL + 40,
                        ' and sL advances 40.
                        SH = sST.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + sL + 5, 25 + yy - 12, xx + sL + SH + 7 + sn, 25 + yy - 12)
                        sL = sL + SH + 7 + 5 + sn - 5
                        sSU = sSU + sST.ToString.Length + 1
                    End If
                Else
                    ' Any other character is drawn as it is. A one-byte Shift_JIS character counts
                    ' 1 and advances 14 px; a two-byte one counts 2 and advances 28 px.
                    g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sL, yy)
                    ' The padding spaces appended by the segment branches land here too. Each adds
                    ' 14 px and a count of 1 without showing anything, so they can trigger a wrap
                    ' after the visible text ends. A full-width space in the fraction padding adds
                    ' 28 px and 2.
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        sL = sL + 14
                        sSU = sSU + 1
                    Else
                        ' ° is two bytes in Shift_JIS but its glyph is narrow, so it advances only
                        ' 12 px while still counting 2.
                        If Strings.Left(st, 1) = "°" Then
                            sL = sL + 12
                        Else
                            sL = sL + 28
                        End If
                        sSU = sSU + 2
                    End If
                End If
            End If
            ' This wrap test runs after every character. If the next character is 。 ， , or ｡ it is
            ' drawn at the end of the current line instead of starting the next one. Appending one
            ' space and removing the current character keeps the pass count balanced, and the
            ' Remove below then takes the punctuation.
            If sSU >= su * 2 Or sL > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sL, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = sL
                sSU = 0
                ' Lines are 40 px apart (sS), and sL restarts at the left edge xx.
                yy = yy + sS
                sL = 0
            End If

            ' This Remove drops the character just handled. After a segment branch it drops the
            ' closing marker left at the front of st.
            st = st.Remove(0, 1)
        Next
        ' The scratch Graphics is disposed before its bitmap. Neither is kept past the call.
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same layout rules as gyou2 without the Þ and Ý toggles, drawing through g3 onto
    ''' img3 for most branches. Inside a root body, letters use fntcc and other characters use fnt.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        ' State is kept per call as in gyou2. There is no sss flag here, and Þ and Ý have no
        ' branch of their own, so they fall through to the plain-character case.
        Dim ShL As Integer
        Dim ShSU As Integer
        Dim sL, sSU, sS, sc, sd, sE, sf, SH, sI, sj, sk, sm, sn, sg, sp As Integer
        Dim sST, sS64, shoku, hu_ka, hokan_i As String
        Dim hokan_j As Integer

        ' The scratch bitmap plays the same role as in gyou2: it is cleared and stretched for each
        ' bracket, then disposed after the loop.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        sS = 40
        yy = 12 + yy : sL = 0 : sSU = 0

        ' Every draw in this routine goes through g3 onto the 300 x 600 img3. Anything laid out
        ' beyond x 300 or y 600 is clipped and does not appear.
        For sI = 1 To st.Length
            ' The letter test here is a plain range check of the first character against a to z.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + sL, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    sL = sL + 22
                Else
                    sL = sL + 15
                End If
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "$" Then '斜体
                st = st.Remove(0, 1)
                st = st + "   "
                sE = st.IndexOf("$")
                shoku = Strings.Left(st, sE)
                hu_ka = ""
                For sj = 1 To shoku.Length + 2
                    hu_ka = hu_ka + " "
                Next
                st = st.Remove(0, sE)
                st = st + hu_ka
                g3.DrawString(shoku, fnti, Brushes.Black, xx + sL + 3, yy)
                sL = sL + shoku.Length * 32
                sSU = sSU + shoku.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗

                g3.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗

                g3.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "~" Then  '3乗

                g3.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "¡" Then  '4乗

                g3.DrawString("4", fonttype2, Brushes.Black, xx + sL + 3, yy)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Í" Then '(

                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + sL + 5, yy - 12, 50, 200)
                sL = sL + 11
                sSU = sSU + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then ')
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + sL + 3, yy - 12, 50, 200)
                sL = sL + 14 - 5 + 3
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then '{
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + sL + 5, yy - 12, 50, 200)
                sL = sL + 11
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then '}
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + sL + 3, yy - 12, 50, 200)
                sL = sL + 14 - 5 + 3
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "&" Then '平方根
                st = st.Remove(0, 1)
                st = st + "   "
                sE = st.IndexOf("&")
                shoku = Strings.Left(st, sE)
                hu_ka = ""
                For sj = 1 To shoku.Length + 2
                    hu_ka = hu_ka + " "
                Next
                st = st.Remove(0, sE)
                st = st + hu_ka
                ' As in gyou2, the root sign takes 19 px and a count of 1 before the body, and the
                ' body is used up one character per inner pass.
                g3.DrawString("√", fnt, Brushes.Black, xx + sL + 3, yy)
                sL = sL + 19
                sSU = sSU + 1
                hokan_i = shoku

                For hokan_j = 1 To shoku.Length
                    If Strings.Left(hokan_i, 1) >= "a" And Strings.Left(hokan_i, sI) < "{" Then
                        g3.DrawString(Strings.Left(hokan_i, 1), fntcc, Brushes.Black, xx + sL, yy - 6 + 3)
                        If Strings.Left(hokan_i, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            sL = sL + 18
                        Else
                            sL = sL + 18
                        End If
                        sSU = sSU + 1
                    ElseIf Strings.Left(hokan_i, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + sL, yy)
                        sL = sL + 10
                        sSU = sSU + 1
                    ElseIf Strings.Left(hokan_i, 1) >= "'" And Strings.Left(hokan_i, 1) < ":" Then
                        g3.DrawString(Strings.Left(hokan_i, 1), fnt, Brushes.Black, xx + sL, yy - 6 + 7)
                        sL = sL + 15
                        sSU = sSU + 1
                    Else
                        g3.DrawString(Strings.Left(hokan_i, 1), fnt, Brushes.Black, xx + sL, yy - 6 + 7)
                        sL = sL + 23
                        sSU = sSU + 1
                    End If
                    hokan_i = hokan_i.Remove(0, 1)
                Next

                ' The root's bar uses the same formula as gyou2: it starts Length * 16 - 10 px
                ' before the end of the body and runs 5 px past it.
                g3.DrawLine(pen1b, xx + sL - shoku.Length * 16 + 10, yy + 1, xx + sL + 5, yy + 1)

            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st + "   "
                sE = st.IndexOf("@")
                shoku = Strings.Left(st, sE)
                hu_ka = ""
                For sj = 1 To shoku.Length + 2
                    hu_ka = hu_ka + " "
                Next
                st = st.Remove(0, sE)
                st = st + hu_ka
                g3.DrawString(shoku, fonttype1, Brushes.Black, xx + sL + 3, yy)
                sL = sL + shoku.Length * 16
                sSU = sSU + shoku.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st + "   "
                sE = st.IndexOf("¢")
                shoku = Strings.Left(st, sE)
                hu_ka = ""
                For sj = 1 To shoku.Length + 2
                    hu_ka = hu_ka + " "
                Next
                st = st.Remove(0, sE)
                st = st + hu_ka
                g3.DrawString(shoku, fonttype1, Brushes.Black, xx + sL + 3, yy)
                If shoku.Length = 2 Then
                    g3.DrawArc(pen1b, xx + sL + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + sL + 8, yy - 2, 36, 10, 185, 170)
                End If
                sL = sL + shoku.Length * 16
                sSU = sSU + shoku.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then  '+-
                g3.DrawString("+", fonttype1, Brushes.Black, xx + sL + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + sL + 3, yy + 8)
                sL = sL + 17
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "^" Then  '2乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗
                g3.DrawString("2", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                g3.DrawString("3", fonttype2, Brushes.Black, xx + sL + 3, yy - 12)
                sL = sL + 12
                sSU = sSU + 1
            ElseIf Strings.Left(st, 1) = "#" Then  'わり算
                st = st.Remove(0, 1)
                st = st + "  "
                sE = st.IndexOf("/")
                sST = Strings.Left(st, sE)
                st = st.Remove(0, sE + 1)
                st = st + "                   　  "
                sE = st.IndexOf("#")
                sS64 = Strings.Left(st, sE)
                st = st.Remove(0, sE)
                st = st + "                    　 "
                sL = sL + 2
                ' The two inline cases match gyou2. A "0" numerator draws a single 0, and a "1"
                ' denominator draws only the numerator at 15 px per character.
                If sST = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + sL, yy)
                    sL = sL + 15
                    sSU = sSU + 1
                ElseIf sS64 = "1" Then
                    g3.DrawString(sST, fonttype1, Brushes.Black, xx + sL, yy)
                    sL = sL + sST.Length * 15
                    sSU = sSU + sST.ToString.Length
                ElseIf sST.ToString.Length < sS64.ToString.Length Then
                    sd = (sS64.ToString.Length - sST.ToString.Length) * 7
                    sf = xx + sL + 5
                    sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                    ' This numerator loop handles √, Æ and ^ specially. A ~ here is drawn as an
                    ' ordinary character 14 px wide instead of a raised 3.
                    For sp = 0 To sST.Length - 1  '帰着の事前処理
                        If sST.Substring(sp, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, sf + sd, yy - 12)
                            sc = sf + 15 + 5
                            sf = sf + 15 + 2
                            sn = 6
                            sm = 2
                            ShL = sf
                            ShSU = sST.Length - sST.IndexOf("√")
                        ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                            g3.DrawString("+", fonttype1, Brushes.Black, sf + sd, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, sf + sd, yy - 4)
                            sf = sf + 14
                        ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                            g3.DrawString("2", fonttype2, Brushes.Black, sf + sd + 4, yy - 12)
                            sf = sf + 10
                        Else
                            If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then
                                g3.DrawString(sST.Substring(sp, 1), fonttype3, Brushes.Black, sf + sd, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sST.Substring(sp, 1), fonttype1, Brushes.Black, sf + sd, yy - 12)
                            End If
                            sf = sf + 14
                        End If
                        If sn = 6 Then
                            If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                sg = sf + 5 - 14
                            End If
                        End If

                    Next
                    If sST.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, ShL + sd, yy - 11, ShL + sd + 15 * ShSU - 7, yy - 11)
                    End If
                    ' Denominator characters are drawn only as letters or ordinary characters. ^,
                    ' ~, ß and á get no special handling here, and nothing is lowered.
                    For sp = 0 To sS64.Length - 1  '帰着の事前処理
                        If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                            g3.DrawString(sS64.Substring(sp, 1), fonttype3, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + 15 * sp, 23 + yy - 12)
                        End If
                    Next
                    SH = sS64.ToString.Length * 13 + 5
                    g3.DrawLine(pen1b, xx + sL + 5, 25 + yy - 12, xx + sL + SH + 13, 25 + yy - 12)
                    sL = sL + SH + 7 + 5
                    sSU = sSU + sS64.ToString.Length + 1
                Else
                    sd = (sST.ToString.Length - sS64.ToString.Length) * 7
                    sf = xx + sL + 5
                    sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                    For sp = 0 To sST.Length - 1  '帰着の事前処理
                        If sST.Substring(sp, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, sf, yy - 12)
                            sc = sf + 15 + 5
                            sf = sf + 15 + 2
                            sn = 6
                            sm = 2
                        ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                            g3.DrawString("+", fonttype1, Brushes.Black, sf, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, sf, yy - 4)
                            sf = sf + 14
                        ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                            g3.DrawString("2", fonttype2, Brushes.Black, sf + 4, yy - 12)
                            sf = sf + 10
                        Else
                            If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then
                                ' Numerator letters sit at yy - 15 in both fraction branches of
                                ' this routine.
                                g3.DrawString(sST.Substring(sp, 1), fonttype3, Brushes.Black, sf, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(sST.Substring(sp, 1), fonttype1, Brushes.Black, sf, yy - 12)
                            End If
                            sf = sf + 14
                        End If
                        If sn = 6 Then
                            If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                sg = sf + 5 - 14
                            End If
                        End If

                    Next
                    ' The overbar rule is the same as in gyou2: it runs from sc to sg when a + or
                    ' - followed the √, otherwise to sk = sf + 5.
                    If sn = 6 Then
                        sk = sf + 5
                        If sk > sg And sg > 0 Then
                            g3.DrawLine(pen1b, sc, yy - 11, sg, yy - 11)
                        Else
                            g3.DrawLine(pen1b, sc, yy - 11, sk, yy - 11)
                        End If
                    End If
                    For sp = 0 To sS64.Length - 1  '帰着の事前処理
                        If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                            g3.DrawString(sS64.Substring(sp, 1), fonttype3, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(sS64.Substring(sp, 1), fonttype1, Brushes.Black, xx + sL + 5 + sd + sm + 15 * sp, 23 + yy - 12)
                        End If
                    Next

                    SH = sST.ToString.Length * 14 + 5
                    g3.DrawLine(pen1b, xx + sL + 5, 25 + yy - 12, xx + sL + SH + 7 + sn, 25 + yy - 12)
                    sL = sL + SH + 7 + 5 + sn - 5
                    sSU = sSU + sST.ToString.Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + sL, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    sL = sL + 14
                    sSU = sSU + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        sL = sL + 12
                    Else
                        sL = sL + 28
                    End If
                    sSU = sSU + 2
                End If
            End If
            ' Wrapping works as in gyou2. A trailing 。, ， , , or ｡ is pulled onto the current
            ' line, and the next line starts 40 px lower at xx.
            If sSU >= su * 2 Or sL > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + sL, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = sL
                sSU = 0
                yy = yy + sS
                sL = 0
            End If

            ' The Remove drops the handled character, or the closing marker left by a segment
            ' branch.
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Measures st the way gyou2 lays it out, without drawing anything that reaches the sheet.
    ''' Returns the x offset, from the start of its line, of the last = met, or 0 when there is
    ''' none. The result depends only on st and su, never on xx or yy. Any width changed in gyou2
    ''' must be changed here too, or lines aligned on = drift apart.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        ' The state and every advance mirror gyou2, so measured widths equal drawn ones. The
        ' drawing calls are left out, and the bracket branches draw only into the local scratch
        ' bitmap.
        Dim sL, sSU, sS, sc, sd, sE, sf, SH, sI, sj, sk, sm, sn, sg, sp As Integer
        Dim ShL, ShSU As Integer
        Dim sST, sS64, shoku, hu_ka, hokan_i As String
        Dim hokan_j As Integer
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim sss As Boolean = False
        sS = 40
        yy = 12 + yy : sL = 0 : sSU = 0
        ' The pass count and the string handling match gyou2 exactly. A width that changes here
        ' without the same change there moves every line that is aligned on =.
        For sI = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                sss = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                sss = False
            Else
                If Strings.Left(st, 1) >= "a" And Strings.Left(st, sI) < "{" Then
                    If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                        sL = sL + 22
                    Else
                        sL = sL + 15
                    End If
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "=" Then
                    ' Assigning to GyouIti sets the return value without leaving the loop, so a
                    ' later = overwrites it, and a string with no = returns the Integer default 0.
                    ' Example: "x=3" returns 15, the width of the x. gyou2 draws = as a one-byte
                    ' plain character, so the 14 px advance keeps the two routines in step.
                    GyouIti = sL
                    sL = sL + 14
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "$" Then '斜体
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("$")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    sL = sL + shoku.Length * 32
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "~" Then  '3乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "¡" Then  '4乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Í" Then '(
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    sL = sL + 11
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ì" Then ')
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    sL = sL + 14 - 5 + 3
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ú" Then '{
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    sL = sL + 11
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ù" Then '}
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    sL = sL + 14 - 5 + 3
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "&" Then '平方根
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("&")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    sL = sL + 19
                    sSU = sSU + 1
                    hokan_i = shoku
                    For hokan_j = 1 To shoku.Length
                        If Strings.Left(hokan_i, 1) >= "a" And Strings.Left(hokan_i, sI) < "{" Then
                            If Strings.Left(hokan_i, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                sL = sL + 18
                            Else
                                sL = sL + 18
                            End If
                            sSU = sSU + 1
                        ElseIf Strings.Left(hokan_i, 1) = "^" Then
                            sL = sL + 10
                            sSU = sSU + 1
                        ElseIf Strings.Left(hokan_i, 1) >= "'" And Strings.Left(hokan_i, 1) < ":" Then
                            sL = sL + 15
                            sSU = sSU + 1
                        Else
                            sL = sL + 23
                            sSU = sSU + 1
                        End If
                        hokan_i = hokan_i.Remove(0, 1)
                    Next
                ElseIf Strings.Left(st, 1) = "@" Then
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("@")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    sL = sL + shoku.Length * 16
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "¢" Then
                    st = st.Remove(0, 1)
                    st = st + "   "
                    sE = st.IndexOf("¢")
                    shoku = Strings.Left(st, sE)
                    hu_ka = ""
                    For sj = 1 To shoku.Length + 2
                        hu_ka = hu_ka + " "
                    Next
                    st = st.Remove(0, sE)
                    st = st + hu_ka
                    If shoku.Length = 2 Then
                    Else
                    End If
                    sL = sL + shoku.Length * 16
                    sSU = sSU + shoku.Length
                ElseIf Strings.Left(st, 1) = "Æ" Then  '+-
                    sL = sL + 17
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "^" Then  '2乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ò" Then  '2乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "Ó" Then  '3乗
                    sL = sL + 12
                    sSU = sSU + 1
                ElseIf Strings.Left(st, 1) = "#" Then  'わり算
                    st = st.Remove(0, 1)
                    st = st + "  "
                    sE = st.IndexOf("/")
                    sST = Strings.Left(st, sE)
                    st = st.Remove(0, sE + 1)
                    st = st + "                   　  "
                    sE = st.IndexOf("#")
                    sS64 = Strings.Left(st, sE)
                    st = st.Remove(0, sE)
                    st = st + "                    　 "
                    ' The fraction widths follow the same four cases as gyou2. In the last case
                    ' sn, set by the numerator loop when a √ appears, widens the advance by 6 px.
                    sL = sL + 2
                    If sST = "0" Then
                        sL = sL + 15
                        sSU = sSU + 1
                    ElseIf sS64 = "1" Then
                        sL = sL + sST.Length * 15
                        sSU = sSU + sST.ToString.Length
                    ElseIf sST.ToString.Length < sS64.ToString.Length Then
                        sd = (sS64.ToString.Length - sST.ToString.Length) * 7
                        sf = xx + sL + 5
                        sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                        For sp = 0 To sST.Length - 1  '帰着の事前処理
                            If sST.Substring(sp, 1) = "√" Then
                                sc = sf + 15 + 5
                                sf = sf + 15 + 2
                                sn = 6
                                sm = 2
                                ShL = sf
                                ShSU = sST.Length - sST.IndexOf("√")
                            ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                                sf = sf + 14
                            ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                                sf = sf + 10
                            Else
                                If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then

                                Else

                                End If
                                sf = sf + 14
                            End If
                            If sn = 6 Then
                                If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                    sg = sf + 5 - 14
                                End If
                            End If
                        Next
                        If sST.IndexOf("√") > 0 Then
                        End If
                        For sp = 0 To sS64.Length - 1  '帰着の事前処理
                            If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                            ElseIf sS64.Substring(sp, 1) = "^" Then

                            ElseIf sS64.Substring(sp, 1) = "ß" Then
                                sss = True
                            ElseIf sS64.Substring(sp, 1) = "á" Then
                                sss = True
                            Else
                                If sss = False Then

                                Else

                                End If
                            End If
                        Next
                        SH = sS64.ToString.Length * 13 + 5
                        sL = sL + SH + 7 + 5
                        sSU = sSU + sS64.ToString.Length + 1
                    Else

                        sd = (sST.ToString.Length - sS64.ToString.Length) * 7
                        sf = xx + sL + 5
                        sn = 0 : sc = 0 : sk = 0 : sm = 0 : sg = 0
                        For sp = 0 To sST.Length - 1  '帰着の事前処理
                            If sST.Substring(sp, 1) = "√" Then
                                sc = sf + 15 + 5
                                sf = sf + 15 + 2
                                sn = 6
                                sm = 2
                            ElseIf sST.Substring(sp, 1) = "Æ" Then '+-
                                sf = sf + 14
                            ElseIf sST.Substring(sp, 1) = "^" Then '二乗
                                sf = sf + 10
                            Else
                                If sST.Substring(sp, 1) >= "a" And sST.Substring(sp, 1) <= "z" Then

                                Else

                                End If
                                sf = sf + 14
                            End If
                            If sn = 6 Then
                                If sST.Substring(sp, 1) = "+" Or sST.Substring(sp, 1) = "-" Then
                                    sg = sf + 5 - 14
                                End If
                            End If

                        Next
                        If sn = 6 Then
                            sk = sf + 5
                            If sk > sg And sg > 0 Then
                            Else
                            End If
                        End If
                        For sp = 0 To sS64.Length - 1  '帰着の事前処理
                            If sS64.Substring(sp, 1) >= "a" And sS64.Substring(sp, 1) <= "z" Then
                            ElseIf sS64.Substring(sp, 1) = "^" Then
                            ElseIf sS64.Substring(sp, 1) = "ß" Then
                                sss = True
                            ElseIf sS64.Substring(sp, 1) = "á" Then
                                sss = True
                            Else
                                If sss = False Then
                                Else
                                End If
                            End If
                        Next
                        SH = sST.ToString.Length * 14 + 5
                        ' sn adds 6 px when the numerator holds a √, matching the longer bar gyou2
                        ' draws in that case.
                        sL = sL + SH + 7 + 5 + sn - 5
                        sSU = sSU + sST.ToString.Length + 1
                    End If
                Else
                    If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                        sL = sL + 14
                        sSU = sSU + 1
                    Else
                        If Strings.Left(st, 1) = "°" Then
                            sL = sL + 12
                        Else
                            sL = sL + 28
                        End If
                        sSU = sSU + 2
                    End If
                End If
            End If
            ' This is the same wrap test as gyou2, and it resets sL to 0. After a wrap, the result
            ' is measured from the start of the wrapped line.
            If sSU >= su * 2 Or sL > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                sd = sL
                sSU = 0
                yy = yy + sS
                sL = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' Only the scratch pair is disposed. Nothing drawn here reaches img.
        g1.Dispose()
        img1.Dispose()
    End Function

    ''' <summary>
    ''' Builds the whole sheet once: the quiz in the upper half and the answer key 1040 px lower.
    ''' moniti(1) chooses the layout, and each block below draws only when its value matches.
    ''' </summary>
    Private Sub Form94_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form91 selects the bold font set. Every drawing call below uses
        ' fonttype1 to fonttype4, so this must run before the first gyou2.
        If Form91.RadioButton1.Checked = True Then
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

        ' sKazu holds the index of each \ while an entry is split. stmonji is the string being
        ' split, and the somon variables receive its fields.
        Dim sKazu As Integer
        Dim stmonji As String
        ' sI and shk hold = offsets from GyouIti in layouts 3, 6 and 9. Their difference shifts a
        ' line so its = lines up with the first line's.
        Dim shk, sI As Integer
        Dim somon1, somon2, somon3, somon4, somon5, somon6, somon7, somon8, somon9 As String
        Dim somonA, somonB, somonC, somonD, somonE, somonF As String
        Dim somonG, somonH, somonI, somonJ As String
        ' Form91's four arrays must have at least 101 entries, because indices 0 to 100 are read
        ' here.
        For I = 0 To 100
            mondai(I) = Form91.mondai(I)
            moniti(I) = Form91.moniti(I)
            monstkota(I) = Form91.monstkota(I)
            monkotas(I) = Form91.monkotas(I)
        Next

        ' Values 2 and 22 share layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then moniti(1) = 1

        ' The new bitmap starts transparent, so it is cleared to white before anything is drawn on
        ' it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        If Form91.RadioButton40.Checked = True Then
            ' With RadioButton40 the title is 小テスト followed by TextBox1 at x 190; otherwise it is
            ' TextBox2 alone at x 100. The answer half repeats the title with 解答 added.
            g.DrawString("小テスト" + Form91.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form91.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form91.RadioButton3.Checked = True Then
            ' With RadioButton3 a name box is added: a 550 x 60 frame at (740, 30).
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' ShiosuuL moves a block down into the answer half, 1040 px below the quiz. EHioso is the
        ' x indent of the worked answer lines.
        Dim ShiosuuL As Integer = 1040
        Dim EHioso As Integer = 70
        If Form91.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form91.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + ShiosuuL)
        Else
            g.DrawString(Form91.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + ShiosuuL)
        End If
        If Form91.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ShiosuuL)
            g.DrawRectangle(pen1b, 740, 30 + ShiosuuL, 550, 60)
        End If

        ' Layout 1's quiz half has the heading mondai(0) at y 90 with su 20, then four numbered
        ' problems in two columns with su 30.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)

            For I = 1 To 4
                ' Odd problems go in the left column at x 0 and even ones in the right column at x
                ' 650. The odd y formula 190 * I - 10 and the even one 190 * I - 200 put problems
                ' 1 and 2 on y 180 and problems 3 and 4 on y 560.
                If I Mod 2 = 0 Then
                    ' StrConv with 8 (VbStrConv.Wide) turns the number into a full-width digit,
                    ' which gyou2 counts as 2 units and 28 px.
                    gyou2(650, 190 * I - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 30)
                Else
                    gyou2(0, 190 * I + 190 - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 30)
                End If
            Next
        End If

        ' The answer half draws the same heading and problems 1040 px lower with su 35 instead of
        ' 30. A problem line therefore wraps at a count of 70 or past 945 px, instead of 60 or
        ' 810.
        If moniti(1) = 1 Then
            gyou2(0, 90 + ShiosuuL, mondai(0), 20)
            For I = 1 To 4
                If I Mod 2 = 0 Then
                    ' Layout 1 reads mondai(7) to mondai(10) (I + 6). Up to three answer lines
                    ' come from monstkota(I + 6), (I + 16) and (I + 26), each prefixed with = and
                    ' placed 50 px apart starting 50 px below the problem. Empty entries are
                    ' skipped.
                    gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 35)
                    If monstkota(I + 6) <> "" Then
                        ' For I = 2 the problem sits at y 1220 (190 * 2 + 1040 - 200). Its answer
                        ' lines go to y 1270, 1320 and 1370 at x 720 (EHioso + 650). In VB a
                        ' Nothing string compares equal to "", so missing entries are skipped too.
                        gyou2(EHioso + 650, 190 * I + ShiosuuL - 200 + 50, "=" + monstkota(I + 6), 35)
                    End If
                    If monstkota(I + 10 + 6) <> "" Then
                        gyou2(EHioso + 650, 190 * I + ShiosuuL + 50 - 200 + 50, "=" + monstkota(I + 10 + 6), 35)
                    End If
                    If monstkota(I + 20 + 6) <> "" Then
                        gyou2(EHioso + 650, 190 * I + ShiosuuL + 100 - 200 + 50, "=" + monstkota(I + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 35)
                    If monstkota(I + 6) <> "" Then
                        ' For I = 1 the left-column problem is also at y 1220. Its answer lines
                        ' start at x 70 (EHioso) on the same three rows as the right column's.
                        gyou2(EHioso, 190 * I + 190 + ShiosuuL - 200 + 50, "=" + monstkota(I + 6), 35)
                    End If
                    If monstkota(I + 10 + 6) <> "" Then
                        gyou2(EHioso, 190 * I + 190 + ShiosuuL + 50 - 200 + 50, "=" + monstkota(I + 10 + 6), 35)
                    End If
                    If monstkota(I + 20 + 6) <> "" Then
                        gyou2(EHioso, 190 * I + 190 + ShiosuuL + 100 - 200 + 50, "=" + monstkota(I + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ' Resetting to 0 puts the next layout's quiz block back in the upper half. Each later
        ' layout sets ShiosuuL to 1040 again before its answer half.
        ShiosuuL = 0
        EHioso = 0
        Dim HioseL As Integer
        ' HioseL lengthens the fraction bar by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            HioseL = 30
        Else
            HioseL = 0
        End If
        ' In layout 4, mondai(I + 6) holds three parts separated by \. Both separators are
        ' required, or Substring gets -1 and throws. The second part is drawn on the left, 30 px
        ' down; the first and third parts go 40 px further right on the top and second rows.
        If moniti(1) = 4 Then '分数の種類

            gyou2(0, 90, mondai(0), 20)
            For I = 1 To 4
                somon1 = ""
                somon2 = ""
                somon3 = ""
                ' somon8 is reused as scratch. It holds the whole entry first, then whatever
                ' follows the first \.
                somon8 = mondai(I + 6)
                ' IndexOf finds the first \, so the first part cannot itself contain one. The
                ' remainder is then searched again for the second \.
                sKazu = somon8.IndexOf("\")
                somon1 = somon8.Substring(0, sKazu)
                somon8 = somon8.Substring(sKazu + 1)
                sKazu = somon8.IndexOf("\")
                somon2 = somon8.Substring(0, sKazu)
                ' Everything after the second \ goes to somon3, including any further \
                ' characters.
                somon3 = somon8.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    gyou2(650 + EHioso, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gyou2(650 + EHioso + 100, 190 * I + ShiosuuL - 200 + 30, somon2, 15)
                    gyou2(650 + EHioso + 100 + 40, 190 * I + ShiosuuL - 200, somon1, 15)
                    gyou2(650 + EHioso + 100 + 40, 190 * I + ShiosuuL - 200 + 30, somon3, 15)
                    ' The bar lies 72 px below the number's row and is 180 px long, plus HioseL.
                    g.DrawLine(pen1b, 650 + EHioso + 100, 190 * I + ShiosuuL - 200 + 72, 650 + EHioso + 100 + 180 + HioseL, 190 * I + ShiosuuL - 200 + 72)
                Else
                    ' For I = 1 the number is at (0, 180), somon2 at (100, 210), somon1 at (140,
                    ' 180) and somon3 at (140, 210). The bar is at y 252 from x 100 to 280, or to
                    ' 310 when HioseL is 30.
                    gyou2(0 + EHioso, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gyou2(100 + EHioso, 190 * I + 190 - 200 + ShiosuuL + 30, somon2, 15)
                    gyou2(100 + EHioso + 40, 190 * I + 190 - 200 + ShiosuuL, somon1, 15)
                    gyou2(100 + EHioso + 40, 190 * I + 190 - 200 + ShiosuuL + 30, somon3, 15)
                    g.DrawLine(pen1b, 100 + EHioso, 190 * I + ShiosuuL + 190 - 200 + 72, 100 + EHioso + 180 + HioseL, 190 * I + ShiosuuL + 190 - 200 + 72)
                End If
            Next

        End If
        ' The answer half of layout 4 repeats the quiz block 1040 px lower and adds the monkotas
        ' answer under each problem.
        ShiosuuL = 1040
        EHioso = 0

        If moniti(1) = 4 Then '分数の種類

            gyou2(0, 90 + ShiosuuL, mondai(0), 20)
            For I = 1 To 4
                somon1 = ""
                somon2 = ""
                somon3 = ""
                somon8 = mondai(I + 6)
                sKazu = somon8.IndexOf("\")
                somon1 = somon8.Substring(0, sKazu)
                somon8 = somon8.Substring(sKazu + 1)
                sKazu = somon8.IndexOf("\")
                somon2 = somon8.Substring(0, sKazu)
                somon3 = somon8.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    gyou2(650 + EHioso, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gyou2(650 + EHioso + 100, 190 * I + ShiosuuL - 200 + 30, somon2, 15)
                    gyou2(650 + EHioso + 100 + 40, 190 * I + ShiosuuL - 200, somon1, 15)
                    gyou2(650 + EHioso + 100 + 40, 190 * I + ShiosuuL - 200 + 30, somon3, 15)
                    g.DrawLine(pen1b, 650 + EHioso + 100, 190 * I + ShiosuuL - 200 + 72, 650 + EHioso + 100 + 180 + HioseL, 190 * I + ShiosuuL - 200 + 72)
                    ' The answer from monkotas(I + 6) sits 60 px down, in the same column as the
                    ' first and third parts.
                    gyou2(650 + EHioso + 100 + 40, 190 * I + ShiosuuL - 200 + 60, monkotas(I + 6), 15)
                Else
                    gyou2(0 + EHioso, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gyou2(100 + EHioso, 190 * I + 190 - 200 + ShiosuuL + 30, somon2, 15)
                    gyou2(100 + EHioso + 40, 190 * I + 190 - 200 + ShiosuuL, somon1, 15)
                    gyou2(100 + EHioso + 40, 190 * I + 190 - 200 + ShiosuuL + 30, somon3, 15)
                    g.DrawLine(pen1b, 100 + EHioso, 190 * I + ShiosuuL + 190 - 200 + 72, 100 + EHioso + 180 + HioseL, 190 * I + ShiosuuL + 190 - 200 + 72)
                    gyou2(100 + EHioso + 40, 190 * I + ShiosuuL + 190 - 200 + 60, monkotas(I + 6), 15)
                End If
            Next

        End If
        ' sI and shk start at 0 and 20 here. In layout 3, sI is set only when a problem's first
        ' answer line exists. An empty first line leaves the previous problem's value, or 0, as
        ' the = column for the lines below it.
        sI = 0
        shk = 20
        ShiosuuL = 0
        ' Layout 3 reads mondai(7) to mondai(10) (I + 6).
        If moniti(1) = 3 Then '式5-3の種類
            ' Layout 3's quiz half matches layout 1's: the heading at su 20, then the problems at
            ' su 30 in the same two columns and rows.
            gyou2(0, 90, mondai(0), 20)
            For I = 1 To 4
                If I Mod 2 = 0 Then
                    gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 30)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 30)
                End If
            Next
        End If
        ShiosuuL = 1040
        ' The answer lines start EHioso px to the right of the problem: 300, replaced by 350 or
        ' 420 when moniti(2) is 2 or 3. The later tests overwrite the first, so their order
        ' matters.
        If moniti(1) = 3 Then EHioso = 300
        If moniti(2) = 2 Then EHioso = 350
        If moniti(2) = 3 Then EHioso = 420
        If moniti(1) = 3 Then '式5-3の種類
            gyou2(0, 90 + ShiosuuL, mondai(0), 20)
            For I = 1 To 4
                If I Mod 2 = 0 Then
                    ' Problems in the answer half use su 35, as in layout 1.
                    gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 35)
                    If monstkota(I + 6) <> "" Then
                        ' The first answer line shares the problem's row, EHioso px right of the
                        ' problem's x. GyouIti then records where its = sits as sI.
                        gyou2(EHioso + 650, 190 * I + ShiosuuL - 200, monstkota(I + 6), 35)
                        sI = GyouIti(EHioso + 650, 190 * I + ShiosuuL - 200, monstkota(I + 6), 35)
                    End If
                    If monstkota(I + 10 + 6) <> "" Then
                        ' Example: if the first line is "x=3", sI is 15. For a second line "2x=6",
                        ' shk is 29 (14 for the 2 plus 15 for the x), so it is drawn 14 px further
                        ' left and both = signs share one column.
                        shk = GyouIti(EHioso + 650, 190 * I + ShiosuuL - 200, monstkota(I + 10 + 6), 35)
                        gyou2(EHioso + 650 + sI - shk, 190 * I + ShiosuuL + 50 - 200, monstkota(I + 10 + 6).ToString, 35)
                    End If
                    If monstkota(I + 20 + 6) <> "" Then
                        shk = GyouIti(EHioso + 650, 190 * I + ShiosuuL - 200, monstkota(I + 20 + 6), 35)
                        gyou2(EHioso + 650 + sI - shk, 190 * I + ShiosuuL + 100 - 200, monstkota(I + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")  " + mondai(I + 6), 35)
                    If monstkota(I + 6) <> "" Then
                        gyou2(EHioso, 190 * I + 190 + ShiosuuL - 200, monstkota(I + 6), 35)
                        sI = GyouIti(EHioso, 190 * I + 190 + ShiosuuL - 200, monstkota(I + 6), 35)
                    End If
                    If monstkota(I + 10 + 6) <> "" Then
                        shk = GyouIti(EHioso, 190 * I + 190 + ShiosuuL - 200, monstkota(I + 10 + 6), 35)
                        ' The second and third lines go 50 px and 100 px below the first, each
                        ' shifted by sI - shk so that their = signs line up.
                        gyou2(EHioso + sI - shk, 190 * I + 190 + ShiosuuL - 200 + 50, monstkota(I + 10 + 6), 35)
                    End If
                    If monstkota(I + 20 + 6) <> "" Then
                        shk = GyouIti(EHioso, 190 * I + 190 + ShiosuuL - 200, monstkota(I + 20 + 6), 35)
                        gyou2(EHioso + sI - shk, 190 * I + 190 + ShiosuuL - 200 + 100, monstkota(I + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ShiosuuL = 0
        ' Layouts 5 to 9 split mondai(I + 6) at its single \ into two lines drawn 55 px apart, with a
        ' { stretched to 150 px on their left.
        If moniti(1) = 5 Then '5-2の四角
            ' Layouts 5 to 9 draw the heading with su 25, wrapping at a count of 50 or past 675
            ' px. Layout 9's answer half uses 20 instead.
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                ' A mondai entry with no \ makes IndexOf return -1, and Substring(0, -1) throws.
                ' Every problem in these layouts therefore needs one.
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    ' The brace is drawn before the text. Its opaque white strip, from x 710 to
                    ' 740 and starting 3 px above the row (10 - 13), lies under the problem lines
                    ' rather than over them.
                    gkakko(720, 190 * I + ShiosuuL + 10 - 200, 150)
                    ' Both lines of the problem start at x 736 (86 + 650), which is 4 px inside
                    ' the right edge of the brace strip. The second line is 55 px lower, within
                    ' the 150 px brace.
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                End If
            Next
            ' The answer half repeats the braced problem 1040 px lower and adds the answer fields
            ' to its right.
            ShiosuuL = 1040
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)

            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                ' monkotas(I + 6) needs one \, and its two parts are shown as "a,b". monstkota(I + 6)
                ' needs four, giving five fields. The second field goes to somon7 and the third to
                ' somon6, and somon7 is drawn 20 px left of somon6 on the same row.
                stmonji = monkotas(I + 6) : sKazu = stmonji.IndexOf("\") : somon3 = stmonji.Substring(0, sKazu) : somon4 = stmonji.Substring(sKazu + 1)
                stmonji = monstkota(I + 6) : sKazu = stmonji.IndexOf("\") : somon5 = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somon7 = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somon6 = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somon8 = stmonji.Substring(0, sKazu) : somon9 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                    ' The monkotas pair goes 400 px right of the problem column and 210 px down,
                    ' below the stacked fields and their bar.
                    gyou2(86 + EHioso + 650 + 400, 190 * I + ShiosuuL - 200 + 210, somon3 + "," + somon4, 20)
                    ' The answer fields form a column 220 px right of the problem, on rows 0, 30
                    ' and 60 above the bar at 70.
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200, somon5, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 30, somon6, 20)
                    gyou2(86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 30, somon7, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 60, somon8, 20)
                    ' The fifth field is drawn only when it differs from the fourth with spaces
                    ' trimmed.
                    If somon8.Trim <> somon9 Then
                        ' Its row, 90, lies between the bar at 70 and the second answer entry at
                        ' 120.
                        gyou2(86 + EHioso + 650 + 250 + 70, 190 * I + ShiosuuL - 200 + 90, somon9, 20)
                    End If
                    ' The second and third answer entries go 250 px and 320 px right of the
                    ' problem column, on rows 120 and 150.
                    gyou2(86 + EHioso + 650 + 250, 190 * I + ShiosuuL - 200 + 120, monstkota(I + 10 + 6), 20)
                    gyou2(86 + EHioso + 650 + 250 + 70, 190 * I + ShiosuuL - 200 + 150, monstkota(I + 20 + 6), 20)
                    ' This bar lies at y + 70, under the three rows at 0, 30 and 60.
                    g.DrawLine(pen1b, 86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 70, 86 + EHioso + 650 + 400, 190 * I + ShiosuuL - 200 + 70)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 400, 190 * I + 190 + ShiosuuL - 200 + 210, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200, somon5, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 30, somon6, 20)
                    gyou2(86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 30, somon7, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 60, somon8, 20)
                    If somon8.Trim <> somon9 Then
                        gyou2(86 + EHioso + 250 + 70, 190 * I + 190 + ShiosuuL - 200 + 90, somon9, 20)
                    End If
                    gyou2(86 + EHioso + 250, 190 * I + 190 + ShiosuuL - 200 + 120, monstkota(I + 10 + 6), 20)
                    gyou2(86 + EHioso + 250 + 70, 190 * I + 190 + ShiosuuL - 200 + 150, monstkota(I + 20 + 6), 20)
                    g.DrawLine(pen1b, 86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 70, 86 + EHioso + 400, 190 * I + 190 + ShiosuuL - 200 + 70)
                End If
            Next
        End If
        ' Layout 6's quiz half is drawn exactly as layout 5's: a number, a brace and two stacked
        ' lines per problem.
        If moniti(1) = 6 Then '5-2の四角
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                End If
            Next
            ShiosuuL = 1040
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                stmonji = monkotas(I + 6) : sKazu = stmonji.IndexOf("\") : somon3 = stmonji.Substring(0, sKazu) : somon4 = stmonji.Substring(sKazu + 1)
                ' Here monstkota(I + 6) needs two \. The first field sets the = column, and the next
                ' two are shifted with GyouIti to line up with it.
                stmonji = monstkota(I + 6) : sKazu = stmonji.IndexOf("\") : somon5 = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somon6 = stmonji.Substring(0, sKazu) : somon8 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                    ' The monkotas pair goes 400 px right and 130 px down, below the three aligned
                    ' fields.
                    gyou2(86 + EHioso + 650 + 400, 190 * I + ShiosuuL - 200 + 130, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200, somon5, 20)
                    ' The first field fixes the = column as sI. The next two fields are shifted by
                    ' sI - shk, so that their = signs fall in the same column on rows 30 and 60.
                    sI = GyouIti(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200, somon5, 20)
                    shk = GyouIti(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200, somon6, 20)
                    gyou2(86 + EHioso + 650 + 220 + sI - shk, 190 * I + ShiosuuL - 200 + 30, somon6, 20)
                    shk = GyouIti(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 60, somon8, 20)
                    gyou2(86 + EHioso + 650 + 220 + sI - shk, 190 * I + ShiosuuL - 200 + 60, somon8, 20)
                    ' monstkota(I + 16) is drawn whole at row 90 under the aligned fields, and
                    ' monstkota(I + 26) is not read in this layout.
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 90, monstkota(I + 10 + 6), 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 400, 190 * I + 190 + ShiosuuL - 200 + 130, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200, somon5, 20)
                    sI = GyouIti(86 + EHioso + 220, 190 * I + ShiosuuL - 200, somon5, 20)
                    ' GyouIti ignores xx and yy, so the different y passed here does not change
                    ' the offset.
                    shk = GyouIti(86 + EHioso + 220, 190 * I + ShiosuuL - 200 + 190 + 30, somon6, 20)
                    gyou2(86 + EHioso + 220 + sI - shk, 190 * I + 190 + ShiosuuL - 200 + 30, somon6, 20)
                    shk = GyouIti(86 + EHioso + 220, 190 * I + ShiosuuL - 200 + 190 + 60, somon8, 20)
                    gyou2(86 + EHioso + 220 + sI - shk, 190 * I + 190 + ShiosuuL - 200 + 60, somon8, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 90, monstkota(I + 10 + 6), 20)
                End If
            Next
        End If

        If moniti(1) = 7 Then '5-2の四角
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                End If
            Next
            ShiosuuL = 1040
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                stmonji = monkotas(I + 6) : sKazu = stmonji.IndexOf("\") : somon3 = stmonji.Substring(0, sKazu) : somon4 = stmonji.Substring(sKazu + 1)
                ' monstkota(I + 6) and monstkota(I + 10 + 6) each need four \. Their fields are read in
                ' the order A, C, B, D, E and F, G, H, I, J, and B and H are drawn 20 px left of C
                ' and G on the same rows. monstkota(I + 20 + 6) is optional; when present it needs one
                ' \.
                stmonji = monstkota(I + 6) : sKazu = stmonji.IndexOf("\") : somonA = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonC = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonB = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonD = stmonji.Substring(0, sKazu)
                somonE = stmonji.Substring(sKazu + 1) : stmonji = monstkota(I + 10 + 6) : sKazu = stmonji.IndexOf("\")
                somonF = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonG = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonH = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonI = stmonji.Substring(0, sKazu) : somonJ = stmonji.Substring(sKazu + 1)
                If monstkota(I + 20 + 6) <> "" Then
                    stmonji = monstkota(I + 20 + 6)
                    sKazu = stmonji.IndexOf("\")
                    somon7 = stmonji.Substring(0, sKazu)
                    somon6 = stmonji.Substring(sKazu + 1)
                Else
                    somon7 = ""
                    somon6 = ""
                End If
                If I Mod 2 = 0 Then
                    gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                    ' The monkotas pair goes 350 px right and 200 px down, below both field
                    ' groups.
                    gyou2(86 + EHioso + 650 + 350, 190 * I + ShiosuuL - 200 + 200, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200, somonA, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 30, somonC, 20)
                    gyou2(86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 30, somonB, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 60, somonD, 20)
                    ' E and J sit 250 px right of the field column, 20 px above the last row of
                    ' their group.
                    gyou2(86 + EHioso + 650 + 220 + 250, 190 * I + ShiosuuL - 200 + 60 - 20, somonE, 20)
                    ' Two bars, each 250 px long from x + 200 to x + 450, close the field groups:
                    ' the first at row 70 under A, C and D, the second at row 170 under F, G and
                    ' I.
                    g.DrawLine(pen1b, 86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 70, 86 + EHioso + 650 + 450, 190 * I + ShiosuuL - 200 + 70)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 100, somonF, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 130, somonG, 20)
                    gyou2(86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 130, somonH, 20)
                    gyou2(86 + EHioso + 650 + 220, 190 * I + ShiosuuL - 200 + 160, somonI, 20)
                    gyou2(86 + EHioso + 650 + 220 + 250, 190 * I + ShiosuuL - 200 + 160 - 20, somonJ, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 650 + 200, 190 * I + ShiosuuL - 200 + 170, 86 + EHioso + 650 + 450, 190 * I + ShiosuuL - 200 + 170)
                    ' somon7 and somon6 go in the problem's own column on rows 130 and 160. When
                    ' monstkota(I + 26) is empty they are "", and gyou2 makes no passes for them.
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 130, somon7, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 160, somon6, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 350, 190 * I + 190 + ShiosuuL - 200 + 200, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200, somonA, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 30, somonC, 20)
                    gyou2(86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 30, somonB, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 60, somonD, 20)
                    gyou2(86 + EHioso + 220 + 250, 190 * I + 190 + ShiosuuL - 200 + 60 - 20, somonE, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 70, 86 + EHioso + 450, 190 * I + 190 + ShiosuuL - 200 + 70)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 100, somonF, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 130, somonG, 20)
                    gyou2(86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 130, somonH, 20)
                    gyou2(86 + EHioso + 220, 190 * I + 190 + ShiosuuL - 200 + 160, somonI, 20)
                    gyou2(86 + EHioso + 220 + 250, 190 * I + 190 + ShiosuuL - 200 + 160 - 20, somonJ, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 200, 190 * I + 190 + ShiosuuL - 200 + 170, 86 + EHioso + 450, 190 * I + 190 + ShiosuuL - 200 + 170)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 130, somon7, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 160, somon6, 20)
                End If
            Next
        End If
        If moniti(1) = 8 Then '5-2の四角
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                End If
            Next
            ShiosuuL = 1040
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                stmonji = monkotas(I + 6) : sKazu = stmonji.IndexOf("\") : somon3 = stmonji.Substring(0, sKazu) : somon4 = stmonji.Substring(sKazu + 1)
                ' This is parsed like layout 7. The fields are drawn 100 px further right, and E
                ' and J are not drawn.
                stmonji = monstkota(I + 6) : sKazu = stmonji.IndexOf("\") : somonA = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonC = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonB = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonD = stmonji.Substring(0, sKazu)
                somonE = stmonji.Substring(sKazu + 1) : stmonji = monstkota(I + 10 + 6) : sKazu = stmonji.IndexOf("\")
                somonF = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonG = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonH = stmonji.Substring(0, sKazu) : stmonji = stmonji.Substring(sKazu + 1)
                sKazu = stmonji.IndexOf("\") : somonI = stmonji.Substring(0, sKazu) : somonJ = stmonji.Substring(sKazu + 1)
                If monstkota(I + 20 + 6) <> "" Then
                    stmonji = monstkota(I + 20 + 6)
                    sKazu = stmonji.IndexOf("\")
                    somon7 = stmonji.Substring(0, sKazu)
                    somon6 = stmonji.Substring(sKazu + 1)
                Else
                    somon7 = ""
                    somon6 = ""
                End If
                If I Mod 2 = 0 Then
                    gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 650 + 350, 190 * I + ShiosuuL - 200 + 200, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200, somonA, 20)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200 + 30, somonC, 20)
                    gyou2(86 + EHioso + 650 + 300, 190 * I + ShiosuuL - 200 + 30, somonB, 20)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200 + 60, somonD, 20)
                    ' Layout 8's bars run from x + 300 to x + 550, 100 px right of layout 7's, to
                    ' match the shifted fields.
                    g.DrawLine(pen1b, 86 + EHioso + 650 + 300, 190 * I + ShiosuuL - 200 + 70, 86 + EHioso + 650 + 550, 190 * I + ShiosuuL - 200 + 70)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200 + 100, somonF, 20)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200 + 130, somonG, 20)
                    gyou2(86 + EHioso + 650 + 300, 190 * I + ShiosuuL - 200 + 130, somonH, 20)
                    gyou2(86 + EHioso + 650 + 320, 190 * I + ShiosuuL - 200 + 160, somonI, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 650 + 300, 190 * I + ShiosuuL - 200 + 170, 86 + EHioso + 650 + 550, 190 * I + ShiosuuL - 200 + 170)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 130, somon7, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 160, somon6, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 350, 190 * I + 190 + ShiosuuL - 200 + 200, somon3 + "," + somon4, 20)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200, somonA, 20)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200 + 30, somonC, 20)
                    gyou2(86 + EHioso + 300, 190 * I + 190 + ShiosuuL - 200 + 30, somonB, 20)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200 + 60, somonD, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 300, 190 * I + 190 + ShiosuuL - 200 + 70, 86 + EHioso + 550, 190 * I + 190 + ShiosuuL - 200 + 70)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200 + 100, somonF, 20)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200 + 130, somonG, 20)
                    gyou2(86 + EHioso + 300, 190 * I + 190 + ShiosuuL - 200 + 130, somonH, 20)
                    gyou2(86 + EHioso + 320, 190 * I + 190 + ShiosuuL - 200 + 160, somonI, 20)
                    g.DrawLine(pen1b, 86 + EHioso + 300, 190 * I + 190 + ShiosuuL - 200 + 170, 86 + EHioso + 550, 190 * I + 190 + ShiosuuL - 200 + 170)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 130, somon7, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 160, somon6, 20)
                End If
            Next
        End If
        If moniti(1) = 9 Then '5-2の四角

            ' Layout 9 sets ShiosuuL itself before its quiz half, so it does not depend on earlier
            ' blocks.
            ShiosuuL = 0
            gyou2(0, 90 + ShiosuuL, mondai(0), 25)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                End If
            Next
            ShiosuuL = 1040
            ' The answer heading uses su 20 here, while the quiz heading above used 25.
            gyou2(0, 90 + ShiosuuL, mondai(0), 20)
            For I = 1 To 4
                stmonji = mondai(I + 6) : sKazu = stmonji.IndexOf("\") : somon1 = stmonji.Substring(0, sKazu) : somon2 = stmonji.Substring(sKazu + 1)
                stmonji = monkotas(I + 6) : sKazu = stmonji.IndexOf("\") : somon3 = stmonji.Substring(0, sKazu) : somon4 = stmonji.Substring(sKazu + 1)
                ' monstkota(I + 6) needs two \ here, giving A, B and E. monstkota(I + 16) and
                ' monstkota(I + 26) are used whole, as D and G.
                stmonji = monstkota(I + 6) : sKazu = stmonji.IndexOf("\") : somonA = stmonji.Substring(0, sKazu)
                stmonji = stmonji.Substring(sKazu + 1) : sKazu = stmonji.IndexOf("\") : somonB = stmonji.Substring(0, sKazu)
                ' D and G are drawn without alignment, 230 px right of the problem on rows 150 and
                ' 200.
                somonE = stmonji.Substring(sKazu + 1) : somonD = monstkota(I + 10 + 6) : somonG = monstkota(I + 20 + 6)
                If I Mod 2 = 0 Then
                    If I = 10 Then
                        gyou2(650, 190 * I + ShiosuuL - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * I + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    End If
                    gkakko(720, 190 * I + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso + 650, 190 * I + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 650 + 180, 190 * I + ShiosuuL - 200, somonA, 20)
                    ' A is drawn at su 20 and B and E at su 35. Each GyouIti call uses the same su
                    ' as the gyou2 call it positions, so the measured = offsets match what is
                    ' drawn.
                    sI = GyouIti(86 + EHioso + 650 + 180, 190 * I + ShiosuuL - 200, somonA, 20)
                    shk = GyouIti(86 + EHioso + 650 + 180, 190 * I + ShiosuuL - 200 + 50, somonB, 35)
                    gyou2(86 + EHioso + 650 + sI - shk + 180, 190 * I + ShiosuuL - 200 + 50, somonB, 35)
                    shk = GyouIti(86 + EHioso + 650 + 180, 190 * I + ShiosuuL - 200 + 100, somonE, 35)
                    gyou2(86 + EHioso + 650 + sI - shk + 180, 190 * I + ShiosuuL - 200 + 100, somonE, 35)
                    gyou2(86 + EHioso + 650 + 230, 190 * I + ShiosuuL - 200 + 150, somonD, 35)
                    gyou2(86 + EHioso + 650 + 230, 190 * I + ShiosuuL - 200 + 200, somonG, 35)
                    ' The monkotas pair goes 180 px right and 270 px down, under the last answer
                    ' row, with su 35.
                    gyou2(86 + EHioso + 650 + 180, 190 * I + ShiosuuL - 200 + 270, somon3 + "," + somon4, 35)
                Else
                    gyou2(0, 190 * I + 190 + ShiosuuL - 200, "(" + StrConv(I.ToString, 8) + ")", 35)
                    gkakko(70, 190 * I + 190 + ShiosuuL - 200 + 10, 150)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200, somon1, 20)
                    gyou2(86 + EHioso, 190 * I + 190 + ShiosuuL - 200 + 55, somon2, 20)
                    gyou2(86 + EHioso + 180, 190 * I + 190 + ShiosuuL - 200, somonA, 20)
                    sI = GyouIti(86 + EHioso + 180, 190 * I + 190 + ShiosuuL - 200, somonA, 20)
                    shk = GyouIti(86 + EHioso + 180, 190 * I + 190 + ShiosuuL - 200 + 50, somonB, 35)
                    gyou2(86 + EHioso + sI - shk + 180, 190 * I + 190 + ShiosuuL - 200 + 50, somonB, 35)
                    shk = GyouIti(86 + EHioso + 180, 190 * I + 190 + ShiosuuL - 200 + 100, somonE, 35)
                    gyou2(86 + EHioso + sI - shk + 180, 190 * I + 190 + ShiosuuL - 200 + 100, somonE, 35)
                    gyou2(86 + EHioso + 230, 190 * I + 190 + ShiosuuL - 200 + 150, somonD, 35)
                    gyou2(86 + EHioso + 230, 190 * I + 190 + ShiosuuL - 200 + 200, somonG, 35)
                    gyou2(86 + EHioso + 180, 190 * I + 190 + ShiosuuL - 200 + 270, somon3 + "," + somon4, 35)
                End If
            Next  'I
        End If


        ' Printing and the clipboard copy both read PictureBox1.Image, so both take this bitmap.
        PictureBox1.Image = img
    End Sub
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click

        'コピー確認メッセージボックスを表示する
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information)
        ' The copy happens only after Yes, so a stray click on the picture leaves the clipboard
        ' unchanged.
        If result = DialogResult.Yes Then
            'クリップボードにコピーする
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' The second argument True keeps the image on the clipboard after the program
                    ' exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
