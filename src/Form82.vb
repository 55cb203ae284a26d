''' <summary>
''' Builds a printable worksheet image: the question sheet in the upper part of one 1310×1940 bitmap
''' and the matching answer sheet 1040 pixels lower, both filled from arrays and options copied from
''' Form81 when the form loads. Form82_Load picks a font set, copies the arrays and chooses a layout
''' by moniti(1). It places every heading, question and answer by calling gyou2, which typesets a
''' small character markup for fractions, roots, powers, brackets and italics; gkakko adds tall
''' braces, and GyouIti measures strings the way gyou2 advances so answer lines can be shifted to
''' line up their "=" signs. The fields fonttype1 to fonttype4 must be set before any of these
''' drawing routines run, and PictureBox1.Image is set only at the end of loading. The print button
''' scales that image onto one page, and clicking the picture copies it to the clipboard.
''' </summary>
Public Class Form82
    Private memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940) 'キャンバスサイズをず書き画面と同じにする。
    Public gc As Graphics = Graphics. _
           FromImage(canvas)

    ''' <summary>
    ''' img is the sheet itself. It matches PictureBox1's 1310×1940, so it is shown unscaled.
    ''' </summary>
    Private img As New Bitmap(1310, 1940)
    ''' <summary>
    ''' gyou2, gkakko and Form82_Load draw through g, so img collects the whole sheet, questions and
    ''' answers together. Form82_Load ends by handing img to PictureBox1, and the print and
    ''' clipboard handlers then read it from there.
    ''' </summary>
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' img3 is the target of kakko and gyou23.
    ''' </summary>
    Private img3 As New Bitmap(300, 600)
    ''' <summary>
    ''' kakko and gyou23 draw through g3 into img3, but Form82_Load shows only img, so anything
    ''' drawn here stays off the displayed and printed sheet unless it is copied onto img.
    ''' </summary>
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' These fonts are built once per form. Form82_Load copies one of two sets into fonttype1 to
    ''' fonttype4, while fnt, fnti, fntc, fntcc and fntt are also used directly by the drawing
    ''' routines and so look the same whichever set is chosen.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23) '小文字文字定義
    Private fnts As New Font("ＭＳ Ｐ明朝", 16) '小文字文字定義
    Private fnt As New Font("ＭＳ 明朝", 20) '文字定義
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold) '文字定義 

    ''' <summary>
    ''' These two title fonts become fonttype4: the bold one when Form81.RadioButton1 is checked,
    ''' the plain one otherwise. At 40 points they are twice the size of the body text.
    ''' </summary>
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40) '文字定義
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold) '文字定義 
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '斜体定義
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic) '斜体定義
    Private fntc As New Font("Times New Roman", 26) '小文字文字定義
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic) 'イタリック体
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic) 'イタリック体
    Private fntg As New Font("ＭＳ 明朝", 16) 'ルビ用文字定義
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20) '分数用
    Private fntt As New Font("ＭＳ Ｐゴシック", 12) '分数用
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)  '太字
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic) '数式立体
    ''' <summary>
    ''' pen1b draws every fraction bar, root overbar, arc, underline and name box in the routines
    ''' below, one pixel wide.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1) '黑のペン（太さ1）
    Private pen2b As New Pen(Color.Black, 2) '黑のペン（太さ2）
    Private pen3b As New Pen(Color.Black, 3) '黑のペン（太さ3）
    Private pen4b As New Pen(Color.Black, 4) '黑のペン（太さ4）
    Private hpen As New Pen(Color.Black, 1) '黑の補助線
    Private npen As New Pen(Color.Black, 1) '黑の補助線
    Private pen1r As New Pen(Color.Red, 1) '赤のペン（太さ1）
    Private rnd As New System.Random() ' 乱数オブジェクトの作成
    ''' <summary>
    ''' Filled from Form81. moniti(1) picks the layout, and moniti(2) and moniti(10) adjust offsets.
    ''' mondai holds the heading at 0 and the questions at 1 to 10, while monstkota and monkotas
    ''' hold the answers.
    ''' </summary>
    Public moniti(100) As Integer
    ''' <summary>
    ''' Layouts 5, 6 and 7 need monkotas(1) to monkotas(10) to hold one "\" each, separating two
    ''' values, while layout 4 draws each entry whole below its question's underline.
    ''' </summary>
    Public monkotas(100) As String
    Public mondai(120) As String
    ''' <summary>
    ''' For layouts 1, 2, 22 and 3, entries i, i + 10 and i + 20 are up to three answer lines for
    ''' question i, and an empty string skips that line. Layouts 5 to 7 instead pack several parts
    ''' into monstkota(i), split by "\".
    ''' </summary>
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Assigned in Form82_Load before anything is drawn. The drawing routines read them and must
    ''' not run before that.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font

    ''' <summary>
    ''' Byte count in Shift_JIS. A character the encoding cannot represent becomes a one-byte
    ''' replacement, so it counts as half-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' The encoding is looked up by name on each call. On .NET Framework Shift_JIS is available
        ' by default, while .NET Core and later need a code-page provider registered first.
        ' Example: "A" gives 1 and a full-width kana gives 2, which is how the last branch of
        ' gyou2 tells a 14-pixel character from a 28-pixel one.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength throws from
    ''' Substring.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Example: sRight("abcde", 2) starts at index 3 and returns "de", and an iLength of 0
        ' returns the empty string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Returns the whole string when iLength exceeds its length. A negative iLength throws from
    ''' Substring.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Example: sLeft("abcde", 2) returns "ab", and an iLength equal to the length returns the
        ' whole string.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' PrintDialog picks the printer and PageSetupDialog the paper. Printing happens only if both
    ''' return OK.
    ''' </summary>
    Private Sub Button1_Click(ByVal sender As Object, ByVal e As EventArgs) Handles Button1.Click
        ' A new PrintDocument is built on every click, so the PrintPage handler is attached once
        ' to each document and handlers never pile up across clicks.
        Dim pd As New System.Drawing.Printing.PrintDocument
        '印刷イベント時に呼び出されるイベントハンドラを追加する
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        'プリンタ、部数、用紙サイズ、向き等を設定する
        Dim print As New PrintDialog()
        ' Both dialogs are given the same pd, so the printer picked in the first and the paper and
        ' margins picked in the second act on one document, whose margin rectangle pd_PrintPage
        ' later reads as e.MarginBounds.
        print.Document = pd
        Dim dialog As New PageSetupDialog()
        dialog.Document = pd
        ' Margins are in hundredths of an inch, so 150 is 1.5 inches per side. They are set before
        ' the dialog opens so it starts with them.
        dialog.PageSettings.Margins.Top = 150
        dialog.PageSettings.Margins.Bottom = 150
        dialog.PageSettings.Margins.Right = 150
        dialog.PageSettings.Margins.Left = 150

        ' The dialogs open one after the other: cancelling the printer dialog skips the page
        ' setup, and cancelling either one prints nothing.
        If print.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If dialog.ShowDialog() = Windows.Forms.DialogResult.OK Then
                ' Print raises PrintPage for each page, and the handler below stops the job after
                ' the first.
                pd.Print()
            End If
        End If

    End Sub

    '印刷イベント発生時に実行される
    Private Sub pd_PrintPage(ByVal sender As Object, _
                             ByVal e As System.Drawing.Printing.PrintPageEventArgs)

        ' The whole sheet, questions and answers together, is scaled to fit the margin rectangle
        ' on one page, keeping its 1310:1940 proportions.
        Dim r As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Taking the smaller of the two ratios keeps the whole sheet inside the margins. Example:
        ' a 550 by 800 margin rectangle gives ratios 0.420 and 0.412, so scale is 0.412 and the
        ' sheet is drawn 540 by 800, touching the top and bottom margins with 10 units spare at
        ' the right.
        Dim scale As Double = Math.Min(r.Width / pimg.Width, r.Height / pimg.Height)
        ' r keeps the margin rectangle's top-left corner, so the sheet sits against the left and
        ' top margins and any spare room is left at the right or bottom, not split to centre it.
        r = New Rectangle(r.X, r.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        ' PictureBox1.Image is assigned at the end of Form82_Load.
        e.Graphics.DrawImage(PictureBox1.Image, r)
        ' Setting HasMorePages to False ends the job after this single page.
        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Draws "{" into a 30×60 scratch and stretches it to 30×bai onto g3, 10 pixels left of and 13
    ''' above (xx, yy). The white scratch background is opaque.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '縦に4マス分をとる括弧　bai=括弧の縦方向の長さ
        ' A fresh 30×60 scratch is made and disposed on each call, so no earlier glyph can show
        ' through a new brace.
        Dim img4 As New Bitmap(30, 60) '大きさを指定する。
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The scratch is stretched only vertically. Example: bai = 150 draws the 60-pixel scratch
        ' 150 pixels high, 2.5 times taller, while it stays 30 wide, and its top sits 13 pixels
        ' above yy.
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        ' The Graphics is released before the bitmap it draws on.
        g4.Dispose()
        img4.Dispose()

    End Sub
    ''' <summary>
    ''' Same as kakko but onto the sheet g. Form82_Load passes bai = 150, enough to span two lines
    ''' drawn 55 pixels apart.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '縦に4マス分をとる括弧　（お玉）
        Dim img4 As New Bitmap(30, 60) '大きさを指定する。
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Example: Form82_Load's call gkakko(70, 160, 150) for question 1 puts the image at x 60,
        ' y 147, covering y 147 to 297, beside text lines that gyou2 draws from y 162 and 217.
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()

    End Sub

    ''' <summary>
    ''' Draws the marked-up string st onto the sheet g from (xx, yy), wrapping at about su
    ''' full-width characters per line.
    ''' </summary>
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim bunbosu, bunsisu As String
        ' aa is the x advance from xx on the current line and k its width in half-width units, and
        ' both go back to 0 on a wrap. The fraction branch resets i, ii, j3, kk, kk2, jj2 and
        ' titokaigyou before use and assigns oo each time, while max and tito are set only when a
        ' √ appears in the upper part.
        Dim i, ii, jj, k, j3, oo, aa, max, kk, kk2, jj2, titokaigyou, tito As Integer
        Dim bunsuu2, bunsisu3 As Integer
        ' img5 is the scratch for the doubled brackets and braces, made once per call, wiped white
        ' by each bracket marker before reuse, and disposed when the loop ends.
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        Dim renten As Boolean
        renten = False

        ' gyoukankaku is the line pitch: after a wrap the next line begins 40 pixels lower than
        ' the one before.
        Dim gyoukankaku As Integer
        gyoukankaku = 40
        ' Text is drawn 12 pixels below the given y.
        yy = 12 + yy
        ' aa and k start at 0 for every call, so each string begins exactly at xx with an empty
        ' width count.
        aa = 0
        k = 0

        Dim renzoku As Integer

        ' The loop count is fixed at st's starting length, and each pass removes one character at
        ' the end. Multi-character markups cut their body out in one pass, so they append spaces
        ' to keep st from running empty, since Remove(0, 1) on an empty string throws.
        For jj = 1 To st.Length

            ' Two marker characters switch renten on and off. While it is on, characters below a
            ' fraction bar are drawn 4 pixels lower (yy + 15 instead of yy + 11). The flag is
            ' local to this call and is also set by a root mark below a bar, so it carries into
            ' later fractions in the same string.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                renten = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                renten = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, jj) < "{" Then

                ' Letters use fonttype3 raised 4 pixels. "m" and "w" advance 22 pixels, every
                ' other letter 15.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3,
                             Brushes.Black, xx + aa, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    aa = aa + 22
                Else
                    aa = aa + 15
                End If
                ' k counts width in half-width units, and the wrap test compares it with su * 2.
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then

                ' Markup "$body$": the opening mark is dropped and the body runs up to the closing
                ' mark. After the cut, around.Length + 2 spaces are appended. Example: "$ab$x"
                ' becomes "$x" plus seven spaces, and the closing mark goes at the end of this
                ' pass.
                st = st.Remove(0, 1) & "   "
                ' around will hold the body between the two marks, and around1 the run of spaces
                ' appended after the body is cut out.
                Dim around As String
                Dim around1 As String

                ' Without a closing "$", IndexOf returns -1 and Left throws. The same holds for
                ' "&", "@" and "¢", so every opening mark must be closed.
                i = st.IndexOf("$")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                ' The padding is two characters longer than the body. Later passes draw the
                ' surplus spaces through the last branch, each as a half-width space that adds 14
                ' to aa and 1 to k. Example: in "$ab$x" the first pass takes the markup, the
                ' second draws "x", and the last three draw spaces, 42 more pixels that can still
                ' make the line wrap.
                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                ' Remove(0, i) leaves the closing mark at the front of st, and the Remove(0, 1) at
                ' the bottom of the loop then drops it, so this single pass consumes the whole
                ' markup.
                st = st.Remove(0, i) & around1

                ' fnti is a fixed italic, so the bold option never changes how "$" bodies look.
                g.DrawString(around, fnti, Brushes.Black, xx + aa + 3, yy)
                ' Italic bodies advance a flat 32 pixels per character, twice the "@" rate.
                aa = aa + around.Length * 32
                ' k grows by the body length while aa grows by 32 per character, so for su = 35 a
                ' long italic body hits the 945-pixel limit at 30 characters, well before the
                ' 70-unit limit.
                k = k + around.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning
                ' These markers draw a small "2" or "3" in fonttype2, 12 pixels above ordinary
                ' text. "~" and "¡" draw "3" and "4" at text height.
                g.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                ' Each small digit marker advances 12 pixels and counts one unit in k, narrower
                ' than the 14 pixels of an ordinary half-width character.
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning
                g.DrawString("3", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                ' "~" and "¡" draw their digit in the small font but at text height, not raised
                ' like the two markers above.
                g.DrawString("3", fonttype2,
                             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2,
                             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then 'highのにannning
                ' The bracket is drawn into the 50×100 scratch and stretched to 50×200, twice the
                ' normal height, so it spans both levels of a fraction. The scratch is filled
                ' white first so the previous glyph is gone. The stretched image is opaque and
                ' covers anything already drawn in that 50×200 area, while text drawn later lands
                ' on top.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                ' The glyph is drawn 7 pixels left of the scratch's edge for an opening bracket
                ' and 4 for a closing one; together with the x offsets of 5 and 3 on the sheet,
                ' these set the gap to the neighbouring text and must change together with the
                ' advances.
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + aa + 5, yy - 12, 50, 200)

                ' 11 pixels is narrower than the 14 of a normal half-width character, so text
                ' after an opening bracket starts close to it.
                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + aa + 3, yy - 12, 50, 200)

                ' 12 + 2 - 5 + 3 = 12 pixels for a closing bracket, one more than the 11 used for
                ' an opening one.
                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then 'highのにannning
                ' The braces reuse the bracket positions and advances: an opening brace moves 11
                ' pixels and a closing one 12.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img5, xx + aa + 5, yy - 12, 50, 200)
                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img5, xx + aa + 3, yy - 12, 50, 200)
                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' Root markup "&body&": √ in fnt, then the body one character at a time, then an
                ' overbar one pixel below yy.
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around2 As String
                Dim around1 As String

                i = st.IndexOf("&")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                ' As with "$", the body and the closing mark leave st in this pass, and the
                ' padding keeps enough characters for the fixed loop count.
                st = st.Remove(0, i) & around1

                ' The radical uses the fixed fnt rather than fonttype1, so it stays regular even
                ' when the bold set is chosen.
                g.DrawString("√", fnt, Brushes.Black, xx + aa + 3, yy)
                '√を表す。12
                aa = aa + 12 + 7
                ' The radical counts one unit in k, and each body character then adds one more in
                ' the inner loop.
                k = k + 1
                ' around2 is consumed one character per inner pass, while around keeps the full
                ' body for the overbar length worked out afterwards.
                around2 = around
                ' Body advances: letters 18, "^" (a small "2") 10, characters from "'" up to "9"
                ' 15, anything else 23.
                For renzoku = 1 To around.Length
                    If Microsoft.VisualBasic.Left(around2, 1) >= "a" And Microsoft.VisualBasic.Left(around2, jj) < "{" Then

                        g.DrawString(Microsoft.VisualBasic.Left(around2, 1), fonttype3,
                                     Brushes.Black, xx + aa, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(around2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            aa = aa + 18
                        Else
                            aa = aa + 18
                        End If
                        k = k + 1

                    ElseIf Microsoft.VisualBasic.Left(around2, 1) = "^" Then 'highのにannning
                        ' Inside a root, "^" draws "2" in the fixed 12-point fntt at text height
                        ' and advances 10, unlike the 12 used for "^" outside a root.
                        g.DrawString("2", fntt,
             Brushes.Black, xx + aa, yy)
                        aa = aa + 10
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(around2, 1) >= "'" And Microsoft.VisualBasic.Left(around2, 1) < ":" Then
                        ' Under binary comparison this range holds the apostrophe, both round
                        ' brackets, "*", "+", ",", "-", ".", "/" and the ten digits; they advance
                        ' 15 pixels, and any other body character 23.
                        g.DrawString(Microsoft.VisualBasic.Left(around2, 1), fonttype1,
                             Brushes.Black, xx + aa, yy - 6 + 7)
                        aa = aa + 15
                        k = k + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(around2, 1), fonttype1,
                             Brushes.Black, xx + aa, yy - 6 + 7)
                        aa = aa + 12 + 11
                        k = k + 1

                    End If

                    ' The inner loop runs around.Length times, so around2 is empty exactly when it
                    ' finishes.
                    around2 = around2.Remove(0, 1)

                Next
                ' The overbar length is estimated at 16 pixels per body character, not taken from
                ' the advances above. It starts around.Length * 16 - 10 pixels left of the current
                ' position and runs 5 pixels past it. Example: body "12" advances 30 pixels, and
                ' the bar covers its last 22 plus 5.
                g.DrawLine(pen1b, xx + aa - around.Length * 16 + 10, yy + 1, xx + aa + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("@")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                ' "@body@" draws the body upright in fonttype1 as one string, advancing 16 pixels
                ' per character.
                g.DrawString(around, fonttype1, Brushes.Black, xx + aa + 3, yy)
                ' "@" draws in fonttype1, so unlike "$" its body follows the bold option.
                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("¢")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                ' "¢body¢" is "@" with an arc over the body. A start of 185° and a sweep of 170°
                ' take the upper half of the ellipse, less 5° at each end. The arc is 24 pixels
                ' wide for a two-character body and 36 for any other length.
                g.DrawString(around, fonttype1, Brushes.Black, xx + aa + 3, yy)
                ' The arc's box starts 8 pixels right of the body's x and 2 above the text line
                ' and is 10 pixels high. Example: a two-character body advances 32 pixels, and its
                ' 24-pixel arc covers x + 8 to x + 32 of that span.
                If around.Length = 2 Then
                    g.DrawArc(pen1b, xx + aa + 8, yy - 2, 24, 10, 180 + 5, 180 - 10)
                Else
                    g.DrawArc(pen1b, xx + aa + 8, yy - 2, 36, 10, 180 + 5, 180 - 10)
                End If
                ' The advance is 16 per character, as for "@", whatever width the arc was drawn
                ' with.
                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                ' "+" drawn 10 pixels above "-" forms a ± sign 17 pixels wide.
                g.DrawString("+", fonttype1, Brushes.Black, xx + aa + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + aa + 3, yy + 8)
                ' The ± counts one unit in k and 17 pixels, 3 more than an ordinary half-width
                ' character.
                aa = aa + 17
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then 'highのにannning
                g.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning
                g.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning
                g.DrawString("3", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 'highのにannning

                ' Fraction markup "#upper/lower#": the part before the first "/" is drawn above
                ' the bar and the part after it below. A missing "/" or closing "#" makes IndexOf
                ' return -1 and Left throw. The long runs of spaces keep the fixed loop count fed
                ' after each cut.
                st = st.Remove(0, 1) & "  "
                ' bunbosu is the text before the first "/" after the opening "#". Example:
                ' "#3/12#x" gives bunbosu "3", then bunsisu "12", and leaves "#x" plus padding in
                ' st, with the closing "#" removed at the end of this pass.
                i = st.IndexOf("/")
                bunbosu = Microsoft.VisualBasic.Left(st, i)
                ' One character in each padding run is a full-width space. If a later pass reaches
                ' it, the last branch advances it 28 pixels and counts 2 in k, unlike the
                ' half-width spaces around it.
                st = st.Remove(0, i + 1) & "                   　  "
                i = st.IndexOf("#")
                bunsisu = Microsoft.VisualBasic.Left(st, i)
                st = st.Remove(0, i) & "                    　 "

                aa = aa + 2 'trim

                ' Special cases: an upper part of "0" prints just "0" and ignores the lower part.
                ' A lower part of "1" prints the upper part inline with no bar, so "#5/1#" shows
                ' as 5.
                If bunbosu = "0" Then
                    g.DrawString("0", fonttype1,
                                 Brushes.Black, xx + aa, yy)
                    aa = aa + 15
                    k = k + 1
                ElseIf bunsisu = "1" Then
                    ' This inline case advances 15 per character and counts the upper part's
                    ' length, the same as plain half-width text but one pixel wider.
                    g.DrawString(bunbosu, fonttype1,
             Brushes.Black, xx + aa, yy)
                    aa = aa + bunbosu.Length * 15
                    k = k + bunbosu.ToString.Length
                Else
                    ' Upper part shorter than the lower: the upper part is centred by oo, 7 pixels
                    ' (half a 14-pixel advance) per character of difference. Example: "#3/12#"
                    ' gives oo = 7.
                    If bunbosu.ToString.Length < bunsisu.ToString.Length Then
                        oo = (bunsisu.ToString.Length - bunbosu.ToString.Length) * 7

                        ' ii is the absolute x of the next upper character, starting 5 pixels in
                        ' from the fraction's left edge; oo is added only when drawing, so ii
                        ' itself stays uncentred for the overbar positions.
                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            ' A √ in the upper part moves ii 17 pixels. j3 = 6 widens the bar and
                            ' titokaigyou = 2 nudges the lower part right. max and tito record
                            ' where the overbar starts and how many characters it covers, √
                            ' included.
                            If bunbosu.Substring(i, 1) = "√" Then
                                ' The radical sits at the upper text height, yy - 12, 23 pixels
                                ' above where the lower part is drawn at yy + 11.
                                g.DrawString("√", fonttype1,
                                Brushes.Black, ii + oo, yy - 12)

                                ' kk, 20 pixels right of the radical's start, is where an overbar
                                ' would begin, while ii moves only 17, so the next character
                                ' starts 3 pixels before that point.
                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2
                                ' In this branch the overbar begins at max, the position just
                                ' after the radical, plus oo, rather than at kk.
                                max = ii
                                tito = bunbosu.Length - bunbosu.IndexOf("√")
                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then
                                ' Inside the upper part the ± pieces sit 12 pixels higher than the
                                ' inline ± and advance 14 instead of 17.
                                g.DrawString("+", fonttype1,
                                Brushes.Black, ii + oo, yy - 14)
                                g.DrawString("-", fonttype1,
                                Brushes.Black, ii + oo, yy - 4)
                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then
                                ' An upper "^" or "~" draws its digit 4 pixels right of ii and
                                ' moves ii only 10.
                                g.DrawString("2", fonttype2,
                                 Brushes.Black, ii + oo + 4, yy - 12)
                                ii = ii + 10
                            ElseIf bunbosu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2,
                                 Brushes.Black, ii + oo + 4, yy - 12)
                                ii = ii + 10
                            Else
                                ' Upper letters use fonttype3 three pixels higher than other upper
                                ' characters, at yy - 15.
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then
                                    g.DrawString(bunbosu.Substring(i, 1), fonttype3,
                                    Brushes.Black, ii + oo, yy - 12 - 5 + 2)
                                Else
                                    g.DrawString(bunbosu.Substring(i, 1), fonttype1,
                                    Brushes.Black, ii + oo, yy - 12)
                                End If
                                ii = ii + 14
                            End If
                            ' kk2 keeps the position of the last "+" or "-" after the √, so the
                            ' overbar can stop there instead of covering the whole upper part.
                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    ' ii has already moved 14 past the sign, so kk2 is 5 pixels
                                    ' into the sign's own cell. Example: a "+" drawn at 300 gives
                                    ' ii = 314 and kk2 = 305.
                                    kk2 = ii + 5 - 14
                                End If
                            End If
                        Next
                        ' In this branch the overbar is drawn whenever the numerator holds a √,
                        ' and it runs 15 * tito - 7 pixels. Example: "2√3" gives tito =
                        ' 2 and a 23-pixel bar.
                        If bunbosu.IndexOf("√") >= 0 Then

                            g.DrawLine(pen1b, max + oo, yy - 11, max + oo + 15 * tito - 7, yy - 11)

                        End If
                        ' In this branch the lower part, the longer one, starts at the fraction's
                        ' left edge without oo and steps a fixed 15 pixels per character,
                        ' independent of the advances used for the upper part.
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then
                                ' Lower letters sit at yy + 8 and other lower characters at yy +
                                ' 11, with the bar between the two parts at yy + 13.
                                g.DrawString(bunsisu.Substring(i, 1), fonttype3,
                                 Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 12 - 5 + 2)
                            ElseIf bunsisu.Substring(i, 1) = "^" Then
                                ' In the lower part "^" and "~" draw "2" and "3" 5 pixels right
                                ' and 2 pixels down from a normal lower character, without any
                                ' raise.
                                g.DrawString("2", fonttype2,
                                 Brushes.Black, xx + aa + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf bunsisu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2,
                                 Brushes.Black, xx + aa + 5 + 5 + 15 * i, 23 + yy - 12 + 2)
                            ElseIf bunsisu.Substring(i, 1) = "ß" Then

                                ' A root mark below the bar draws √ with a 10-pixel overbar (25
                                ' for the other mark) and turns renten on. The remaining lower
                                ' characters then drop 4 pixels to sit under it.
                                g.DrawString("√", fonttype1, Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 8)
                                renten = True

                                ' The overbar starts 25 pixels right of the radical's own left
                                ' edge and sits at yy + 16. Example: a root mark at i = 0 draws √
                                ' at x + 5 and a bar from x + 30 to x + 40, or to x + 55 for the
                                ' other mark.
                                g.DrawLine(pen1b, xx + aa + 15 + 15 * (i + 1), 25 + yy - 9, xx + aa + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf bunsisu.Substring(i, 1) = "á" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 8)
                                renten = True

                                g.DrawLine(pen1b, xx + aa + 15 + 15 * (i + 1), 25 + yy - 9, xx + aa + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If renten = False Then
                                    g.DrawString(bunsisu.Substring(i, 1), fonttype1, Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 12)
                                Else
                                    g.DrawString(bunsisu.Substring(i, 1), fonttype1,
                                      Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 8)

                                End If
                            End If
                        Next

                        ' Bar and advance follow the lower length, 13 pixels per character plus 5.
                        ' Example: lower "12" gives bunsisu3 = 31, a bar from +5 to +44 and an
                        ' advance of 43.
                        bunsisu3 = bunsisu.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + bunsisu3 + 13, 25 + yy - 12)
                        aa = aa + bunsisu3 + 7 + 5
                        ' A fraction counts in k as its longer part plus one.
                        k = k + bunsisu.ToString.Length + 1

                    ElseIf bunbosu.ToString.Length >= bunsisu.ToString.Length Then
                        ' Upper part at least as long as the lower: now the lower part is centred
                        ' by oo, plus 2 pixels when the upper part holds a √.
                        oo = (bunbosu.ToString.Length - bunsisu.ToString.Length) * 7

                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            ' Here the upper part is the longer one and is drawn at ii without oo,
                            ' so only the lower part is centred.
                            If bunbosu.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1,
                             Brushes.Black, ii, yy - 12)

                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2

                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1,
                             Brushes.Black, ii, yy - 14)
                                g.DrawString("-", fonttype1,
                             Brushes.Black, ii, yy - 4)
                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2,
                             Brushes.Black, ii + 4, yy - 12)
                                ii = ii + 10
                            ElseIf bunbosu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2,
                                 Brushes.Black, ii + 4, yy - 12)
                                ii = ii + 10
                            Else
                                ' Upper letters in this branch sit at yy - 17, 2 pixels higher
                                ' than in the branch above.
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then
                                    g.DrawString(bunbosu.Substring(i, 1), fonttype3,
                                    Brushes.Black, ii, yy - 12 - 5)
                                Else
                                    g.DrawString(bunbosu.Substring(i, 1), fonttype1,
                             Brushes.Black, ii, yy - 12)
                                End If
                                ii = ii + 14
                            End If
                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    kk2 = ii + 5 - 14
                                End If
                            End If
                        Next
                        ' The overbar runs from just after the √ (kk) to the last "+" or "-" (kk2)
                        ' when there is one. Otherwise it runs to 5 pixels past the upper part
                        ' (jj2). Example: "√3+1" covers only the 3.
                        If j3 = 6 Then
                            ' jj2 is 5 pixels past the end of the upper part. kk2 stays 0 when no
                            ' sign followed the radical, and that case falls to the full-length
                            ' bar.
                            jj2 = ii + 5
                            If jj2 > kk2 And kk2 > 0 Then
                                g.DrawLine(pen1b, kk, yy - 11, kk2, yy - 11)
                            Else
                                g.DrawLine(pen1b, kk, yy - 11, jj2, yy - 11)
                            End If

                        End If
                        ' Example: "#√3/2#" has two upper characters and one lower, so oo = 7 and
                        ' titokaigyou = 2, and the "2" is drawn at x + 14.
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then
                                g.DrawString(bunsisu.Substring(i, 1), fonttype3,
                                         Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12 - 5 + 2)
                            ElseIf bunsisu.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2,
                             Brushes.Black, xx + aa + 5 + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12 + 2)
                            ElseIf bunsisu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2,
                             Brushes.Black, xx + aa + 5 + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12 + 2)

                            ElseIf bunsisu.Substring(i, 1) = "ß" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 8)
                                renten = True

                                g.DrawLine(pen1b, xx + aa + 15 + oo + titokaigyou + 15 * (i + 1), 25 + yy - 9, xx + aa + 15 + oo + titokaigyou + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf bunsisu.Substring(i, 1) = "á" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 8)
                                renten = True

                                g.DrawLine(pen1b, xx + aa + 15 + oo + titokaigyou + 15 * (i + 1), 25 + yy - 9, xx + aa + 15 + oo + titokaigyou + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If renten = False Then
                                    g.DrawString(bunsisu.Substring(i, 1), fonttype1,
                                 Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12)
                                Else
                                    g.DrawString(bunsisu.Substring(i, 1), fonttype1,
                                 Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 8)

                                End If

                            End If
                        Next

                        ' Bar of 14 pixels per upper character plus 5, plus 7, plus j3 for a √.
                        ' Example: "#12/5#" gives bunsisu3 = 33, a bar from +5 to +40 and an
                        ' advance of 40.
                        bunsisu3 = bunbosu.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + bunsisu3 + 7 + j3, 25 + yy - 12)
                        ' Bar end and advance are equal here, and a radical adds 6 to both.
                        ' Example: "#√3/2#" gives bunsisu3 = 33, a bar to x + 46 and an advance of
                        ' 46.
                        aa = aa + bunsisu3 + 7 + 5 + j3 - 5
                        k = k + bunbosu.ToString.Length + 1

                    End If
                End If
            Else 'アスキー文字　英数字
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1,
                             Brushes.Black, xx + aa, yy)
                ' LenB tells half-width from full-width. A one-byte Shift_JIS character advances
                ' 14 pixels and counts 1 in k, and a two-byte one advances 28 and counts 2. The
                ' degree sign is two bytes but only 12 pixels wide.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    aa = aa + 14 ' A+16-2
                    k = k + 1
                Else
                    ' The degree sign is the one two-byte character given a narrower advance, yet
                    ' it still counts 2 in k.
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        aa = aa + 12 ' A+16-2
                    Else
                        aa = aa + 28   ' A+16-2
                    End If
                    k = k + 2

                End If

            End If

            ' Wrap when k reaches su * 2 half-width units or aa passes 27 * su pixels. Example: su
            ' = 35 wraps at 70 units or past 945 pixels, and the next line starts 40 pixels lower.
            If k >= su * 2 Or aa > 27 * su Then
                ' st still starts with the current character, so Mid(st, 2, 1) is the next one.
                ' Closing punctuation is drawn at the end of this line so it never starts the
                ' next. The appended space makes up for the extra character removed here.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'AAA。とかAAA，とかが単体でくるとき
                    ' The punctuation is drawn at the current aa without advancing it, because aa
                    ' is reset to 0 right after.
                    g.DrawString(Mid(st, 2, 1), fonttype1,
                         Brushes.Black, xx + aa, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                bunsuu2 = aa
                k = 0
                ' Only yy moves on a wrap, so every wrapped line starts at the same xx as the
                ' first.
                yy = yy + gyoukankaku
                aa = 0
            End If

            st = st.Remove(0, 1)
        Next
        ' Only the local scratch is disposed; g is left open because the sheet is built by many
        ' calls.
        g5.Dispose()
        img5.Dispose()
    End Sub
    ''' <summary>
    ''' Same layout rules as gyou2, but the text goes mostly onto g3 (300×600). The renten markers
    ''' and the root marks below a bar have no branch here. The "&amp;" body uses the fixed fntcc
    ''' and fnt, so the bold option does not reach it.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim max As Integer
        Dim tito As Integer
        Dim bunbosu, bunsisu As String
        Dim i, ii, jj, k, j3, oo, aa, kk, kk2, jj2, titokaigyou As Integer
        Dim bunsuu2, bunsisu3 As Integer
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)


        Dim gyoukankaku As Integer
        gyoukankaku = 40
        ' The setup matches gyou2: text 12 pixels below yy, a 40-pixel line pitch, and aa and k
        ' starting from 0.
        yy = 12 + yy
        aa = 0
        k = 0

        Dim renzoku As Integer

        For jj = 1 To st.Length

            ' Letters are tested here as a single character from "a" to "z", and there is no
            ' branch for the renten markers, so those characters reach the last branch and are
            ' drawn as text.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then

                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3,
                             Brushes.Black, xx + aa, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    aa = aa + 22
                Else
                    aa = aa + 15
                End If
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("$")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                ' As in gyou2, the italic body uses the fixed fnti and advances 32 pixels per
                ' character.
                g3.DrawString(around, fnti, Brushes.Black, xx + aa + 3, yy)
                aa = aa + around.Length * 32
                k = k + around.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning
                g3.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning
                g3.DrawString("3", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2,
                             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2,
                             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + aa + 5, yy - 12, 50, 200)

                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + aa + 3, yy - 12, 50, 200)

                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img5, xx + aa + 5, yy - 12, 50, 200)
                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img5, xx + aa + 3, yy - 12, 50, 200)

                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around2 As String
                Dim around1 As String

                i = st.IndexOf("&")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                g3.DrawString("√", fnt, Brushes.Black, xx + aa + 3, yy)
                '√を表す。12
                aa = aa + 12 + 7
                k = k + 1
                around2 = around
                For renzoku = 1 To around.Length
                    If Microsoft.VisualBasic.Left(around2, 1) >= "a" And Microsoft.VisualBasic.Left(around2, jj) < "{" Then

                        g3.DrawString(Microsoft.VisualBasic.Left(around2, 1), fntcc,
                                     Brushes.Black, xx + aa, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(around2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            aa = aa + 18
                        Else
                            aa = aa + 18
                        End If
                        k = k + 1

                    ElseIf Microsoft.VisualBasic.Left(around2, 1) = "^" Then 'highのにannning
                        g3.DrawString("2", fntt,
             Brushes.Black, xx + aa, yy)
                        aa = aa + 10
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(around2, 1) >= "'" And Microsoft.VisualBasic.Left(around2, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(around2, 1), fnt,
                             Brushes.Black, xx + aa, yy - 6 + 7)
                        aa = aa + 15
                        k = k + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(around2, 1), fnt,
                             Brushes.Black, xx + aa, yy - 6 + 7)
                        aa = aa + 12 + 11
                        k = k + 1

                    End If

                    around2 = around2.Remove(0, 1)

                Next
                g3.DrawLine(pen1b, xx + aa - around.Length * 16 + 10, yy + 1, xx + aa + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("@")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                g3.DrawString(around, fonttype1, Brushes.Black, xx + aa + 3, yy)
                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("¢")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                g3.DrawString(around, fonttype1, Brushes.Black, xx + aa + 3, yy)
                If around.Length = 2 Then
                    g3.DrawArc(pen1b, xx + aa + 8, yy - 2, 24, 10, 180 + 5, 180 - 10)
                Else
                    g3.DrawArc(pen1b, xx + aa + 8, yy - 2, 36, 10, 180 + 5, 180 - 10)
                End If
                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + aa + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + aa + 3, yy + 8)
                aa = aa + 17
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then 'highのにannning
                g3.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning
                g3.DrawString("2", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning
                g3.DrawString("3", fonttype2,
             Brushes.Black, xx + aa + 3, yy - 12)
                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 'highのにannning

                ' The fraction parse matches gyou2's, including both padding runs and their
                ' full-width space, so a given markup uses the same number of loop passes.
                st = st.Remove(0, 1) & "  "
                i = st.IndexOf("/")
                bunbosu = Microsoft.VisualBasic.Left(st, i)
                st = st.Remove(0, i + 1) & "                   　  "
                i = st.IndexOf("#")
                bunsisu = Microsoft.VisualBasic.Left(st, i)
                st = st.Remove(0, i) & "                    　 "

                aa = aa + 2 'trim

                If bunbosu = "0" Then
                    g3.DrawString("0", fonttype1,
                                 Brushes.Black, xx + aa, yy)
                    aa = aa + 15
                    k = k + 1
                ElseIf bunsisu = "1" Then
                    g3.DrawString(bunbosu, fonttype1,
             Brushes.Black, xx + aa, yy)
                    aa = aa + bunbosu.Length * 15
                    k = k + bunbosu.ToString.Length
                Else
                    If bunbosu.ToString.Length < bunsisu.ToString.Length Then
                        oo = (bunsisu.ToString.Length - bunbosu.ToString.Length) * 7

                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            If bunbosu.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1,
                                 Brushes.Black, ii + oo, yy - 12)

                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2

                                max = ii
                                tito = bunbosu.Length - bunbosu.IndexOf("√")
                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1,
                                 Brushes.Black, ii + oo, yy - 14)
                                g3.DrawString("-", fonttype1,
                                 Brushes.Black, ii + oo, yy - 4)
                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2,
                                 Brushes.Black, ii + oo + 4, yy - 12)
                                ii = ii + 10
                            Else
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then
                                    g3.DrawString(bunbosu.Substring(i, 1), fonttype3,
                                         Brushes.Black, ii + oo, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(bunbosu.Substring(i, 1), fonttype1,
                                     Brushes.Black, ii + oo, yy - 12)
                                End If
                                ii = ii + 14
                            End If
                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    kk2 = ii + 5 - 14

                                End If
                            End If
                        Next
                        If bunbosu.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, max + oo, yy - 11, max + oo + 15 * tito - 7, yy - 11)
                        End If

                        ' In this branch the lower part has no "^", "~" or root-mark handling:
                        ' every character that is not a letter is drawn as plain text in
                        ' fonttype1.
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then
                                g3.DrawString(bunsisu.Substring(i, 1), fonttype3,
                                         Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 12 - 5 + 2)

                            Else
                                g3.DrawString(bunsisu.Substring(i, 1), fonttype1,
                                             Brushes.Black, xx + aa + 5 + 15 * i, 23 + yy - 12)

                            End If
                        Next

                        bunsisu3 = bunsisu.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + bunsisu3 + 13, 25 + yy - 12)
                        aa = aa + bunsisu3 + 7 + 5
                        k = k + bunsisu.ToString.Length + 1

                    ElseIf bunbosu.ToString.Length >= bunsisu.ToString.Length Then
                        oo = (bunbosu.ToString.Length - bunsisu.ToString.Length) * 7

                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            If bunbosu.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1,
                                 Brushes.Black, ii, yy - 12)

                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2

                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1,
                                 Brushes.Black, ii, yy - 14)
                                g3.DrawString("-", fonttype1,
                                 Brushes.Black, ii, yy - 4)
                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2,
                                 Brushes.Black, ii + 4, yy - 12)
                                ii = ii + 10
                            Else
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then
                                    g3.DrawString(bunbosu.Substring(i, 1), fonttype3,
                                     Brushes.Black, ii, yy - 12 - 5 + 2)
                                Else
                                    g3.DrawString(bunbosu.Substring(i, 1), fonttype1,
                                     Brushes.Black, ii, yy - 12)

                                End If
                                ii = ii + 14
                            End If
                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    kk2 = ii + 5 - 14
                                End If
                            End If
                        Next
                        If j3 = 6 Then
                            jj2 = ii + 5
                            If jj2 > kk2 And kk2 > 0 Then
                                g3.DrawLine(pen1b, kk, yy - 11, kk2, yy - 11)
                            Else
                                g3.DrawLine(pen1b, kk, yy - 11, jj2, yy - 11)
                            End If

                        End If
                        ' The lower part here likewise draws non-letters as plain text, centred by
                        ' oo and nudged by titokaigyou as in gyou2.
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then
                                g3.DrawString(bunsisu.Substring(i, 1), fonttype3,
                                             Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunsisu.Substring(i, 1), fonttype1,
                                             Brushes.Black, xx + aa + 5 + oo + titokaigyou + 15 * i, 23 + yy - 12)

                            End If
                        Next

                        bunsisu3 = bunbosu.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + aa + 5, 25 + yy - 12, xx + aa + bunsisu3 + 7 + j3, 25 + yy - 12)
                        aa = aa + bunsisu3 + 7 + 5 + j3 - 5
                        k = k + bunbosu.ToString.Length + 1

                    End If
                End If
            Else 'アスキー文字　英数字
                ' The last branch draws and measures exactly as in gyou2, including the narrower
                ' degree sign.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1,
                                 Brushes.Black, xx + aa, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    aa = aa + 14 ' A+16-2
                    k = k + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        aa = aa + 12 ' A+16-2
                    Else
                        aa = aa + 28   ' A+16-2
                    End If
                    k = k + 2

                End If

            End If

            ' The wrap test and the rule that keeps closing punctuation on the current line are
            ' the same as in gyou2.
            If k >= su * 2 Or aa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'AAA。とかAAA，とかが単体でくるとき
                    g3.DrawString(Mid(st, 2, 1), fonttype1,
                         Brushes.Black, xx + aa, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                bunsuu2 = aa
                k = 0
                yy = yy + gyoukankaku
                aa = 0
            End If

            st = st.Remove(0, 1)
        Next
        g5.Dispose()
        img5.Dispose()
    End Sub

    ''' <summary>
    ''' Measures st with gyou2's advances but draws nothing. Returns the x offset of the last "="
    ''' seen, counted from the start of its line, or 0 when there is none. xx and yy never enter the
    ''' result. Callers subtract two results to stack answer lines "=" under "=", so any change to
    ''' an advance in gyou2 must be made here too.
    ''' </summary>
    Public Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim bunbosu, bunsisu As String
        ' The same working variables as gyou2 are kept so each branch can follow its counterpart;
        ' only aa, k and the return value affect the result.
        Dim i, ii, jj, k, j3, oo, aa, max, kk, kk2, jj2, titokaigyou, tito As Integer
        Dim bunsuu2, bunsisu3 As Integer
        Dim img5 As New Bitmap(50, 100)
        Dim g5 As Graphics = Graphics.FromImage(img5)

        Dim renten As Boolean
        renten = False

        Dim gyoukankaku As Integer
        gyoukankaku = 40
        yy = 12 + yy
        aa = 0
        k = 0

        Dim renzoku As Integer

        ' The result stays 0 when no "=" is seen, because the function's return value starts at 0
        ' and only the "=" branch assigns it.
        For jj = 1 To st.Length

            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                renten = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                renten = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, jj) < "{" Then

                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    aa = aa + 22
                Else
                    aa = aa + 15
                End If
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "=" Then
                ' The value returned is where gyou2 draws the "=", which then advances 14 px.
                GyouIti = aa
                ' A later "=" overwrites the value, even on a wrapped line where aa has been
                ' reset. Example: "2x=5" measures "2" as 14 and "x" as 15, so the function returns
                ' 29.
                aa = aa + 14
                k = k + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("$")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                ' The "$" body is measured at 32 pixels per character, matching gyou2's italic
                ' advance.
                aa = aa + around.Length * 32
                k = k + around.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then 'highのにannning
                ' g5 is drawn into but never copied onto a sheet, so these bracket branches only
                ' advance aa and k, by the same amounts as gyou2.
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                aa = aa + 11
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then 'highのにannning
                g5.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g5.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                aa = aa + 12 + 2 - 5 + 3
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                ' As in gyou2, a missing closing "&" makes IndexOf return -1 and Left throw, so
                ' measuring fails on the same input that drawing does.
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around2 As String
                Dim around1 As String

                i = st.IndexOf("&")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                '√を表す。12
                aa = aa + 12 + 7
                k = k + 1
                around2 = around
                ' The body advances match gyou2's root branch: 18 for letters, 10 for "^", 15 for
                ' the apostrophe-to-digit range and 23 for anything else.
                For renzoku = 1 To around.Length
                    If Microsoft.VisualBasic.Left(around2, 1) >= "a" And Microsoft.VisualBasic.Left(around2, jj) < "{" Then


                        If Microsoft.VisualBasic.Left(around2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            aa = aa + 18
                        Else
                            aa = aa + 18
                        End If
                        k = k + 1

                    ElseIf Microsoft.VisualBasic.Left(around2, 1) = "^" Then 'highのにannning

                        aa = aa + 10
                        k = k + 1
                    ElseIf Microsoft.VisualBasic.Left(around2, 1) >= "'" And Microsoft.VisualBasic.Left(around2, 1) < ":" Then

                        aa = aa + 15
                        k = k + 1
                    Else

                        aa = aa + 23
                        k = k + 1

                    End If

                    around2 = around2.Remove(0, 1)

                Next

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("@")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) & "   "
                Dim around As String
                Dim around1 As String

                i = st.IndexOf("¢")
                around = Microsoft.VisualBasic.Left(st, i)
                around1 = ""

                For renzoku = 1 To around.Length + 2
                    around1 = around1 & " "
                Next

                st = st.Remove(0, i) & around1

                If around.Length = 2 Then
                Else
                End If
                aa = aa + around.Length * 16
                k = k + around.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                aa = aa + 17
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then 'highのにannning

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then 'highのにannning

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then 'highのにannning

                aa = aa + 12
                k = k + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 'highのにannning

                st = st.Remove(0, 1) & "  "
                i = st.IndexOf("/")
                bunbosu = Microsoft.VisualBasic.Left(st, i)
                st = st.Remove(0, i + 1) & "                   　  "
                i = st.IndexOf("#")
                bunsisu = Microsoft.VisualBasic.Left(st, i)
                st = st.Remove(0, i) & "                    　 "

                aa = aa + 2 'trim

                If bunbosu = "0" Then

                    aa = aa + 15
                    k = k + 1
                ElseIf bunsisu = "1" Then

                    aa = aa + bunbosu.Length * 15
                    k = k + bunbosu.ToString.Length
                Else
                    ' Only aa and k leave this branch; the upper-part positions are tracked as in
                    ' gyou2, but nothing is drawn or returned from them.
                    If bunbosu.ToString.Length < bunsisu.ToString.Length Then
                        oo = (bunsisu.ToString.Length - bunbosu.ToString.Length) * 7

                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            If bunbosu.Substring(i, 1) = "√" Then

                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2
                                max = ii
                                tito = bunbosu.Length - bunbosu.IndexOf("√")
                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then

                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then

                                ii = ii + 10
                            Else
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then
                                Else

                                End If
                                ii = ii + 14
                            End If

                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    kk2 = ii + 5 - 14
                                End If
                            End If
                        Next
                        If bunbosu.IndexOf("√") > 0 Then

                        End If
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then

                            ElseIf bunsisu.Substring(i, 1) = "^" Then

                            ElseIf bunsisu.Substring(i, 1) = "ß" Then

                                renten = True


                            ElseIf bunsisu.Substring(i, 1) = "á" Then

                                renten = True


                            Else
                                If renten = False Then

                                Else

                                End If

                            End If
                        Next

                        ' The advance formulas are the ones gyou2 uses, so a fraction before an
                        ' "=" shifts the returned value by the same amount it shifts the drawn
                        ' "=".
                        bunsisu3 = bunsisu.ToString.Length * 13 + 5

                        aa = aa + bunsisu3 + 7 + 5
                        k = k + bunsisu.ToString.Length + 1

                    ElseIf bunbosu.ToString.Length >= bunsisu.ToString.Length Then
                        oo = (bunbosu.ToString.Length - bunsisu.ToString.Length) * 7

                        ii = xx + aa + 5
                        j3 = 0
                        kk = 0
                        jj2 = 0
                        titokaigyou = 0
                        kk2 = 0
                        For i = 0 To bunbosu.Length - 1
                            If bunbosu.Substring(i, 1) = "√" Then

                                kk = ii + 15 + 5
                                ii = ii + 15 + 2

                                j3 = 6
                                titokaigyou = 2

                            ElseIf bunbosu.Substring(i, 1) = "Æ" Then

                                ii = ii + 14
                            ElseIf bunbosu.Substring(i, 1) = "^" Then

                                ii = ii + 10
                            Else
                                If bunbosu.Substring(i, 1) >= "a" And bunbosu.Substring(i, 1) <= "z" Then

                                Else

                                End If
                                ii = ii + 14
                            End If
                            If j3 = 6 Then
                                If bunbosu.Substring(i, 1) = "+" Or bunbosu.Substring(i, 1) = "-" Then

                                    kk2 = ii + 5 - 14
                                End If
                            End If
                        Next
                        If j3 = 6 Then
                            jj2 = ii + 5
                            If jj2 > kk2 And kk2 > 0 Then

                            Else

                            End If

                        End If
                        For i = 0 To bunsisu.Length - 1
                            If bunsisu.Substring(i, 1) >= "a" And bunsisu.Substring(i, 1) <= "z" Then

                            ElseIf bunsisu.Substring(i, 1) = "^" Then

                            ElseIf bunsisu.Substring(i, 1) = "ß" Then

                                renten = True


                            ElseIf bunsisu.Substring(i, 1) = "á" Then

                                renten = True

                            Else
                                If renten = False Then

                                Else

                                End If

                            End If
                        Next

                        bunsisu3 = bunbosu.ToString.Length * 14 + 5

                        ' Example: "#1/2#=5" adds 2 for the trim and 19 + 7 + 5 - 5 = 26 for the
                        ' fraction, so GyouIti returns 28.
                        aa = aa + bunsisu3 + 7 + 5 + j3 - 5
                        k = k + bunbosu.ToString.Length + 1

                    End If
                End If
            Else 'アスキー文字　英数字
                ' Full-width characters advance 28 here, and a full-width "＝" does not match the
                ' "=" branch above, so it is never taken as the alignment point.
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    aa = aa + 14 ' A+16-2
                    k = k + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        aa = aa + 12 ' A+16-2
                    Else
                        aa = aa + 28   ' A+16-2
                    End If
                    k = k + 2

                End If

            End If

            If k >= su * 2 Or aa > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then 'AAA。とかAAA，とかが単体でくるとき

                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                bunsuu2 = aa
                k = 0
                yy = yy + gyoukankaku
                aa = 0
            End If

            st = st.Remove(0, 1)
        Next
        g5.Dispose()
        img5.Dispose()

    End Function
    ''' <summary>
    ''' Draws both halves into img: the question sheet from y = 0 and the answer sheet from y = 1040
    ''' (uekara). All options are read from Form81's controls and arrays.
    ''' </summary>
    Private Sub Form82_Load(ByVal sender As Object, ByVal e As EventArgs) Handles MyBase.Load
        ' RadioButton1 selects the bold set. fonttype1 is body text, 2 small numerals, 3 italic
        ' letters, 4 the title.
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
        ' uekara and kaisuu are y offsets for the answer half; senningatayo and tayo follow
        ' moniti(10), and tayo2 follows moniti(1) and moniti(2).
        Dim uekara, senningatayo As Integer
        Dim gyou1, gyou2s, gyou3, nazo As String
        Dim tayo, tayo2 As Integer

        ' nazo1 to nazo7, nazo30 to nazo70 and ninmei receive the "\"-separated parts of answer
        ' entries in layouts 5, 6 and 7.
        Dim nazo1, nazo2, nazo3, nazo4, nazo5, nazo6, nazo7, ninmei As String
        Dim nazo30, nazo40, nazo50, nazo60, nazo70 As String
        Dim i, j, k, kaisuu, masukansuu As Integer

        ' gyousuu1 to gyousuu3 hold GyouIti results; adding gyousuu1 minus a later line's value to
        ' that line's x puts its "=" under the first line's.
        Dim gyousuu1, gyousuu2, gyousuu3 As Integer


        ' Copies entries 0 to 100, so Form81's arrays need at least 101 entries.
        For j = 0 To 100
            ' mondai has 121 slots, but only 0 to 100 are copied, so entries 101 to 120 stay
            ' Nothing.
            mondai(j) = Form81.mondai(j)
            moniti(j) = Form81.moniti(j)
            monstkota(j) = Form81.monstkota(j)
            monkotas(j) = Form81.monkotas(j)
        Next
        ' A new Bitmap starts fully transparent, so this fill gives the printed and copied sheet
        ' its white background.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

        ' The title is either a fixed prefix followed by TextBox1 at x 190, or TextBox2 alone at x
        ' 100, both 10 pixels from the top.
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form81.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form81.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name label and its box cover x 740 to 1290 and y 30 to 90, inside the 1310-pixel
        ' width.
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' uekara offsets every answer-sheet item. The answer half has 900 pixels (1040 to 1940),
        ' and the last row's third answer line at +100 already starts near 1890.
        uekara = 1040
        senningatayo = 350

        ' senningatayo is the x offset of answer lines from their question's column. It is 350 by
        ' default, and 400, 300 or 350 for moniti(10) = 2, 3 or 4.
        If moniti(10) = 2 Then
            senningatayo = 400
        End If
        If moniti(10) = 3 Then
            senningatayo = 300

        End If
        If moniti(10) = 4 Then
            senningatayo = 350
        End If

        If Form81.RadioButton40.Checked = True Then
            ' The answer half repeats the same title and name box 1040 pixels lower, with a suffix
            ' added to the title.
            g.DrawString("小テスト" & Form81.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + uekara)
        Else
            g.DrawString(Form81.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + uekara)
        End If
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + uekara)
            g.DrawRectangle(pen1b, 740, 30 + uekara, 550, 60)
        End If
        ' Layout 1 puts the heading mondai(0) at y 90 with su = 20, which wraps at 40 half-width
        ' units or past 540 pixels. The layouts are separate If blocks, so a moniti(1) value
        ' matching none of them leaves both halves with only the titles and name boxes.
        If moniti(1) = 1 Then


            ' Odd questions go left at x 0, y = 75 * i + 75, and even ones right at x 650, y = 75
            ' * i. Each pair shares a row: 1 and 2 at 150, 3 and 4 at 300, up to 9 and 10 at 750.
            gyou2(0, 90, mondai(0), 20)
            ' Questions 1 to 9 are placed in the loop and question 10 after it, because only 10
            ' needs the two-digit label.
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    ' Question numbers become full-width digits. Question 10 is written "(10)"
                    ' with half-width digits, whose two 14-pixel advances equal one 28-pixel
                    ' full-width digit, so the question text stays in line.
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    ' With su = 30 a question wraps at 60 half-width units or past 810 pixels of
                    ' advance, continuing 40 pixels lower.
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 10 * 75, "(10)  " & mondai(10), 30)
        End If
        ' The answer half of layout 1 repeats the questions 1040 lower with su = 35, wrapping at
        ' 70 units or past 945 pixels, and writes each non-empty answer prefixed with "=".
        If moniti(1) = 1 Then

            gyou2(0, 90 + uekara, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    ' On the answer half, question 10 is handled inside the loop rather than after
                    ' it.
                    If i = 10 Then
                        gyou2(650, 10 * 75 + uekara, "(10)  " & mondai(10), 35)

                    Else
                        gyou2(650, 75 * i + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    End If
                    ' With moniti(10) = 6, the "=" lines sit below the question at x + 70, at +50
                    ' and +100, and only monstkota(i) and (i + 10) are shown. Otherwise up to
                    ' three lines, from monstkota(i), (i + 10) and (i + 20), go beside the
                    ' question at 0, +50 and +100.
                    If moniti(10) = 6 Then
                        ' Once set to 70, senningatayo keeps that value for the rest of
                        ' Form82_Load.
                        senningatayo = 70

                        If monstkota(i) <> "" Then
                            ' Example: question 2 puts its first answer at x 720, y 75 * 2 + 1040
                            ' + 50 = 1240, below the question line at 1190.
                            gyou2(senningatayo + 650, 75 * i + uekara + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(senningatayo + 650, 75 * i + uekara + 100, "=" & monstkota(i + 10), 35)
                        End If

                    Else
                        If monstkota(i) <> "" Then
                            ' Example: with the default senningatayo of 350, question 2's first
                            ' answer sits at x 1000, y 1190, on the same row as the question.
                            gyou2(senningatayo + 650, 75 * i + uekara, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(senningatayo + 650, 75 * i + uekara + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            gyou2(senningatayo + 650, 75 * i + uekara + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                Else
                    gyou2(0, 75 * i + 75 + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If moniti(10) = 6 Then
                        senningatayo = 70

                        If monstkota(i) <> "" Then
                            gyou2(senningatayo, 75 * i + 75 + uekara + 50, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(senningatayo, 75 * i + 75 + uekara + 100, "=" & monstkota(i + 10), 35)
                        End If
                    Else
                        If monstkota(i) <> "" Then
                            ' Example: question 1 sits at y 150 + 1040 = 1190, and its answers go
                            ' at x 350 and y 1190, 1240 and 1290.
                            gyou2(senningatayo, 75 * i + 75 + uekara, "=" & monstkota(i), 35)
                        End If
                        If monstkota(i + 10) <> "" Then
                            gyou2(senningatayo, 75 * i + 75 + uekara + 50, "=" & monstkota(i + 10), 35)
                        End If
                        If monstkota(i + 20) <> "" Then
                            gyou2(senningatayo, 75 * i + 75 + uekara + 100, "=" & monstkota(i + 20), 35)
                        End If
                    End If
                End If
            Next
        End If

        If moniti(1) = 2 Then


            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 10 * 75, "(10)  " & mondai(10), 30)
        End If
        ' This layout sets the answer indent to 70 whatever moniti(10) is. Its three answer lines
        ' start below the question, 37 pixels apart.
        If moniti(1) = 2 Then
            senningatayo = 70
            gyou2(0, 90 + uekara, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 10 * 75 + uekara, "(10)  " & mondai(10), 35)

                    Else
                        gyou2(650, 75 * i + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Example: question 4 at y 1340 gets its answers at x 720 and y 1377, 1414
                        ' and 1451.
                        gyou2(senningatayo + 650, 75 * i + uekara + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(senningatayo + 650, 75 * i + uekara + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(senningatayo + 650, 75 * i + uekara + 111, "=" & monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 75 * i + 75 + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        ' Odd questions use the same 37-pixel steps from x 70; question 3 at y
                        ' 1340 gets answers at y 1377, 1414 and 1451.
                        gyou2(senningatayo, 75 * i + 75 + uekara + 37, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(senningatayo, 75 * i + 75 + uekara + 74, "=" & monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(senningatayo, 75 * i + 75 + uekara + 111, "=" & monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If
        If moniti(1) = 22 Then


            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 10 * 75, "(10)  " & mondai(10), 30)
        End If
        ' This layout shows two answer lines, at +50 and +100 below the question.
        If moniti(1) = 22 Then
            senningatayo = 70
            gyou2(0, 90 + uekara, mondai(0), 20)
            For i = 1 To 10
                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 10 * 75 + uekara, "(10)  " & mondai(10), 35)

                    Else
                        gyou2(650, 75 * i + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    End If
                    If monstkota(i) <> "" Then
                        ' Only monstkota(i) and monstkota(i + 10) are read in this layout.
                        gyou2(senningatayo + 650, 75 * i + uekara + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(senningatayo + 650, 75 * i + uekara + 100, "=" & monstkota(i + 10), 35)
                    End If

                Else

                    gyou2(0, 75 * i + 75 + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(senningatayo, 75 * i + 75 + uekara + 50, "=" & monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(senningatayo, 75 * i + 75 + uekara + 100, "=" & monstkota(i + 10), 35)
                    End If

                End If
            Next
        End If

        ' moniti(10) = 3 lengthens the answer underline of the moniti(1) = 4 layout by 30 pixels.
        If moniti(10) = 3 Then
            tayo = 30
        Else
            tayo = 0
        End If
        ' Layout 4 draws the question label alone and splits the question text into three short
        ' pieces placed around an underline.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 10
                gyou1 = ""
                gyou2s = ""
                gyou3 = ""
                nazo = mondai(i)


                ' mondai(i) must hold two "\" separators: a missing first one makes Substring(0,
                ' -1) throw, and a missing second one does the same on the remainder.
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                gyou2s = nazo.Substring(0, k)
                gyou3 = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        ' Question 10's label uses half-width digits here, with no other
                        ' adjustment.
                        gyou2(650, 75 * i, "(" & i.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 30)
                    End If
                    gyou2(650 + 100, 75 * i + 30, gyou2s, 15)

                    gyou2(650 + 140, 75 * i, gyou1, 15)
                    gyou2(650 + 140, 75 * i + 30, gyou3, 15)

                    ' Underline 72 pixels below the row, 180 pixels plus tayo long.
                    g.DrawLine(pen1b, 750, 75 * i + 72, 930 + tayo, 75 * i + 72)

                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 30)
                    gyou2(0 + 100, 75 * i + 75 + 30, gyou2s, 15)

                    gyou2(0 + 140, 75 * i + 75, gyou1, 15)
                    gyou2(0 + 140, 75 * i + 75 + 30, gyou3, 15)
                    ' Example: question 1 draws its underline at y 222, from x 100 to 280, or to
                    ' 310 when tayo is 30.
                    g.DrawLine(pen1b, 100, 75 * i + 75 + 72, 280 + tayo, 75 * i + 75 + 72)
                End If
            Next


        End If

        ' kaisuu shifts the answer-sheet items right and is 0 here.
        kaisuu = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + uekara, mondai(0), 20)
            For i = 1 To 10
                gyou1 = ""
                gyou2s = ""
                gyou3 = ""
                nazo = mondai(i)


                k = nazo.IndexOf("\")
                ' The split is the same as on the question half and needs the same two separators.
                gyou1 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                gyou2s = nazo.Substring(0, k)
                gyou3 = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + uekara, "(" & i.ToString & ")", 30)
                    Else
                        gyou2(650, 75 * i + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 30)
                    End If
                    gyou2(650 + 100 + kaisuu, 75 * i + 30 + uekara, gyou2s, 15)

                    gyou2(650 + 100 + kaisuu + 40, 75 * i + uekara, gyou1, 15)
                    gyou2(650 + 100 + kaisuu + 40, 75 * i + 30 + uekara, gyou3, 15)

                    g.DrawLine(pen1b, 650 + kaisuu + 100, 75 * i + 72 + uekara, 650 + kaisuu + 100 + 180 + tayo, 75 * i + 72 + uekara)
                    ' The answer monkotas(i) goes below the underline, at +60.
                    gyou2(650 + 100 + kaisuu + 40, 75 * i + 60 + uekara, monkotas(i), 15)
                Else
                    gyou2(0 + kaisuu, 75 * i + 75 + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 30)
                    gyou2(100 + kaisuu, 75 * i + 75 + 30 + uekara, gyou2s, 15)

                    gyou2(100 + kaisuu + 40, 75 * i + 75 + uekara, gyou1, 15)
                    gyou2(100 + kaisuu + 40, 75 * i + 75 + 30 + uekara, gyou3, 15)
                    ' With kaisuu at 0, the answer-half positions equal the question-half ones
                    ' moved 1040 down.
                    g.DrawLine(pen1b, 100 + kaisuu, 75 * i + 75 + 72 + uekara, 280 + kaisuu + tayo, 75 * i + 75 + 72 + uekara)
                    gyou2(100 + kaisuu + 40, 75 * i + 75 + 60 + uekara, monkotas(i), 15)
                End If
            Next
        End If

        i = 0
        masukansuu = 20



        ' Layout 3's question half is the same as layout 1's.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then
                    gyou2(650, 75 * i, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                Else
                    gyou2(0, 75 * i + 75, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 30)
                End If
            Next
            gyou2(650, 10 * 75, "(10)  " & mondai(10), 30)
        End If

        uekara = 1040

        ' tayo2 is the x offset of the answer column: 300 for moniti(1) = 3, replaced by 350 or
        ' 420 when moniti(2) is 2 or 3, and 0 otherwise. The moniti(1) = 5, 6 and 7 layouts also
        ' use it.
        If moniti(1) = 3 Then
            tayo2 = 300
        End If
        If moniti(2) = 2 Then
            tayo2 = 350
        End If
        If moniti(2) = 3 Then
            tayo2 = 420
        End If

        ' Layout 3 writes answers without a prefix, so any "=" must come from the data. Each later
        ' line is shifted by gyousuu1 - gyousuu3. Example: a first line "x=3" gives 15 and a
        ' second "2x=6" gives 29, so the second is drawn 14 pixels left and both "=" signs share
        ' one x.
        If moniti(1) = 3 Then
            gyou2(0, 90 + uekara, mondai(0), 20)
            For i = 1 To 9
                If i Mod 2 = 0 Then


                    ' Answers start on the question's own row, tayo2 pixels right of its column.
                    gyou2(650, 75 * i + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)

                    If monstkota(i) <> "" Then

                        gyou2(tayo2 + 650, 75 * i + uekara, monstkota(i), 35)
                        ' The first line is the reference: its "=" offset is kept in gyousuu1 for
                        ' the two lines below.
                        gyousuu1 = GyouIti(tayo2 + 650, 75 * i + uekara, monstkota(i), 35)

                    End If
                    If monstkota(i + 10) <> "" Then
                        gyousuu3 = GyouIti(tayo2 + 650, 75 * i + uekara, monstkota(i + 10), 35)
                        gyou2(tayo2 + 650 + gyousuu1 - gyousuu3, 75 * i + uekara + 50, monstkota(i + 10).ToString, 35)

                    End If
                    If monstkota(i + 20) <> "" Then
                        gyousuu3 = GyouIti(tayo2 + 650, 75 * i + uekara, monstkota(i + 20), 35)
                        gyou2(tayo2 + 650 + gyousuu1 - gyousuu3, 75 * i + uekara + 100, monstkota(i + 20), 35)

                    End If

                Else
                    gyou2(0, 75 * i + 75 + uekara, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(i), 35)

                    If monstkota(i) <> "" Then

                        gyou2(tayo2, 75 * i + 75 + uekara, monstkota(i), 35)
                        gyousuu1 = GyouIti(tayo2, 75 * i + uekara, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyousuu3 = GyouIti(tayo2, 75 * i + uekara, monstkota(i + 10), 35)


                        gyou2(tayo2 + gyousuu1 - gyousuu3, 75 * i + 75 + uekara + 50, monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyousuu3 = GyouIti(tayo2, 75 * i + uekara, monstkota(i + 20), 35)


                        gyou2(tayo2 + gyousuu1 - gyousuu3, 75 * i + 75 + uekara + 100, monstkota(i + 20), 35)
                    End If
                End If
            Next
            ' Question 10 is drawn after the loop with the same three-line alignment, reading
            ' monstkota(10), monstkota(20) and monstkota(30).
            gyou2(650, 10 * 75 + uekara, "(10)  " & mondai(10), 35)
            If monstkota(10) <> "" Then
                ' GyouIti's result does not depend on y, so 375 does not affect the alignment.
                gyousuu1 = GyouIti(tayo2 + 650, 375 + uekara, monstkota(10), 35)


                gyou2(tayo2 + 650, 10 * 75 + uekara, monstkota(10), 35)
            End If
            If monstkota(20) <> "" Then
                gyousuu3 = GyouIti(tayo2 + 650, 375 + uekara, monstkota(20), 35)


                gyou2(tayo2 + 650 + gyousuu1 - gyousuu3, 10 * 75 + uekara + 50, monstkota(20), 35)
            End If
            If monstkota(30) <> "" Then
                gyousuu3 = GyouIti(tayo2 + 650, 375 + uekara, monstkota(30), 35)


                gyou2(tayo2 + 650 + gyousuu1 - gyousuu3, 10 * 75 + uekara + 100, monstkota(30), 35)
            End If
        End If
        kaisuu = 0

        If moniti(1) = 5 Then
            ' Layouts 5, 6 and 7 use kaisuu as the half's y offset, 0 here and 1040 for the answer
            ' pass. The heading uses su = 25, wrapping at 50 units or past 675 pixels.
            gyou2(0, 90 + kaisuu, mondai(0), 25)

            For i = 1 To 10
                nazo = mondai(i)
                ' mondai(i) needs a "\" here, or Substring(0, -1) throws.
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                gyou2s = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then


                    If i = 10 Then
                        gyou2(650, 75 * i + kaisuu, "(" & "10" & ")", 35)
                    Else

                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    ' The two question pieces sit right of the brace at x 86 + tayo2, the second
                    ' 55 pixels below the first; tayo2 is 0 here unless moniti(2) is 2 or 3.
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)
                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)

                End If
            Next

            ' The second pass draws the answer sheet 1040 pixels lower.
            kaisuu = 1040 + 0
            gyou2(0, 90 + kaisuu, mondai(0), 25)

            For i = 1 To 10

                nazo = mondai(i)
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                gyou2s = nazo.Substring(k + 1)

                ' monkotas(i) splits at one "\" into two values, shown as "a,b" at +400 and 110
                ' pixels down.
                nazo = monkotas(i)
                k = nazo.IndexOf("\")
                nazo1 = nazo.Substring(0, k)
                nazo2 = nazo.Substring(k + 1)

                ' monstkota(i) must hold four "\" separators. The parts are read in the order
                ' nazo3, nazo5, nazo4, nazo6, nazo7, and nazo5 is drawn 20 pixels left of nazo4 on
                ' the same line.
                nazo = monstkota(i)
                k = nazo.IndexOf("\")
                nazo3 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo5 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo4 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo6 = nazo.Substring(0, k)
                nazo7 = nazo.Substring(k + 1)


                If i Mod 2 = 0 Then

                    If i = 10 Then
                        gyou2(650, 75 * i + kaisuu, "(10)", 35)
                    Else
                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)
                    ' Example: question 2 with tayo2 = 0 writes the pair at x 86 + 650 + 400 =
                    ' 1136, y 150 + 1040 + 110 = 1300.
                    gyou2(86 + tayo2 + 650 + 400, 75 * i + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    ' The answer parts form a column at +220 from the question pieces, 30 pixels
                    ' apart: nazo3 on the first line, nazo4 on the second, nazo6 and nazo7 on the
                    ' third and monstkota(i + 10) on the fourth.
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu, nazo3, 20)
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 30, nazo4, 20)
                    gyou2(86 + tayo2 + 650 + 200, 75 * i + kaisuu + 30, nazo5, 20)
                    ' nazo7 is appended after three spaces only when it differs from nazo6 with
                    ' spaces trimmed.
                    If nazo6.Trim() = nazo7 Then
                        gyou2(86 + tayo2 + 650 + 220 - 0, 75 * i + kaisuu + 60, nazo6, 20)
                    Else
                        gyou2(86 + tayo2 + 650 + 220 - 0, 75 * i + kaisuu + 60, nazo6 & "   " & nazo7, 20)

                    End If
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 90, monstkota(i + 10), 20)

                    ' The line lies 70 pixels down, between the +30 and +60 answer lines.
                    g.DrawLine(pen1b, 86 + tayo2 + 650 + 220 - 20, 75 * i + kaisuu + 70, 86 + tayo2 + 650 + 220 + 180, 75 * i + kaisuu + 70)
                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)


                    gyou2(86 + tayo2 + 400, 75 * i + 75 + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu, nazo3, 20)
                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 30, nazo4, 20)
                    gyou2(86 + tayo2 + 200, 75 * i + 75 + kaisuu + 30, nazo5, 20)
                    If nazo6.Trim() = nazo7 Then
                        gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 60, nazo6, 20)
                    Else
                        gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 60, nazo6 & "   " & nazo7, 20)

                    End If
                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 90, monstkota(i + 10), 20)

                    ' Both columns draw this line from +200 to +400 of their answer column, 200
                    ' pixels long.
                    g.DrawLine(pen1b, 86 + tayo2 + 200, 75 * i + 75 + kaisuu + 70, 86 + tayo2 + 400, 75 * i + 75 + kaisuu + 70)
                End If
            Next
        End If
        kaisuu = 0

        ' Layout 6's question half is the same as layout 5's.
        If moniti(1) = 6 Then
            gyou2(0, 90 + kaisuu, mondai(0), 25)
            For i = 1 To 10
                nazo = mondai(i)
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                gyou2s = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(650, 75 * i + kaisuu, "(" & "10" & ")", 35)
                    Else

                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If
                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)
                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)
                End If
            Next
            kaisuu = 1040 + 0
            gyou2(0, 90 + kaisuu, mondai(0), 25)
            For i = 1 To 10
                nazo = mondai(i)
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                gyou2s = nazo.Substring(k + 1)
                nazo = monkotas(i)
                k = nazo.IndexOf("\")
                nazo1 = nazo.Substring(0, k)
                nazo2 = nazo.Substring(k + 1)

                ' Here monstkota(i) holds three parts split by two "\": nazo3, nazo4 and ninmei.
                ' The last two shift so their "=" lines up under nazo3's.
                nazo = monstkota(i)
                k = nazo.IndexOf("\")
                nazo3 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo4 = nazo.Substring(0, k)
                ninmei = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then

                    If i = 10 Then

                        gyou2(650, 75 * i + kaisuu, "(" & "10" & ")", 35)
                    Else
                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If

                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)

                    gyou2(86 + tayo2 + 650 + 400, 75 * i + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu, nazo3, 20)
                    ' GyouIti measures with su 20, as the lines are drawn, so the offsets agree
                    ' even when a line wraps.
                    gyousuu1 = GyouIti(86 + tayo2 + 650 + 220, 75 * i + kaisuu, nazo3, 20)

                    gyousuu3 = GyouIti(86 + tayo2 + 650 + 220, 75 * i + kaisuu, nazo4, 20)

                    ' Example: nazo3 "y=2x" and nazo4 "=4" measure 15 and 0, so nazo4 is drawn 15
                    ' pixels right and its "=" lands under nazo3's.
                    gyou2(86 + tayo2 + 650 + 220 + gyousuu1 - gyousuu3, 75 * i + kaisuu + 30, nazo4, 20)


                    gyousuu3 = GyouIti(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 60, ninmei, 20)

                    gyou2(86 + tayo2 + 650 + 220 + gyousuu1 - gyousuu3, 75 * i + kaisuu + 60, ninmei, 20)

                    ' monstkota(i + 10) is drawn unshifted at +220 on the fourth line.
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 90, monstkota(i + 10), 20)


                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)

                    gyou2(86 + tayo2 + 400, 75 * i + 75 + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu, nazo3, 20)
                    gyousuu1 = GyouIti(86 + tayo2 + 220, 75 * i + kaisuu, nazo3, 20)

                    ' The odd column keeps its offset in gyousuu2, which plays the role gyousuu3
                    ' plays for even questions.
                    gyousuu2 = GyouIti(86 + tayo2 + 220, 75 * i + kaisuu + 75 + 30, nazo4, 20)

                    gyou2(86 + tayo2 + 220 + gyousuu1 - gyousuu2, 75 * i + 75 + kaisuu + 30, nazo4, 20)


                    gyousuu2 = GyouIti(86 + tayo2 + 220, 75 * i + kaisuu + 75 + 60, ninmei, 20)


                    gyou2(86 + tayo2 + 220 + gyousuu1 - gyousuu2, 75 * i + 75 + kaisuu + 60, ninmei, 20)

                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 90, monstkota(i + 10), 20)

                End If
            Next
        End If
        ' Like the moniti(1) = 5 layout, but the answer pair sits at +350.
        If moniti(1) = 7 Then
            ' kaisuu is still 0 from the reset before layout 6.
            gyou2(0, 90 + kaisuu, mondai(0), 25)
            For i = 1 To 10
                nazo = mondai(i)


                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)

                gyou2s = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then


                    If i = 10 Then
                        gyou2(650, 75 * i + kaisuu, "(" & "10" & ")", 35)
                    Else

                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If

                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)
                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)

                End If
            Next


            kaisuu = 1040 + 0
            gyou2(0, 90 + kaisuu, mondai(0), 25)
            For i = 1 To 10


                nazo = mondai(i)
                k = nazo.IndexOf("\")
                gyou1 = nazo.Substring(0, k)
                gyou2s = nazo.Substring(k + 1)

                nazo = monkotas(i)
                k = nazo.IndexOf("\")
                nazo1 = nazo.Substring(0, k)
                nazo2 = nazo.Substring(k + 1)

                ' Unlike layout 5, the second part here is nazo4 and the third nazo5, while the
                ' drawing positions stay the same.
                nazo = monstkota(i)
                k = nazo.IndexOf("\")

                nazo3 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo4 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo5 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo6 = nazo.Substring(0, k)
                nazo7 = nazo.Substring(k + 1)


                ' monstkota(i + 10) must also hold four "\" separators, or Substring throws.
                nazo = monstkota(i + 10)
                k = nazo.IndexOf("\")

                nazo30 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo40 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo50 = nazo.Substring(0, k)
                nazo = nazo.Substring(k + 1)
                k = nazo.IndexOf("\")
                nazo60 = nazo.Substring(0, k)
                nazo70 = nazo.Substring(k + 1)

                If i Mod 2 = 0 Then

                    If i = 10 Then

                        gyou2(650, 75 * i + kaisuu, "(" & "10" & ")", 35)
                    Else

                        gyou2(650, 75 * i + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    End If

                    gkakko(650 + 70, 75 * i + kaisuu + 10, 150)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2 + 650, 75 * i + kaisuu + 55, gyou2s, 20)


                    ' The answer pair sits at +350, 50 pixels left of layout 5's, still 110 pixels
                    ' down.
                    gyou2(86 + tayo2 + 650 + 350, 75 * i + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu, nazo3, 20)

                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 30, nazo4, 20)
                    gyou2(86 + tayo2 + 650 + 200, 75 * i + kaisuu + 30, nazo5, 20)


                    ' Only nazo6 is drawn on the third line here, without layout 5's comparison
                    ' against nazo7.
                    gyou2(86 + tayo2 + 650 + 220, 75 * i + kaisuu + 60, nazo6, 20)


                    g.DrawLine(pen1b, 86 + tayo2 + 650 + 200, 75 * i + kaisuu + 70, 86 + tayo2 + 650 + 400, 75 * i + kaisuu + 70)
                Else
                    gyou2(0, 75 * i + 75 + kaisuu, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
                    gkakko(0 + 70, 75 * i + 75 + kaisuu + 10, 150)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu, gyou1, 20)
                    gyou2(86 + tayo2, 75 * i + 75 + kaisuu + 55, gyou2s, 20)


                    gyou2(86 + tayo2 + 350, 75 * i + 75 + kaisuu + 110, nazo1 & "," & nazo2, 20)
                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu, nazo3, 20)

                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 30, nazo4, 20)
                    gyou2(86 + tayo2 + 200, 75 * i + 75 + kaisuu + 30, nazo5, 20)


                    gyou2(86 + tayo2 + 220, 75 * i + 75 + kaisuu + 60, nazo6, 20)


                    g.DrawLine(pen1b, 86 + tayo2 + 200, 75 * i + 75 + kaisuu + 70, 86 + tayo2 + 400, 75 * i + 75 + kaisuu + 70)
                End If
            Next
        End If
        ' The print and clipboard handlers read this image.
        PictureBox1.Image = img
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        ' Copies only after the user confirms.
        Dim result = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons. _
            YesNo, MessageBoxIcon.Information)

        If result = Windows.Forms.DialogResult.Yes Then
            With Me.PictureBox1
                ' SetDataObject with True keeps the image on the clipboard after the program
                ' exits.
                If Not (.Image Is Nothing) Then
                    '画像がある時はクリップボードに格納
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            ' This message appears whenever Yes was chosen, including when there was no image to
            ' copy.
            MessageBox.Show("クリックボードにコピーしました。")
        End If

    End Sub
End Class
