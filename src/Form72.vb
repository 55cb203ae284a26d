Imports System
Imports System.String
Imports System.Text
Imports System.Media
Imports System.Drawing.Imaging
Imports System.Drawing.Printing
Imports System.Windows.Forms


''' <summary>
''' Lays out a quiz and its answer key on one 1310x1940 bitmap from data held by Form71. It shows
''' the bitmap in PictureBox1 and can print it or copy it to the clipboard.
''' </summary>
Public Class Form72
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the picture that PictureBox1 shows. Every draw through g adds to it, so the order of
    ''' calls in Form72_Load decides what overlaps what. Its width and height are also the sizes
    ''' pd_PrintPage scales against.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' g draws on img, the sheet that is shown, printed and copied.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 has its own 300x600 coordinate space. gyou23 and kakko use the same offsets as gyou2
    ''' and gkakko, so anything they draw past x 300 or y 600 is clipped by GDI+.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' g3 draws on img3, the 300x600 target of kakko and gyou23.
    ''' </summary>
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' Regular 20 pt body face, chosen as fonttype1 when RadioButton1 is unchecked. The root sign
    ''' of every '&amp;' run, and gyou23's radicand digits and symbols, are drawn in it directly, so
    ''' those glyphs keep this weight on a bold sheet too.
    ''' </summary>
    Private fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' Bold counterpart of fnt at the same size, chosen as fonttype1 when RadioButton1 is checked.
    ''' The layout routines advance by fixed pixel counts rather than by measuring text, so
    ''' switching to bold moves nothing on the sheet.
    ''' </summary>
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    ''' <summary>
    ''' 40 pt title face. On the regular sheet it is fonttype4, used for the quiz title at y 10 and
    ''' the answer title at y 1050.
    ''' </summary>
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    ''' <summary>
    ''' Bold 40 pt title face, used as fonttype4 when RadioButton1 is checked.
    ''' </summary>
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' Italic 20 pt face for the '$' runs of gyou2 and gyou23. Those branches name it directly
    ''' rather than going through fonttype1 or fonttype3, so the bold setting does not change it.
    ''' </summary>
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' 26 pt face in which kakko and gkakko draw their '{' before stretching it. The bold choice
    ''' does not affect it.
    ''' </summary>
    Private fntc As New Font("Times New Roman", 26)
    ''' <summary>
    ''' 22 pt italic, assigned to fonttype3 for lower-case letters on the regular sheet. gyou23 also
    ''' draws radicand letters in it on either sheet.
    ''' </summary>
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    ''' <summary>
    ''' Bold italic counterpart of fntcc, assigned to fonttype3 when RadioButton1 is checked.
    ''' </summary>
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)

    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' 12 pt face, used as fonttype2 on the regular sheet for the small 2, 3 and 4 marks. The '2'
    ''' that '^' produces inside an '&amp;' radicand always uses this face, bold sheet or not.
    ''' </summary>
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)
    ''' <summary>
    ''' Bold 12 pt counterpart of fntt, used as fonttype2 when RadioButton1 is checked.
    ''' </summary>
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' 1 px black pen for every line, arc and rectangle this form draws: fraction bars, root
    ''' overbars, the '¢' arc, the name box and the layout 4 rules.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    Private rnd As New System.Random
    ''' <summary>
    ''' moniti(1) picks the layout (1, 2, 22, 3 or 4). moniti(2) and moniti(10) adjust where the
    ''' answers go. Each array has 101 slots, 0 to 100.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' monkotas(i) is the answer that layout 4 draws under item i.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the heading, and mondai(1) to mondai(10) are the items. The array has 121
    ''' slots.
    ''' </summary>
    Public mondai(120) As String
    ''' <summary>
    ''' monstkota(i), monstkota(i + 10) and monstkota(i + 20) are up to three answer lines for item
    ''' i.
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' fonttype1 is the body font, fonttype2 the small numerals, fonttype3 the italic letters and
    ''' fonttype4 the title. All four are assigned in Form72_Load.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font
    ''' <summary>
    ''' Returns the Shift_JIS byte count of stTarget: 1 per half-width character and 2 per
    ''' full-width one. For example, "a" gives 1 and "あ" gives 2. The layout routines compare it
    ''' with the string length to choose the advance width.
    ''' </summary>
    Shared Function LenB(ByVal stTarget As String) As Integer
        ' Example: a full-width '（' gives 2 and a half-width '(' gives 1, which is why full-width
        ' brackets take 28 px and plain ones 14 px in gyou2. A Nothing argument makes GetByteCount
        ' throw.
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is greater than its
    ''' length. A negative iLength makes Substring throw, and a Nothing stTarget throws when its
    ''' Length is read.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, iLength As Integer) As String
        ' Example: sRight("abcd", 2) starts Substring at 4 - 2 = 2 and gives "cd". An iLength of 4
        ' gives all of "abcd", and 0 gives an empty string.
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is greater than its
    ''' length. A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, iLength As Integer) As String
        ' Example: sLeft("abcd", 2) gives "ab", and sLeft("ab", 5) returns "ab" unchanged. A
        ' Nothing stTarget throws when its Length is read, as in sRight.
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    ''' <summary>
    ''' A new PrintDocument is made on each click, so its PrintPage handler is attached exactly once
    ''' per print job.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        ' pd lives only for this click. pd_PrintPage reads PictureBox1.Image when the page is
        ' rendered, not when the button is pressed, so the page shows whatever image the box holds
        ' at that moment.
        Dim pd As New PrintDocument
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        ' Assigning Document lets the print dialog store the chosen printer and copy count in
        ' pd.PrinterSettings, which Print then uses.
        Dim pdialog As New PrintDialog
        pdialog.Document = pd
        Dim pagedialog As New PageSetupDialog
        ' Both dialogs share pd, so the printer chosen in the first and the margins set in the
        ' second apply to the same job.
        pagedialog.Document = pd
        ' margin 150=1cm
        pagedialog.PageSettings.Margins.Top = 150
        ' PageSettings margins are measured in hundredths of an inch, so 150 gives 1.5 inches on
        ' each side. They are set before the dialog opens so it starts with these values.
        pagedialog.PageSettings.Margins.Bottom = 150
        ' Document was assigned first, so PageSettings here is pd's DefaultPageSettings. These
        ' margins, and any the user changes in the dialog, therefore reach e.MarginBounds in
        ' pd_PrintPage.
        pagedialog.PageSettings.Margins.Right = 150
        pagedialog.PageSettings.Margins.Left = 150
        ' The printer dialog comes first and page setup second. Cancelling either one prints
        ' nothing.
        If pdialog.ShowDialog = Windows.Forms.DialogResult.OK Then
            ' pageSettings is made by pageSetupDialog.
            If pagedialog.ShowDialog = Windows.Forms.DialogResult.OK Then
                ' Print raises PrintPage before it returns. pd_PrintPage sets HasMorePages to
                ' False, so it runs once per job.
                pd.Print()
            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the whole sheet to fit MarginBounds, keeping its aspect ratio. Example: portrait A4
    ''' (827 x 1169 hundredths of an inch) with 150 margins gives 527 x 869. That is 0.61 wide per
    ''' unit of height against the sheet's 0.68, so the sheet fills the width.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As System.Drawing.Printing.PrintPageEventArgs)
        ' PrintPageEventArgs e.MarginBounds
        Dim bmpRect As Rectangle = e.MarginBounds
        ' PictureBox1.Image is assigned at the end of Form72_Load. If it were Nothing, reading
        ' Width on the next line would throw.
        Dim pimg As Image = Me.PictureBox1.Image
        ' VB's / on two Integers gives a Double, so neither ratio is truncated. With the 527 x 869
        ' margin box, 527 / 1310 ≈ 0.402 and 869 / 1940 ≈ 0.448, so scale is 0.402.
        Dim scale As Double = Math.Min(bmpRect.Width / pimg.Width, bmpRect.Height / pimg.Height)
        ' CInt rounds to the nearest whole number. Continuing the example, 1310 x 0.402 gives 527
        ' and 1940 x 0.402 gives 780, so the sheet fills the margin width and leaves about 89
        ' units empty at the bottom. X and Y are kept, so the sheet sits at the top-left corner of
        ' the margins rather than in the centre.
        bmpRect = New Rectangle(bmpRect.X, bmpRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' A printer Graphics measures in hundredths of an inch by default, so in this example the
        ' 1310 px sheet prints 5.27 inches wide.
        e.Graphics.DrawImage(Me.PictureBox1.Image, bmpRect)
        ' The sheet is always printed as exactly one page.
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws "{" into a 30x60 white image and stretches it to 30 px wide and bai px high on g3. It
    ''' is placed 10 px left of and 13 px above (xx, yy), so bai is the full drawn height of the
    ''' brace. The white image blanks whatever is already under it.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' kakko builds its own scratch image on each call and disposes it before returning. Only
        ' g3, the form-wide target, is shared between calls.
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        ' The brace is drawn at the scratch image's origin in fntc. The white fill behind it is
        ' what makes the stretched result opaque.
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Only the height is scaled: the 30x60 source maps to 30 x bai. Example: with xx 100, yy
        ' 200 and bai 120, the brace occupies x 90 to 120 and y 187 to 307, twice its drawn
        ' height.
        g3.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        ' g1 is disposed before img1, so the Graphics is released before the bitmap it draws on.
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Same as kakko, but it draws on g, the sheet bitmap.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Here the stretched brace lands on img, the picture shown in PictureBox1. The opaque
        ' white source blanks whatever was already in the 30 x bai box, so text meant to show
        ' inside that box has to be drawn after gkakko.
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st onto the sheet bitmap img through g. The text starts at x xx and y yy + 12. Marker
    ''' characters are turned into fractions, roots, powers, brackets and other signs, and the text
    ''' wraps according to su. All positions are in pixels, and all layout state is local to one
    ''' call.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim daia As Integer
        ' cc is the line pitch. It is set once to 40 and read only when a line wraps.
        Dim cc As Integer
        ' dd holds the x just past the numerator's root sign in the longer-denominator fraction
        ' case. It is read only when the numerator contains '√'.
        Dim dd As Integer
        Dim rootsu As Integer
        ' mji is the width figure for a fraction bar. Each fraction branch computes it afresh
        ' before drawing the bar.
        Dim mji As Integer
        ' mji2 counts layout units on the current line: 1 for a half-width or marker character, 2
        ' for a full-width one. It is compared with 2 * su after every pass.
        Dim mji2 As Integer
        ' itikyori is the pen offset from xx on the current line, in pixels. Every draw adds it to
        ' xx, and a wrap sets it back to 0.
        Dim itikyori As Integer
        ' hokan is the centring shift inside a fraction. It is added to the numerator when the
        ' denominator is longer, and to the denominator otherwise.
        Dim hokan As Integer
        ' hokan1 is the absolute x of the next numerator character. Each fraction starts it at xx
        ' + itikyori + 5.
        Dim hokan1 As Integer
        ' hokan2 records where a numerator root's overbar should stop, at the last '+' or '-'
        ' after the '√'. A value of 0 means no such sign was seen.
        Dim hokan2 As Integer
        ' hokan3 is 2 when the numerator holds a root. In the shorter-denominator case it moves
        ' the denominator 2 px further right.
        Dim hokan3 As Integer
        ' ruby1 first holds the index of a closing marker. Inside a fraction it is reset to 0 and
        ' set to 6 once a '√' appears, which both flags the root and adds 6 px to the bar.
        Dim ruby1 As Integer
        ' ruby2 is set 20 px right of hokan1 when a '√' is met. The shorter-denominator case
        ' starts the numerator root's overbar there.
        Dim ruby2 As Integer
        ' rootflag lowers plain denominator characters by 4 px. It starts False on each call and
        ' then persists across characters and fractions within the call.
        Dim rootflag As Boolean
        ' 50x100 scratch image for the four bracket markers. It is reused for every bracket in the
        ' call and disposed at the end.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        ' gruby1 holds the content of the current run: the text between '$', '&', '@' or '¢'
        ' marks, or a fraction's numerator.
        Dim gruby1 As String
        ' gruby2 is either the space padding for a run or, in a fraction, the denominator.
        Dim gruby2 As String
        ' horuby is a working copy of a radicand that loses one character on each inner pass.
        Dim horuby As String
        rootflag = False
        ' Wrapped lines sit 40 px apart. A caller at y 150 gets text at y 162 on the first line
        ' and y 202 on the second.
        cc = 40
        ' From here on yy is the caller's y plus 12, and offsets are relative to it. Plain text
        ' sits at yy. Raised numerals and fraction numerators sit at yy - 12, the caller's own y,
        ' and denominators at yy + 11.
        yy = 12 + yy
        ' itikyori and mji2 are locals that start at 0, so a call never inherits pen position or
        ' unit count from an earlier call. The wrap limits are measured from xx wherever the call
        ' begins.
        itikyori = 0
        mji2 = 0
        ' The pass count is fixed from st's length on entry, and each pass removes one character
        ' at the bottom of the loop. The marker branches below use up a whole bracketed run in a
        ' single pass, so they append spaces to st to keep enough characters for the passes still
        ' to come. Without that padding st would run empty and Remove(0, 1) would throw. Example
        ' with "$ab$c" (5 passes): pass 1 draws "ab" and leaves "c" followed by seven spaces, so
        ' passes 2 to 5 still have something to remove. An empty st draws nothing, and a Nothing
        ' st throws as soon as its Length is read.
        For i As Integer = 1 To st.Length
            ' "Þ" and "Ý" only set and clear rootflag. They draw nothing, add no width and count
            ' no unit.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                ' The flag is read only in the denominator loops of '#' runs, so setting it here
                ' affects the next fraction drawn in this call.
                rootflag = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    rootflag = False
                ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                    ' Letters are drawn in fonttype3 at yy - 4, 4 px higher than plain text, at
                    ' the pen's exact x with no 3 px inset.
                    g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + itikyori, yy - 6 + 2)
                    ' Example: 'mx' advances 22 + 15 = 37 px and adds 2 units, where two plain
                    ' half-width characters would take 28 px.
                    If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                        itikyori = itikyori + 22
                    Else : itikyori = itikyori + 15
                    End If
                    mji2 = mji2 + 1
                Else
                    ' "$text$" draws the enclosed text in one call with the italic fnti. It
                    ' advances 32 px per character but counts only one unit each, so long runs
                    ' tend to wrap by pixel width first. The run uses length + 2 characters in one
                    ' pass, and the two pads add length + 5 spaces, which covers the shortfall.
                    ' Example: "$ab$" uses 4 characters and adds 7 spaces.
                    If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                        ' Trace with '$ab$c': dropping the '$' and adding three spaces gives
                        ' 'ab$c' followed by three spaces, 7 characters in all.
                        st = st.Remove(0, 1) + "   "
                        ' In the trace ruby1 is 2. If there is no closing '$', IndexOf returns -1
                        ' and Left throws on the negative length.
                        ruby1 = st.IndexOf("$")
                        gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                        gruby2 = ""
                        ' The pad is two characters longer than the run: 4 spaces for 'ab'.
                        For ii As Integer = 1 To gruby1.Length + 2
                            gruby2 = gruby2 + " "
                        Next
                        ' Only the run is removed, so the closing '$' is left at the front for the
                        ' removal at the bottom of the loop. In the trace st becomes '$c' plus
                        ' seven spaces, and then 'c' plus seven spaces.
                        st = st.Remove(0, ruby1) + gruby2
                        ' The run is drawn as a single string 3 px right of the pen. Where its
                        ' glyphs fall is decided by DrawString's own spacing, not by the 32 px per
                        ' character added to the pen.
                        g.DrawString(gruby1, fnti, Brushes.Black, xx + itikyori + 3, yy)
                        itikyori = itikyori + gruby1.Length * 32
                        ' Each character of the run counts one unit, even a full-width one,
                        ' whereas a full-width plain character counts two.
                        mji2 = mji2 + gruby1.Length
                    Else
                        ' "Ò" and "Ó" draw a small 2 or 3 raised by 12 px. "~" and "¡" draw a
                        ' small 3 or 4 on the text line, and "^" further down draws a small 2 on
                        ' the line. Each takes 12 px and one unit.
                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                            ' yy - 12 puts the raised numeral at the caller's own y, 12 px above
                            ' plain text and 3 px right of the pen.
                            g.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                            itikyori = itikyori + 12
                            mji2 = mji2 + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                                itikyori = itikyori + 12
                                mji2 = mji2 + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                    ' '~' draws its '3' at yy, the same y as plain text, in the
                                    ' smaller fonttype2. That is 12 px lower than the '3' that 'Ó'
                                    ' draws.
                                    g.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                    itikyori = itikyori + 12
                                    mji2 = mji2 + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                        ' '¡' is the only marker that produces a '4'. Like '~', it
                                        ' is not raised.
                                        g.DrawString("4", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                        itikyori = itikyori + 12
                                        mji2 = mji2 + 1
                                    Else
                                        ' Brackets are drawn into the 50x100 scratch bitmap and
                                        ' stretched to 50x200, which doubles their height so they
                                        ' can span a fraction. The stretched image is opaque
                                        ' white, so it blanks anything already drawn in the 50x200
                                        ' box at this spot, including rows below that were drawn
                                        ' earlier; text drawn afterwards still shows. The call
                                        ' order in Form72_Load therefore matters. The -7 and -4 x
                                        ' offsets move the glyph left inside the scratch image,
                                        ' and the pen then moves only 11 or 12 px.
                                        If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                            ' The scratch image is cleared to white before each
                                            ' bracket, so no earlier bracket's pixels carry into
                                            ' this one.
                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                            ' The box starts 5 px right of the pen and at yy - 12,
                                            ' the caller's y. It covers y from yy - 12 to yy +
                                            ' 188, which takes in the numerator row, the
                                            ' denominator row and part of the lines below.
                                            g.DrawImage(img1, xx + itikyori + 5, yy - 12, 50, 200)
                                            ' Example: '(' at pen offset 100 blanks x offsets 105
                                            ' to 155 but moves the pen only to 111, so the
                                            ' characters after it are drawn on top of the white
                                            ' box.
                                            itikyori = itikyori + 11
                                            mji2 = mji2 + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                ' The closing bracket's box starts 3 px right of the
                                                ' pen, 2 px less than the opening bracket's, and its
                                                ' glyph is shifted only 4 px left inside the scratch
                                                ' image.
                                                g.DrawImage(img1, xx + itikyori + 3, yy - 12, 50, 200)
                                                ' 14 - 5 + 3 is 12 px, one more than an opening
                                                ' bracket.
                                                itikyori = itikyori + 14 - 5 + 3
                                                mji2 = mji2 + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    ' 'Ú' and 'Ù' use the same geometry as '(' and ')',
                                                    ' with braces in place of parentheses, so a brace
                                                    ' pair spans the same two rows.
                                                    g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                    g.DrawImage(img1, xx + itikyori + 5, yy - 12, 50, 200)
                                                    itikyori = itikyori + 11
                                                    mji2 = mji2 + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                        g.DrawImage(img1, xx + itikyori + 3, yy - 12, 50, 200)
                                                        itikyori = itikyori + 14 - 5 + 3
                                                        mji2 = mji2 + 1
                                                    Else
                                                        ' "&radicand&" draws "√" in fnt, not in the bold or
                                                        ' regular set, advances 19 px and counts one unit.
                                                        ' It then lays out the radicand one character at a
                                                        ' time: lower-case letters at 18 px, "^" as a small
                                                        ' 2 at 10 px, and the remaining characters at 15 or
                                                        ' 23 px. Each character counts one unit.
                                                        If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                            ' As with '$', the opening '&' is dropped, three
                                                            ' spaces are added, and the closing '&' is left at
                                                            ' the front for the loop's own removal. A missing
                                                            ' closing '&' makes IndexOf return -1 and Left
                                                            ' throw.
                                                            st = st.Remove(0, 1) + "   "
                                                            ruby1 = st.IndexOf("&")
                                                            gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                            gruby2 = ""
                                                            For ii As Integer = 1 To gruby1.Length + 2
                                                                gruby2 = gruby2 + " "
                                                            Next
                                                            st = st.Remove(0, ruby1) + gruby2
                                                            ' The root sign sits 3 px right of the pen at yy,
                                                            ' level with plain text.
                                                            g.DrawString("√", fnt, Brushes.Black, xx + itikyori + 3, yy)
                                                            itikyori = itikyori + 19
                                                            mji2 = mji2 + 1
                                                            ' horuby starts as a copy of the radicand. The inner
                                                            ' loop runs once per radicand character and trims
                                                            ' horuby by one character at the end of each pass,
                                                            ' so Left(horuby, 1) is always the current
                                                            ' character.
                                                            horuby = gruby1
                                                            ' Example '&x^&': 19 px for the root, 18 for 'x' and
                                                            ' 10 for the small '2' move the pen 47 px. The
                                                            ' overbar then runs from 47 - 32 + 10 = 25 to 52 px.
                                                            For i2 As Integer = 1 To gruby1.Length
                                                                If Microsoft.VisualBasic.Left(horuby, 1) >= "a" And Microsoft.VisualBasic.Left(horuby, i) < "{" Then
                                                                    ' Radicand letters are drawn at yy - 3, 1 px lower
                                                                    ' than letters outside a root.
                                                                    g.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fonttype3, Brushes.Black, xx + itikyori, yy - 6 + 3)
                                                                    If Microsoft.VisualBasic.Left(horuby, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                        itikyori = itikyori + 18
                                                                    Else : itikyori = itikyori + 18
                                                                    End If
                                                                    mji2 = mji2 + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(horuby, 1) = "^" Then
                                                                        ' Inside a radicand, '^' gives a '2' in fntt at yy
                                                                        ' with no 3 px inset. It takes 10 px, against 12 px
                                                                        ' outside a root.
                                                                        g.DrawString("2", fntt, Brushes.Black, xx + itikyori, yy)
                                                                        itikyori = itikyori + 10
                                                                        mji2 = mji2 + 1
                                                                    Else
                                                                        ' Under binary string comparison, this range runs
                                                                        ' from the apostrophe to "9": the digits plus ( ) *
                                                                        ' + , - . / all take 15 px. Any other character
                                                                        ' takes 23 px.
                                                                        If Microsoft.VisualBasic.Left(horuby, 1) >= "'" And Microsoft.VisualBasic.Left(horuby, 1) < ":" Then
                                                                            ' Radicand digits and the other non-letters are
                                                                            ' drawn at yy + 1, 1 px below plain text. That is
                                                                            ' also the y of the overbar drawn after the loop.
                                                                            g.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fonttype1, Brushes.Black, xx + itikyori, yy - 6 + 7)
                                                                            itikyori = itikyori + 15
                                                                            mji2 = mji2 + 1
                                                                        Else
                                                                            g.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fonttype1, Brushes.Black, xx + itikyori, yy - 6 + 7)
                                                                            itikyori = itikyori + 23
                                                                            mji2 = mji2 + 1
                                                                        End If

                                                                    End If
                                                                End If
                                                                horuby = horuby.Remove(0, 1)
                                                            Next

                                                            ' The overbar ends 5 px past the pen and starts
                                                            ' gruby1.Length * 16 - 10 px back from it. For
                                                            ' "&23&": the root takes 19 px and each digit 15 px,
                                                            ' so the pen moves 49 px and the bar runs from 27 to
                                                            ' 54 px at yy + 1.
                                                            g.DrawLine(pen1b, xx + itikyori - gruby1.Length * 16 + 10, yy + 1, xx + itikyori + 5, yy + 1)
                                                        Else
                                                            ' "@text@" draws the enclosed text as one string in
                                                            ' fonttype1, at 16 px and one unit per character.
                                                            If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                                ' Apart from the font and the 16 px step, the '@'
                                                                ' run is consumed and padded exactly like '$', and a
                                                                ' missing closing '@' throws the same way.
                                                                st = st.Remove(0, 1) + "   "
                                                                ruby1 = st.IndexOf("@")
                                                                gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                gruby2 = ""
                                                                For ii As Integer = 1 To gruby1.Length + 2
                                                                    gruby2 = gruby2 + " "
                                                                Next
                                                                st = st.Remove(0, ruby1) + gruby2
                                                                g.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori + 3, yy)
                                                                ' Example: '@AB@' advances 32 px and counts 2 units,
                                                                ' whatever widths its glyphs actually have.
                                                                itikyori = itikyori + gruby1.Length * 16
                                                                mji2 = mji2 + gruby1.Length
                                                            Else
                                                                ' "¢text¢" draws like "@" and adds an arc over the
                                                                ' text. GDI+ measures angles clockwise from the x
                                                                ' axis, so starting at 185° and sweeping 170° traces
                                                                ' the upper half of the ellipse. Two characters get
                                                                ' a 24 px wide arc; any other length gets 36 px.
                                                                If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                    ' The '¢' run is consumed and padded like '$'. The
                                                                    ' arc is drawn after the text, on top of it, in a 10
                                                                    ' px tall box whose top is 2 px above yy.
                                                                    st = st.Remove(0, 1) + "   "
                                                                    ruby1 = st.IndexOf("¢")
                                                                    gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                    gruby2 = ""
                                                                    For ii As Integer = 1 To gruby1.Length + 2
                                                                        gruby2 = gruby2 + " "
                                                                    Next
                                                                    st = st.Remove(0, ruby1) + gruby2
                                                                    g.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori + 3, yy)
                                                                    ' Example: '¢AB¢' draws a 24 px arc from pen + 8 to
                                                                    ' pen + 32 and advances 32 px. '¢ABC¢' draws a 36 px
                                                                    ' arc from pen + 8 to pen + 44 and advances 48 px.
                                                                    If gruby1.Length = 2 Then
                                                                        g.DrawArc(pen1b, xx + itikyori + 8, yy - 2, 24, 10, 185, 170)
                                                                    Else
                                                                        g.DrawArc(pen1b, xx + itikyori + 8, yy - 2, 36, 10, 185, 170)
                                                                    End If
                                                                    itikyori = itikyori + gruby1.Length * 16
                                                                    mji2 = mji2 + gruby1.Length
                                                                Else
                                                                    ' "Æ" is drawn as "+" with "-" 10 px below it, 17 px
                                                                    ' wide.
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                        g.DrawString("+", fonttype1, Brushes.Black, xx + itikyori + 3, yy - 2)
                                                                        g.DrawString("-", fonttype1, Brushes.Black, xx + itikyori + 3, yy + 8)
                                                                        ' Example: 'Æ' at pen offset 100 draws '+' at x 103,
                                                                        ' y yy - 2 and '-' at x 103, y yy + 8, then moves
                                                                        ' the pen to 117.
                                                                        itikyori = itikyori + 17
                                                                        mji2 = mji2 + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                            g.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                                                            itikyori = itikyori + 12
                                                                            mji2 = mji2 + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                                                                                itikyori = itikyori + 12
                                                                                mji2 = mji2 + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                    g.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                                                                                    itikyori = itikyori + 12
                                                                                    mji2 = mji2 + 1
                                                                                Else
                                                                                    ' Fraction run "#numerator/denominator#". The
                                                                                    ' numerator ends at the first "/" and the
                                                                                    ' denominator at the next "#". That "#" is left at
                                                                                    ' the front of st for the removal at the end of the
                                                                                    ' pass. Both marks must be present: IndexOf returns
                                                                                    ' -1 for a missing one, and Left then throws on the
                                                                                    ' negative length. The fixed-length space pads keep
                                                                                    ' the fixed pass count supplied after the whole run
                                                                                    ' has been consumed in one pass. Example: "#1/12#"
                                                                                    ' gives gruby1 = "1" and gruby2 = "12".
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                        ' Trace with '#1/12#' at the front of st: dropping
                                                                                        ' the '#' and adding two spaces leaves '1/12#'
                                                                                        ' followed by the spaces.
                                                                                        st = st.Remove(0, 1) + "  "
                                                                                        ' In the trace ruby1 is 1. The first '/' ends the
                                                                                        ' numerator, so a numerator can never contain '/',
                                                                                        ' while any later '/' stays in the denominator.
                                                                                        ruby1 = st.IndexOf("/")
                                                                                        gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                        ' Removing the numerator and its '/' leaves '12#' at
                                                                                        ' the front, followed by padding.
                                                                                        st = st.Remove(0, ruby1 + 1) + "                   　  "
                                                                                        ' The search runs over all of the remaining st. If
                                                                                        ' this fraction has no closing mark, the denominator
                                                                                        ' runs on to the first '#' found later, which may be
                                                                                        ' one that opens another fraction.
                                                                                        ruby1 = st.IndexOf("#")
                                                                                        gruby2 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                        ' The closing '#' is now first in st, so the removal
                                                                                        ' at the bottom of the loop consumes it, as with the
                                                                                        ' other runs.
                                                                                        st = st.Remove(0, ruby1) + "                    　 "
                                                                                        ' Every fraction form, including the two shortcuts
                                                                                        ' below, starts with this 2 px gap.
                                                                                        itikyori = itikyori + 2
                                                                                        ' Example: '#0/5#' draws only '0', advances 2 + 15 =
                                                                                        ' 17 px and counts one unit. The denominator is read
                                                                                        ' but not drawn.
                                                                                        If gruby1 = "0" Then
                                                                                            g.DrawString("0", fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                            itikyori = itikyori + 15
                                                                                            mji2 = mji2 + 1
                                                                                        Else
                                                                                            ' Example: '#7/1#' draws '7' as a whole number, 2 +
                                                                                            ' 15 = 17 px and one unit. The numerator goes to
                                                                                            ' DrawString unchanged, so markers inside it are not
                                                                                            ' interpreted here.
                                                                                            If gruby2 = "1" Then
                                                                                                g.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                                ' Example: '#12/1#' advances 2 + 30 = 32 px and
                                                                                                ' counts 2 units.
                                                                                                itikyori = itikyori + gruby1.Length * 15
                                                                                                mji2 = mji2 + gruby1.ToString.Length
                                                                                            Else
                                                                                                ' The denominator is longer than the numerator.
                                                                                                ' Every numerator character is drawn hokan = 7 px
                                                                                                ' per extra denominator character to the right,
                                                                                                ' which centres it over the bar. The numerator sits
                                                                                                ' 12 px above the line's text position and the
                                                                                                ' denominator 11 px below it. For "#1/12#": hokan =
                                                                                                ' 7, mji = 2 * 13 + 5 = 31, the bar runs from xx +
                                                                                                ' itikyori + 5 to xx + itikyori + 44, the pen
                                                                                                ' advances 43 px and mji2 grows by 3.
                                                                                                If gruby1.ToString.Length < gruby2.ToString.Length Then
                                                                                                    hokan = (gruby2.ToString.Length - gruby1.ToString.Length) * 7
                                                                                                    'ここ要注意
                                                                                                    hokan1 = xx + itikyori + 5
                                                                                                    ' These resets run for every fraction, so a root
                                                                                                    ' seen in an earlier fraction of the same call
                                                                                                    ' cannot flag, lengthen or shift this one.
                                                                                                    ruby1 = 0
                                                                                                    ruby2 = 0
                                                                                                    hokan2 = 0
                                                                                                    hokan3 = 0
                                                                                                    ruby2 = 0
                                                                                                    ' The numerator is drawn character by character from
                                                                                                    ' hokan1. "√" takes 17 px, "Æ" (again "+" over "-")
                                                                                                    ' 14 px, and "^" and "~" are drawn as small raised 2
                                                                                                    ' and 3 at 10 px each; everything else takes 14 px.
                                                                                                    ' Once a "√" is seen, ruby1 becomes 6 as a flag and
                                                                                                    ' ruby2 marks where the root's overbar starts.
                                                                                                    For ii As Integer = 0 To gruby1.Length - 1
                                                                                                        ' Each numerator character is tested in turn. hokan
                                                                                                        ' is added to every x, so the whole numerator shifts
                                                                                                        ' right as one block.
                                                                                                        If gruby1.Substring(ii, 1) = "√" Then

                                                                                                            ' The '√' sits on the numerator row at yy - 12 and
                                                                                                            ' is shifted by hokan like every other numerator
                                                                                                            ' glyph.
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, hokan1 + hokan, yy - 12)
                                                                                                            ruby2 = hokan1 + 15 + 5
                                                                                                            ' The root takes 17 px, 3 more than an ordinary
                                                                                                            ' numerator character.
                                                                                                            hokan1 = hokan1 + 15 + 2
                                                                                                            ruby1 = 6
                                                                                                            hokan3 = 2
                                                                                                            ' dd is the x just past the root. Adding hokan to it
                                                                                                            ' gives where the overbar starts.
                                                                                                            dd = hokan1
                                                                                                            ' rootsu counts the characters from the first "√" to
                                                                                                            ' the end of the numerator. The overbar drawn after
                                                                                                            ' this loop starts at dd, just past the root sign,
                                                                                                            ' and is 15 * rootsu - 7 px long. Example: numerator
                                                                                                            ' "1+√3" gives rootsu = 2 and a 23 px bar.
                                                                                                            rootsu = gruby1.Length - gruby1.IndexOf("√")
                                                                                                        Else
                                                                                                            If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                                ' In a numerator, 'Æ' puts '+' 2 px above and '-' 8
                                                                                                                ' px below the numerator row, the same pattern as
                                                                                                                ' outside a fraction, and takes 14 px.
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, hokan1 + hokan, yy - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, hokan1 + hokan, yy - 4)
                                                                                                                hokan1 = hokan1 + 14
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                    ' '^' and '~' in a numerator draw their small
                                                                                                                    ' numeral 4 px right of hokan1 on the numerator row
                                                                                                                    ' and take 10 px.
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, hokan1 + hokan + 4, yy - 12)
                                                                                                                    hokan1 = hokan1 + 10
                                                                                                                Else
                                                                                                                    If gruby1.Substring(ii, 1) = "~" Then
                                                                                                                        g.DrawString("3", fonttype2, Brushes.Black, hokan1 + hokan + 4, yy - 12)
                                                                                                                        hokan1 = hokan1 + 10
                                                                                                                    Else
                                                                                                                        If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                            ' Numerator letters are drawn at yy - 15, 3 px above
                                                                                                                            ' the other numerator characters.
                                                                                                                            g.DrawString(gruby1.Substring(ii, 1), fonttype3, Brushes.Black, hokan1 + hokan, yy - 12 - 5 + 2)
                                                                                                                        Else
                                                                                                                            g.DrawString(gruby1.Substring(ii, 1), fonttype1, Brushes.Black, hokan1 + hokan, yy - 12)
                                                                                                                        End If
                                                                                                                        hokan1 = hokan1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If


                                                                                                        ' hokan1 has already moved past the current
                                                                                                        ' character, so hokan1 + 5 - 14 points back near the
                                                                                                        ' start of this "+" or "-". That position becomes
                                                                                                        ' the end of the root's overbar, so the bar covers
                                                                                                        ' the radicand and not what follows the sign. A
                                                                                                        ' later sign overwrites an earlier one.
                                                                                                        If ruby1 = 6 Then
                                                                                                            If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                                hokan2 = hokan1 + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next
                                                                                                    ' This overbar is drawn whenever the numerator
                                                                                                    ' holds a "√", even as its first character.
                                                                                                    If gruby1.IndexOf("√") >= 0 Then
                                                                                                        g.DrawLine(pen1b, dd + hokan, yy - 11, dd + hokan + 15 * rootsu - 7, yy - 11)
                                                                                                    End If
                                                                                                    ' Denominator characters step a fixed 15 px apart
                                                                                                    ' from xx + itikyori + 5, whatever their width.
                                                                                                    For ii As Integer = 0 To gruby2.Length - 1
                                                                                                        ' In this branch denominator characters start at the
                                                                                                        ' pen plus 5 with no hokan, because here the
                                                                                                        ' denominator is the longer part and the numerator
                                                                                                        ' is the one centred.
                                                                                                        If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                            g.DrawString(gruby2.Substring(ii, 1), fonttype3, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            If gruby2.Substring(ii, 1) = "^" Then
                                                                                                                ' '^' and '~' in a denominator draw 5 px further
                                                                                                                ' right and at yy + 13, 2 px below plain denominator
                                                                                                                ' characters.
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 5 + 5 + 15 * ii, 23 + yy - 12 + 2)
                                                                                                            Else
                                                                                                                If gruby2.Substring(ii, 1) = "~" Then
                                                                                                                    g.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 5 + 5 + 15 * ii, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    ' "ß" and "á" draw a root sign in the denominator,
                                                                                                                    ' with a 10 px or a 25 px overbar. Both set
                                                                                                                    ' rootflag, which draws the remaining plain
                                                                                                                    ' denominator characters 4 px lower so they sit
                                                                                                                    ' under that bar. The flag stays set for the rest of
                                                                                                                    ' this call, including later fractions, until a "Ý"
                                                                                                                    ' clears it.
                                                                                                                    If gruby2.Substring(ii, 1) = "ß" Then

                                                                                                                        ' The denominator root sits at yy + 15. That is 4 px
                                                                                                                        ' below the plain denominator row, the same drop
                                                                                                                        ' that rootflag then applies to the characters after
                                                                                                                        ' it.
                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 8)
                                                                                                                        rootflag = True
                                                                                                                        ' The overbar runs at yy + 16. For 'ß' at ii = 0 it
                                                                                                                        ' spans pen + 30 to pen + 40, starting one 15 px
                                                                                                                        ' step after the root.
                                                                                                                        g.DrawLine(pen1b, xx + itikyori + 15 + 15 * (ii + 1), 25 + yy - 9, xx + itikyori + 15 + 15 * (ii + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If gruby2.Substring(ii, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 8)
                                                                                                                            rootflag = True
                                                                                                                            ' 'á' differs only in bar length: at ii = 0 its bar
                                                                                                                            ' spans pen + 30 to pen + 55.
                                                                                                                            g.DrawLine(pen1b, xx + itikyori + 15 + 15 * (ii + 1), 25 + yy - 9, xx + itikyori + 15 + 15 * (ii + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If rootflag = False Then
                                                                                                                                ' Plain denominator characters sit at yy + 11 while
                                                                                                                                ' rootflag is False, and at yy + 15 once it is set.
                                                                                                                                g.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next
                                                                                                    ' The bar is 13 px per denominator character + 5.
                                                                                                    ' Its right end and the pen advance add another 8
                                                                                                    ' and 7 px beyond mji.
                                                                                                    mji = gruby2.ToString.Length * 13 + 5
                                                                                                    ' The bar lies at yy + 13, between the numerator row
                                                                                                    ' at yy - 12 and the denominator row at yy + 11.
                                                                                                    g.DrawLine(pen1b, xx + itikyori + 5, 25 + yy - 12, xx + itikyori + mji + 13, 25 + yy - 12)
                                                                                                    ' Example '#1/12#': with the 2 px gap, the pen moves
                                                                                                    ' 45 px in all.
                                                                                                    itikyori = itikyori + mji + 7 + 5
                                                                                                    mji2 = mji2 + gruby2.ToString.Length + 1
                                                                                                Else
                                                                                                    ' The numerator is at least as long as the
                                                                                                    ' denominator. Now the denominator moves right by
                                                                                                    ' hokan = 7 px per extra numerator character, plus
                                                                                                    ' hokan3 (2 px) when the numerator holds a root. The
                                                                                                    ' bar is mji = 14 px per numerator character + 5,
                                                                                                    ' and it is lengthened by ruby1 (6 px) when a root
                                                                                                    ' was seen. For "#12/5#": hokan = 7, mji = 33, the
                                                                                                    ' bar runs from +5 to +40, the pen advances 40 px
                                                                                                    ' and mji2 grows by 3.
                                                                                                    hokan = (gruby1.ToString.Length - gruby2.ToString.Length) * 7
                                                                                                    'ここ要注意
                                                                                                    hokan1 = xx + itikyori + 5
                                                                                                    ruby1 = 0
                                                                                                    ruby2 = 0
                                                                                                    hokan2 = 0
                                                                                                    hokan3 = 0
                                                                                                    ruby2 = 0
                                                                                                    For ii As Integer = 0 To gruby1.Length - 1
                                                                                                        If gruby1.Substring(ii, 1) = "√" Then
                                                                                                            ' In this branch the numerator starts at hokan1 with
                                                                                                            ' no shift, because hokan is applied to the
                                                                                                            ' denominator instead.
                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, hokan1, yy - 12)
                                                                                                            ruby2 = hokan1 + 15 + 5
                                                                                                            hokan1 = hokan1 + 15 + 2
                                                                                                            ruby1 = 6
                                                                                                            hokan3 = 2
                                                                                                        Else
                                                                                                            If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                                ' Same '+' over '-' pattern as in the other branch,
                                                                                                                ' but without the hokan shift.
                                                                                                                g.DrawString("+", fonttype1, Brushes.Black, hokan1, yy - 14)
                                                                                                                g.DrawString("-", fonttype1, Brushes.Black, hokan1, yy - 4)
                                                                                                                hokan1 = hokan1 + 14
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                    g.DrawString("2", fonttype2, Brushes.Black, hokan1 + 4, yy - 12)
                                                                                                                    hokan1 = hokan1 + 10
                                                                                                                Else
                                                                                                                    If gruby1.Substring(ii, 1) = "~" Then
                                                                                                                        g.DrawString("3", fonttype2, Brushes.Black, hokan1 + 4, yy - 12)
                                                                                                                        hokan1 = hokan1 + 10
                                                                                                                    Else
                                                                                                                        If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                            ' Numerator letters here sit at yy - 17, 2 px higher
                                                                                                                            ' than in the longer-denominator branch, which uses
                                                                                                                            ' yy - 15.
                                                                                                                            g.DrawString(gruby1.Substring(ii, 1), fonttype3, Brushes.Black, hokan1, yy - 12 - 5)
                                                                                                                        Else
                                                                                                                            g.DrawString(gruby1.Substring(ii, 1), fonttype1, Brushes.Black, hokan1, yy - 12)
                                                                                                                        End If
                                                                                                                        hokan1 = hokan1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If


                                                                                                        ' Trace for numerator '√a+b' with hokan1 starting at
                                                                                                        ' 100. '√' sets ruby2 to 120 and hokan1 to 117, and
                                                                                                        ' 'a' moves hokan1 to 131. '+' moves it to 145 and
                                                                                                        ' sets hokan2 to 136, and 'b' ends it at 159.
                                                                                                        If ruby1 = 6 Then
                                                                                                            If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                                hokan2 = hokan1 + 5 - 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next
                                                                                                    ' With a "+" or "-" after the root, the overbar runs
                                                                                                    ' from ruby2 to that sign (hokan2). With no sign,
                                                                                                    ' hokan2 stays 0 and the bar runs to the end of the
                                                                                                    ' numerator plus 5 px. Example: for "√a+b" the bar
                                                                                                    ' covers only the "a".
                                                                                                    If ruby1 = 6 Then
                                                                                                        hokan1 = hokan1 + 5
                                                                                                        ' In the trace, hokan1 becomes 164, which is greater
                                                                                                        ' than 136, and 136 > 0, so the bar runs from 120 to
                                                                                                        ' 136, over the 'a' only. Without a sign it would
                                                                                                        ' run to 164.
                                                                                                        If hokan1 > hokan2 And hokan2 > 0 Then
                                                                                                            g.DrawLine(pen1b, ruby2, yy - 11, hokan2, yy - 11)
                                                                                                        Else
                                                                                                            g.DrawLine(pen1b, ruby2, yy - 11, hokan1, yy - 11)
                                                                                                        End If
                                                                                                    End If
                                                                                                    For ii As Integer = 0 To gruby2.Length - 1
                                                                                                        If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                            ' Each denominator character is moved right by hokan
                                                                                                            ' + hokan3. Example '#12/5#': hokan is 7 and hokan3
                                                                                                            ' is 0, so the '5' sits at pen + 12.
                                                                                                            g.DrawString(gruby2.Substring(ii, 1), fonttype3, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12 - 5 + 2)
                                                                                                        Else
                                                                                                            If gruby2.Substring(ii, 1) = "^" Then
                                                                                                                g.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 5 + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12 + 2)
                                                                                                            Else
                                                                                                                If gruby2.Substring(ii, 1) = "~" Then
                                                                                                                    g.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 5 + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12 + 2)
                                                                                                                Else
                                                                                                                    If gruby2.Substring(ii, 1) = "ß" Then

                                                                                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 8)
                                                                                                                        rootflag = True
                                                                                                                        ' The bar positions match the other branch, plus
                                                                                                                        ' hokan + hokan3.
                                                                                                                        g.DrawLine(pen1b, xx + itikyori + 15 + hokan + hokan3 + 15 * (ii + 1), 25 + yy - 9, xx + itikyori + 15 + hokan + hokan3 + 15 * (ii + 1) + 10, 25 + yy - 9)
                                                                                                                    Else
                                                                                                                        If gruby2.Substring(ii, 1) = "á" Then
                                                                                                                            g.DrawString("√", fonttype1, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 8)
                                                                                                                            rootflag = True
                                                                                                                            g.DrawLine(pen1b, xx + itikyori + 15 + hokan + hokan3 + 15 * (ii + 1), 25 + yy - 9, xx + itikyori + 15 + hokan + hokan3 + 15 * (ii + 1) + 25, 25 + yy - 9)
                                                                                                                        Else
                                                                                                                            If rootflag = False Then
                                                                                                                                g.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12)
                                                                                                                            Else
                                                                                                                                g.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 8)
                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        End If
                                                                                                    Next
                                                                                                    mji = gruby1.ToString.Length * 14 + 5
                                                                                                    ' The bar's right end includes ruby1, so a numerator
                                                                                                    ' root lengthens it by 6 px. Example '#√3/2#': mji
                                                                                                    ' is 33 and the bar runs from pen + 5 to pen + 46,
                                                                                                    ' with the '2' at pen + 14.
                                                                                                    g.DrawLine(pen1b, xx + itikyori + 5, 25 + yy - 12, xx + itikyori + mji + 7 + ruby1, 25 + yy - 12)
                                                                                                    ' The + 5 and - 5 cancel out, so the pen moves mji +
                                                                                                    ' 7 + ruby1. That is the bar's right end minus the 5
                                                                                                    ' px start offset.
                                                                                                    itikyori = itikyori + mji + 7 + 5 + ruby1 - 5
                                                                                                    mji2 = mji2 + gruby1.ToString.Length + 1
                                                                                                End If
                                                                                            End If
                                                                                        End If
                                                                                    Else
                                                                                        ' Anything not matched above, including '=', digits,
                                                                                        ' spaces and full-width text, is drawn here at the
                                                                                        ' pen in fonttype1 at yy.
                                                                                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                        ' LenB counts Shift_JIS bytes. A character whose
                                                                                        ' byte count equals its length is treated as
                                                                                        ' half-width: 14 px and one unit. Two-byte
                                                                                        ' characters take 28 px and two units. The exception
                                                                                        ' is "°", which counts two units but moves the pen
                                                                                        ' only 12 px.
                                                                                        If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                            ' With su 30, half-width text reaches the pixel
                                                                                            ' limit first: 58 characters take 812 px, two
                                                                                            ' characters short of the 60 units.
                                                                                            itikyori = itikyori + 14
                                                                                            ' mji2 counts a half-width character as one of the 2
                                                                                            ' * su units allowed per line.
                                                                                            mji2 = mji2 + 1
                                                                                        Else
                                                                                            ' "°" counts two units, like other two-byte
                                                                                            ' characters, but only 12 px.
                                                                                            If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                itikyori = itikyori + 12
                                                                                            Else
                                                                                                itikyori = itikyori + 28
                                                                                            End If

                                                                                            ' With su 30, full-width characters at 28 px and 2
                                                                                            ' units each reach 812 px after 29 characters, so
                                                                                            ' the pixel limit wraps the line before the 60-unit
                                                                                            ' limit would at 30.
                                                                                            mji2 = mji2 + 2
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
            ' Line wrap rule: break once mji2 reaches 2 * su half-width units, or once the pen has
            ' moved more than 27 * su pixels from xx. With su = 30 that is 60 units or 810 px.
            ' With su = 35 it is 70 units or 945 px, and with su = 15 it is 30 units or 405 px. A
            ' break moves down cc (40 px) and returns the pen to xx. mji2 starts again from 0 on
            ' the new line.
            If mji2 >= su * 2 Or itikyori > 27 * su Then
                ' Mid is 1-based, so Mid(st, 2, 1) is the character after the one just handled. If
                ' it is one of these four marks, it is drawn at the end of the current line rather
                ' than opening the next one. Appending a space and removing one character here,
                ' together with the removal at the bottom of the loop, consumes both characters in
                ' one pass. The length of st still drops by exactly one, as the fixed pass count
                ' expects.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    ' The punctuation is drawn at the current pen, which is already at or past the
                    ' limit, so it hangs beyond the wrap point instead of starting the next line.
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + itikyori, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                ' The limits are tested only between passes, so one run can overshoot them. With
                ' su 30, a pen at 800 followed by '$abc$' reaches 896 before the check sees it.
                daia = itikyori
                mji2 = 0
                ' Only the unit count and the pen are reset. rootflag carries over to the next
                ' line.
                yy = yy + cc
                itikyori = 0
            End If
            ' This removal runs on every pass, after a wrap too, and is what lets the fixed pass
            ' count walk st one character at a time.
            st = st.Remove(0, 1)
        Next
        ' The scratch bitmap and its Graphics belong to this call and are released here.
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Counterpart of gyou2 with the same markup, advances and wrap rule; most branches draw
    ''' through g3 onto img3 (300x600). It has no "Þ" and "Ý" markers, so plain denominator
    ''' characters are never lowered. Lower-case letters are recognised as "a" to "z". Radicand
    ''' letters use fntcc, and the other radicand characters use fnt.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        ' The locals mirror gyou2's, without rootflag.
        Dim dd As Integer
        Dim rootsu As Integer
        Dim daia As Integer
        Dim cc As Integer
        Dim mji As Integer
        Dim mji2 As Integer
        Dim itikyori As Integer
        Dim hokan As Integer
        Dim hokan1 As Integer
        Dim hokan2 As Integer
        Dim hokan3 As Integer
        Dim ruby1 As Integer
        Dim ruby2 As Integer
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim gruby1 As String
        Dim gruby2 As String
        Dim horuby As String
        ' Same 40 px pitch and 12 px shift of yy as gyou2, so y offsets match between the two.
        cc = 40
        yy = 12 + yy
        itikyori = 0
        mji2 = 0
        ' Same fixed pass count and padding rule as gyou2.
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + itikyori, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    itikyori = itikyori + 22
                Else
                    itikyori = itikyori + 15
                End If
                mji2 = mji2 + 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    ' The '$' run is consumed and padded exactly as in gyou2.
                    st = st.Remove(0, 1) + "   "
                    ruby1 = st.IndexOf("$")
                    gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                    gruby2 = ""
                    For ii As Integer = 1 To gruby1.Length + 2
                        gruby2 = gruby2 + " "
                    Next
                    st = st.Remove(0, ruby1) + gruby2
                    g3.DrawString(gruby1, fnti, Brushes.Black, xx + itikyori + 3, yy)
                    itikyori = itikyori + gruby1.Length * 32
                    mji2 = mji2 + gruby1.Length
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                        g3.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                        itikyori = itikyori + 12
                        mji2 = mji2 + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g3.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                            itikyori = itikyori + 12
                            mji2 = mji2 + 1
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                g3.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                itikyori = itikyori + 12
                                mji2 = mji2 + 1
                            Else

                                If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                    g3.DrawString("4", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                    itikyori = itikyori + 12
                                    mji2 = mji2 + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                        ' Brackets use the same 50x200 opaque white box as gyou2,
                                        ' here blanking part of img3.
                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                        g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                        g3.DrawImage(img1, xx + itikyori + 5, yy - 12, 50, 200)
                                        itikyori = itikyori + 11
                                        mji2 = mji2 + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                            g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                            g3.DrawImage(img1, xx + itikyori + 3, yy - 12, 50, 200)
                                            itikyori = itikyori + 14 - 5 + 3
                                            mji2 = mji2 + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                g3.DrawImage(img1, xx + itikyori + 5, yy - 12, 50, 200)
                                                itikyori = itikyori + 11
                                                mji2 = mji2 + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                    g3.DrawImage(img1, xx + itikyori + 3, yy - 12, 50, 200)
                                                    itikyori = itikyori + 14 - 5 + 3
                                                    mji2 = mji2 + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                        st = st.Remove(0, 1) + "   "
                                                        ruby1 = st.IndexOf("&")
                                                        gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                        gruby2 = ""
                                                        For ii As Integer = 1 To gruby1.Length + 2
                                                            gruby2 = gruby2 + " "
                                                        Next
                                                        st = st.Remove(0, ruby1) + gruby2
                                                        g3.DrawString("√", fnt, Brushes.Black, xx + itikyori + 3, yy)
                                                        itikyori = itikyori + 19
                                                        mji2 = mji2 + 1
                                                        horuby = gruby1
                                                        For i2 As Integer = 1 To gruby1.Length
                                                            If Microsoft.VisualBasic.Left(horuby, 1) >= "a" And Microsoft.VisualBasic.Left(horuby, i) < "{" Then
                                                                g3.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fntcc, Brushes.Black, xx + itikyori, yy - 6 + 3)
                                                                If Microsoft.VisualBasic.Left(horuby, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                    itikyori = itikyori + 18
                                                                Else
                                                                    itikyori = itikyori + 18
                                                                End If
                                                                mji2 = mji2 + 1
                                                            Else
                                                                If Microsoft.VisualBasic.Left(horuby, 1) = "^" Then
                                                                    g3.DrawString("2", fntt, Brushes.Black, xx + itikyori, yy)
                                                                    itikyori = itikyori + 10
                                                                    mji2 = mji2 + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(horuby, 1) >= "'" And Microsoft.VisualBasic.Left(horuby, 1) < ":" Then
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fnt, Brushes.Black, xx + itikyori, yy - 6 + 7)
                                                                        itikyori = itikyori + 15
                                                                        mji2 = mji2 + 1
                                                                    Else
                                                                        g3.DrawString(Microsoft.VisualBasic.Left(horuby, 1), fnt, Brushes.Black, xx + itikyori, yy - 6 + 7)
                                                                        itikyori = itikyori + 23
                                                                        mji2 = mji2 + 1
                                                                    End If
                                                                End If
                                                            End If
                                                            horuby = horuby.Remove(0, 1)
                                                        Next
                                                        ' The radicand overbar's position is computed
                                                        ' exactly as in gyou2.
                                                        g3.DrawLine(pen1b, xx + itikyori - gruby1.Length * 16 + 10, yy + 1, xx + itikyori + 5, yy + 1)
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                            st = st.Remove(0, 1) + "   "
                                                            ruby1 = st.IndexOf("@")
                                                            gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                            gruby2 = ""
                                                            For ii As Integer = 1 To gruby1.Length + 2
                                                                gruby2 = gruby2 + " "
                                                            Next
                                                            st = st.Remove(0, ruby1) + gruby2
                                                            g3.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori + 3, yy)
                                                            itikyori = itikyori + gruby1.Length * 16
                                                            mji2 = mji2 + gruby1.Length
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                ruby1 = st.IndexOf("¢")
                                                                gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                gruby2 = ""
                                                                For ii As Integer = 1 To gruby1.Length + 2
                                                                    gruby2 = gruby2 + " "
                                                                Next
                                                                st = st.Remove(0, ruby1) + gruby2
                                                                g3.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori + 3, yy)
                                                                If gruby1.Length = 2 Then
                                                                    ' Arc widths of 24 and 36 px follow the same rule as
                                                                    ' in gyou2, here drawn on img3.
                                                                    g3.DrawArc(pen1b, xx + itikyori + 8, yy - 2, 24, 10, 185, 170)
                                                                Else
                                                                    g3.DrawArc(pen1b, xx + itikyori + 8, yy - 2, 36, 10, 185, 170)
                                                                End If
                                                                itikyori = itikyori + gruby1.Length * 16
                                                                mji2 = mji2 + gruby1.Length
                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                    g3.DrawString("+", fonttype1, Brushes.Black, xx + itikyori + 3, yy - 2)
                                                                    g3.DrawString("-", fonttype1, Brushes.Black, xx + itikyori + 3, yy + 8)
                                                                    itikyori = itikyori + 17
                                                                    mji2 = mji2 + 1
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                        g3.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy)
                                                                        itikyori = itikyori + 12
                                                                        mji2 = mji2 + 1
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                            g3.DrawString("2", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                                                                            itikyori = itikyori + 12
                                                                            mji2 = mji2 + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                g3.DrawString("3", fonttype2, Brushes.Black, xx + itikyori + 3, yy - 12)
                                                                                itikyori = itikyori + 12
                                                                                mji2 = mji2 + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                    ' Fraction parsing, padding and the '0' and '1'
                                                                                    ' shortcuts are the same as in gyou2.
                                                                                    st = st.Remove(0, 1) + "  "
                                                                                    ruby1 = st.IndexOf("/")
                                                                                    gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                    st = st.Remove(0, ruby1 + 1) + "                   　  "
                                                                                    ruby1 = st.IndexOf("#")
                                                                                    gruby2 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                    st = st.Remove(0, ruby1) + "                    　 "
                                                                                    itikyori = itikyori + 2
                                                                                    If gruby1 = "0" Then
                                                                                        g3.DrawString("0", fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                        itikyori = itikyori + 15
                                                                                        mji2 = mji2 + 1
                                                                                    Else
                                                                                        If gruby2 = "1" Then
                                                                                            g3.DrawString(gruby1, fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                            itikyori = itikyori + gruby1.Length * 15
                                                                                            mji2 = mji2 + gruby1.ToString.Length
                                                                                        Else
                                                                                            If gruby1.ToString.Length < gruby2.ToString.Length Then
                                                                                                hokan = (gruby2.ToString.Length - gruby1.ToString.Length) * 7
                                                                                                'ここ要注意
                                                                                                hokan1 = xx + itikyori + 5
                                                                                                ruby1 = 0
                                                                                                ruby2 = 0
                                                                                                hokan2 = 0
                                                                                                hokan3 = 0
                                                                                                ruby2 = 0
                                                                                                For ii As Integer = 0 To gruby1.Length - 1
                                                                                                    If gruby1.Substring(ii, 1) = "√" Then
                                                                                                        ' Numerator handling follows gyou2's
                                                                                                        ' longer-denominator branch, drawn on g3.
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, hokan1 + hokan, yy - 12)
                                                                                                        ruby2 = hokan1 + 15 + 5
                                                                                                        hokan1 = hokan1 + 15 + 2
                                                                                                        ruby1 = 6
                                                                                                        hokan3 = 2
                                                                                                        dd = hokan1
                                                                                                        rootsu = gruby1.Length - gruby1.IndexOf("√")
                                                                                                    Else
                                                                                                        If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, hokan1 + hokan, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, hokan1 + hokan, yy - 4)
                                                                                                            hokan1 = hokan1 + 14
                                                                                                        Else
                                                                                                            If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, hokan1 + hokan + 4, yy - 12)
                                                                                                                hokan1 = hokan1 + 10
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                    g3.DrawString(gruby1.Substring(ii, 1), fonttype3, Brushes.Black, hokan1 + hokan, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(gruby1.Substring(ii, 1), fonttype1, Brushes.Black, hokan1 + hokan, yy - 12)
                                                                                                                End If
                                                                                                                hokan1 = hokan1 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If


                                                                                                    If ruby1 = 6 Then
                                                                                                        If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                            hokan2 = hokan1 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                If gruby1.IndexOf("√") >= 0 Then
                                                                                                    g3.DrawLine(pen1b, dd + hokan, yy - 11, dd + hokan + 15 * rootsu - 7, yy - 11)
                                                                                                End If

                                                                                                ' Denominator characters here are all drawn on one
                                                                                                ' row, 15 px apart, with no root or power handling.
                                                                                                For ii As Integer = 0 To gruby2.Length - 1
                                                                                                    If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                        g3.DrawString(gruby2.Substring(ii, 1), fonttype3, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + 15 * ii, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                ' Bar width and advance match gyou2 for the
                                                                                                ' longer-denominator case.
                                                                                                mji = gruby2.ToString.Length * 13 + 5
                                                                                                g3.DrawLine(pen1b, xx + itikyori + 5, 25 + yy - 12, xx + itikyori + mji + 13, 25 + yy - 12)
                                                                                                itikyori = itikyori + mji + 7 + 5
                                                                                                mji2 = mji2 + gruby2.ToString.Length + 1
                                                                                            Else
                                                                                                hokan = (gruby1.ToString.Length - gruby2.ToString.Length) * 7
                                                                                                'ここ要注意
                                                                                                hokan1 = xx + itikyori + 5
                                                                                                ruby1 = 0
                                                                                                ruby2 = 0
                                                                                                hokan2 = 0
                                                                                                hokan3 = 0
                                                                                                ruby2 = 0
                                                                                                For ii As Integer = 0 To gruby1.Length - 1
                                                                                                    If gruby1.Substring(ii, 1) = "√" Then
                                                                                                        g3.DrawString("√", fonttype1, Brushes.Black, hokan1, yy - 12)
                                                                                                        ruby2 = hokan1 + 15 + 5
                                                                                                        hokan1 = hokan1 + 15 + 2
                                                                                                        ruby1 = 6
                                                                                                        hokan3 = 2
                                                                                                    Else
                                                                                                        If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                            g3.DrawString("+", fonttype1, Brushes.Black, hokan1, yy - 14)
                                                                                                            g3.DrawString("-", fonttype1, Brushes.Black, hokan1, yy - 4)
                                                                                                            hokan1 = hokan1 + 14
                                                                                                        Else
                                                                                                            If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                g3.DrawString("2", fonttype2, Brushes.Black, hokan1 + 4, yy - 12)
                                                                                                                hokan1 = hokan1 + 10
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                    g3.DrawString(gruby1.Substring(ii, 1), fonttype3, Brushes.Black, hokan1, yy - 12 - 5 + 2)
                                                                                                                Else
                                                                                                                    g3.DrawString(gruby1.Substring(ii, 1), fonttype1, Brushes.Black, hokan1, yy - 12)
                                                                                                                End If
                                                                                                                hokan1 = hokan1 + 14
                                                                                                            End If
                                                                                                        End If
                                                                                                    End If


                                                                                                    If ruby1 = 6 Then
                                                                                                        If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                            hokan2 = hokan1 + 5 - 14
                                                                                                        End If
                                                                                                    End If
                                                                                                Next
                                                                                                ' The overbar end is chosen as in gyou2: the last
                                                                                                ' sign after the root if there is one, otherwise the
                                                                                                ' numerator's end plus 5 px.
                                                                                                If ruby1 = 6 Then
                                                                                                    hokan1 = hokan1 + 5
                                                                                                    If hokan1 > hokan2 And hokan2 > 0 Then
                                                                                                        g3.DrawLine(pen1b, ruby2, yy - 11, hokan2, yy - 11)
                                                                                                    Else
                                                                                                        g3.DrawLine(pen1b, ruby2, yy - 11, hokan1, yy - 11)
                                                                                                    End If
                                                                                                End If
                                                                                                ' As in the branch above, denominator characters are
                                                                                                ' split only into letters and everything else, so
                                                                                                ' '^', '~', 'ß' and 'á' are drawn as themselves.
                                                                                                For ii As Integer = 0 To gruby2.Length - 1
                                                                                                    If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                        g3.DrawString(gruby2.Substring(ii, 1), fonttype3, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12 - 5 + 2)
                                                                                                    Else
                                                                                                        g3.DrawString(gruby2.Substring(ii, 1), fonttype1, Brushes.Black, xx + itikyori + 5 + hokan + hokan3 + 15 * ii, 23 + yy - 12)
                                                                                                    End If
                                                                                                Next
                                                                                                mji = gruby1.ToString.Length * 14 + 5
                                                                                                g3.DrawLine(pen1b, xx + itikyori + 5, 25 + yy - 12, xx + itikyori + mji + 7 + ruby1, 25 + yy - 12)
                                                                                                ' The advance matches gyou2's: mji + 7 + ruby1.
                                                                                                itikyori = itikyori + mji + 7 + 5 + ruby1 - 5
                                                                                                mji2 = mji2 + gruby1.ToString.Length + 1
                                                                                            End If
                                                                                        End If
                                                                                    End If
                                                                                Else
                                                                                    ' Plain characters and their widths are handled as
                                                                                    ' in gyou2.
                                                                                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + itikyori, yy)
                                                                                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                        itikyori = itikyori + 14
                                                                                        mji2 = mji2 + 1
                                                                                    Else
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                            itikyori = itikyori + 12
                                                                                        Else
                                                                                            itikyori = itikyori + 28
                                                                                        End If

                                                                                        mji2 = mji2 + 2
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
            ' Same wrap rule as gyou2: 2 * su units or 27 * su pixels, then down 40 px.
            If mji2 >= su * 2 Or itikyori > 27 * su Then
                ' Trailing punctuation at a wrap is handled as in gyou2.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + itikyori, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                daia = itikyori
                mji2 = 0
                yy = yy + cc
                itikyori = 0
            End If
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()

    End Sub
    ''' <summary>
    ''' Measuring twin of gyou2. It walks st with the same advances and the same line wrap but draws
    ''' nothing. It returns the pen offset, from the start of its line, at which the last "=" was
    ''' met, or 0 when st has no "=". xx and yy never reach itikyori, so they do not change the
    ''' result. Every advance width in gyou2 has to be mirrored here, or the answers aligned in
    ''' layout 3 drift apart.
    ''' </summary>
    Public Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        ' The locals mirror gyou2's. Only itikyori, mji2 and the run-parsing state affect the
        ' result.
        Dim daia As Integer
        Dim cc As Integer
        Dim dd As Integer
        Dim rootsu As Integer
        Dim mji As Integer
        Dim mji2 As Integer
        Dim itikyori As Integer
        Dim hokan As Integer
        Dim hokan1 As Integer
        Dim hokan2 As Integer
        Dim hokan3 As Integer
        Dim ruby1 As Integer
        Dim ruby2 As Integer
        Dim rootflag As Boolean
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim gruby1 As String
        Dim gruby2 As String
        Dim horuby As String
        rootflag = False
        cc = 40
        yy = 12 + yy
        itikyori = 0
        mji2 = 0
        ' Same fixed pass count and padding rule as gyou2. The padding has to match gyou2 exactly,
        ' or the position at which "=" is met will differ.
        For i As Integer = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                rootflag = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    rootflag = False
                ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, i) < "{" Then
                    ' Letters advance 22 or 15 px, as in gyou2.
                    If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                        itikyori = itikyori + 22
                    Else
                        itikyori = itikyori + 15
                    End If
                    mji2 = mji2 + 1
                Else
                    ' The pen position reached before the "=" is recorded, and the "=" then
                    ' advances 14 px as in gyou2. A later "=" replaces the result.
                    If Microsoft.VisualBasic.Left(st, 1) = "=" Then
                        ' '$', '&', '@', '¢' and '#' runs are consumed whole in one pass, so an
                        ' '=' inside one of them is never recorded. Only an '=' met as a plain
                        ' character counts.
                        GyouIti = itikyori
                        ' Example: for '2x+1=7' this branch records 57 and then moves the pen to
                        ' 71.
                        itikyori = itikyori + 14
                        mji2 = mji2 + 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) + "   "
                            ' The '$' padding and consumption copy gyou2's, so st has the same
                            ' content at every pass in both walks.
                            ruby1 = st.IndexOf("$")
                            gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                            gruby2 = ""
                            For ii As Integer = 1 To gruby1.Length + 2
                                gruby2 = gruby2 + " "
                            Next
                            st = st.Remove(0, ruby1) + gruby2
                            itikyori = itikyori + gruby1.Length * 32
                            mji2 = mji2 + gruby1.Length
                        Else
                            If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                itikyori = itikyori + 12
                                mji2 = mji2 + 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                    itikyori = itikyori + 12
                                    mji2 = mji2 + 1
                                Else
                                    If Microsoft.VisualBasic.Left(st, 1) = "~" Then
                                        itikyori = itikyori + 12
                                        mji2 = mji2 + 1
                                    Else
                                        If Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                                            itikyori = itikyori + 12
                                            mji2 = mji2 + 1
                                        Else
                                            If Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                                                ' Only the 11 px advance here affects the result.
                                                ' The scratch drawing stays inside img1.
                                                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                                                itikyori = itikyori + 11
                                                mji2 = mji2 + 1
                                            Else
                                                If Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                                                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                                                    itikyori = itikyori + 14 - 5 + 3
                                                    mji2 = mji2 + 1
                                                Else
                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                                                        g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                        g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                                                        itikyori = itikyori + 11
                                                        mji2 = mji2 + 1
                                                    Else
                                                        If Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                                                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                                                            g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                                                            itikyori = itikyori + 14 - 5 + 3
                                                            mji2 = mji2 + 1
                                                        Else
                                                            If Microsoft.VisualBasic.Left(st, 1) = "&" Then
                                                                st = st.Remove(0, 1) + "   "
                                                                ruby1 = st.IndexOf("&")
                                                                gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                gruby2 = ""
                                                                For ii As Integer = 1 To gruby1.Length + 2
                                                                    gruby2 = gruby2 + " "
                                                                Next
                                                                st = st.Remove(0, ruby1) + gruby2
                                                                ' The root sign takes 19 px, then each radicand
                                                                ' character adds the same width as in gyou2.
                                                                itikyori = itikyori + 19
                                                                mji2 = mji2 + 1
                                                                horuby = gruby1
                                                                For i2 As Integer = 1 To gruby1.Length
                                                                    If Microsoft.VisualBasic.Left(horuby, 1) >= "a" And Microsoft.VisualBasic.Left(horuby, i) < "{" Then
                                                                        If Microsoft.VisualBasic.Left(horuby, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                                                            itikyori = itikyori + 18
                                                                        Else
                                                                            itikyori = itikyori + 18
                                                                        End If
                                                                        mji2 = mji2 + 1

                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(horuby, 1) = "^" Then
                                                                            itikyori = itikyori + 10
                                                                            mji2 = mji2 + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(horuby, 1) >= "'" And Microsoft.VisualBasic.Left(horuby, 1) < ":" Then
                                                                                ' Radicand widths are 15 or 23 px, as in gyou2.
                                                                                itikyori = itikyori + 15
                                                                                mji2 = mji2 + 1
                                                                            Else
                                                                                itikyori = itikyori + 23
                                                                                mji2 = mji2 + 1
                                                                            End If

                                                                        End If
                                                                    End If
                                                                    horuby = horuby.Remove(0, 1)
                                                                Next

                                                            Else
                                                                If Microsoft.VisualBasic.Left(st, 1) = "@" Then
                                                                    st = st.Remove(0, 1) + "   "
                                                                    ruby1 = st.IndexOf("@")
                                                                    gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                    gruby2 = ""
                                                                    For ii As Integer = 1 To gruby1.Length + 2
                                                                        gruby2 = gruby2 + " "
                                                                    Next
                                                                    st = st.Remove(0, ruby1) + gruby2
                                                                    itikyori = itikyori + gruby1.Length * 16
                                                                    mji2 = mji2 + gruby1.Length
                                                                Else
                                                                    If Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                                                                        st = st.Remove(0, 1) + "   "
                                                                        ruby1 = st.IndexOf("¢")
                                                                        gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                        gruby2 = ""
                                                                        For ii As Integer = 1 To gruby1.Length + 2
                                                                            gruby2 = gruby2 + " "
                                                                        Next
                                                                        st = st.Remove(0, ruby1) + gruby2
                                                                        ' The arc width does not move the pen, so only the
                                                                        ' 16 px per character below matters.
                                                                        If gruby1.Length = 2 Then

                                                                        Else

                                                                        End If
                                                                        itikyori = itikyori + gruby1.Length * 16
                                                                        mji2 = mji2 + gruby1.Length
                                                                    Else
                                                                        If Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                                                                            itikyori = itikyori + 17
                                                                            mji2 = mji2 + 1
                                                                        Else
                                                                            If Microsoft.VisualBasic.Left(st, 1) = "^" Then
                                                                                itikyori = itikyori + 12
                                                                                mji2 = mji2 + 1
                                                                            Else
                                                                                If Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                                                                                    itikyori = itikyori + 12
                                                                                    mji2 = mji2 + 1
                                                                                Else
                                                                                    If Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                                                                                        itikyori = itikyori + 12
                                                                                        mji2 = mji2 + 1
                                                                                    Else
                                                                                        ' Mirrors gyou2's fraction widths: 15 px for a lone
                                                                                        ' "0", 15 px per character when the denominator is
                                                                                        ' "1", mji + 12 when the denominator is longer, and
                                                                                        ' mji + 7 + ruby1 otherwise.
                                                                                        If Microsoft.VisualBasic.Left(st, 1) = "#" Then
                                                                                            ' Fraction parsing and padding repeat gyou2's
                                                                                            ' character for character, so the remaining st stays
                                                                                            ' in step with the drawn walk.
                                                                                            st = st.Remove(0, 1) + "  "
                                                                                            ruby1 = st.IndexOf("/")
                                                                                            gruby1 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                            st = st.Remove(0, ruby1 + 1) + "                   　  "
                                                                                            ruby1 = st.IndexOf("#")
                                                                                            gruby2 = Microsoft.VisualBasic.Left(st, ruby1)
                                                                                            st = st.Remove(0, ruby1) + "                    　 "
                                                                                            itikyori = itikyori + 2
                                                                                            If gruby1 = "0" Then
                                                                                                ' Shortcut widths: 15 px for a lone '0', and 15 px
                                                                                                ' per numerator character over a denominator of '1'.
                                                                                                itikyori = itikyori + 15
                                                                                                mji2 = mji2 + 1
                                                                                            Else
                                                                                                If gruby2 = "1" Then
                                                                                                    itikyori = itikyori + gruby1.Length * 15
                                                                                                    mji2 = mji2 + gruby1.ToString.Length
                                                                                                Else
                                                                                                    If gruby1.ToString.Length < gruby2.ToString.Length Then
                                                                                                        hokan = (gruby2.ToString.Length - gruby1.ToString.Length) * 7
                                                                                                        'ここ要注意
                                                                                                        hokan1 = xx + itikyori + 5
                                                                                                        ruby1 = 0
                                                                                                        ruby2 = 0
                                                                                                        hokan2 = 0
                                                                                                        hokan3 = 0
                                                                                                        ruby2 = 0
                                                                                                        ' In the longer-denominator case nothing from this
                                                                                                        ' loop reaches itikyori. The advance depends only on
                                                                                                        ' gruby2's length.
                                                                                                        For ii As Integer = 0 To gruby1.Length - 1
                                                                                                            If gruby1.Substring(ii, 1) = "√" Then
                                                                                                                ruby2 = hokan1 + 15 + 5
                                                                                                                hokan1 = hokan1 + 15 + 2
                                                                                                                ruby1 = 6
                                                                                                                hokan3 = 2
                                                                                                                dd = hokan1
                                                                                                                rootsu = gruby1.Length - gruby1.IndexOf("√")
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                                    hokan1 = hokan1 + 14
                                                                                                                Else
                                                                                                                    If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                        hokan1 = hokan1 + 10
                                                                                                                    Else
                                                                                                                        If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                        Else
                                                                                                                        End If
                                                                                                                        hokan1 = hokan1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If


                                                                                                            If ruby1 = 6 Then
                                                                                                                If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                                    hokan2 = hokan1 + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If gruby1.IndexOf("√") > 0 Then
                                                                                                        End If
                                                                                                        For ii As Integer = 0 To gruby2.Length - 1
                                                                                                            If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                            Else
                                                                                                                If gruby2.Substring(ii, 1) = "^" Then
                                                                                                                Else
                                                                                                                    If gruby2.Substring(ii, 1) = "ß" Then

                                                                                                                        rootflag = True
                                                                                                                    Else
                                                                                                                        If gruby2.Substring(ii, 1) = "á" Then
                                                                                                                            rootflag = True
                                                                                                                        Else
                                                                                                                            If rootflag = False Then
                                                                                                                            Else

                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        ' This must equal gyou2's advance for the same case:
                                                                                                        ' mji + 12.
                                                                                                        mji = gruby2.ToString.Length * 13 + 5
                                                                                                        itikyori = itikyori + mji + 7 + 5
                                                                                                        mji2 = mji2 + gruby2.ToString.Length + 1
                                                                                                    Else
                                                                                                        hokan = (gruby1.ToString.Length - gruby2.ToString.Length) * 7
                                                                                                        'ここ要注意
                                                                                                        hokan1 = xx + itikyori + 5
                                                                                                        ruby1 = 0
                                                                                                        ruby2 = 0
                                                                                                        hokan2 = 0
                                                                                                        hokan3 = 0
                                                                                                        ruby2 = 0
                                                                                                        ' Here the loop matters: ruby1 becomes 6 when the
                                                                                                        ' numerator holds a root, and that adds 6 px to the
                                                                                                        ' advance below.
                                                                                                        For ii As Integer = 0 To gruby1.Length - 1
                                                                                                            If gruby1.Substring(ii, 1) = "√" Then
                                                                                                                ruby2 = hokan1 + 15 + 5
                                                                                                                hokan1 = hokan1 + 15 + 2
                                                                                                                ruby1 = 6
                                                                                                                hokan3 = 2
                                                                                                            Else
                                                                                                                If gruby1.Substring(ii, 1) = "Æ" Then
                                                                                                                    hokan1 = hokan1 + 14
                                                                                                                Else
                                                                                                                    If gruby1.Substring(ii, 1) = "^" Then
                                                                                                                        hokan1 = hokan1 + 10
                                                                                                                    Else
                                                                                                                        If gruby1.Substring(ii, 1) >= "a" And gruby1.Substring(ii, 1) <= "z" Then
                                                                                                                        Else
                                                                                                                        End If
                                                                                                                        hokan1 = hokan1 + 14
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If


                                                                                                            If ruby1 = 6 Then
                                                                                                                If gruby1.Substring(ii, 1) = "+" Or gruby1.Substring(ii, 1) = "-" Then
                                                                                                                    hokan2 = hokan1 + 5 - 14
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        If ruby1 = 6 Then
                                                                                                            hokan1 = hokan1 + 5
                                                                                                            If hokan1 > hokan2 And hokan2 > 0 Then
                                                                                                            Else
                                                                                                            End If
                                                                                                        End If
                                                                                                        For ii As Integer = 0 To gruby2.Length - 1
                                                                                                            If gruby2.Substring(ii, 1) >= "a" And gruby2.Substring(ii, 1) <= "z" Then
                                                                                                            Else
                                                                                                                If gruby2.Substring(ii, 1) = "^" Then
                                                                                                                Else
                                                                                                                    If gruby2.Substring(ii, 1) = "ß" Then

                                                                                                                        rootflag = True
                                                                                                                    Else
                                                                                                                        If gruby2.Substring(ii, 1) = "á" Then
                                                                                                                            rootflag = True
                                                                                                                        Else
                                                                                                                            If rootflag = False Then
                                                                                                                            Else

                                                                                                                            End If
                                                                                                                        End If
                                                                                                                    End If
                                                                                                                End If
                                                                                                            End If
                                                                                                        Next
                                                                                                        mji = gruby1.ToString.Length * 14 + 5
                                                                                                        ' Example '#√3/2#': mji of 33 and ruby1 of 6 give 33
                                                                                                        ' + 7 + 6 = 46 px after the 2 px gap, 48 px in all.
                                                                                                        itikyori = itikyori + mji + 7 + 5 + ruby1 - 5
                                                                                                        mji2 = mji2 + gruby1.ToString.Length + 1
                                                                                                    End If
                                                                                                End If
                                                                                            End If
                                                                                        Else
                                                                                            ' Plain characters take 14 px for one Shift_JIS
                                                                                            ' byte, 12 px for '°' and 28 px otherwise, as in
                                                                                            ' gyou2.
                                                                                            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                                                                                itikyori = itikyori + 14
                                                                                                mji2 = mji2 + 1
                                                                                            Else
                                                                                                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                                                                                    itikyori = itikyori + 12
                                                                                                Else
                                                                                                    itikyori = itikyori + 28
                                                                                                End If

                                                                                                mji2 = mji2 + 2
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
            ' Same wrap rule as gyou2. If it differs, the pen offset resets on a different line
            ' and the alignment in layout 3 breaks.
            If mji2 >= su * 2 Or itikyori > 27 * su Then
                ' At a wrap, trailing punctuation is consumed without advancing and the pen
                ' returns to 0. An '=' on a later line is therefore measured from that line's
                ' start, which is where gyou2 draws that line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                daia = itikyori
                mji2 = 0
                yy = yy + cc
                itikyori = 0
            End If
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()

    End Function

    ''' <summary>
    ''' Builds the whole sheet once, when the form loads. The fonts, title, name box, layout and all
    ''' text come from Form71's state at that moment, and later changes on Form71 are not picked up.
    ''' Form71 is referenced by its type name, which in VB Windows Forms reads the default instance.
    ''' </summary>
    Private Sub Form72_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' itikyori here is the x offset of the answer column, reassigned per layout. It has
        ' nothing to do with gyou2's local of the same name.
        Dim itikyori As Integer
        ' gyoukanfuku is the vertical offset of the answer half.
        Dim gyoukanfuku As Integer
        ' In layout 3, memory holds the '=' offset of the first answer. Layout 4 reuses it as the
        ' index of a backslash, and it is reset to 0 before layout 3 reads it.
        Dim memory As Integer
        ' memory2 holds the '=' offset of each later answer in layout 3.
        Dim memory2 As Integer
        ' kami1, kami and kada are the three backslash-separated parts of a layout 4 item, and
        ' koko is the working copy being split.
        Dim kami As String
        Dim kami1 As String
        Dim kada As String
        Dim koko As String
        ' bunnsuu is the extra length of the layout 4 rule.
        Dim bunnsuu As Integer

        ' fonttype1 to fonttype4 stay Nothing until this point. gyou2, gyou23 and GyouIti must not
        ' run before Form72_Load, because DrawString throws on a Nothing font. A checked
        ' RadioButton1 selects the bold set (fntb, fnttb, fntccb, fntTaitol2); otherwise the
        ' regular set is used.
        Select Case Form71.RadioButton1.Checked
            Case True
                fonttype1 = fntb
                fonttype2 = fnttb
                fonttype3 = fntccb
                fonttype4 = fntTaitol2
            Case Else
                fonttype1 = fnt
                fonttype2 = fntt
                fonttype3 = fntcc
                fonttype4 = fntTaitol1
        End Select


        ' Takes a snapshot of Form71's arrays at load time, for indices 0 to 100. Each of Form71's
        ' arrays needs at least 101 elements. mondai(101) to mondai(120) are never filled here.
        For i As Integer = 0 To 100
            ' Only references are copied. Strings are immutable, so these slots keep their text
            ' even if Form71 later stores new strings in its arrays.
            mondai(i) = Form71.mondai(i)
            moniti(i) = Form71.moniti(i)
            monstkota(i) = Form71.monstkota(i)
            monkotas(i) = Form71.monkotas(i)
        Next

        ' A new Bitmap starts fully transparent. Filling it white gives the sheet an opaque
        ' background on screen, on paper and on the clipboard. This must happen before anything is
        ' drawn.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' A checked RadioButton40 titles the sheet "小テスト" plus TextBox1 at x 190. Otherwise
        ' TextBox2 is used as the title, at x 100. The answer half repeats the same choice with
        ' "解答" appended.
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' RadioButton3 adds the class, number and name line inside a 550x60 box at the top right.
        ' The answer half repeats it 1040 px lower.
        If Form71.RadioButton3.Checked = True Then
            ' The box spans x 740 to 1290 and y 30 to 90, 20 px short of the sheet's right edge.
            ' The label starts 60 px inside the box's left edge and 20 px below its top.
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' The answer sheet is a second copy of the quiz, drawn 1040 px lower on the same 1310x1940
        ' bitmap, so one printed page holds both. The lowest answer slot is the row of items 9 and
        ' 10, at 750 + 1040 + 100 = 1890, which is inside the 1940 px height.
        gyoukanfuku = 1040
        itikyori = 350
        ' x offset of the answer column used by layout 1: 350 by default, 400 for moniti(10) = 2,
        ' 300 for 3 and 350 for 4. moniti(10) = 6 replaces it with 70 inside the loop. Layouts 2
        ' and 22 set their own 70, and layout 4 sets 0.
        If moniti(10) = 2 Then
            itikyori = 400
        End If
        If moniti(10) = 3 Then
            itikyori = 300
        End If
        If moniti(10) = 4 Then
            itikyori = 350
        End If
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + gyoukanfuku)
        Else
            g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + gyoukanfuku)
        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + gyoukanfuku)
            ' On the answer half the box spans y 1070 to 1130.
            g.DrawRectangle(pen1b, 740, 30 + gyoukanfuku, 550, 60)
        End If
        ' Quiz half, layout 1. Items pair up across two columns: odd i at x 0 and y 75 * i + 75,
        ' even i at x 650 and y 75 * i. Items 1 and 2 share y 150, items 3 and 4 share 300, and
        ' items 9 and 10 share 750, a row pitch of 150 px. mondai(0) is the heading at y 90. Item
        ' 10 is drawn after the loop with its number written as "10".
        If moniti(1) = 1 Then
            ' The heading uses su 20, so it wraps at 40 units or 540 px, short of the 650 px right
            ' column.
            gyou2(0, 0 + 90, mondai(0), 20)
            For i As Integer = 1 To 9
                If i Mod 2 = 0 Then
                    ' StrConv with 8 is VbStrConv.Narrow. i.ToString is already narrow, so the
                    ' label is a half-width '(2)'. The label and two spaces are five plain
                    ' half-width characters, so the item text starts 70 px in after 5 units.
                    gyou2(650, 75 * i, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                End If

            Next
            ' '(10)  ' is six half-width characters, 84 px, so item 10's text starts 14 px further
            ' right than the others.
            gyou2(650, 75 * 10, "(" & "10" & ")  " + mondai(10), 30)
        End If
        ' Answer half, layout 1. The positions are the same, shifted down by gyoukanfuku, and each
        ' item has up to three answers from monstkota(i), (i + 10) and (i + 20), each prefixed
        ' with "=" and spaced 50 px apart. The 150 px row pitch leaves room for all three. su is
        ' 35 here and 30 on the quiz half, so answer lines run 135 px further before wrapping.
        If moniti(1) = 1 Then
            gyou2(0, 0 + 90 + gyoukanfuku, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * 10 + gyoukanfuku, "(" & "10" & ")  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    End If
                    ' moniti(10) = 6 starts the answers one slot below the item line, at x 70.
                    ' That leaves room for only monstkota(i) and monstkota(i + 10).
                    If moniti(10) = 6 Then
                        itikyori = 70
                        ' In VB, comparing Nothing with "" gives True, so slots that were never
                        ' filled are skipped along with empty ones.
                        If monstkota(i) <> "" Then
                            ' Example, item 4 with moniti(10) = 6: the item is at y 1340, and its
                            ' two answers are at x 720, y 1390 and 1440.
                            gyou2(itikyori + 650, 75 * i + gyoukanfuku + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(itikyori + 650, 75 * i + gyoukanfuku + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else
                        If monstkota(i) <> "" Then
                            ' Example, item 4 with the default 350 offset: the answers are at x
                            ' 1000, y 1340, 1390 and 1440, the first on the item's own line.
                            gyou2(itikyori + 650, 75 * i + gyoukanfuku, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(itikyori + 650, 75 * i + gyoukanfuku + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            gyou2(itikyori + 650, 75 * i + gyoukanfuku + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * i + 75 + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    If moniti(10) = 6 Then
                        itikyori = 70
                        If monstkota(i) <> "" Then
                            gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else
                        If monstkota(i) <> "" Then
                            ' Example, item 3 with the default offset: the answers are at x 350, y
                            ' 1340, 1390 and 1440, the first on the item's line to the right of
                            ' its text.
                            gyou2(itikyori, 75 * i + 75 + gyoukanfuku, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                End If

            Next
        End If

        ' Layout 2's quiz half is laid out exactly as layout 1's. Only the answer half differs.
        If moniti(1) = 2 Then 'と問題文のコーナー
            gyou2(0, 0 + 90, mondai(0), 20)
            For i As Integer = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                End If

            Next
            gyou2(650, 75 * 10, "(" & "10" & ")  " + mondai(10), 30)
        End If
        ' Layout 2 packs three answers 37 px apart, starting 37 px below the item line, at x 70.
        If moniti(1) = 2 Then
            ' 70 px equals the width of the '(n)  ' prefix, so for items 1 to 9 the answers start
            ' under the first character of the item text.
            itikyori = 70
            gyou2(0, 0 + 90 + gyoukanfuku, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * 10 + gyoukanfuku, "(" & "10" & ")  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Example, item 4: the answers are at x 720, y 1377, 1414 and 1451. The
                        ' third stays above the next row, which starts at 1490.
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku + 111, "=" & monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 111, "=" & monstkota(i + 20), 35)
                    End If
                End If

            Next
        End If
        ' Layout 22's quiz half also matches layout 1's.
        If moniti(1) = 22 Then '2/22
            gyou2(0, 0 + 90, mondai(0), 20)
            For i As Integer = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                End If

            Next
            gyou2(650, 75 * 10, "(" & "10" & ")  " + mondai(10), 30)
        End If
        ' Layout 22 places two answers at +50 and +100 px, at x 70.
        If moniti(1) = 22 Then '2/22
            ' Same 70 px answer indent as layout 2.
            itikyori = 70
            gyou2(0, 0 + 90 + gyoukanfuku, mondai(0), 20)
            For i As Integer = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * 10 + gyoukanfuku, "(" & "10" & ")  " + mondai(10), 35)
                    Else
                        gyou2(650, 75 * i + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Example, item 4: the answers are at x 720, y 1390 and 1440. monstkota(i
                        ' + 20) is not drawn in this layout.
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku + 100, "=" & monstkota(i + 10), 35)
                    End If

                Else
                    gyou2(0, 75 * i + 75 + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku + 100, "=" & monstkota(i + 10), 35)
                    End If

                End If

            Next
        End If

        ' bunnsuu lengthens the layout 4 line by 30 px when moniti(10) = 3, and by nothing
        ' otherwise.
        If moniti(10) = 3 Then
            bunnsuu = 30
        Else
            bunnsuu = 0
        End If
        If moniti(1) = 4 Then '数III
            gyou2(0, 0 + 90, mondai(0), 20)
            ' Layout 4 handles item 10 inside the loop, unlike the other layouts.
            For i As Integer = 1 To 10
                kami1 = ""
                kami = ""
                kada = ""
                koko = mondai(i)
                ' Each item must hold at least two backslashes. 'a\b\c' splits into kami1 'a',
                ' kami 'b' and kada 'c'. With fewer, IndexOf returns -1 and Substring throws, and
                ' a Nothing item throws on IndexOf.
                memory = koko.IndexOf("\")
                kami1 = koko.Substring(0, memory)
                koko = koko.Substring(memory + 1)
                memory = koko.IndexOf("\")
                kami = koko.Substring(0, memory)
                ' kada takes everything after the second backslash, further backslashes included.
                kada = koko.Substring(memory + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' Only item 10's label skips StrConv. Both paths give half-width digits.
                        gyou2(650, 75 * i, "(" & i.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" + StrConv(i.ToString, 8) + ")", 30)
                    End If
                    ' kami goes on the lower row at x 750, 30 px below the label. kami1 on the
                    ' upper row and kada on the lower row both start at x 790.
                    gyou2(650 + 100, 75 * i + 30, kami, 15)
                    gyou2(650 + 140, 75 * i, kami1, 15)
                    gyou2(650 + 140, 75 * i + 30, kada, 15)
                    ' Example, item 2: the rule runs from (750, 222) to (930, 222), or to 960 when
                    ' bunnsuu is 30, below both text rows.
                    g.DrawLine(pen1b, 650 + 100, 75 * i + 72, 650 + 100 + 180 + bunnsuu, 75 * i + 72)
                Else
                    ' Odd items: the label at x 0, kami at x 100 one row lower, and kami1 and kada
                    ' at x 140.
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, 8) + ")", 30)
                    gyou2(0 + 100, 75 * i + 75 + 30, kami, 15)
                    gyou2(0 + 140, 75 * i + 75, kami1, 15)
                    gyou2(0 + 140, 75 * i + 75 + 30, kada, 15)
                    ' Example, item 1: the rule runs from (100, 222) to (280, 222), plus bunnsuu.
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 280 + bunnsuu, 75 * i + 75 + 72)
                End If
            Next
        End If
        ' Layout 4's answer half adds this itikyori to every x. At 0 it keeps the answer half
        ' aligned with the quiz half.
        itikyori = 0
        If moniti(1) = 4 Then '数III
            gyou2(0, 0 + 90 + gyoukanfuku, mondai(0), 20)
            For i As Integer = 1 To 10
                kami1 = ""
                kami = ""
                kada = ""
                koko = mondai(i)
                memory = koko.IndexOf("\")
                kami1 = koko.Substring(0, memory)
                koko = koko.Substring(memory + 1)
                memory = koko.IndexOf("\")
                kami = koko.Substring(0, memory)
                kada = koko.Substring(memory + 1)
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + gyoukanfuku, "(" & i.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * i + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")", 30)
                    End If
                    gyou2(650 + 100 + itikyori, 75 * i + 30 + gyoukanfuku, kami, 15)
                    gyou2(650 + 100 + itikyori + 40, 75 * i + gyoukanfuku, kami1, 15)
                    gyou2(650 + 100 + itikyori + 40, 75 * i + 30 + gyoukanfuku, kada, 15)
                    g.DrawLine(pen1b, 650 + itikyori + 100, 75 * i + 72 + gyoukanfuku, 650 + itikyori + 100 + 180 + bunnsuu, 75 * i + 72 + gyoukanfuku)
                    ' The answer half adds monkotas(i) 60 px below the item line, at the same x as
                    ' kami1.
                    gyou2(650 + 100 + itikyori + 40, 75 * i + 60 + gyoukanfuku, monkotas(i), 15)
                Else
                    gyou2(0 + itikyori, 75 * i + 75 + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")", 30)
                    gyou2(100 + itikyori, 75 * i + 75 + 30 + gyoukanfuku, kami, 15)
                    gyou2(100 + itikyori + 40, 75 * i + 75 + gyoukanfuku, kami1, 15)
                    gyou2(100 + itikyori + 40, 75 * i + 75 + 30 + gyoukanfuku, kada, 15)
                    g.DrawLine(pen1b, 100 + itikyori, 75 * i + 75 + 72 + gyoukanfuku, 280 + itikyori + bunnsuu, 75 * i + 75 + 72 + gyoukanfuku)
                    ' Example, item 1: kami1's call is at y 1190, kada's at 1220 and the rule at
                    ' 1262. monkotas(1)'s call is at 1250, and gyou2 draws its text 12 px lower,
                    ' at the rule's own y.
                    gyou2(140 + itikyori, 75 * i + 75 + 60 + gyoukanfuku, monkotas(i), 15)
                End If
            Next
        End If

        memory = 0
        memory2 = 20
        If moniti(1) = 3 Then
            ' Layout 3's quiz half matches layout 1's.
            gyou2(0, 0 + 90, mondai(0), 20)
            For i As Integer = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 30)
                End If

            Next
            gyou2(650, 75 * 10, "(" & "10" & ")  " + mondai(10), 30)
        End If
        ' In layout 3 the answers start 300 px into the item's column. moniti(2) = 2 or 3 moves
        ' them to 350 or 420 px, whatever moniti(1) is.
        gyoukanfuku = 1040
        If moniti(1) = 3 Then
            itikyori = 300
        End If
        If moniti(2) = 2 Then
            itikyori = 350
        End If
        If moniti(2) = 3 Then
            itikyori = 420
        End If
        ' Layout 3 draws the answers as given and lines them up on their "=". memory is where "="
        ' falls in the first answer, memory2 is where it falls in a later one, and the later line
        ' is shifted by memory - memory2. Example: in "x=3" the "=" sits at 15 px, and in "2x+1=7"
        ' it sits at 57 px (14 + 15 + 14 + 14). The second line therefore starts 42 px further
        ' left, and its "=" lands under the first.
        If moniti(1) = 3 Then '2/22
            gyou2(0, 0 + 90 + gyoukanfuku, mondai(0), 20)
            For i As Integer = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Unlike layouts 1, 2 and 22, layout 3 draws the answers as stored, with
                        ' no '=' prefix, and the first one shares the item's row.
                        gyou2(itikyori + 650, 75 * i + gyoukanfuku, monstkota(i), 35)
                        ' GyouIti draws nothing, so computing the offset after drawing gives the
                        ' same result as computing it before.
                        memory = GyouIti(itikyori + 650, 75 * i + gyoukanfuku, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        memory2 = GyouIti(itikyori + 650, 75 * i + gyoukanfuku, monstkota(i + 10), 35)
                        ' Example with itikyori 300, memory 15 and memory2 57: item 4's first
                        ' answer is drawn at x 950, with its '=' at 965. monstkota(14) is drawn at
                        ' 950 + 15 - 57 = 908, so its '=' also lands at 965.
                        gyou2(itikyori + 650 + memory - memory2, 75 * i + gyoukanfuku + 50, monstkota(i + 10).ToString, 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        memory2 = GyouIti(itikyori + 650, 75 * i + gyoukanfuku, monstkota(i + 20), 35)
                        gyou2(itikyori + 650 + memory - memory2, 75 * i + gyoukanfuku + 100, monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * i + 75 + gyoukanfuku, "(" + StrConv(i.ToString, 8) + ")" & "  " + mondai(i), 35)
                    ' When monstkota(i) is empty, memory keeps the offset from an earlier item (0
                    ' before the first). The shifts for monstkota(i + 10) and monstkota(i + 20)
                    ' then use that value.
                    If monstkota(i) <> "" Then
                        gyou2(itikyori, 75 * i + 75 + gyoukanfuku, monstkota(i), 35)
                        memory = GyouIti(itikyori, 75 * i + gyoukanfuku, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        memory2 = GyouIti(itikyori, 75 * i + gyoukanfuku, monstkota(i + 10), 35)
                        ' Example with itikyori 300, memory 57 and memory2 15: the later line
                        ' starts 42 px to the right, at x 342.
                        gyou2(itikyori + memory - memory2, 75 * i + 75 + gyoukanfuku + 50, monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        memory2 = GyouIti(itikyori, 75 * i + gyoukanfuku, monstkota(i + 20), 35)
                        gyou2(itikyori + memory - memory2, 75 * i + 75 + gyoukanfuku + 100, monstkota(i + 20), 35)
                    End If
                End If

            Next
            ' Item 10 is laid out after the loop. Its GyouIti calls pass 75 * 5 as y, which does
            ' not affect the returned offset.
            gyou2(650, 75 * 10 + gyoukanfuku, "(" & "10" & ")  " + mondai(10), 35)
            If monstkota(10) <> "" Then
                ' Here memory is computed before drawing, the reverse of the loop's order. The
                ' result is the same because GyouIti draws nothing.
                memory = GyouIti(itikyori + 650, 75 * 5 + gyoukanfuku, monstkota(10), 35)
                gyou2(itikyori + 650, 75 * 10 + gyoukanfuku, monstkota(10), 35)
            End If
            If monstkota(20) <> "" Then
                memory2 = GyouIti(itikyori + 650, 75 * 5 + gyoukanfuku, monstkota(20), 35)
                gyou2(itikyori + 650 + memory - memory2, 75 * 10 + gyoukanfuku + 50, monstkota(20), 35)
            End If
            If monstkota(30) <> "" Then
                memory2 = GyouIti(itikyori + 650, 75 * 5 + gyoukanfuku, monstkota(30), 35)
                gyou2(itikyori + 650 + memory - memory2, 75 * 10 + gyoukanfuku + 100, monstkota(30), 35)
            End If

        End If

        ' Assigned after all drawing is done. Printing and the clipboard copy both read
        ' PictureBox1.Image.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks first and copies only on Yes. With the second argument True, SetDataObject leaves the
    ''' image on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' The prompt asks whether to copy the image to the clipboard and offers Yes and No.
        Dim ans As DialogResult = MessageBox.Show(
            "クリックボードにコピーしますか？",
            "",
            MessageBoxButtons.YesNo,
            MessageBoxIcon.Information
        )
        If ans = DialogResult.Yes Then
            With PictureBox1
                ' The Nothing check skips the copy when the box holds no image.
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            ' A second message box confirms the copy.
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
