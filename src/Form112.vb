' Builds a printable three-column sheet of numbered problems and their answers as one bitmap, then
' shows, prints or copies it. On load the form copies problem and answer strings from Form111,
' picks regular or bold fonts from Form111's radio button, and walks items 1 to 81, calling
' GyouItiEnd to measure each "problem=answer" line and gyou2 to draw it into img through g. gyou2
' draws a small markup one character at a time: single command characters and paired delimiters
' give fractions, roots, stretched brackets and small digits, while a pixel cursor advances and
' the line wraps when full. GyouItiEnd repeats gyou2's width rules without drawing, so the two
' must change together. The finished img becomes PictureBox1.Image, which the print handler scales
' onto one page and the click handler puts on the clipboard.
Imports System.Drawing.Printing
Public Class Form112
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' img is the page that Form112_Load fills and hands to PictureBox1, and g is its drawing
    ''' surface. gyou2 and gkakko both paint through g, so every call lands on the same 1300 x 1940
    ''' bitmap, in call order.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1300, 1940)
    Dim g As Graphics = System.Drawing.Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = System.Drawing.Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 and its surface g3 are a separate 300 x 600 target. gyou23 and kakko draw there instead
    ''' of on img, so their output stays off the page shown in PictureBox1.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = System.Drawing.Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = System.Drawing.Graphics.FromImage(pic)

    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    ''' <summary>
    ''' The regular/bold pairs fnt/fntb, fntt/fnttb, fntcc/fntccb and fntTaitol1/fntTaitol2 are what
    ''' Form112_Load chooses between when it fills fonttype1 to fonttype4.
    ''' </summary>
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fnti draws the text between $ markers in gyou2 and gyou23 and does not follow the bold
    ''' choice.
    ''' </summary>
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    ''' <summary>
    ''' fntc is the source font for the brace tile in kakko and gkakko.
    ''' </summary>
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    ''' <summary>
    ''' fntt is also used directly for the small "2" that "^" draws inside a root, whichever font
    ''' set is chosen.
    ''' </summary>
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b draws every fraction bar, root overline and arc in the renderers.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1.0)
    Dim pen2b As New Pen(Color.Black, 2.0)
    Dim pen3b As New Pen(Color.Black, 3.0)
    Dim pen4b As New Pen(Color.Black, 4.0)
    Dim hpen As New Pen(Color.Black, 1.0)
    Dim npen As New Pen(Color.Black, 1.0)
    Dim pen1r As New Pen(Color.Red, 1.0)

    Dim rnd As New Random()

    ''' <summary>
    ''' Each array has indices 0 to 120, but Form112_Load copies and uses only 0 to 81. Index i
    ''' holds item i, so index 0 is copied but never drawn.
    ''' </summary>
    Public moniti(120) As Integer
    Public monkotas(120) As String
    ''' <summary>
    ''' mondai holds each problem in gyou2's markup, and monkotas holds the answer drawn after "=".
    ''' For items 5 and 8, mondai must hold three parts separated by two backslashes.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String

    ''' <summary>
    ''' fonttype1 to fonttype4 stay Nothing until Form112_Load assigns them. gyou2, gyou23 and
    ''' GyouItiEnd draw with fonttype1 to fonttype3, so calling them earlier would hand Nothing to
    ''' DrawString.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts the bytes of the text in Shift_JIS. This separates a one-byte character (ASCII "a"
    ''' gives 1) from a two-byte one (a full-width kana gives 2). The renderers compare it with the
    ''' character count to choose a 14 px or a 28 px advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength is longer:
    ''' sRight("abcde", 2) is "de" and sRight("ab", 5) is "ab". A negative iLength passes a start
    ''' past the end to Substring, which throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String,
  ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or all of stTarget when it is shorter, so sLeft("abc",
    ''' 5) is "abc". A negative iLength reaches Substring(0, iLength), which throws.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String,
    ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    ''' <summary>
    ''' Opens the printer dialog and then page setup on the same PrintDocument, so the chosen
    ''' printer and the margins both reach pd. Printing starts only when both dialogs return OK, and
    ''' Cancel on either one abandons it.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdi As New PrintDialog()
        pdi.Document = pd
        'PageSetupDialogのインスタンスを作成
        Dim psd As New PageSetupDialog()
        'ドキュメントを指定する
        psd.Document = pd
        '初期値の設定（省略可）
        psd.PageSettings.Margins.Top = 150
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches on each side. They shrink the
        ' MarginBounds that pd_PrintPage fits the image into, and the user can still change them
        ' in the dialog.
        psd.PageSettings.Margins.Bottom = 150
        psd.PageSettings.Margins.Right = 150
        psd.PageSettings.Margins.Left = 150
        '印刷ダイアログを表示する

        'OKボタンがクリックされたとき、印刷を実行する
        If pdi.ShowDialog() = DialogResult.OK Then
            If psd.ShowDialog() = DialogResult.OK Then
                pd.Print()
            End If
        End If

    End Sub

    ''' <summary>
    ''' Prints PictureBox1.Image as a single page, scaled to fit MarginBounds with its 1300:1940
    ''' proportions kept. Form112_Load must have set the image first.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, ev As PrintPageEventArgs)
        'PictureBox1に表示している画像を印刷する
        '余白の内側に縮小して印刷する
        Dim rect As System.Drawing.Rectangle = ev.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' VB's "/" gives a Double even for Integers, so the ratios are not truncated. On Letter
        ' paper (850 x 1100 hundredths) with the 150 margins, MarginBounds is 550 x 800. scale is
        ' Min(550/1300, 800/1940) = Min(0.423, 0.412) = 0.412, which gives a 536 x 800 rectangle,
        ' so the height sets the limit.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ev.Graphics.DrawImage(PictureBox1.Image, rect)
        '次のページはない
        ev.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Draws a "{" in fntc on a white 30 x 60 tile, then stretches the tile onto g3 at (xx-10,
    ''' yy-13), 30 wide and bai high. bai = 120 gives twice the tile's height. The tile is opaque
    ''' white, so it blanks whatever lay under that area, and it is disposed on every call.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As Bitmap = New Bitmap(30, 60)
        Dim g6 As Graphics = System.Drawing.Graphics.FromImage(img6)
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same brace tile and offsets as kakko but draws onto g, so the brace lands on the
    ''' page image img; keep the two offsets matching if placement changes.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img6 As Bitmap = New Bitmap(30, 60)
        Dim g6 As Graphics = System.Drawing.Graphics.FromImage(img6)
        g6.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g6.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img6, xx - 10, yy - 13, 30, bai)
        g6.Dispose()
        img6.Dispose()
    End Sub
    ''' <summary>
    ''' Draws st onto g, starting at (xx, yy+12), one character per loop pass. a is the pixel offset
    ''' in the current line. b is a width count: 1 per single-byte character or markup item, 2 per
    ''' double-byte character. Single command characters and the pairs $..$, &amp;..&amp;, @..@,
    ''' ¢..¢ and #num/den# select special drawing. A line wraps 40 px lower when b reaches su*2 or a
    ''' passes 27*su.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim z As Integer, y As Integer, x As Integer, w As Integer, p As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, q As Integer
        Dim x1 As Integer, y1 As Integer
        Dim st1 As String, st2 As String, st3 As String, str As String, str2 As String, str3 As String
        ' img4 is a 50 x 100 scratch tile for the bracket commands. Each command clears it white,
        ' draws its bracket, and stretches the tile to 50 x 200 onto g, which doubles the
        ' bracket's height.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = System.Drawing.Graphics.FromImage(img4)
        Dim r1 As String
        ' r2 is True between a Þ and a Ý, and also after a ß or á root in a denominator. While it
        ' is set, plain denominator characters sit 4 px lower so they clear the root sign.
        Dim r2 As Boolean = False
        ' e is the line pitch: each wrap moves yy down 40 px and resets a to 0, so wrapped text
        ' starts again at xx.
        e = 40
        ' The 12 px shift applies to every caller's yy, so callers pass the top of the row. Items
        ' drawn at yy-12, such as raised digits and numerators, then land on that row top.
        yy = 12 + yy
        a = 0
        b = 0
        ' z is fixed from the starting length. Paired markup removes several characters in one
        ' pass, so those branches pad st with spaces to keep it non-empty for the remaining
        ' passes. The padding is later walked as ordinary spaces, 14 px and 1 unit each, and it
        ' can trigger a wrap.
        z = st.Length
        For y = 1 To z
            If Strings.Left(st, 1) = "Þ" Then
                r2 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                r2 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, y) < "{" Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' The $ branch drops the opening $, pads st and finds the closing $; st1 is the
                ' text between them. Removing st1 leaves the closing $ in front, and the Remove at
                ' the bottom of the loop consumes it. Without a closing $, f is -1 and
                ' Strings.Left throws, so these markers must come in pairs.
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("$")
                st1 = Strings.Left(st, f)
                str = ""
                ' This padding of st1.Length + 2, added to the three spaces above, is more than
                ' the marker removes beyond its one pass. For "$ab$", four characters are consumed
                ' and seven spaces are added.
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g.DrawString(st1, fnti, Brushes.Black, xx + a + 3, yy)
                ' Each enclosed character advances 32 px and counts 1 toward b, so "$ab$" moves
                ' the cursor 64 px.
                a = a + st1.Length * 32
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' Ò and Ó draw a small 2 or 3 raised 12 px; ~ and ¡ draw a small 3 or 4 on the
                ' baseline. Each one advances 12 px and counts 1.
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' Each bracket command clears the tile and draws its bracket shifted 7 px left
                ' (opening) or 4 px left (closing). The tile is then stretched to 50 x 200 at
                ' yy-12. Opening brackets advance 11 px, closing ones 12 px (14 - 5 + 3).
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                ' The stretched tile is opaque white and 200 px tall, so it blanks anything
                ' already drawn in that area. Text drawn afterwards paints over it.
                g.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' The & branch draws a root sign in fnt, which ignores the bold choice, then draws
                ' each enclosed character with its own advance: 18 px for letters, 10 for "^" (a
                ' small 2 in fntt), 15 for characters from ' through 9 (digits and + , - . /), and
                ' 23 for anything else.
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("&")
                st1 = Strings.Left(st, f)
                str = ""
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                b = b + 1
                str2 = st1
                For w = 1 To st1.Length
                    If Strings.Left(str2, 1) >= "a" And Strings.Left(str2, y) < "{" Then
                        g.DrawString(Strings.Left(str2, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                        If Strings.Left(str2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) >= "'" And Strings.Left(str2, 1) < ":" Then
                        g.DrawString(Strings.Left(str2, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(str2, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + +7)
                        a = a + 23
                        b = b + 1

                    End If
                    str2 = str2.Remove(0, 1)
                Next
                ' The overline starts st1.Length*16 - 10 px before the end of the enclosed text
                ' and runs 5 px past it. For "x+1" the text takes 18 + 15 + 15 = 48 px after the
                ' 19 px sign; from a start offset a0, the line runs from a0+29 to a0+72 at yy+1.
                g.DrawLine(pen1b, xx + a - st1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                ' The @ branch draws the enclosed run as one string in fonttype1 and charges 16 px
                ' and 1 unit per character, whatever the characters' real widths.
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("@")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                ' The ¢ branch draws the enclosed run with an arc over it. The ellipse is 10 px
                ' tall at yy-2 and 24 px wide for two characters, 36 px otherwise. The sweep from
                ' 185° through 170° more traces the ellipse's upper edge.
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("¢")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                If st1.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' Æ stacks a "+" 10 px above a "-" in one 17 px slot that counts 1 unit.
                g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                ' Outside a fraction or root, "^" draws a small 2 on the baseline, not raised like
                ' Ò.
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' The # branch parses "#num/den#": st1 is the text before "/", and st2 is the text
                ' up to the closing #. Each search needs its delimiter, or Strings.Left throws.
                ' The closing # stays in front for the loop-end Remove. The padding includes a
                ' full-width space, which later advances 28 px and counts 2 when it is walked.
                st = st.Remove(0, 1) + "  "
                f = st.IndexOf("/")
                st1 = Strings.Left(st, f)
                st = st.Remove(0, f + 1) + "                   　  "
                f = st.IndexOf("#")
                st2 = Strings.Left(st, f)
                st = st.Remove(0, f) + "                    　 "
                a = a + 2
                ' There are three cases. A numerator of "0" prints just 0. A denominator of "1"
                ' prints only the numerator, at 15 px per character. Anything else becomes a
                ' stacked fraction, with the numerator raised 12 px, the bar at yy+13 and the
                ' denominator 23 px below the numerator.
                If st1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                ElseIf st2 = "1" Then
                    g.DrawString(st1, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + st1.Length * 15
                    b = b + st1.ToString.Length
                Else
                    If (st1.ToString.Length < st2.ToString.Length) Then
                        ' When the numerator is shorter, p centers it at 7 px per character of
                        ' length difference. For "#1/12#", p = 7 and h = 2*13 + 5 = 31. The bar
                        ' runs from xx+a+5 to xx+a+44, the 1 sits at xx+a+12, the denominator's
                        ' digits sit at xx+a+5 and xx+a+20, and a grows by 43.
                        p = (st2.ToString.Length - st1.ToString.Length) * 7
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0

                        m = 0
                        For c = 0 To st1.Length - 1
                            ' A √ in the numerator draws the sign and sets j = 6 as the flag for
                            ' an open root. x1 records where the overline starts, and y1 counts
                            ' the characters from the sign to the end, the sign included.
                            If st1.Substring(c, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, i + p, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                                x1 = i
                                y1 = st1.Length - st1.IndexOf("√")
                            ElseIf st1.Substring(c, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, i + p, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, i + p, yy - 4)
                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, i + p + 4, yy - 12)
                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then
                                g.DrawString(st1.Substring(c, 1), fonttype3, Brushes.Black, i + p, yy - 12 - 5 + 2)
                                i = i + 14
                            Else
                                g.DrawString(st1.Substring(c, 1), fonttype1, Brushes.Black, i + p, yy - 12)
                                i = i + 14
                            End If

                            ' While a root is open, each + or - sets m to 5 px past that sign's
                            ' drawn x (before p). The last one wins, and the overline stops there
                            ' instead of running to the end.
                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next

                        If st1.IndexOf("√") >= 0 Then
                            ' The overline starts at x1. It ends at m when a + or - followed the
                            ' root; otherwise it ends 15 px per covered character less 7. Both
                            ' ends add p, so the line follows the centered numerator.
                            g.DrawLine(pen1b, x1 + p, yy - 11, If(m > 0, m + p, x1 + p + 15 * y1 - 7), yy - 11)
                        End If
                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then
                                g.DrawString(st2.Substring(c, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 12 - 5 + 2)
                            ElseIf st2.Substring(c, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 12 + 2)
                            ElseIf st2.Substring(c, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 8)
                                r2 = True
                                g.DrawLine(pen1b, xx + a + 15 + 15 * (c + 1), 25 + yy - 9, xx + a + 15 + 15 * (c + 1) + 10, 25 + yy - 9)
                            ElseIf st2.Substring(c, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 8)
                                r2 = True
                                g.DrawLine(pen1b, xx + a + 15 + 15 * (c + 1), 25 + yy - 9, xx + a + 15 + 15 * (c + 1) + 25, 25 + yy - 9)
                            Else
                                If r2 = False Then
                                    g.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 12)
                                Else
                                    g.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar spans the denominator at 13 px per character plus 5, and the
                        ' cursor moves h + 12 past it.
                        h = st2.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                        a = a + h + 7 + 5

                        b = b + st2.ToString.Length + 1
                    Else    'st1.st2以上
                        ' Otherwise the numerator is at least as long. It is drawn from i with no
                        ' offset, and the denominator shifts right by p, plus n (2 when the
                        ' numerator has a root), to center under it.
                        p = (st1.ToString.Length - st2.ToString.Length) * 7
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        For c = 0 To st1.Length - 1
                            If st1.Substring(c, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                            ElseIf st1.Substring(c, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12)
                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then
                                g.DrawString(st1.Substring(c, 1), fonttype3, Brushes.Black, i, yy - 12 - 5)
                                i = i + 14
                            Else
                                g.DrawString(st1.Substring(c, 1), fonttype1, Brushes.Black, i, yy - 12)
                                i = i + 14
                            End If
                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next
                        ' The root overline starts at k, 3 px past where the sign's advance ends.
                        ' It ends at m when a + or - after the root set it (l > m); otherwise it
                        ' ends at l, 5 px past the numerator's end.
                        If j = 6 Then
                            l = i + 5
                            If l > m And m > 0 Then
                                g.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                            Else
                                g.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                            End If
                        End If

                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then
                                g.DrawString(st2.Substring(c, 1), fonttype3, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 12 - 5 + 2)
                            ElseIf st2.Substring(c, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 12 + 2)
                            ElseIf st2.Substring(c, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 8)
                                r2 = True
                                g.DrawLine(pen1b, xx + a + 15 + p + n + 15 * (c + 1), 25 + yy - 9, xx + a + 15 + p + n + 15 * (c + 1) + 10, 25 + yy - 9)
                            ElseIf st2.Substring(c, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 8)
                                r2 = True
                                g.DrawLine(pen1b, xx + a + 15 + p + n + 15 * (c + 1), 25 + yy - 9, xx + a + 15 + p + n + 15 * (c + 1) + 25, 25 + yy - 9)
                            Else
                                If r2 = False Then
                                    g.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 12)
                                Else
                                    g.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' The bar spans the numerator at 14 px per character plus 5, and j adds 6
                        ' px when a root is present. For "#12/3#": h = 33, the bar runs from
                        ' xx+a+5 to xx+a+40, the 3 sits at xx+a+12, and a grows by 40.
                        h = st1.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                        a = a + h + 7 + 5 + j - 5
                        b = b + st1.ToString.Length + 1
                    End If
                End If
            Else
                ' Any other character is drawn in fonttype1, and LenB decides its width. One
                ' Shift_JIS byte gives 14 px and 1 unit, two bytes give 28 px and 2 units, and
                ' within the two-byte case ° takes only 12 px.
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

            ' With su = 30, a line ends at 60 units or past 810 px; with su = 15, at 30 units or
            ' past 405 px. If the next character is a period or comma (full-width, half-width or
            ' ASCII), it is drawn at the end of this line and skipped, so it does not start the
            ' next line.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    ' Appending a space before dropping the current character keeps st's length in
                    ' step with z. The loop-end Remove then discards the punctuation that was just
                    ' drawn.
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + e
                a = 0

            End If
            ' Every pass drops the front character, so the next pass reads position 1. This is why
            ' the paired-marker branches leave their closing marker in front.
            st = st.Remove(0, 1)
        Next y
        g4.Dispose()
        img4.Dispose()

    End Sub
    ''' <summary>
    ''' Renders the same markup as gyou2, but onto g3 (img3). It has no Þ/Ý switch, and its letter
    ''' test is an explicit a to z range. Root contents use fntcc and fnt instead of fonttype3 and
    ''' fonttype1. A ß, á or ^ in a denominator is drawn as an ordinary character. Its advances and
    ''' wrap rules otherwise match gyou2's.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim z As Integer, y As Integer, x As Integer, w As Integer, p As Integer
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, q As Integer
        Dim st1 As String, st2 As String, st3 As String, str As String, str2 As String, str3 As String
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = System.Drawing.Graphics.FromImage(img4)
        Dim r1 As String
        e = 40
        yy = 12 + yy
        a = 0
        b = 0
        z = st.Length
        For y = 1 To z
            ' The letter test compares the single first character with "a" and "z" directly.
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("$")
                st1 = Strings.Left(st, f)
                str = ""
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                ' As in gyou2, $ text uses fnti whatever the font set.
                g3.DrawString(st1, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 32
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("&")
                st1 = Strings.Left(st, f)
                str = ""
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                b = b + 1
                str2 = st1
                For w = 1 To st1.Length
                    ' Inside a root, letters use fntcc and other characters use fnt. Neither
                    ' follows the bold setting, so root contents here stay regular when Form111
                    ' asks for bold.
                    If Strings.Left(str2, 1) >= "a" And Strings.Left(str2, y) < "{" Then
                        g3.DrawString(Strings.Left(str2, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                        If Strings.Left(str2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) >= "'" And Strings.Left(str2, 1) < ":" Then
                        g3.DrawString(Strings.Left(str2, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        b = b + 1
                    Else
                        g3.DrawString(Strings.Left(str2, 1), fnt, Brushes.Black, xx + a, yy - 6 + +7)
                        a = a + 23
                        b = b + 1
                    End If
                    str2 = str2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a - st1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("@")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("¢")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                g3.DrawString(st1, fonttype1, Brushes.Black, xx + a + 3, yy)
                If st1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' The fraction parse matches gyou2's and carries the same delimiter requirements.
                st = st.Remove(0, 1) + "  "
                f = st.IndexOf("/")
                st1 = Strings.Left(st, f)
                st = st.Remove(0, f + 1) + "                   　  "
                f = st.IndexOf("#")
                st2 = Strings.Left(st, f)
                st = st.Remove(0, f) + "                    　 "
                a = a + 2
                If st1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                ElseIf st2 = "1" Then
                    g3.DrawString(st1, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + st1.Length * 15
                    b = b + st1.ToString.Length
                Else
                    If (st1.ToString.Length < st2.ToString.Length) Then
                        p = (st2.ToString.Length - st1.ToString.Length) * 7
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0

                        m = 0
                        For c = 0 To st1.Length - 1
                            If st1.Substring(c, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, i + p, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                            ElseIf st1.Substring(c, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, i + p, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, i + p, yy - 4)
                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, i + p + 4, yy - 12)
                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then
                                g3.DrawString(st1.Substring(c, 1), fonttype3, Brushes.Black, i + p, yy - 12 - 5 + 2)
                                i = i + 14
                            Else
                                g3.DrawString(st1.Substring(c, 1), fonttype1, Brushes.Black, i + p, yy - 12)
                                i = i + 14
                            End If

                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next
                        ' In the shorter-numerator case, the overline runs from k to m, or to 5 px
                        ' past the numerator when no + or - followed the root. Both ends shift by
                        ' p to match the centered numerator.
                        If j = 6 Then g3.DrawLine(pen1b, k + p, yy - 11, If(m > 0, m, i + 5) + p, yy - 11)
                        ' Denominator characters here are letters in fonttype3 or anything else in
                        ' fonttype1, always at the plain denominator height.
                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then
                                g3.DrawString(st2.Substring(c, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * c, 23 + yy - 12)
                            End If
                        Next
                        h = st2.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                        a = a + h + 7 + 5
                        b = b + st2.ToString.Length + 1
                    Else    'st1.st2以上
                        p = (st1.ToString.Length - st2.ToString.Length) * 7
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        For c = 0 To st1.Length - 1
                            If st1.Substring(c, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)
                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                            ElseIf st1.Substring(c, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12)
                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then
                                g3.DrawString(st1.Substring(c, 1), fonttype3, Brushes.Black, i, yy - 12 - 5 + 2)
                                i = i + 14
                            Else
                                g3.DrawString(st1.Substring(c, 1), fonttype1, Brushes.Black, i, yy - 12)
                                i = i + 14
                            End If
                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next
                        If j = 6 Then
                            l = i + 5
                            If l > m And m > 0 Then
                                g3.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                            Else
                                g3.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                            End If
                        End If
                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then
                                g3.DrawString(st2.Substring(c, 1), fonttype3, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(st2.Substring(c, 1), fonttype1, Brushes.Black, xx + a + 5 + p + n + 15 * c, 23 + yy - 12)
                            End If
                        Next
                        h = st1.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                        a = a + h + 7 + 5 + j - 5
                        b = b + st1.ToString.Length + 1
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
            ' The wrap test and punctuation carry-over follow gyou2 exactly, with the punctuation
            ' drawn on g3.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + e
                a = 0

            End If
            ' Dropping one character per pass works as in gyou2, so each closing marker is
            ' consumed here.
            st = st.Remove(0, 1)
        Next y
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Runs the same width and wrap rules as gyou2 without drawing anything. It returns the width
    ''' up to the last "," met as a leading character, wrapped lines included. Its advances must
    ''' stay equal to gyou2's, or Form112_Load picks the wrong layout.
    ''' </summary>
    Function GyouItiEnd(xx As Integer, yy As Integer, st As String, su As Integer) As Integer

        Dim z As Integer, y As Integer, x As Integer, w As Integer, p As Integer
        Dim aw As Integer = 0
        Dim a As Integer, b As Integer, c As Integer, d As Integer, e As Integer, f As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, q As Integer
        Dim x1 As Integer, y1 As Integer
        Dim st1 As String, st2 As String, st3 As String, str As String, str2 As String, str3 As String
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = System.Drawing.Graphics.FromImage(img4)
        Dim r1 As String
        Dim r2 As Boolean = False
        e = 40
        yy = 12 + yy
        a = 0
        b = 0
        z = st.Length
        For y = 1 To z
            If Strings.Left(st, 1) = "Þ" Then
                r2 = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                r2 = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, y) < "{" Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "," Then
                ' A comma records the position, then takes 14 px and one unit as in gyou2. Later
                ' commas overwrite q, so the one Form112_Load appends at the
                ' end wins.
                q = aw + a
                a = a + 14
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("$")
                st1 = Strings.Left(st, f)
                str = ""
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                a = a + st1.Length * 32
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The tile drawing here only mirrors gyou2; the width returned depends only on the
                ' advances added to a.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                a = a + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("&")
                st1 = Strings.Left(st, f)
                str = ""
                For x = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                a = a + 19
                b = b + 1
                str2 = st1
                For w = 1 To st1.Length
                    If Strings.Left(str2, 1) >= "a" And Strings.Left(str2, y) < "{" Then
                        If Strings.Left(str2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) = "^" Then
                        a = a + 10
                        b = b + 1
                    ElseIf Strings.Left(str2, 1) >= "'" And Strings.Left(str2, 1) < ":" Then
                        a = a + 15
                        b = b + 1
                    Else
                        a = a + 23
                        b = b + 1

                    End If
                    str2 = str2.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("@")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                f = st.IndexOf("¢")
                st1 = Strings.Left(st, f)
                str = ""
                For w = 1 To st1.Length + 2
                    str = str & " "
                Next
                st = st.Remove(0, f) + str
                If st1.Length = 2 Then
                Else
                End If
                a = a + st1.Length * 16
                b = b + st1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                a = a + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                a = a + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                f = st.IndexOf("/")
                st1 = Strings.Left(st, f)
                st = st.Remove(0, f + 1) + "                   　  "
                f = st.IndexOf("#")
                st2 = Strings.Left(st, f)
                st = st.Remove(0, f) + "                    　 "
                a = a + 2
                If st1 = "0" Then
                    a = a + 15
                    b = b + 1
                ElseIf st2 = "1" Then
                    a = a + st1.Length * 15
                    b = b + st1.ToString.Length
                Else
                    If (st1.ToString.Length < st2.ToString.Length) Then
                        p = (st2.ToString.Length - st1.ToString.Length) * 7
                        ' Inside fractions the x bookkeeping (i, k, m) only mirrors gyou2. The
                        ' width added to a depends on the lengths of st1 and st2 and, when the
                        ' numerator is at least as long, on j.
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        For c = 0 To st1.Length - 1
                            If st1.Substring(c, 1) = "√" Then

                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                                x1 = i
                                y1 = st1.Length - st1.IndexOf("√")
                            ElseIf st1.Substring(c, 1) = "Æ" Then

                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then

                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then

                                i = i + 14
                            Else

                                i = i + 14
                            End If

                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next
                        If st1.IndexOf("√") > 0 Then
                        End If
                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then

                            ElseIf st2.Substring(c, 1) = "^" Then

                            ElseIf st2.Substring(c, 1) = "ß" Then

                                r2 = True

                            ElseIf st2.Substring(c, 1) = "á" Then

                                r2 = True

                            Else
                                If r2 = False Then

                                Else

                                End If

                            End If
                        Next
                        h = st2.ToString.Length * 13 + 5
                        a = a + h + 7 + 5
                        b = b + st2.ToString.Length + 1
                    Else    'st1.st2以上
                        p = (st1.ToString.Length - st2.ToString.Length) * 7
                        i = xx + a + 5
                        j = 0
                        k = 0
                        l = 0
                        n = 0
                        m = 0
                        For c = 0 To st1.Length - 1
                            If st1.Substring(c, 1) = "√" Then

                                k = i + 15 + 5
                                i = i + 15 + 2
                                j = 6
                                n = 2
                            ElseIf st1.Substring(c, 1) = "Æ" Then

                                i = i + 14
                            ElseIf st1.Substring(c, 1) = "^" Then

                                i = i + 10
                            ElseIf st1.Substring(c, 1) >= "a" And st1.Substring(c, 1) <= "z" Then

                                i = i + 14
                            Else

                                i = i + 14
                            End If
                            If j = 6 Then
                                If st1.Substring(c, 1) = "+" Or st1.Substring(c, 1) = "-" Then
                                    m = i + 5 - 14
                                End If
                            End If
                        Next
                        If j = 6 Then
                            l = i + 5
                            If l > m And m > 0 Then

                            Else

                            End If
                        End If
                        For c = 0 To st2.Length - 1
                            If st2.Substring(c, 1) >= "a" And st2.Substring(c, 1) <= "z" Then

                            ElseIf st2.Substring(c, 1) = "^" Then

                            ElseIf st2.Substring(c, 1) = "ß" Then

                                r2 = True

                            ElseIf st2.Substring(c, 1) = "á" Then

                                r2 = True

                            Else
                                If r2 = False Then

                                Else

                                End If

                            End If
                        Next
                        h = st1.ToString.Length * 14 + 5

                        a = a + h + 7 + 5 + j - 5
                        b = b + st1.ToString.Length + 1
                    End If
                End If
            Else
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
            ' Form112_Load calls this with su = 35, so a measured line folds only at 70 units or
            ' past 945 px, later than the su = 30 drawing does.
            If b >= su * 2 Or a > 27 * su Then
                ' A period or comma after the wrap point is skipped here as in gyou2 and adds no
                ' width. If the skipped character is the appended ",", q is not set by it and
                ' keeps any earlier value, or 0.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                aw = aw + a
                d = a
                b = 0
                yy = yy + e
                a = 0

            End If
            st = st.Remove(0, 1)
        Next y
        ' q is 0 when no comma was reached. A wrap resets a, and aw keeps the widths of the
        ' finished lines, so q covers them too.
        g4.Dispose()
        img4.Dispose()
        Return q
    End Function
    ''' <summary>
    ''' Fills the page on load. It chooses the font set, copies items 0 to 81 from Form111 and
    ''' whitens img, then lays the items out in three columns: 1 to 29 at x 0, 30 to 59 at x 435,
    ''' and 60 to 81 at x 870, with 50 px rows. idx, reset per column, collects the extra 50 px
    ''' rows, so an item that needs two rows pushes every later item in its column down.
    ''' </summary>
    Private Sub Form112_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' A checked RadioButton1 selects the bold set for all four font slots. This must run
        ' before any gyou2 or GyouItiEnd call below.
        If Form111.RadioButton1.Checked = True Then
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

        Dim str, str1, str2, str3 As String
        Dim idx, i, m, p As Integer
        ' Form111's arrays must reach at least index 81 for this copy to succeed.
        For i = 0 To 81
            mondai(i) = Form111.mondai(i)
            moniti(i) = Form111.moniti(i)
            monstkota0(i) = Form111.monstkota0(i)
            monstkota1(i) = Form111.monstkota1(i)
            monstkota2(i) = Form111.monstkota2(i)
            monkotas(i) = Form111.monkotas(i)
        Next i
        ' The fill covers all of img, since the extra width of 1310 is clipped, so earlier drawing
        ' is erased before layout.
        g.FillRectangle(Brushes.White, 0, 0, 1310, 1940)
        idx = 0
        For i = 1 To 29
            ' Single-digit numbers get a leading space, so " 5. " and "12. " are both four
            ' characters (56 px) wide and the text in a column lines up.
            If i.ToString.Length = 1 Then
                If i = 5 Or i = 8 Then
                    gyou2(0, 50 * (i - 1) + idx, " " + i.ToString + ". ", 30)
                    str2 = ""
                    str3 = ""
                    str1 = ""
                    str = mondai(i)
                    ' Items 5 and 8 split mondai at its two backslashes into str1, str2 and str3;
                    ' a missing backslash gives p = -1 and Substring throws. str2 goes at x 50 on
                    ' the second line, str1 and str3 at x 90 on the first and second lines, and
                    ' the answer at x 90 on the third.
                    p = str.IndexOf("\")
                    str1 = str.Substring(0, p)
                    str = str.Substring(p + 1)
                    p = str.IndexOf("\")
                    str2 = str.Substring(0, p)
                    str3 = str.Substring(p + 1)
                    gyou2(50, 50 * (i - 1) + idx + 30, str2, 15)
                    gyou2(90, 50 * (i - 1) + idx, str1, 15)
                    gyou2(90, 50 * (i - 1) + idx + 30, str3, 15)
                    ' m is 0 in this method, so the rule 72 px below the row top runs from x 50 to
                    ' 260.
                    g.DrawLine(pen1b, 50, 50 * (i - 1) + idx + 72, 260 + m, 50 * (i - 1) + idx + 72)

                    gyou2(90, 50 * (i - 1) + idx + 60, monkotas(i), 15)

                    ' The three-line layout is 50 px taller than a normal row, so later items in
                    ' this column shift down by 50.
                    idx = idx + 50
                Else
                    ' GyouItiEnd measures "problem=answer," with the trailing comma as its end
                    ' marker. Over 350 px, the number and problem take one row and "   =" plus the
                    ' answer take the next, which adds 50 px to idx. 350 px plus a 56 px prefix
                    ' stays below the 435 px column spacing.
                    If GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35) > 350 Then

                        gyou2(0, 50 * (i - 1) + idx, " " + i.ToString + ". " + mondai(i), 30)
                        ' The three spaces (42 px) put the "=" just left of where the problem text
                        ' starts after the 56 px prefix.
                        gyou2(0, 50 * (i - 1) + idx + 50, "   =" + monkotas(i), 30)
                        idx = idx + 50
                    Else
                        gyou2(0, 50 * (i - 1) + idx, " " + i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                    End If
                End If
            Else
                ' Two-digit items 10 to 29 use the same 350 px test without the leading space.
                If GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35) > 350 Then

                    gyou2(0, 50 * (i - 1) + idx, i.ToString + ". " + mondai(i), 30)
                    gyou2(0, 50 * (i - 1) + idx + 50, "   =" + monkotas(i), 30)
                    idx = idx + 50
                Else
                    gyou2(0, 50 * (i - 1) + idx, i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                End If
            End If
        Next
        ' idx restarts at 0 for each column, so a two-row item only pushes down its own column.
        idx = 0
        For i = 30 To 59
            ' Rows in the second column count from item 30, so item 30 sits at the top of the
            ' page.
            If GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35) > 350 Then

                gyou2(435, 50 * (i - 30) + idx, i.ToString + ". " + mondai(i), 30)
                gyou2(435, 50 * (i - 30) + idx + 50, "   =" + monkotas(i), 30)
                idx = idx + 50
            Else
                gyou2(435, 50 * (i - 30) + idx, i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
            End If

        Next
        idx = 0
        For i = 60 To 81
            If i.ToString.Length = 2 Then
                ' Rows in the third column count from item 60 and use the same split rule.
                If GyouItiEnd(0, 0, mondai(i) + "=" + monkotas(i) + ",", 35) > 350 Then

                    gyou2(870, 50 * (i - 60) + idx, " " + i.ToString + ". " + mondai(i), 30)
                    gyou2(870, 50 * (i - 60) + idx + 50, "   =" + monkotas(i), 30)
                    idx = idx + 50
                Else
                    gyou2(870, 50 * (i - 60) + idx, " " + i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
                End If
            Else
                gyou2(870, 50 * (i - 60), i.ToString + ". " + mondai(i) + "=" + monkotas(i), 30)
            End If
        Next
        ' pd_PrintPage and PictureBox1_Click both read the page back from PictureBox1.Image, so
        ' they see whatever this method drew.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts PictureBox1.Image on the clipboard. The True argument asks
    ''' for the data to stay on the clipboard after the program exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        'PictureBox1.ImageにあるImageオブジェクトをクリップボードにコピーする
        Dim msg As String = "クリックボードにコピーしますか？"
        Dim result As DialogResult =
            MessageBox.Show(msg, "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            Dim pb As PictureBox
            pb = PictureBox1
            ' pb is only a second reference to PictureBox1, so setting it to Nothing afterwards
            ' leaves the control and its image untouched.
            If pb.Image Is Nothing = False Then
                'コピーする
                Clipboard.SetDataObject(pb.Image, True)

            End If

            'リソースを解放する
            pb = Nothing

            MessageBox.Show("クリックボードにコピーしました。")
        End If


    End Sub
End Class
