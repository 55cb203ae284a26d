Imports System.Drawing.Printing
Imports System.Math
''' <summary>
''' Builds a one-page worksheet bitmap, with questions in the top half and worked answers in the
''' bottom half, shows it in PictureBox1, and prints it or copies it to the clipboard on request.
''' Form97_Load copies the problem arrays and settings from Form91 and picks a bold or regular font
''' set before any drawing starts. One layout branch, chosen by moniti(1), then places text with
''' gyou2, braces with gkakko and rules through g, all onto the img field. gyou2 reads a formula
''' string in which single-character markers stand for fractions, roots, brackets, small digits and
''' runs, and it wraps lines by width. GyouIti walks a string with the same advances but draws
''' nothing, returning where its "=" falls so that Load can line answer steps up on their "=" signs,
''' so the two must change together. gyou23 and kakko repeat the same drawing onto the separate
''' img3.
''' </summary>
Public Class Form97
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet that gyou2 and gkakko draw on. It is the same 1310x1940 as PictureBox1, so it
    ''' shows at 1:1.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' Graphics bound to img for the form's whole lifetime. gyou2, gkakko and every rule and title
    ''' drawn in Form97_Load paint through this one object, so all sheet content accumulates here in
    ''' call order, and later drawing covers earlier drawing. gkakko reaches it as Me.g because it
    ''' declares a local g for its own tile.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Target of kakko and gyou23, separate from the sheet.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' g3 lives as long as the form. kakko and gyou23 draw through it and never dispose it, so img3
    ''' keeps everything they have drawn, from call to call.
    ''' </summary>
    Private g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    Private fntcm As Font = New Font("Times New Roman", 23)
    Private fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    ''' <summary>
    ''' The regular and bold pairs Form97_Load chooses between are fnt and fntb, fntt and fnttb,
    ''' fntcc and fntccb, and fntTaitol1 and fntTaitol2. fnti (italic $ runs), fntc (the brace tile)
    ''' and the fnt and fntt used for the √ glyph and its small 2 inside root runs stay fixed
    ''' whichever set is chosen.
    ''' </summary>
    Private fnt As Font = New Font("ＭＳ 明朝", 20)
    Private fntb As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fntTaitol1 As Font = New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As Font = New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As Font = New Font("Times New Roman", 26)
    Private fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Private fntccb As Font = New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As Font = New Font("ＭＳ 明朝", 16)
    Private fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Private fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Private fnttb As Font = New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Private fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)


    ''' <summary>
    ''' pen1b, the 1 px black pen, draws every rule, fraction bar, root overline, arc and name box
    ''' on the sheet.
    ''' </summary>
    Private pen1b As Pen = New Pen(Color.Black, 1.0F)
    Private pen2b As Pen = New Pen(Color.Black, 2.0F)
    Private pen3b As Pen = New Pen(Color.Black, 3.0F)
    Private pen4b As Pen = New Pen(Color.Black, 4.0F)

    Private hpen As Pen = New Pen(Color.Black, 1.0F)
    Private npen As Pen = New Pen(Color.Black, 1.0F)
    Private pen1r As Pen = New Pen(Color.Red, 1.0F)


    Dim rnd As New Random()
    ''' <summary>
    ''' Copied from Form91 on load. moniti(1) picks the layout, moniti(2) the answer column and
    ''' moniti(10) the rule width. monstkota keeps each problem's answer steps at its index, +10 and
    ''' +20.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Holds one final answer per problem index. Layout 4 draws monkotas(b) whole. Layouts 5 to 9
    ''' split it at its first "\" and print the two halves joined by a comma.
    ''' </summary>
    Public monkotas(100) As String
    ''' <summary>
    ''' mondai(0) is the heading drawn at y 90 in each half. mondai(b), for each chosen index b, is
    ''' the problem text, which layouts 4 to 9 split at "\" before drawing.
    ''' </summary>
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set in Form97_Load from the bold or regular fonts above.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Byte count in Shift_JIS, used to tell half-width characters (1 byte) from full-width ones (2
    ''' bytes). Example: "a" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        ' For a single character this returns 1 or 2, and that is all the width rule in gyou2,
        ' gyou23 and GyouIti tests. The encoding is looked up by name on each call, and the call
        ' is made once for every plain character laid out.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Asking for more than the length returns the whole string. A negative length makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ''' <summary>
    ''' Asking for more than the length returns the whole string. A negative length makes Substring
    ''' throw.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If
        Return stTarget.Substring(0, iLength)
    End Function

    ''' <summary>
    ''' Margins are in hundredths of an inch, so 150 means 1.5 inches. They are set before the page
    ''' setup dialog opens and so appear as its defaults. The print dialog comes first, and
    ''' cancelling either dialog prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

        ' A new PrintDocument is made for each click, so the PrintPage handler added next is
        ' attached to this document alone and never piles up across clicks.
        Dim pd As New System.Drawing.Printing.PrintDocument()
        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログ
        Dim pdlg As New PrintDialog()
        ' Both dialogs are bound to the same pd. The printer chosen in the first and the margins
        ' edited in the second both end up in pd's settings, and Print then uses them.
        pdlg.Document = pd
        'ページ設定ダイアログ
        Dim psdlg As New PageSetupDialog()
        psdlg.Document = pd

        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        '印刷ダイアログを表示
        If pdlg.ShowDialog() = DialogResult.OK Then


            'ページ設定ダイアログを表示
            If psdlg.ShowDialog() = DialogResult.OK Then
                '印刷

                pd.Print()

            End If
        End If
    End Sub

    ''' <summary>
    ''' One page: the whole sheet, questions and answers, is scaled to fit the margin rectangle,
    ''' keeping its 1310:1940 shape.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        'ページのイメージ
        'Graphicsオブジェクトは、e.Graphicsで取得できる
        'Rectangleオブジェクトはe.MarginBoundsで取得できる
        Dim rect As Rectangle = e.MarginBounds
        ' The page reads PictureBox1.Image, which Form97_Load sets to img, so the printout is the
        ' same bitmap as the one on screen.
        Dim pimg As Image = PictureBox1.Image
        ' VB's / on two integers yields a Double, so neither ratio is truncated. Example: a
        ' 650x900 margin area gives 0.496 by width and 0.464 by height. The smaller one wins, and
        ' the sheet prints at about 608x900 from the margin's top-left corner.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' CInt rounds to the nearest whole pixel, with halves going to the even neighbour.
        ' Whatever width or height of the margin area the scaled sheet does not use stays blank.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        e.Graphics.DrawImage(PictureBox1.Image, rect)

        '印刷するページが続くか (もっと印刷する場合はtrue)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws "{" from a white 30x60 tile stretched to 30 x bai onto g3, with its top-left at (xx -
    ''' 10, yy - 13). Example: bai = 150 stretches the brace 2.5 times. The tile is opaque and hides
    ''' whatever lies under it.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)

        ' Each call builds and disposes its own 30x60 tile, so nothing carries from one brace to
        ' the next. Only g3 keeps the stretched result.
        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        ' A new Bitmap starts transparent. Filling it white first is what makes the stretched tile
        ' opaque.
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()


    End Sub
    ''' <summary>
    ''' As kakko but onto the sheet. Because the tile is opaque, callers draw the brace before the
    ''' equations to its right.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)

        Dim img As New Bitmap(30, 60)
        Dim g As Graphics = Graphics.FromImage(img)
        g.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g.DrawString("{", fntc, Brushes.Black, 0, 0)

        ' The local g shadows the field inside this method, so Me.g is needed to reach the sheet's
        ' Graphics. Without Me, the call would go to the tile's own Graphics instead of the sheet.
        Me.g.DrawImage(img, xx - 10, yy - 13, 30, bai)
        g.Dispose()
        img.Dispose()


    End Sub


    ''' <summary>
    ''' Draws one formula string onto the sheet at (xx, yy). Single characters act as layout
    ''' markers, and lines wrap 40 px lower. su sets the wrap width. Paired markers ($ &amp; @ ¢ and
    ''' # with /) must be closed.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)


        ' Scratch tile shared by the four bracket markers in this call. Each use clears it white,
        ' draws one glyph at a small negative x, and stretches the 50x100 tile to 50x200 onto the
        ' sheet. The tile is disposed only after the loop.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        Dim bai As Integer
        bai = 40

        ' Everything moves 12 px down, so raised marks and numerators drawn at yy - 12 end up near
        ' the caller's y rather than above it.
        yy = 12 + yy
        Dim ox As Integer, kx As Integer, dx As Integer, n As Integer, cx As Integer
        Dim x As Integer, y As Integer
        Dim st2 As String, st3 As String, st4 As String

        Dim idx1 As Integer, idx2 As Integer
        Dim kx2 As Integer, kx3 As Integer, kx4 As Integer, n3 As Integer
        Dim nn As Integer, nn1 As Integer, nn2 As Integer
        Dim ox4 As Integer, ox5 As Integer
        ' Testopen is local, so it starts False on every call. Þ, ß or á can switch it on, and it
        ' then stays on for the rest of this call only.
        Dim Testopen As Boolean

        ox = 0
        kx = 0

        ' The loop count is fixed here from the starting length. Each pass removes the first
        ' character at the bottom. Multi-character runs are consumed inside one pass, and spaces
        ' are appended, so st stays long enough for every remaining pass. The extra trailing
        ' spaces are drawn as blank 14 px cells.
        For x = 1 To st.Length


            ' Þ and Ý only switch Testopen on and off. They draw nothing and add no width.
            ' Testopen lowers fraction denominators by 4 px.
            If Mid(st, 1, 1) = "Þ" Then
                Testopen = True
            ElseIf Mid(st, 1, 1) = "Ý" Then
                Testopen = False

                'グリフ
            ElseIf Mid(st, 1, 1) >= "a" And Mid(st, 1, x) < "{" Then
                ' Letters go in italic fonttype3, 4 px above yy. m and w advance 22 px and other
                ' letters 15 px, and each counts as one wrap unit whatever its width.
                Me.g.DrawString(Mid(st, 1, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 2)
                If Mid(st, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                    ox = ox + 22
                Else
                    ox = ox + 15
                End If
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "$" Then
                ' Paired marker "$text$". The opener is dropped and 3 spaces added. Then the run
                ' is cut out and len+2 spaces added, leaving the closing "$" for the removal at
                ' the bottom. A missing closing marker makes IndexOf return -1, and Strings.Left
                ' then throws. Example: "$ab$" draws "ab" in italic fnti, ox += 64, kx += 2.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("$")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2
                    st3 = st3 & " "
                Next cx
                ' Example: "$ab$x" gets 5 passes. The first draws "ab" and leaves "$x" plus
                ' padding, and the bottom removal then drops that "$". The second pass draws x.
                ' The last three draw padding spaces, each a blank 14 px, one-unit cell.
                st = st.Remove(0, n) & st3

                Me.g.DrawString(st2, fnti, Brushes.Black, xx + ox + 3, yy)
                ox = ox + st2.Length * 32
                kx = kx + st2.Length

            ElseIf Mid(st, 1, 1) = "Ò" Then

                ' Ò and Ó draw a small 2 or 3 in fonttype2, raised 12 px above yy. Both advance 12
                ' px and count one unit.
                Me.g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then


                Me.g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "~" Then

                'abcの下に付加される文字
                Me.g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy)

                ' ~ and ¡ draw small digits (3 and 4) like Ò and Ó, but level with yy instead of
                ' raised, and with the same 12 px advance.
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "¡" Then

                'abcの下に付加される文字
                Me.g.DrawString("4", fonttype2, Brushes.Black, xx + ox + 3, yy)

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Í" Then


                ' Each bracket tile is stretched to 50x200, so the bracket covers 200 px downward
                ' from 12 px above yy. Being opaque white, it hides anything already drawn in that
                ' area. Because the advance is only 11 or 12 px, glyphs drawn afterwards paint
                ' over the tile's right side and stay visible.
                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                Me.g.DrawImage(img1, xx + ox + 5, yy - 12, 50, 200)

                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ì" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                Me.g.DrawImage(img1, xx + ox + 3, yy - 12, 50, 200)

                ' Closing brackets advance 14 - 5 + 3 = 12 px. Opening ones advance 11 px.
                ox = ox + 14 - 5 + 3
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "Ú" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                Me.g.DrawImage(img1, xx + ox + 5, yy - 12, 50, 200)


                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ù" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                Me.g.DrawImage(img1, xx + ox + 3, yy - 12, 50, 200)


                ox = ox + 14 - 5 + 3
                kx = kx + 1


            ElseIf Mid(st, 1, 1) = "&" Then
                ' Root run "&text&": it is cut out the same way as a $ run. Then a √ in fnt is
                ' drawn at yy and advances 19 px, each radicand character is laid out one at a
                ' time, and an overline is drawn after the inner loop.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("&")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3

                Me.g.DrawString("√", fnt, Brushes.Black, xx + ox + 3, yy)


                ox = ox + 19
                kx = kx + 1

                'keisan1
                st4 = st2
                ' st4 is a copy eaten from the front, so each pass reads its next character with
                ' Mid(st4, 1, 1). st stays exactly as the cut left it.
                For y = 1 To st2.Length


                    ' 右上付き
                    If Mid(st4, 1, 1) >= "a" And Mid(st4, 1, x) < "{" Then
                        Me.g.DrawString(Mid(st4, 1, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 3)
                        If Mid(st4, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                            ox = ox + 18
                        Else
                            ox = ox + 18
                        End If
                        kx = kx + 1
                    ElseIf Mid(st4, 1, 1) = "^" Then
                        ' A ^ inside a root gives a small 2 in fntt at body height, 10 px wide.
                        ' Unlike the outer ^, it ignores the chosen font set.
                        Me.g.DrawString("2", fntt, Brushes.Black, xx + ox, yy)
                        ox = ox + 10
                        kx = kx + 1


                    ElseIf Mid(st4, 1, 1) >= "'" And Mid(st4, 1, 1) < ":" Then

                        ' The range "'" up to "9" covers the digits and ( ) * + , - . / in
                        ' character order. All of these advance 15 px inside a root.
                        Me.g.DrawString(Mid(st4, 1, 1), fonttype1, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 15
                        kx = kx + 1


                    Else

                        ' Anything else in a radicand, full-width characters included, takes 23 px
                        ' and one unit. The main loop's byte-count rule does not apply inside a
                        ' root.
                        Me.g.DrawString(Mid(st4, 1, 1), fonttype1, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 23
                        kx = kx + 1

                    End If
                    st4 = st4.Remove(0, 1)
                Next y

                ' The overline's left end is estimated as 16 px per character back from the end,
                ' not from the widths just added. Example: "&12&" adds 30 px of digits, and the
                ' line starts 22 px left of ox and ends 5 px right of it.
                Me.g.DrawLine(pen1b, xx + ox - st2.Length * 16 + 10, yy + 1, xx + ox + 5, yy + 1)


            ElseIf Mid(st, 1, 1) = "@" Then
                ' Plain run "@text@" in fonttype1, 16 px per character.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("@")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3

                Me.g.DrawString(st2, fonttype1, Brushes.Black, xx + ox + 3, yy)

                ox = ox + st2.Length * 16
                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "¢" Then
                ' "¢text¢" is a plain run with an arc over it. The arc is 24 px wide for two
                ' characters and 36 px otherwise. GDI+ measures angles clockwise from the x-axis,
                ' so 185 to 355 degrees is the upper half of the ellipse.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("¢")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3
                Me.g.DrawString(st2, fonttype1, Brushes.Black, xx + ox + 3, yy)

                If st2.Length = 2 Then
                    Me.g.DrawArc(pen1b, xx + ox + 8, yy - 2, 24, 10, 185, 170)
                Else
                    Me.g.DrawArc(pen1b, xx + ox + 8, yy - 2, 36, 10, 185, 170)

                End If


                ox = ox + st2.Length * 16


                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "Æ" Then


                ' ± made from "+" and "-" drawn 10 px apart. The pair is 17 px wide.
                Me.g.DrawString("+", fonttype1, Brushes.Black, xx + ox + 3, yy - 2)

                Me.g.DrawString("-", fonttype1, Brushes.Black, xx + ox + 3, yy + 8)


                ox = ox + 17
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "^" Then
                ' Small "2" at body height, unlike the raised one from "Ò".
                Me.g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ò" Then


                Me.g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)


                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then


                Me.g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)

                ox = ox + 12
                kx = kx + 1


            ElseIf Mid(st, 1, 1) = "#" Then
                ' Fraction "#numerator/denominator#". Both "/" and the closing "#" are required,
                ' or Strings.Left gets -1 and throws. A numerator of "0" is drawn as a single "0".
                ' A denominator of "1" draws only the numerator inline with no bar. Anything else
                ' is stacked over a bar.
                st = st.Remove(0, 1) & "  "
                n = st.IndexOf("/")
                st2 = Strings.Left(st, n)
                ' The padding added after each cut mixes ASCII spaces with one full-width space. A
                ' later pass draws that full-width space as a blank 28 px cell worth 2 wrap units,
                ' so the padding behind a fraction reaches the wrap limit sooner than plain spaces
                ' would.
                st = st.Remove(0, n + 1) & "                   　  "
                n = st.IndexOf("#")
                st3 = Strings.Left(st, n)
                st = st.Remove(0, n) & "                    　 "
                ' 2 px gap before every fraction, mirrored in GyouIti so "=" offsets still match.
                ox = ox + 2

                If st2 = "0" Then
                    Me.g.DrawString("0", fonttype1, Brushes.Black, xx + ox, yy)
                    ' Example: "#0/5#" draws a single 0 and adds 2 + 15 px and one unit. The
                    ' denominator is discarded.
                    ox = ox + 15
                    kx = kx + 1

                ElseIf st3 = "1" Then
                    ' Example: "#12/1#" draws 12 inline at 15 px per character, so ox grows by 2 +
                    ' 30 and kx by 2.
                    Me.g.DrawString(st2, fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + st2.Length * 15
                    kx = kx + st2.ToString.Length

                ElseIf st2.ToString.Length < st3.ToString.Length Then

                    ' idx1 shifts the numerator right to centre it over the longer denominator, by
                    ' 7 px per missing character, which is half the 14 px numerator step. Example:
                    ' "#1/12#" gives idx1 = 7.
                    idx1 = (st3.ToString.Length - st2.ToString.Length) * 7
                    ' kx2 is the absolute x of the next numerator glyph. It starts 5 px into the
                    ' fraction and grows by 17 for √, 10 for small digits and 14 otherwise. The
                    ' denominator instead steps a fixed 15 px from xx + ox + 5.
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then
                            Me.g.DrawString("√", fonttype1, Brushes.Black, kx2 + idx1, yy - 12)
                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2
                            ' ox5 is where the numerator's root bar starts. ox4 is the number of
                            ' characters from the root to the end. The bar drawn after the loop is
                            ' 15 px per such character less 7.
                            ox5 = kx2
                            ox4 = st2.Length - st2.IndexOf("√")


                        ElseIf st2.Substring(y, 1) = "Æ" Then

                            ' Æ in a numerator stacks + over -, 10 px apart. The pair sits 12 px
                            ' higher than the inline ± and advances 14 px.
                            Me.g.DrawString("+", fonttype1, Brushes.Black, kx2 + idx1, yy - 14)
                            Me.g.DrawString("-", fonttype1, Brushes.Black, kx2 + idx1, yy - 4)
                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then
                            ' ^ and ~ in a numerator give a small 2 or 3 at yy - 12, 4 px into the
                            ' cell, and advance 10 px.
                            Me.g.DrawString("2", fonttype2, Brushes.Black, kx2 + idx1 + 4, yy - 12)
                            kx2 = kx2 + 10

                        ElseIf st2.Substring(y, 1) = "~" Then
                            Me.g.DrawString("3", fonttype2, Brushes.Black, kx2 + idx1 + 4, yy - 12)
                            kx2 = kx2 + 10


                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then

                            ' Numerator letters sit at yy - 15 in fonttype3. Other characters sit
                            ' at yy - 12 in fonttype1. Both advance 14 px.
                            Me.g.DrawString(st2.Substring(y, 1), fonttype3, Brushes.Black, kx2 + idx1, yy - 12 - 5 + 2)

                            kx2 = kx2 + 14


                        Else

                            Me.g.DrawString(st2.Substring(y, 1), fonttype1, Brushes.Black, kx2 + idx1, yy - 12)

                            kx2 = kx2 + 14

                        End If
                        ' Once a root has been seen (n3 = 6), each later + or - sets nn2 to its
                        ' left edge plus 5, so the last such sign wins.
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14
                            End If
                        End If



                    Next y
                    If st2.IndexOf("√") >= 0 Then

                        ' Example: "√3" over a three-character denominator, with s = xx + ox + 5,
                        ' gives idx1 = 7, ox5 = s + 17 and ox4 = 2. The bar runs from s + 24,
                        ' where the 3 is drawn, to s + 47.
                        Me.g.DrawLine(pen1b, ox5 + idx1, yy - 11, ox5 + idx1 + 15 * ox4 - 7, yy - 11)

                    End If
                    ' The denominator row sits 23 px below the numerator and uses a fixed 15 px
                    ' per character whatever the glyph.
                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then


                            Me.g.DrawString((st3.Substring(y, 1)), fonttype3, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 12 - 5 + 2)


                        ElseIf st3.Substring(y, 1) = "^" Then
                            ' ^ and ~ in a denominator draw a small 2 or 3 5 px into their cell
                            ' and 2 px below the denominator row, still within the fixed 15 px
                            ' step.
                            Me.g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 5 + 5 + 15 * y, 23 + yy - 12 + 2)

                        ElseIf st3.Substring(y, 1) = "~" Then
                            Me.g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 5 + 5 + 15 * y, 23 + yy - 12 + 2)

                        ElseIf st3.Substring(y, 1) = "ß" Then
                            ' ß and á draw a root in the denominator with a 10 or 25 px bar. They
                            ' also switch Testopen on, so the rest of the denominator drops 4 px
                            ' under that bar. Only Ý switches it off again, so the drop carries
                            ' into later fractions in the same call.
                            Me.g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 8)
                            Testopen = True
                            ' Example: ß as the first denominator character (y = 0) draws √ at xx
                            ' + ox + 5 and a bar from xx + ox + 30 to xx + ox + 40, at yy + 16. á
                            ' lengthens the bar so that it ends at xx + ox + 55.
                            Me.g.DrawLine(pen1b, xx + ox + 15 + 15 * (y + 1), 25 + yy - 9, xx + ox + 15 + 15 * (y + 1) + 10, 25 + yy - 9)

                        ElseIf st3.Substring(y, 1) = "á" Then
                            Me.g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 8)
                            Testopen = True
                            Me.g.DrawLine(pen1b, xx + ox + 15 + 15 * (y + 1), 25 + yy - 9, xx + ox + 15 + 15 * (y + 1) + 25, 25 + yy - 9)

                        Else
                            ' Testopen may already be True from a Þ earlier in the string or from
                            ' a root earlier in this call. In that case the character drops from
                            ' yy + 11 to yy + 15.
                            If Testopen = False Then
                                Me.g.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 12)
                            Else
                                Me.g.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 8)
                            End If


                        End If

                    Next y
                    ' Bar length follows the longer denominator: 13 px per character plus 5. The
                    ' bar sits at yy + 13, between the two rows.
                    idx2 = st3.ToString.Length * 13 + 5

                    Me.g.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + idx2 + 13, 25 + yy - 12)
                    ' Example: "#1/12#" gives idx2 = 31 and a bar from ox + 5 to ox + 44. ox
                    ' advances 43 on top of the 2 px gap, and kx grows by 3.
                    ox = ox + idx2 + 7 + 5

                    kx = kx + st3.ToString.Length + 1

                Else
                    ' st2.ToString.lenth > st3.tostringlenth 

                    idx1 = (st2.ToString.Length - st3.ToString.Length) * 7
                    ' Here the numerator is at least as long as the denominator. The numerator
                    ' starts at kx2 with no shift. The denominator moves right by idx1, 7 px per
                    ' missing character, plus nn, which is 2 px when the numerator holds a root.
                    ' Equal lengths give idx1 = 0.
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then
                            '      ruuto
                            Me.g.DrawString("√", fonttype1, Brushes.Black, kx2, yy - 12)
                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2
                        ElseIf st2.Substring(y, 1) = "Æ" Then
                            '                        soubou
                            Me.g.DrawString("+", fonttype1, Brushes.Black, kx2, yy - 14)
                            Me.g.DrawString("-", fonttype1, Brushes.Black, kx2, yy - 4)
                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then
                            Me.g.DrawString("2", fonttype2, Brushes.Black, kx2 + 4, yy - 12)
                            kx2 = kx2 + 10

                        ElseIf st2.Substring(y, 1) = "~" Then
                            Me.g.DrawString("3", fonttype2, Brushes.Black, kx2 + 4, yy - 12)
                            kx2 = kx2 + 10


                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then


                            ' Letters in this branch sit at yy - 17, 2 px higher than in the
                            ' shorter-numerator branch.
                            Me.g.DrawString(st2.Substring(y, 1), fonttype3, Brushes.Black, kx2, yy - 12 - 5)

                            kx2 = kx2 + 14


                        Else

                            Me.g.DrawString(st2.Substring(y, 1), fonttype1, Brushes.Black, kx2, yy - 12)

                            kx2 = kx2 + 14
                        End If
                        ' nn2 marks the last "+" or "-" after a root: that sign's left edge plus
                        ' 5.
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14

                            End If
                        End If



                    Next y
                    ' The root bar runs from 20 px past the root start to just before a following
                    ' "+" or "-", or to the end of the numerator. Example: "√3+1" puts the root at
                    ' s, kx3 = s+20 and nn2 = s+36, so the bar covers only the 3.
                    If n3 = 6 Then
                        nn1 = kx2 + 5
                        If nn1 > nn2 And nn2 > 0 Then
                            Me.g.DrawLine(pen1b, kx3, yy - 11, nn2, yy - 11)
                        Else
                            Me.g.DrawLine(pen1b, kx3, yy - 11, nn1, yy - 11)
                        End If

                    End If


                    ' Example: "#123/4#" gives idx1 = 14, so the 4 starts 14 px in, under the
                    ' numerator's 2.
                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then


                            Me.g.DrawString((st3.Substring(y, 1)), fonttype3, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 12 - 5 + 2)


                        ElseIf st3.Substring(y, 1) = "^" Then
                            Me.g.DrawString("2", fonttype2, Brushes.Black, xx + ox + 5 + 5 + idx1 + nn + 15 * y, 23 + yy - 12 + 2)

                        ElseIf st3.Substring(y, 1) = "~" Then
                            Me.g.DrawString("3", fonttype2, Brushes.Black, xx + ox + 5 + 5 + idx1 + nn + 15 * y, 23 + yy - 12 + 2)

                        ElseIf st3.Substring(y, 1) = "ß" Then
                            Me.g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 8)
                            Testopen = True
                            Me.g.DrawLine(pen1b, xx + ox + 15 + idx1 + nn + 15 * (y + 1), 25 + yy - 9, xx + ox + 15 + idx1 + nn + 15 * (y + 1) + 10, 25 + yy - 9)

                        ElseIf st3.Substring(y, 1) = "á" Then
                            Me.g.DrawString("√", fonttype1, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 8)
                            Testopen = True
                            Me.g.DrawLine(pen1b, xx + ox + 15 + idx1 + nn + 15 * (y + 1), 25 + yy - 9, xx + ox + 15 + idx1 + nn + 15 * (y + 1) + 25, 25 + yy - 9)

                        Else
                            If Testopen = False Then
                                Me.g.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 12)
                            Else
                                Me.g.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 8)
                            End If


                        End If

                    Next y


                    ' Bar length from the numerator: 14 px per character plus 5, plus 6 more with
                    ' a root. Example: "12/5" gives idx1 = 7 and a bar from +5 to +40, and ox
                    ' advances 40.
                    idx2 = st2.ToString.Length * 14 + 5

                    Me.g.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + idx2 + 7 + n3, 25 + yy - 12)
                    ox = ox + idx2 + 7 + 5 + n3 - 5
                    ' In both stacked branches, kx grows by the longer side's length plus one,
                    ' which counts the bar.
                    kx = kx + st2.ToString.Length + 1

                End If

            Else

                ' Any other character is drawn in fonttype1 and sized by its Shift_JIS byte count.
                ' One byte means 14 px and 1 unit. Two bytes mean 28 px and 2 units. A two-byte
                ' "°" counts 2 units but advances only 12 px.
                Me.g.DrawString(Mid(st, 1, 1), fonttype1, Brushes.Black, xx + ox, yy)

                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ox = ox + 14
                    kx = kx + 1
                Else
                    If Mid(st, 1, 1) = "°" Then
                        ox = ox + 12
                    Else
                        ox = ox + 28
                    End If


                    kx = kx + 2
                End If

            End If

            ' Wrap rule. kx counts half-width units and a full-width character counts 2. Example:
            ' su = 35 breaks after 70 units (35 full-width characters) or once ox passes 945 px.
            If kx >= su * 2 Or ox > 27 * su Then

                ' Look-ahead so a full stop or comma never starts the next line. It is drawn at
                ' the end of this line instead and skipped. The appended space keeps the length
                ' unchanged.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    Me.g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ox, yy)

                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                dx = ox
                kx = 0

                ' Line pitch is bai, 40 px. ox restarts at xx.
                yy = yy + bai
                ox = 0

            End If
            ' Every branch, Þ and Ý included, ends here with the front character removed, so each
            ' pass consumes at least one character of st.
            st = st.Remove(0, 1)

        Next x
        g1.Dispose()
        img1.Dispose()

    End Sub

    ''' <summary>
    ''' Same marker language as gyou2, drawn onto g3, the 300x600 img3. Its radicand uses fntcc and
    ''' fnt instead of fonttype3 and fonttype1. "=", Þ, Ý, ß and á have no special meaning here.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim ox5 As Integer
        Dim ox4 As Integer
        ' Scratch tile for the bracket markers, used exactly as in gyou2 but copied onto g3.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        Dim bai As Integer = 40
        yy = 12 + yy
        Dim ox As Integer = 0
        Dim kx As Integer = 0
        Dim dx As Integer
        Dim x As Integer, y As Integer
        Dim n As Integer, kum As Integer
        Dim st2 As String, st3 As String, st4 As String
        Dim idx1 As Integer, idx2 As Integer
        Dim kx2 As Integer, kx3 As Integer, kx4 As Integer, n3 As Integer
        Dim nn As Integer, nn1 As Integer, nn2 As Integer

        For x = 1 To st.Length
            ' Letters are matched here by a plain a-to-z range. They use the same 22 px and 15 px
            ' advances as gyou2.
            If Mid(st, 1, 1) >= "a" And Mid(st, 1, 1) <= "z" Then


                g3.DrawString(Mid(st, 1, 1), fonttype3, Brushes.Black, xx + ox, yy - 6 + 2)

                If Mid(st, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                    ox = ox + 22
                Else
                    ox = ox + 15

                End If

                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "$" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("$")
                st2 = Strings.Left(st, n)
                st3 = ""
                For kum = 1 To st2.Length + 2
                    st3 = st3 & " "
                Next
                st = st.Remove(0, n) & st3
                ' Me.g3 and g3 name the same field, since this method declares no local g3.
                Me.g3.DrawString(st2, fnti, Brushes.Black, xx + ox + 3, yy)
                ox = ox + st2.Length * 32
                kx = kx + st2.Length

            ElseIf Mid(st, 1, 1) = "Ò" Then
                Me.g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then

                Me.g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "~" Then

                'abcの下に付加される文字
                g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy)

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "¡" Then

                'abcの下に付加される文字
                g3.DrawString("4", fonttype2, Brushes.Black, xx + ox + 3, yy)

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Í" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img1, xx + ox + 5, yy - 12, 50, 200)

                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ì" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + ox + 3, yy - 12, 50, 200)

                ox = ox + 14 - 5 + 3
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "Ú" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img1, xx + ox + 5, yy - 12, 50, 200)


                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ù" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img1, xx + ox + 3, yy - 12, 50, 200)


                ox = ox + 14 - 5 + 3
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("&")
                st2 = Strings.Left(st, n)
                st3 = ""
                For kum = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next
                st = st.Remove(0, n) & st3

                g3.DrawString("√", fnt, Brushes.Black, xx + ox + 3, yy)

                ox = ox + 19
                kx = kx + 1

                'keisan2
                st4 = st2
                For y = 1 To st2.Length


                    ' 右上付き
                    If Mid(st4, 1, 1) >= "a" And Mid(st4, 1, x) < "{" Then
                        g3.DrawString(Mid(st4, 1, 1), fntcc, Brushes.Black, xx + ox, yy - 6 + 3)
                        If Mid(st4, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                            ox = ox + 18
                        Else
                            ox = ox + 18
                        End If
                        kx = kx + 1
                    ElseIf Mid(st4, 1, 1) = "^" Then


                        g3.DrawString("2", fntt, Brushes.Black, xx + ox, yy)
                        ox = ox + 10
                        kx = kx + 1


                    ElseIf Mid(st4, 1, 1) >= "'" And Mid(st4, 1, 1) < ":" Then

                        g3.DrawString(Mid(st4, 1, 1), fnt, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 15
                        kx = kx + 1


                    Else

                        g3.DrawString(Mid(st4, 1, 1), fnt, Brushes.Black, xx + ox, yy - 6 + 7)
                        ox = ox + 23
                        kx = kx + 1

                    End If
                    st4 = st4.Remove(0, 1)
                Next y

                ' The overline uses the same 16 px-per-character estimate as gyou2, measured back
                ' from the final ox.
                g3.DrawLine(pen1b, xx + ox - st2.Length * 16 + 10, yy + 1, xx + ox + 5, yy + 1)


            ElseIf Mid(st, 1, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("@")
                st2 = Strings.Left(st, n)
                st3 = ""
                For kum = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next
                st = st.Remove(0, n) & st3
                g3.DrawString(st2, fonttype1, Brushes.Black, xx + ox + 3, yy)

                ox = ox + st2.Length * 16
                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("¢")
                st2 = Strings.Left(st, n)
                st3 = ""
                For kum = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next
                st = st.Remove(0, n) & st3
                g3.DrawString(st2, fonttype1, Brushes.Black, xx + ox + 3, yy)

                If st2.Length = 2 Then
                    g3.DrawArc(pen1b, xx + ox + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + ox + 8, yy - 2, 36, 10, 185, 170)

                End If


                ox = ox + st2.Length * 16
                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "Æ" Then


                g3.DrawString("+", fonttype1, Brushes.Black, xx + ox + 3, yy - 2)

                g3.DrawString("-", fonttype1, Brushes.Black, xx + ox + 3, yy + 8)


                ox = ox + 17
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy)
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ò" Then


                g3.DrawString("2", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)


                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then


                g3.DrawString("3", fonttype2, Brushes.Black, xx + ox + 3, yy - 12)

                ox = ox + 12
                kx = kx + 1


            ElseIf Mid(st, 1, 1) = "#" Then


                st = st.Remove(0, 1) & "  "
                n = st.IndexOf("/")
                st2 = Strings.Left(st, n)
                st = st.Remove(0, n + 1) & "                   　  "
                n = st.IndexOf("#")
                st3 = Strings.Left(st, n)
                st = st.Remove(0, n) & "                    　 "
                ' Same 2 px gap before each fraction as in gyou2.
                ox = ox + 2

                If st2 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + 15


                    kx = kx + 1

                ElseIf st3 = "1" Then
                    g3.DrawString(st2, fonttype1, Brushes.Black, xx + ox, yy)
                    ox = ox + st2.Length * 15
                    kx = kx + st2.ToString.Length

                ElseIf st2.ToString.Length < st3.ToString.Length Then

                    idx1 = (st3.ToString.Length - st2.ToString.Length) * 7
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    ' This numerator loop has no ~ case. A ~ falls to the plain branch and is
                    ' drawn as the character itself, 14 px wide.
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, kx2 + idx1, yy - 12)
                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2

                            ox5 = kx2
                            ox4 = st2.Length - st2.IndexOf("√")
                        ElseIf st2.Substring(y, 1) = "Æ" Then


                            g3.DrawString("+", fonttype1, Brushes.Black, kx2 + idx1, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, kx2 + idx1, yy - 4)
                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, kx2 + idx1 + 4, yy - 12)
                            kx2 = kx2 + 10


                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then


                            g3.DrawString((st2.Substring(y, 1)), fonttype3, Brushes.Black, kx2 + idx1, yy - 12 - 5 + 2)

                            kx2 = kx2 + 14


                        Else

                            g3.DrawString(st2.Substring(y, 1), fonttype1, Brushes.Black, kx2 + idx1, yy - 12)

                            kx2 = kx2 + 14
                        End If
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14
                            End If
                        End If

                    Next y
                    If st2.IndexOf("√") >= 0 Then
                        Me.g3.DrawLine(pen1b, ox5 + idx1, yy - 11, ox5 + idx1 + 15 * ox4 - 7, yy - 11)
                    End If

                    ' This denominator handles only letters and plain characters. ^, ~, ß and á
                    ' are drawn as themselves, and nothing drops by 4 px.
                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then

                            g3.DrawString((st3.Substring(y, 1)), fonttype3, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 12 - 5 + 2)

                        Else

                            g3.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + 15 * y, 23 + yy - 12)

                        End If

                    Next y
                    idx2 = st3.ToString.Length * 13 + 5
                    Me.g3.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + idx2 + 13, 25 + yy - 12)
                    ox = ox + idx2 + 7 + 5

                    kx = kx + st3.ToString.Length + 1

                Else


                    idx1 = (st2.ToString.Length - st3.ToString.Length) * 7
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then

                            g3.DrawString("√", fonttype1, Brushes.Black, kx2, yy - 12)
                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2
                        ElseIf st2.Substring(y, 1) = "Æ" Then

                            g3.DrawString("+", fonttype1, Brushes.Black, kx2, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, kx2, yy - 4)
                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then

                            g3.DrawString("2", fonttype2, Brushes.Black, kx2 + 4, yy - 12)
                            kx2 = kx2 + 10


                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then


                            ' Letters in this numerator sit at yy - 15, while gyou2's matching
                            ' branch uses yy - 17.
                            g3.DrawString((st2.Substring(y, 1)), fonttype3, Brushes.Black, kx2, yy - 12 - 5 + 2)

                            kx2 = kx2 + 14


                        Else

                            g3.DrawString(st2.Substring(y, 1), fonttype1, Brushes.Black, kx2, yy - 12)

                            kx2 = kx2 + 14
                        End If
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14

                            End If
                        End If
                    Next y
                    ' Root bar logic as in gyou2: it starts at kx3 and stops at the last sign
                    ' after the root, or 5 px past the last numerator glyph.
                    If n3 = 6 Then
                        nn1 = kx2 + 5
                        If nn1 > nn2 And nn2 > 0 Then
                            g3.DrawLine(pen1b, kx3, yy - 11, nn2, yy - 11)
                        Else
                            g3.DrawLine(pen1b, kx3, yy - 11, nn1, yy - 11)
                        End If

                    End If


                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then


                            g3.DrawString((st3.Substring(y, 1)), fonttype3, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 12 - 5 + 2)


                        Else

                            g3.DrawString(st3.Substring(y, 1), fonttype1, Brushes.Black, xx + ox + 5 + idx1 + nn + 15 * y, 23 + yy - 12)


                        End If

                    Next y


                    idx2 = st2.ToString.Length * 14 + 5

                    g3.DrawLine(pen1b, xx + ox + 5, 25 + yy - 12, xx + ox + idx2 + 7 + n3, 25 + yy - 12)
                    ox = ox + idx2 + 7 + 5 + n3 - 5
                    kx = kx + st2.ToString.Length + 1

                End If


            Else

                g3.DrawString(Mid(st, 1, 1), fonttype1, Brushes.Black, xx + ox, yy)

                ' Same byte-count width rule as gyou2: one byte gives 14 px and one unit, two
                ' bytes give 28 px (12 for °) and two units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ox = ox + 14
                    kx = kx + 1
                Else
                    If Mid(st, 1, 1) = "°" Then
                        ox = ox + 12
                    Else
                        ox = ox + 28
                    End If

                    kx = kx + 2
                End If
            End If

            ' Same wrap rule as gyou2: su*2 half-width units or 27*su px, then 40 px down.
            If kx >= su * 2 Or ox > 27 * su Then

                ' Same punctuation look-ahead as gyou2. The mark is drawn on img3 at the end of
                ' the current line.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then

                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + ox, yy)

                    st = st & " "
                    st = st.Remove(0, 1)

                End If
                dx = ox
                kx = 0
                yy = yy + bai
                ox = 0


            End If
            st = st.Remove(0, 1)
        Next x
        g1.Dispose()
        img1.Dispose()

    End Sub

    ''' <summary>
    ''' Measuring pass for gyou2. It walks the string with the same width and wrap rules but draws
    ''' nothing onto the sheet. It returns the x offset of the last "=" it reached, counted from the
    ''' start of that line. With no "=" it returns 0. The result never depends on xx or yy, which
    ''' only feed the local kx2, so callers may pass any position.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer

        ' The scratch tile receives bracket glyphs but is never copied anywhere, so those branches
        ' leave no mark. Their advances still match gyou2's.
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)

        Dim bai As Integer
        bai = 40

        yy = 12 + yy
        Dim ox As Integer, kx As Integer, dx As Integer, n As Integer, cx As Integer
        Dim x As Integer, y As Integer
        Dim st2 As String, st3 As String, st4 As String

        Dim idx1 As Integer, idx2 As Integer
        Dim kx2 As Integer, kx3 As Integer, kx4 As Integer, n3 As Integer
        Dim nn As Integer, nn1 As Integer, nn2 As Integer
        Dim ox4 As Integer, ox5 As Integer
        ' Testopen is kept in step with gyou2, but there it only moves glyphs up or down, so it
        ' never changes the returned offset.
        Dim Testopen As Boolean

        ox = 0
        kx = 0

        ' The pass count, padding and front removal are the same as in gyou2, so both walks see
        ' the same characters on the same passes. Their ox values therefore agree up to each "=".
        For x = 1 To st.Length


            If Mid(st, 1, 1) = "Þ" Then
                Testopen = True
            ElseIf Mid(st, 1, 1) = "Ý" Then
                Testopen = False

                'グリフ
            ElseIf Mid(st, 1, 1) >= "a" And Mid(st, 1, x) < "{" Then

                If Mid(st, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                    ox = ox + 22
                Else
                    ox = ox + 15
                End If
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "=" Then
                ' Records the offset, then advances 14 px as gyou2 does for "=", so the value is
                ' exactly where gyou2 draws it.
                GyouIti = ox
                ox = ox + 14
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "$" Then

                ' An "=" inside a $, &, @, ¢ or # run is cut out with the run and never recorded.
                ' Only an "=" reached by the outer loop sets the result.
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("$")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2
                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3

                ox = ox + st2.Length * 32
                kx = kx + st2.Length

            ElseIf Mid(st, 1, 1) = "Ò" Then

                ' Each advance here must equal the matching one in gyou2. If either changes alone,
                ' answer lines aligned on "=" drift apart by the difference.
                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "~" Then

                'abcの下に付加される文字

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "¡" Then

                'abcの下に付加される文字

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Í" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ì" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                ox = ox + 14 - 5 + 3
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "Ú" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)


                ox = ox + 11
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ù" Then


                g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)


                ox = ox + 14 - 5 + 3
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("&")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3

                ox = ox + 19
                kx = kx + 1

                'keisan1
                st4 = st2
                ' Radicand widths follow gyou2: 18 per letter, 10 for ^, 15 for "'" through "9",
                ' and 23 otherwise.
                For y = 1 To st2.Length


                    ' 右上付き
                    If Mid(st4, 1, 1) >= "a" And Mid(st4, 1, x) < "{" Then
                        If Mid(st4, 1, 1) = "m" Or Mid(st, 1, 1) = "w" Then
                            ox = ox + 18
                        Else
                            ox = ox + 18
                        End If
                        kx = kx + 1
                    ElseIf Mid(st4, 1, 1) = "^" Then
                        ox = ox + 10
                        kx = kx + 1

                    ElseIf Mid(st4, 1, 1) >= "'" And Mid(st4, 1, 1) < ":" Then


                        ox = ox + 15
                        kx = kx + 1


                    Else

                        ox = ox + 23
                        kx = kx + 1

                    End If
                    st4 = st4.Remove(0, 1)
                Next y


            ElseIf Mid(st, 1, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("@")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx
                st = st.Remove(0, n) & st3

                ox = ox + st2.Length * 16
                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                n = st.IndexOf("¢")
                st2 = Strings.Left(st, n)
                st3 = ""
                For cx = 1 To st2.Length + 2

                    st3 = st3 & " "
                Next cx

                st = st.Remove(0, n) & st3

                If st2.Length = 2 Then

                Else

                End If


                ox = ox + st2.Length * 16


                kx = kx + st2.Length
            ElseIf Mid(st, 1, 1) = "Æ" Then

                ox = ox + 17
                kx = kx + 1
            ElseIf Mid(st, 1, 1) = "^" Then

                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ò" Then


                ox = ox + 12
                kx = kx + 1

            ElseIf Mid(st, 1, 1) = "Ó" Then


                ox = ox + 12
                kx = kx + 1


            ElseIf Mid(st, 1, 1) = "#" Then
                st = st.Remove(0, 1) & "  "
                n = st.IndexOf("/")
                st2 = Strings.Left(st, n)
                st = st.Remove(0, n + 1) & "                   　  "
                n = st.IndexOf("#")
                st3 = Strings.Left(st, n)
                st = st.Remove(0, n) & "                    　 "
                ' The 2 px fraction gap keeps ox equal to gyou2's at every later "=".
                ox = ox + 2

                If st2 = "0" Then


                    ox = ox + 15

                    kx = kx + 1

                ElseIf st3 = "1" Then

                    ox = ox + st2.Length * 15
                    kx = kx + st2.ToString.Length

                ElseIf st2.ToString.Length < st3.ToString.Length Then

                    idx1 = (st3.ToString.Length - st2.ToString.Length) * 7
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then
                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2
                            ox5 = kx2
                            ox4 = st2.Length - st2.IndexOf("√")

                        ElseIf st2.Substring(y, 1) = "Æ" Then


                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then

                            kx2 = kx2 + 10

                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then

                            kx2 = kx2 + 14
                        Else

                            kx2 = kx2 + 14
                        End If
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14
                            End If
                        End If
                    Next y
                    If st2.IndexOf("√") > 0 Then
                    End If
                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then

                        ElseIf st3.Substring(y, 1) = "^" Then

                        ElseIf st3.Substring(y, 1) = "ß" Then

                            Testopen = True
                        ElseIf st3.Substring(y, 1) = "á" Then

                            Testopen = True
                        Else
                            If Testopen = False Then

                            Else

                            End If
                        End If
                    Next y
                    idx2 = st3.ToString.Length * 13 + 5

                    ' Same width as gyou2 when the denominator is longer: length * 13 + 5, then 12
                    ' more.
                    ox = ox + idx2 + 7 + 5

                    kx = kx + st3.ToString.Length + 1

                Else
                    ' st2.ToString.lenth > st3.tostringlenth

                    idx1 = (st2.ToString.Length - st3.ToString.Length) * 7
                    kx2 = xx + ox + 5
                    n3 = 0
                    kx3 = 0
                    kx4 = 0
                    nn = 0
                    nn2 = 0
                    For y = 0 To st2.Length - 1

                        If st2.Substring(y, 1) = "√" Then

                            kx3 = kx2 + 15 + 5
                            kx2 = kx2 + 15 + 2
                            n3 = 6
                            nn = 2

                        ElseIf st2.Substring(y, 1) = "Æ" Then

                            kx2 = kx2 + 14


                        ElseIf st2.Substring(y, 1) = "^" Then

                            kx2 = kx2 + 10


                        ElseIf st2.Substring(y, 1) >= "a" And st2.Substring(y, 1) <= "z" Then

                            kx2 = kx2 + 14
                        Else


                            kx2 = kx2 + 14
                        End If
                        If n3 = 6 Then
                            If st2.Substring(y, 1) = "+" Or st2.Substring(y, 1) = "-" Then
                                nn2 = kx2 + 5 - 14

                            End If
                        End If



                    Next y
                    If n3 = 6 Then
                        nn1 = kx2 + 5
                        If nn1 > nn2 And nn2 > 0 Then

                        Else

                        End If

                    End If


                    For y = 0 To st3.Length - 1

                        If st3.Substring(y, 1) >= "a" And st3.Substring(y, 1) <= "z" Then

                        ElseIf st3.Substring(y, 1) = "^" Then

                        ElseIf st3.Substring(y, 1) = "ß" Then

                            Testopen = True
                        ElseIf st3.Substring(y, 1) = "á" Then

                            Testopen = True
                        Else
                            If Testopen = False Then

                            Else

                            End If

                        End If

                    Next y


                    idx2 = st2.ToString.Length * 14 + 5

                    ' A root adds 6 px through n3. Example: "√3+1" over "2" gives idx2 = 61, so ox
                    ' grows by 2 + 74.
                    ox = ox + idx2 + 7 + 5 + n3 - 5
                    kx = kx + st2.ToString.Length + 1

                End If

            Else

                ' Same byte-count rule as gyou2: 14 px for one byte, and 28 px (12 for °) for two.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    ox = ox + 14
                    kx = kx + 1
                Else
                    If Mid(st, 1, 1) = "°" Then
                        ox = ox + 12
                    Else
                        ox = ox + 28
                    End If

                    kx = kx + 2
                End If
            End If

            ' A wrap resets ox to 0, so an "=" after a wrap reports its offset inside the wrapped
            ' line, not from xx.
            If kx >= su * 2 Or ox > 27 * su Then

                ' The punctuation is skipped without moving ox. This matches gyou2, which draws it
                ' at the line end before ox resets to 0.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                dx = ox
                kx = 0

                yy = yy + bai
                ox = 0

            End If
            st = st.Remove(0, 1)
        Next x
        g1.Dispose()
        img1.Dispose()

    End Function

    ''' <summary>
    ''' Builds the whole sheet on load from Form91's current state. Questions go in the top half (iy
    ''' 0) and answers from y 1040 of the 1310x1940 image. moniti(1) picks the layout: 1, 3, 4, or 5
    ''' to 9.
    ''' </summary>
    Private Sub Form97_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim i As Integer
        ' Elements 1 to 4 hold the four problem indices read from Form91's text boxes. Element 0
        ' is never set or read.
        Dim bearrs(4) As Integer

        ' Bold or regular font set: fonttype1 body, fonttype2 small digits, fonttype3 italic
        ' letters, fonttype4 title.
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

        Dim idx1 As Integer, kum As Integer
        Dim word1, word2, word3, word4, word5, word6, word7, word8, word9 As String
        Dim word94, wordv, wordv1, wordv2, wordv3, wordv4, wordw1, wordw7, wordw94 As String

        ' Only indices 0 to 100 are copied, though mondai has room up to 120.
        For i = 0 To 100

            mondai(i) = Form91.mondai(i)
            moniti(i) = Form91.moniti(i)
            monstkota(i) = Form91.monstkota(i)

            monkotas(i) = Form91.monkotas(i)

        Next i

        ' Text is converted implicitly to Integer, so blank or non-numeric text throws
        ' InvalidCastException. Layouts that read monstkota(bearrs(i) + 20) need each value
        ' between 0 and 80, since the copied arrays end at 100.
        bearrs(1) = Form91.TextBox3.Text
        bearrs(2) = Form91.TextBox4.Text
        bearrs(3) = Form91.TextBox5.Text
        bearrs(4) = Form91.TextBox6.Text
        ' 2 and 22 use the same drawing as layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' A new Bitmap starts fully transparent. Filling it white gives the sheet an opaque
        ' background for printing and the clipboard.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title line at y 10. With RadioButton40 checked, it is "小テスト" plus TextBox1 at x 190.
        ' Otherwise it is TextBox2 at x 100.
        If Form91.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form91.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else

            g.DrawString(Form91.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form91.RadioButton3.Checked Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            ' A 550x60 box at x 740, y 30 frames the name labels drawn at x 800, y 50.
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If

        Dim iy As Integer
        Dim ix As Integer

        ' From here on, iy is the vertical offset of the half being drawn: 1040 for answers and 0
        ' for questions. ix indents layout 1's answer steps 70 px past the problem column.
        iy = 1040
        ix = 70
        If Form91.RadioButton40.Checked Then
            g.DrawString("小テスト" & Form91.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + iy)


        Else

            g.DrawString(Form91.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + iy)
        End If
        If Form91.RadioButton3.Checked Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + iy)
            ' The answer half repeats the name box at the same x, 1040 px lower.
            g.DrawRectangle(pen1b, 740, 30 + iy, 550, 60)

        End If
        ' Layout 1 draws mondai(0), then four problems in a 2x2 grid. Each problem is prefixed
        ' "(n)", with n made full-width by StrConv.
        If moniti(1) = 1 Then


            ' The heading mondai(0) wraps at 20. Problems wrap at 30 in the question half and at
            ' 35 in the answer half.
            gyou2(0, 90, mondai(0), 20)

            ' 2x2 grid. Odd i goes left at x 0 and y 190*i - 10. Even i goes right at x 650 and y
            ' 190*i - 200. So (1) and (2) share y 180, and (3) and (4) share y 560.
            For i = 1 To 4


                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 30)

                Else


                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 30)

                End If

            Next i
        End If
        If moniti(1) = 1 Then


            ' Answer half of layout 1: the same grid 1040 px lower, with each problem followed by
            ' up to three step lines indented by ix.
            gyou2(0, 90 + iy, mondai(0), 20)


            For i = 1 To 4


                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 35)
                    ' Up to three answer steps per problem are stored at the problem index, +10
                    ' and +20. Each goes 50 px below the last, with "=" in front. Empty entries
                    ' are skipped, and so is Nothing, since VB compares Nothing equal to "".
                    If monstkota(bearrs(i)) <> "" Then
                        gyou2(ix + 650, 190 * i + iy - 200 + 50, "=" + monstkota(bearrs(i)), 35)
                    End If
                    If monstkota(bearrs(i) + 10) <> "" Then
                        ' Step rows sit 50, 100 and 150 px below the problem row.
                        gyou2(ix + 650, 190 * i + iy + 50 - 200 + 50, "=" + monstkota(bearrs(i) + 10), 35)
                    End If
                    If monstkota(bearrs(i) + 20) <> "" Then
                        gyou2(ix + 650, 190 * i + iy + 100 - 200 + 50, "=" + monstkota(bearrs(i) + 20), 35)
                    End If

                Else


                    ' Example: problem (1) lands at y 1220, and its steps at 1270, 1320 and 1370.
                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 35)
                    If monstkota(bearrs(i)) <> "" Then
                        gyou2(ix, 190 * i + 190 + iy - 200 + 50, "=" + monstkota(bearrs(i)), 35)
                    End If
                    If monstkota(bearrs(i) + 10) <> "" Then
                        gyou2(ix, 190 * i + 190 + iy + 50 - 200 + 50, "=" + monstkota(bearrs(i) + 10), 35)
                    End If
                    If monstkota(bearrs(i) + 20) <> "" Then
                        gyou2(ix, 190 * i + 190 + iy + 100 - 200 + 50, "=" + monstkota(bearrs(i) + 20), 35)
                    End If

                End If

            Next i
        End If

        iy = 0
        Dim ixx As Integer
        Dim gyourei2 As Integer
        ' ixx shifts layout 4's pieces sideways. It is 0 in both halves.
        ixx = 0
        ' moniti(10) = 3 lengthens the layout-4 rule by 30 px.
        If moniti(10) = 3 Then
            gyourei2 = 30

        Else

            gyourei2 = 0

        End If

        ''三角から三角 
        If moniti(1) = 4 Then

            ' Layout 4 uses the same 2x2 grid as layout 1, but each problem is drawn as three
            ' pieces around a horizontal rule instead of as one line.
            gyou2(0, 90, mondai(0), 20)


            For i = 1 To 4

                word1 = ""
                word4 = ""
                word5 = ""
                ' mondai(b) must hold two "\" here, giving word1, word4 and word5. With fewer,
                ' IndexOf returns -1 and Substring throws.
                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word4 = word9.Substring(0, idx1)
                word5 = word9.Substring(idx1 + 1)
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650 + ixx, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    ' word4 sits at +100 and word5 at +140 on the row 30 px down, with word1 above
                    ' word5 at the row top. All three wrap at 15.
                    gyou2(650 + ixx + 100, 190 * i + iy - 200 + 30, word4, 15)
                    gyou2(650 + ixx + 100 + 40, 190 * i + iy - 200, word1, 15)
                    gyou2(650 + ixx + 100 + 40, 190 * i + iy - 200 + 30, word5, 15)
                    ' Example: i = 2 puts the rule at y 252, from x 750 to 930, or to 960 when
                    ' moniti(10) = 3.
                    g.DrawLine(pen1b, 650 + ixx + 100, 190 * i + iy - 200 + 72, 650 + ixx + 100 + 180 + gyourei2, 190 * i + iy - 200 + 72)


                Else

                    ' Odd problems take the left column, with the number at x 0 and the pieces
                    ' from x 100.
                    gyou2(0 + ixx, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ixx, 190 * i + 190 - 200 + iy + 30, word4, 15)
                    gyou2(100 + ixx + 40, 190 * i + 190 - 200 + iy, word1, 15)
                    gyou2(100 + ixx + 40, 190 * i + 190 - 200 + iy + 30, word5, 15)
                    g.DrawLine(pen1b, 100 + ixx, 190 * i + iy + 190 - 200 + 72, 100 + ixx + 180 + gyourei2, 190 * i + iy + 190 - 200 + 72)

                End If
            Next i
        End If

        iy = 1040
        ixx = 0

        If moniti(1) = 4 Then


            ' The answer half of layout 4 redraws the same pieces 1040 px lower and adds
            ' monkotas(b).
            gyou2(0, 90 + iy, mondai(0), 20)


            For i = 1 To 4

                word1 = ""
                word4 = ""
                word5 = ""
                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word4 = word9.Substring(0, idx1)
                word5 = word9.Substring(idx1 + 1)
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650 + ixx, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(650 + ixx + 100, 190 * i + iy - 200 + 30, word4, 15)
                    gyou2(650 + ixx + 100 + 40, 190 * i + iy - 200, word1, 15)
                    gyou2(650 + ixx + 100 + 40, 190 * i + iy - 200 + 30, word5, 15)
                    g.DrawLine(pen1b, 650 + ixx + 100, 190 * i + iy - 200 + 72, 650 + ixx + 100 + 180 + gyourei2, 190 * i + iy - 200 + 72)
                    ' The answer from monkotas goes 60 px down, under the rule.
                    gyou2(650 + ixx + 100 + 40, 190 * i + iy - 200 + 60, monkotas(bearrs(i)), 15)


                Else

                    gyou2(0 + ixx, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gyou2(100 + ixx, 190 * i + 190 - 200 + iy + 30, word4, 15)
                    gyou2(100 + ixx + 40, 190 * i + 190 - 200 + iy, word1, 15)
                    gyou2(100 + ixx + 40, 190 * i + 190 - 200 + iy + 30, word5, 15)
                    g.DrawLine(pen1b, 100 + ixx, 190 * i + iy + 190 - 200 + 72, 100 + ixx + 180 + gyourei2, 190 * i + iy + 190 - 200 + 72)
                    gyou2(100 + ixx + 40, 190 * i + iy + 190 - 200 + 60, monkotas(bearrs(i)), 15)


                End If
            Next i
        End If

        'gyoui
        idx1 = 0
        ' idx1 and kum are reset before layout 3. idx1 is set again only when a problem's first
        ' step is non-empty, so an empty first step keeps the previous problem's offset (0 for
        ' problem 1).
        kum = 20

        iy = 0


        If moniti(1) = 3 Then

            ' Layout 3's question half is drawn exactly like layout 1's.
            gyou2(0, 90, mondai(0), 20)

            For i = 1 To 4


                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 30)

                Else


                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 30)

                End If

            Next i

        End If

        iy = 1040

        ' Answer column for layout 3. The moniti(2) checks after it are not limited to layout 3,
        ' so they also move layouts 5 to 9 by 350 or 420 px.
        If moniti(1) = 3 Then
            ixx = 300
        End If
        If moniti(2) = 2 Then
            ixx = 350
        End If
        If moniti(2) = 3 Then
            ixx = 420
        End If

        If moniti(1) = 3 Then


            ' Answer half of layout 3: each problem line is drawn, then its steps in column ixx,
            ' 50 and 100 px apart, each shifted so that its "=" lines up with the first.
            gyou2(0, 90 + iy, mondai(0), 20)


            For i = 1 To 4


                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 35)
                    If monstkota(bearrs(i)) <> "" Then
                        ' The first answer line shares the problem's row at column ixx, with no
                        ' "=" added. The stored strings carry their own.
                        gyou2(ixx + 650, 190 * i + iy - 200, monstkota(bearrs(i)), 35)
                        ' idx1 is where the first answer line's "=" sits. Each following line is
                        ' drawn idx1 - kum further right so that its own "=" falls in the same
                        ' column. Example: first "=" at 120 and second at 40, so the second line
                        ' starts 80 px right and both "=" land at ixx + 650 + 120.
                        idx1 = GyouIti(ixx + 650, 190 * i + iy - 200, monstkota(bearrs(i)), 35)
                    End If
                    If monstkota(bearrs(i) + 10) <> "" Then
                        kum = GyouIti(ixx + 650, 190 * i + iy - 200, monstkota(bearrs(i) + 10), 35)
                        gyou2(ixx + 650 + idx1 - kum, 190 * i + iy - 200 + 50, monstkota(bearrs(i) + 10).ToString(), 35)
                    End If
                    If monstkota(bearrs(i) + 20) <> "" Then
                        kum = GyouIti(ixx + 650, 190 * i + iy - 200, monstkota(bearrs(i) + 20), 35)
                        gyou2(ixx + 650 + idx1 - kum, 190 * i + iy - 200 + 100, monstkota(bearrs(i) + 20), 35)
                    End If

                Else


                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")  " + mondai(bearrs(i)), 35)
                    If monstkota(bearrs(i)) <> "" Then
                        gyou2(ixx, 190 * i + 190 + iy - 200, monstkota(bearrs(i)), 35)
                        idx1 = GyouIti(ixx, 190 * i + 190 + iy - 200, monstkota(bearrs(i)), 35)
                    End If
                    If monstkota(bearrs(i) + 10) <> "" Then
                        ' When a step has no "=", GyouIti returns 0, so that step starts idx1 px
                        ' right of the column.
                        kum = GyouIti(ixx, 190 * i + 190 + iy - 200, monstkota(bearrs(i) + 10), 35)
                        gyou2(ixx + idx1 - kum, 190 * i + 190 + iy - 200 + 50, monstkota(bearrs(i) + 10), 35)
                    End If
                    If monstkota(bearrs(i) + 20) <> "" Then
                        kum = GyouIti(ixx, 190 * i + 190 + iy - 200, monstkota(bearrs(i) + 20), 35)
                        gyou2(ixx + idx1 - kum, 190 * i + 190 + iy - 200 + 100, monstkota(bearrs(i) + 20), 35)
                    End If

                End If

            Next i
        End If

        ' The question halves of layouts 5 to 8 start from iy 0.
        iy = 0


        ' Layouts 5 to 9: mondai(b) needs a "\" between its two equations. They are drawn 55 px
        ' apart at x + 86, beside a brace 150 px tall at x + 70 or x + 720.
        If moniti(1) = 5 Then


            gyou2(0, 90 + iy, mondai(0), 25)


            For i = 1 To 4

                word9 = mondai(bearrs(i))
                ' mondai(b) needs a "\" here. Without one, IndexOf returns -1 and Substring(0, -1)
                ' throws. Only the first "\" splits, and anything after it stays in word4.
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    ' Drawn before word1 and word4, which start at x + 86 beside the brace's white
                    ' tile, so the tile cannot cover them.
                    gkakko(720, 190 * i + iy + 10 - 200, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    ' Odd problems put the brace at x 70 and the equations at x 86 + ixx.
                    gkakko(70, 190 * i + 190 + iy + 10 - 200, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                End If

            Next i
            ' Answer half of layout 5: the question drawing is repeated 1040 px lower, and the
            ' working then fills the space to its right.
            iy = 1040
            gyou2(0, 90 + iy, mondai(0), 25)

            For i = 1 To 4

                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                ' monkotas(b) must be "first\second". It is printed as "first,second" lower down
                ' as the final answer.
                word9 = monkotas(bearrs(i))
                idx1 = word9.IndexOf("\")
                word2 = word9.Substring(0, idx1)
                word3 = word9.Substring(idx1 + 1)

                ' Layouts 5, 7 and 8 need four "\" here, giving five parts word5 to word9. Layouts
                ' 6 and 9 need two.
                word9 = monstkota(bearrs(i))
                idx1 = word9.IndexOf("\")
                word5 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word6 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word7 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word8 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)
                    ' The combined answer goes 400 px right and 210 px below the row top, under
                    ' the working.
                    gyou2(86 + ixx + 650 + 400, 190 * i + iy - 200 + 210, word2 + "," + word3, 20)
                    ' The working column starts 220 px past the equations. word5, word7 and word8
                    ' stack at +0, +30 and +60.
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200, word5, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 30, word7, 20)
                    ' word6 shares word7's row, 20 px to its left, so anything wider than 20 px
                    ' runs into word7.
                    gyou2(86 + ixx + 650 + 200, 190 * i + iy - 200 + 30, word6, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 60, word8, 20)
                    ' The last part is shown only when it differs from the trimmed fourth, so a
                    ' repeated result is not printed twice.
                    If Not word8.Trim = word9 Then


                        gyou2(86 + ixx + 650 + 250 + 70, 190 * i + iy - 200 + 90, word9, 20)

                    End If
                    ' The steps from b + 10 and b + 20 go 120 and 150 px down, at +250 and +320.
                    gyou2(86 + ixx + 650 + 250, 190 * i + iy - 200 + 120, monstkota(bearrs(i) + 10), 20)
                    gyou2(86 + ixx + 650 + 250 + 70, 190 * i + iy - 200 + 150, monstkota(bearrs(i) + 20), 20)
                    ' Rule under the three working rows at +0, +30 and +60, from x + 200 to x +
                    ' 400.
                    g.DrawLine(pen1b, 86 + ixx + 650 + 200, 190 * i + iy - 200 + 70, 86 + ixx + 650 + 400, 190 * i + iy - 200 + 70)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                    gyou2(86 + ixx + 400, 190 * i + 190 + iy - 200 + 210, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200, word5, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 30, word7, 20)
                    gyou2(86 + ixx + 200, 190 * i + 190 + iy - 200 + 30, word6, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 60, word8, 20)
                    If Not word8.Trim = word9 Then


                        gyou2(86 + ixx + 250 + 70, 190 * i + 190 + iy - 200 + 90, word9, 20)

                    End If
                    gyou2(86 + ixx + 250, 190 * i + 190 + iy - 200 + 120, monstkota(bearrs(i) + 10), 20)
                    gyou2(86 + ixx + 250 + 70, 190 * i + 190 + iy - 200 + 150, monstkota(bearrs(i) + 20), 20)
                    g.DrawLine(pen1b, 86 + ixx + 200, 190 * i + 190 + iy - 200 + 70, 86 + ixx + 400, 190 * i + 190 + iy - 200 + 70)

                End If
            Next i
        End If

        ' Layout 6 splits monstkota(b) into three parts aligned on "=". It adds the b + 10 step at
        ' +90 without alignment, and puts the combined answer 400 px right and 130 px down.
        If moniti(1) = 6 Then


            gyou2(0, 90 + iy, mondai(0), 25)


            For i = 1 To 4

                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                End If

            Next i

            iy = 1040
            gyou2(0, 90 + iy, mondai(0), 25)
            For i = 1 To 4


                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                word9 = monkotas(bearrs(i))
                idx1 = word9.IndexOf("\")
                word2 = word9.Substring(0, idx1)
                word3 = word9.Substring(idx1 + 1)

                word9 = monstkota(bearrs(i))
                idx1 = word9.IndexOf("\")
                word5 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word6 = word9.Substring(0, idx1)
                word8 = word9.Substring(idx1 + 1)


                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)
                    gyou2(86 + ixx + 650 + 400, 190 * i + iy - 200 + 130, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200, word5, 20)

                    ' Aligns word6 and word8 under word5 by their "=" signs, as in layout 3.
                    ' Example: word5 "=" at 90 and word6 "=" at 30, so word6 starts 60 px right of
                    ' word5.
                    idx1 = GyouIti(86 + ixx + 650 + 220, 190 * i + iy - 200, word5, 20)
                    kum = GyouIti(86 + ixx + 650 + 220, 190 * i + iy - 200, word6, 20)


                    gyou2(86 + ixx + 650 + 220 + idx1 - kum, 190 * i + iy - 200 + 30, word6, 20)

                    kum = GyouIti(86 + ixx + 650 + 220, 190 * i + iy - 200 + 60, word8, 20)

                    gyou2(86 + ixx + 650 + 220 + idx1 - kum, 190 * i + iy - 200 + 60, word8, 20)

                    ' The b + 10 step starts at the working column without alignment. Layout 6
                    ' draws nothing from b + 20.
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 90, monstkota(bearrs(i) + 10), 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                    gyou2(86 + ixx + 400, 190 * i + 190 + iy - 200 + 130, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200, word5, 20)

                    idx1 = GyouIti(86 + ixx + 220, 190 * i + iy - 200, word5, 20)

                    ' GyouIti ignores its y argument, so the different y values here do not change
                    ' kum.
                    kum = GyouIti(86 + ixx + 220, 190 * i + iy - 200 + 190 + 30, word6, 20)
                    gyou2(86 + ixx + 220 + idx1 - kum, 190 * i + 190 + iy - 200 + 30, word6, 20)

                    kum = GyouIti(86 + ixx + 220, 190 * i + iy - 200 + 190 + 60, word8, 20)
                    gyou2(86 + ixx + 220 + idx1 - kum, 190 * i + 190 + iy - 200 + 60, word8, 20)

                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 90, monstkota(bearrs(i) + 10), 20)

                End If
            Next i
        End If

        ' Layout 7 works in two blocks. monstkota(b) and monstkota(b + 10) each give four stacked
        ' pieces and a last part, and each block is closed by a rule. The b + 20 step goes under
        ' the equations.
        If moniti(1) = 7 Then


            gyou2(0, 90 + iy, mondai(0), 25)


            For i = 1 To 4

                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                End If

            Next i

            iy = 1040
            gyou2(0, 90 + iy, mondai(0), 25)
            For i = 1 To 4


                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                word9 = monkotas(bearrs(i))
                idx1 = word9.IndexOf("\")
                word2 = word9.Substring(0, idx1)
                word3 = word9.Substring(idx1 + 1)

                word9 = monstkota(bearrs(i))
                idx1 = word9.IndexOf("\")
                word5 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word6 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word7 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word8 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)

                ' Layouts 7 and 8 also split monstkota(b + 10) into five parts, which needs four
                ' "\". Entry b + 20 is optional and splits at one "\".
                wordv = monstkota(bearrs(i) + 10)
                idx1 = wordv.IndexOf("\")
                wordv1 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv2 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv3 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv4 = wordv.Substring(0, idx1)
                word94 = wordv.Substring(idx1 + 1)

                If monstkota(bearrs(i) + 20) <> "" Then
                    wordv = monstkota(bearrs(i) + 20)
                    idx1 = wordv.IndexOf("\")
                    wordw1 = wordv.Substring(0, idx1)
                    wordw94 = wordv.Substring(idx1 + 1)
                Else
                    ' Empty strings make gyou2 loop zero times, so these positions stay blank.
                    wordw1 = ""
                    wordw94 = ""
                End If

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)
                    gyou2(86 + ixx + 650 + 350, 190 * i + iy - 200 + 200, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200, word5, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 30, word6, 20)
                    ' word7 shares word6's row, 20 px to its left. This reverses the word6 and
                    ' word7 placement of layout 5.
                    gyou2(86 + ixx + 650 + 200, 190 * i + iy - 200 + 30, word7, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 60, word8, 20)

                    ' The last part goes 250 px right of the working, 20 px above the third row,
                    ' beside the rule.
                    gyou2(86 + ixx + 650 + 220 + 250, 190 * i + iy - 200 + 60 - 20, word9, 20)

                    ' The first rule, at +70, spans x + 200 to x + 450. The second block repeats
                    ' the pattern 100 px lower with wordv1 to wordv4 and word94, with its rule at
                    ' +170.
                    g.DrawLine(pen1b, 86 + ixx + 650 + 200, 190 * i + iy - 200 + 70, 86 + ixx + 650 + 450, 190 * i + iy - 200 + 70)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 100, wordv1, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 130, wordv2, 20)
                    gyou2(86 + ixx + 650 + 200, 190 * i + iy - 200 + 130, wordv3, 20)
                    gyou2(86 + ixx + 650 + 220, 190 * i + iy - 200 + 160, wordv4, 20)

                    ' word94 is the last part of the b + 10 split. It is placed like word9 but 100
                    ' px lower.
                    gyou2(86 + ixx + 650 + 220 + 250, 190 * i + iy - 200 + 160 - 20, word94, 20)


                    g.DrawLine(pen1b, 86 + ixx + 650 + 200, 190 * i + iy - 200 + 170, 86 + ixx + 650 + 450, 190 * i + iy - 200 + 170)

                    ' These two rows sit in the problem's own column at x + 86, under the
                    ' equations.
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 130, wordw1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 160, wordw94, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)
                    gyou2(86 + ixx + 350, 190 * i + 190 + iy - 200 + 200, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200, word5, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 30, word6, 20)
                    gyou2(86 + ixx + 200, 190 * i + 190 + iy - 200 + 30, word7, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 60, word8, 20)

                    gyou2(86 + ixx + 220 + 250, 190 * i + 190 + iy - 200 + 60 - 20, word9, 20)

                    g.DrawLine(pen1b, 86 + ixx + 200, 190 * i + 190 + iy - 200 + 70, 86 + ixx + 450, 190 * i + 190 + iy - 200 + 70)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 100, wordv1, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 130, wordv2, 20)
                    gyou2(86 + ixx + 200, 190 * i + 190 + iy - 200 + 130, wordv3, 20)
                    gyou2(86 + ixx + 220, 190 * i + 190 + iy - 200 + 160, wordv4, 20)

                    gyou2(86 + ixx + 220 + 250, 190 * i + 190 + iy - 200 + 160 - 20, word94, 20)


                    g.DrawLine(pen1b, 86 + ixx + 200, 190 * i + 190 + iy - 200 + 170, 86 + ixx + 450, 190 * i + 190 + iy - 200 + 170)

                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 130, wordw1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 160, wordw94, 20)

                End If
            Next i
        End If

        ' Layout 8 uses layout 7's question half and the same five-part splits of b and b + 10.
        If moniti(1) = 8 Then


            gyou2(0, 90 + iy, mondai(0), 25)


            For i = 1 To 4

                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                End If

            Next i

            iy = 1040
            gyou2(0, 90 + iy, mondai(0), 25)
            For i = 1 To 4


                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                word9 = monkotas(bearrs(i))
                idx1 = word9.IndexOf("\")
                word2 = word9.Substring(0, idx1)
                word3 = word9.Substring(idx1 + 1)

                word9 = monstkota(bearrs(i))
                idx1 = word9.IndexOf("\")
                word5 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word6 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word7 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word8 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)

                wordv = monstkota(bearrs(i) + 10)
                idx1 = wordv.IndexOf("\")
                wordv1 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv2 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv3 = wordv.Substring(0, idx1)
                wordv = wordv.Substring(idx1 + 1)
                idx1 = wordv.IndexOf("\")
                wordv4 = wordv.Substring(0, idx1)
                word94 = wordv.Substring(idx1 + 1)

                If monstkota(bearrs(i) + 20) <> "" Then
                    wordv = monstkota(bearrs(i) + 20)
                    idx1 = wordv.IndexOf("\")
                    wordw1 = wordv.Substring(0, idx1)
                    wordw94 = wordv.Substring(idx1 + 1)
                Else
                    wordw1 = ""
                    wordw94 = ""
                End If

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)
                    gyou2(86 + ixx + 650 + 350, 190 * i + iy - 200 + 200, word2 + "," + word3, 20)
                    ' Same structure as layout 7, with the working moved 100 px further right and
                    ' rules out to x + 550.
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200, word5, 20)
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200 + 30, word6, 20)
                    gyou2(86 + ixx + 650 + 300, 190 * i + iy - 200 + 30, word7, 20)
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200 + 60, word8, 20)

                    g.DrawLine(pen1b, 86 + ixx + 650 + 300, 190 * i + iy - 200 + 70, 86 + ixx + 650 + 550, 190 * i + iy - 200 + 70)
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200 + 100, wordv1, 20)
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200 + 130, wordv2, 20)
                    gyou2(86 + ixx + 650 + 300, 190 * i + iy - 200 + 130, wordv3, 20)
                    gyou2(86 + ixx + 650 + 320, 190 * i + iy - 200 + 160, wordv4, 20)


                    g.DrawLine(pen1b, 86 + ixx + 650 + 300, 190 * i + iy - 200 + 170, 86 + ixx + 650 + 550, 190 * i + iy - 200 + 170)

                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 130, wordw1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 160, wordw94, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)
                    gyou2(86 + ixx + 350, 190 * i + 190 + iy - 200 + 200, word2 + "," + word3, 20)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200, word5, 20)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200 + 30, word6, 20)
                    gyou2(86 + ixx + 300, 190 * i + 190 + iy - 200 + 30, word7, 20)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200 + 60, word8, 20)

                    g.DrawLine(pen1b, 86 + ixx + 300, 190 * i + 190 + iy - 200 + 70, 86 + ixx + 550, 190 * i + 190 + iy - 200 + 70)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200 + 100, wordv1, 20)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200 + 130, wordv2, 20)
                    gyou2(86 + ixx + 300, 190 * i + 190 + iy - 200 + 130, wordv3, 20)
                    gyou2(86 + ixx + 320, 190 * i + 190 + iy - 200 + 160, wordv4, 20)

                    g.DrawLine(pen1b, 86 + ixx + 300, 190 * i + 190 + iy - 200 + 170, 86 + ixx + 550, 190 * i + 190 + iy - 200 + 170)

                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 130, wordw1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 160, wordw94, 20)

                End If
            Next i
        End If

        If moniti(1) = 9 Then
            ' Question half for layout 9. iy is reset here because layout 5 leaves it at 1040.
            iy = 0

            gyou2(0, 90 + iy, mondai(0), 25)


            For i = 1 To 4

                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                End If

            Next i
            iy = 1040
            ' This heading wraps at 20, while layouts 5 to 8 wrap theirs at 25.
            gyou2(0, 90 + iy, mondai(0), 20)

            For i = 1 To 4


                word9 = mondai(bearrs(i))
                idx1 = word9.IndexOf("\")
                word1 = word9.Substring(0, idx1)
                word4 = word9.Substring(idx1 + 1)

                word9 = monkotas(bearrs(i))
                idx1 = word9.IndexOf("\")
                word2 = word9.Substring(0, idx1)
                word3 = word9.Substring(idx1 + 1)

                word9 = monstkota(bearrs(i))
                idx1 = word9.IndexOf("\")
                word5 = word9.Substring(0, idx1)
                word9 = word9.Substring(idx1 + 1)
                idx1 = word9.IndexOf("\")
                word6 = word9.Substring(0, idx1)
                word7 = word9.Substring(idx1 + 1)

                ' Layout 9 takes the b + 10 and b + 20 steps whole, without splitting them.
                word8 = monstkota(bearrs(i) + 10)
                wordw7 = monstkota(bearrs(i) + 20)


                'ハイフン
                If i Mod 2 = 0 Then
                    ' 偶数の時
                    If Not i = 10 Then
                        gyou2(650, 190 * i + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    Else
                        gyou2(650, 190 * i + iy - 200, "(10)", 35)
                    End If
                    gkakko(720, 190 * i + iy - 200 + 10, 150)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200, word1, 20)
                    gyou2(86 + ixx + 650, 190 * i + iy - 200 + 55, word4, 20)
                    ' word5 starts 180 px past the equations in layout 9, closer than the 220 px
                    ' of layouts 5 to 7.
                    gyou2(86 + ixx + 650 + 180, 190 * i + iy - 200, word5, 20)

                    ' Layout 9 aligns word6 and word7 under word5 by "=", drawn 50 and 100 px
                    ' lower in the larger wrap width 35.
                    idx1 = GyouIti(86 + ixx + 650 + 180, 190 * i + iy - 200, word5, 20)
                    kum = GyouIti(86 + ixx + 650 + 180, 190 * i + iy - 200 + 50, word6, 35)


                    gyou2(86 + ixx + 650 + idx1 - kum + 180, 190 * i + iy - 200 + 50, word6, 35)

                    kum = GyouIti(86 + ixx + 650 + 180, 190 * i + iy - 200 + 100, word7, 35)

                    gyou2(86 + ixx + 650 + idx1 - kum + 180, 190 * i + iy - 200 + 100, word7, 35)

                    ' The steps from b + 10 and b + 20 are indented to x + 230, 150 and 200 px
                    ' down. "first,second" follows at 270 px.
                    gyou2(86 + ixx + 650 + 230, 190 * i + iy - 200 + 150, word8, 35)
                    gyou2(86 + ixx + 650 + 230, 190 * i + iy - 200 + 200, wordw7, 35)

                    gyou2(86 + ixx + 650 + 180, 190 * i + iy - 200 + 270, word2 + "," + word3, 35)

                Else

                    gyou2(0, 190 * i + 190 + iy - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide) + ")", 35)
                    gkakko(70, 190 * i + 190 + iy - 200 + 10, 150)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200, word1, 20)
                    gyou2(86 + ixx, 190 * i + 190 + iy - 200 + 55, word4, 20)

                    gyou2(86 + ixx + 180, 190 * i + 190 + iy - 200, word5, 20)
                    idx1 = GyouIti(86 + ixx + 180, 190 * i + 190 + iy - 200, word5, 20)
                    kum = GyouIti(86 + ixx + 180, 190 * i + 190 + iy - 200 + 50, word6, 35)
                    gyou2(86 + ixx + idx1 - kum + 180, 190 * i + 190 + iy - 200 + 50, word6, 35)

                    kum = GyouIti(86 + ixx + 180, 190 * i + 190 + iy - 200 + 100, word7, 35)

                    gyou2(86 + ixx + idx1 - kum + 180, 190 * i + 190 + iy - 200 + 100, word7, 35)
                    gyou2(86 + ixx + 230, 190 * i + 190 + iy - 200 + 150, word8, 35)
                    gyou2(86 + ixx + 230, 190 * i + 190 + iy - 200 + 200, wordw7, 35)
                    gyou2(86 + ixx + 180, 190 * i + 190 + iy - 200 + 270, word2 + "," + word3, 35)

                End If
            Next i
        End If

        ' The PictureBox shows img itself. Printing and the clipboard both read PictureBox1.Image,
        ' so they get exactly this sheet.
        PictureBox1.Image = img


    End Sub

    ''' <summary>
    ''' Clicking the sheet offers to copy it. On Yes, the image, when present, goes to the clipboard
    ''' and a confirmation is shown.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show( _
             "クリックボードにコピーしますか？", _
             "", _
             MessageBoxButtons.YesNo, _
             MessageBoxIcon.Information _
         )

        If result = DialogResult.Yes Then
            With PictureBox1
                If .Image IsNot Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
