' Builds a printable test sheet as one 1310×1940 bitmap. The load handler copies problem strings
' from Form61, picks a regular or bold font set, and draws the question half at the top and the
' answer half 1040 px lower. Each text item goes through gyou2, which reads a small inline markup
' one character at a time (fractions, roots, raised digits, tall brackets, spans) and wraps lines
' by width. gyou23 and kakko do the same drawing on a separate 300×600 bitmap. The finished bitmap
' is shown in PictureBox1, from which it can be printed scaled to the page margins or copied to
' the clipboard.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

''' <summary>
''' All drawing goes through the Graphics fields below, so gyou2 and gkakko paint into img, and the
''' screen shows nothing new until PictureBox1.Image is assigned at the end of loading.
''' </summary>
Public Class Form64
    Dim memoryImage As Bitmap
    ''' <summary>
    ''' Public page-sized bitmap with its own Graphics gc, the same 1310×1940 size as img; the
    ''' drawing methods in this class paint into img rather than into this one.
    ''' </summary>
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The page bitmap, 1310 wide and 1940 tall. It holds the question half from y=0 and the answer
    ''' half from y=1040. g draws on it, and it becomes PictureBox1.Image.
    ''' </summary>
    Dim img As Bitmap = New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As Bitmap = New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Separate 300×600 bitmap that gyou23 and kakko draw on through g3.
    ''' </summary>
    Dim img3 As Bitmap = New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As Bitmap = New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    ''' <summary>
    ''' Fixed font set. The load handler copies one group of these into fonttype1 to fonttype4,
    ''' depending on a radio button on Form61.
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
    ''' pen1b draws every fraction bar, root overline and arc in the renderers.
    ''' </summary>
    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)
    Dim rnd As New System.Random()
    ''' <summary>
    ''' Filled from Form61 at load for indices 0 to 100. moniti(1) picks the layout (1 or 4), and
    ''' moniti(10)=3 widens the layout-4 rule. mondai holds the heading and the problem text.
    ''' monstkota and monkotas hold the answers.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Set in Form64_Load: fonttype1 for body text, fonttype2 for small digits, fonttype3 for
    ''' italic letters and fonttype4 for titles. They stay Nothing until then, so gyou2 and gyou23
    ''' can only run after the load handler has chosen them.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts bytes under the Shift_JIS code page. The renderers compare this with the length of a
    ''' single character: equal means a one-byte character with a narrow advance, larger means a
    ''' two-byte character with a wide advance.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function


    '文字列の右側からiLength文字を取得する関数
    Public Shared Function sRight(ByVal stTarget As String,
                                    ByVal iLength As Integer) As String

        '文字列の長さが引数の長さ未満ならそのまま返す
        If (iLength <= stTarget.Length) Then
            ' Substring from Length − iLength takes the last iLength characters, e.g. "ABCDE" with
            ' 2 gives "DE".
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If

    End Function


    '文字列の左側からiLength文字を取得する関数
    Public Shared Function sLeft(ByVal stTarget As String,
                                    ByVal iLength As Integer) As String
        '文字列の長さが引数の長さ未満ならそのまま返す
        If (iLength <= stTarget.Length) Then
            ' E.g. "ABCDE" with 3 gives "ABC"; an iLength of 0 gives an empty string.
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If

    End Function
    ''' <summary>
    ''' Builds the PrintDocument, wires pd_PrintPage, then shows the print dialog followed by the
    ''' page setup dialog. Printing starts only when both return OK.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()

        '印刷ページのイベント設定'
        AddHandler pd.PrintPage, AddressOf Me.pd_PrintPage

        '印刷ダイアログボックスの作成'
        Dim pdialog As New PrintDialog()
        ' Both dialogs share pd, so the printer choice and the margins end up on the document that
        ' is printed.
        pdialog.Document = pd

        ' ページ設定ダイアログボックスの作成'
        Dim pgdialog As New PageSetupDialog()
        'ダイアログボックスで設定するPrintDocument を設定します。'
        pgdialog.Document = pd

        '余白をセット'
        pgdialog.PageSettings.Margins.Top = 150
        ' Together with Top, each of the four margins is 150 hundredths of an inch. pd_PrintPage
        ' reads them back through e.MarginBounds.
        pgdialog.PageSettings.Margins.Bottom = 150
        pgdialog.PageSettings.Margins.Right = 150
        pgdialog.PageSettings.Margins.Left = 150

        '印刷設定ダイアログボックスの表示'
        If pdialog.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログボックスの表示'
            If pgdialog.ShowDialog() = DialogResult.OK Then
                '印刷の開始'
                pd.Print()
            End If
        End If
    End Sub

    '印刷イベントプロシージャ'
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As PrintPageEventArgs)
        ' The whole bitmap, question half and answer half together, is scaled to fit the margin
        ' rectangle and printed as one page, keeping its 1310:1940 shape.
        Dim i As Integer
        Dim buf As Rectangle


        '印刷のマージン部分を取得'
        buf = e.MarginBounds
        Dim pimg As Image = Me.PictureBox1.Image
        ' The smaller of the two ratios makes the image fit both ways. E.g. a 650×900 margin area
        ' gives 650/1310 ≈ 0.496 and 900/1940 ≈ 0.464, so 0.464 is used and the image prints at
        ' about 608×900.
        Dim scale As Double = Math.Min(buf.Width / pimg.Width, buf.Height / pimg.Height)
        ' Keeps the margin's top-left corner, so the image is anchored there and any leftover
        ' width or height stays blank on the right or at the bottom.
        buf = New Rectangle(buf.X, buf.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '余白の内側に合わせて印刷'
        e.Graphics.DrawImage(Me.PictureBox1.Image, buf)

        '1ページ印刷'
        e.HasMorePages = False

    End Sub

    ''' <summary>
    ''' Draws a "{" into a 30×60 scratch bitmap and stretches it onto g3 at 30 wide and bai tall, so
    ''' bai sets the brace height. The −10 and −13 offsets line its top-left up with text at xx, yy.
    ''' The white background is copied too and covers whatever lay under the box.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, drawn on the page bitmap through g instead of g3.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As Bitmap = New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st at xx, yy on the page bitmap with wrapping. col is the x offset in pixels and n the
    ''' width in half-width units. A row breaks when n reaches su*2 or col passes 27*su, and yy then
    ''' moves down 40 px (kai). Each pass reads the first character of st and removes it at the end,
    ''' so the loop runs once per original character. Spans between paired markers are consumed in
    ''' one pass and replaced by padding spaces, so st never runs empty before the loop ends.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim col, fcol, fcol2 As Integer
        Dim i, n, kai, ruby, aki, loop1, ruby1, ruby2 As Integer
        Dim col2, dp, loop2 As Integer
        Dim mini As String
        Dim dm1, dm2 As String
        Dim s, s1, s2 As String
        ' Scratch bitmap for tall brackets: a glyph drawn at 50×100 is stretched to 50×200 on the
        ' page.
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim kotaflg As Boolean
        Dim root1x As Integer
        Dim root1y As Integer
        Dim root1x0 As Integer
        Dim rootlen As Integer
        ' kotaflg is set and cleared by markers in st. Once set, later plain denominator
        ' characters drop 4 px (yy−8 instead of yy−12).
        kotaflg = False
        kai = 40
        ' The 12 px shift moves every row below the given yy. Rows are then 40 px apart.
        yy = 12 + yy
        col = 0
        n = 0
        For loop1 = 1 To st.Length
            ' Þ and Ý only toggle kotaflg. They draw nothing and add nothing to col or n, but
            ' still use up a pass.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                kotaflg = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                kotaflg = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, loop1) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + col, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    col = col + 22
                Else
                    col = col + 15
                End If
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' A closing $ must follow. Without it IndexOf returns −1 and Left(st, −1) throws.
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("$")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                ' mini supplies dm1.Length + 2 spaces to replace the consumed span, so st keeps
                ' enough characters for the remaining passes.
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g.DrawString(dm1, fnti, Brushes.Black, xx + col + 3, yy)
                col = col + dm1.Length * 32
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' Clearing the scratch bitmap to white first keeps the previous glyph from showing
                ' through. The white box is copied onto the page along with the glyph.
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + col + 5, yy - 12, 50, 200)
                col = col + 11
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + col + 3, yy - 12, 50, 200)
                col = col + 14 - 5 + 3
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img4, xx + col + 5, yy - 12, 50, 200)
                col = col + 11
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img4, xx + col + 3, yy - 12, 50, 200)
                col = col + 14 - 5 + 3
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("&")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g.DrawString("√", fnt, Brushes.Black, xx + col + 3, yy)
                col = col + 19
                n = n + 1
                s = dm1
                ' Characters from ' up to 9, which includes digits and signs such as + and -,
                ' advance 15 px. Other characters advance 23 px, and ^ draws a small 2.
                For loop2 = 1 To dm1.Length
                    If Microsoft.VisualBasic.Left(s, 1) >= "a" And Microsoft.VisualBasic.Left(s, loop1) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype3, Brushes.Black, xx + col, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            col = col + 18
                        Else
                            col = col + 18
                        End If
                        n = n + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + col, yy)
                        col = col + 10
                        n = n + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) >= "'" And Microsoft.VisualBasic.Left(s, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype1, Brushes.Black, xx + col, yy - 6 + 7)
                        col = col + 15
                        n = n + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(s, 1), fonttype1, Brushes.Black, xx + col, yy - 6 + 7)
                        col = col + 23
                        n = n + 1
                    End If
                    s = s.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + col - (dm1.Length * 16) + 10, yy + 1, xx + col + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("@")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g.DrawString(dm1, fonttype1, Brushes.Black, xx + col + 3, yy)
                col = col + dm1.Length * 16
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("¢")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g.DrawString(dm1, fonttype1, Brushes.Black, xx + col + 3, yy)
                If dm1.Length = 2 Then
                    g.DrawArc(pen1b, xx + col + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + col + 8, yy - 2, 36, 10, 185, 170)
                End If
                col = col + dm1.Length * 16
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + col + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + col + 3, yy + 8)
                col = col + 17
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                aki = st.IndexOf("/")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                st = st.Remove(0, aki + 1) + "                   　  "
                aki = st.IndexOf("#")
                dm2 = (Microsoft.VisualBasic.Left(st, aki))
                st = st.Remove(0, aki) + "                    　 "
                col = col + 2
                ' A numerator of 0 prints just 0, and a denominator of 1 prints the numerator
                ' inline. Both cases stay on one row.
                If dm1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + col, yy)
                    col = col + 15
                    n = n + 1
                ElseIf dm2 = "1" Then
                    g.DrawString(dm1, fonttype1, Brushes.Black, xx + col, yy)
                    col = col + dm1.Length * 15
                    n = n + dm1.ToString.Length
                ElseIf dm1.ToString.Length < dm2.ToString.Length Then
                    col2 = (dm2.ToString.Length - dm1.ToString.Length) * 7
                    root1x = xx + col + 5
                    ruby = 0
                    ruby1 = 0
                    ruby2 = 0
                    root1y = 0
                    aki = 0
                    For loop2 = 0 To dm1.Length - 1
                        ' A √ in the numerator draws the sign and moves on 17 px. It records where
                        ' the radicand starts (root1x0) and how many characters run from the sign
                        ' to the end (rootlen), for the overline drawn after the loop.
                        If dm1.Substring(loop2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, root1x + col2, yy - 12)
                            ruby1 = root1x + 15 + 5
                            root1x = root1x + 15 + 2
                            ruby = 6
                            root1y = 2
                            root1x0 = root1x
                            rootlen = dm1.Length - dm1.IndexOf("√")
                        ElseIf dm1.Substring(loop2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, root1x + col2, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, root1x + col2, yy - 4)
                            root1x = root1x + 14
                        ElseIf dm1.Substring(loop2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, root1x + col2 + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, root1x + col2 + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) >= "a" And dm1.Substring(loop2, 1) <= "z" Then
                            g.DrawString(dm1.Substring(loop2, 1), fonttype3, Brushes.Black, root1x + col2, yy - 12 - 5 + 2)
                            root1x = root1x + 14
                        Else
                            g.DrawString(dm1.Substring(loop2, 1), fonttype1, Brushes.Black, root1x + col2, yy - 12)
                            root1x = root1x + 14
                        End If
                        ' ruby = 6 marks that a root was seen. A later + or - stores in aki a
                        ' point 5 px into that sign.
                        If ruby = 6 Then
                            If dm1.Substring(loop2, 1) = "+" Or dm1.Substring(loop2, 1) = "-" Then
                                aki = root1x + 5 - 14
                            End If
                        End If
                    Next
                    If dm1.IndexOf("√") >= 0 Then
                        ' Overline over the root: 15 px per character from the sign on, minus 7,
                        ' starting just after the sign.
                        g.DrawLine(pen1b, root1x0 + col2, yy - 11, root1x0 + col2 + 15 * rootlen - 7, yy - 11)
                    End If
                    ' Denominator characters are placed 15 px apart from the fraction's left edge,
                    ' 23 px below the numerator. ß and á draw a root sign with a 10 or 25 px
                    ' overline and set kotaflg, which lowers the following characters by 4 px.
                    For loop2 = 0 To dm2.Length - 1
                        If dm2.Substring(loop2, 1) >= "a" And dm2.Substring(loop2, 1) <= "z" Then
                            g.DrawString(dm2.Substring(loop2, 1), fonttype3, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 12 - 5 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + col + 5 + 5 + (15 * loop2), 23 + yy - 12 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + col + 5 + 5 + (15 * loop2), 23 + yy - 12 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 8)
                            kotaflg = True
                            g.DrawLine(pen1b, xx + col + 15 + (15 * (loop2 + 1)), 25 + yy - 9, xx + col + 15 + (15 * (loop2 + 1)) + 10, 25 + yy - 9)
                        ElseIf dm2.Substring(loop2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 8)
                            kotaflg = True
                            g.DrawLine(pen1b, xx + col + 15 + (15 * (loop2 + 1)), 25 + yy - 9, xx + col + 15 + (15 * (loop2 + 1)) + 25, 25 + yy - 9)
                        ElseIf kotaflg = False Then
                            g.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 12)
                        Else
                            g.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 8)
                        End If
                    Next
                    ' Bar width follows the longer denominator: 13 px per character plus 5.
                    fcol = dm2.ToString.Length * 13 + 5
                    '大きい方'
                    g.DrawLine(pen1b, xx + col + 5, 25 + yy - 12, xx + col + fcol + 13, 25 + yy - 12)
                    ' n adds the denominator length plus one, so a wide fraction can trigger the
                    ' row break.
                    col = col + fcol + 7 + 5
                    n = n + dm2.ToString.Length + 1
                Else '短い方
                    col2 = (dm1.ToString.Length - dm2.ToString.Length) * 7
                    root1x = xx + col + 5
                    ruby = 0
                    ruby1 = 0
                    ruby2 = 0
                    root1y = 0
                    aki = 0
                    For loop2 = 0 To dm1.Length - 1
                        If dm1.Substring(loop2, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, root1x, yy - 12)
                            ruby1 = root1x + 5 + 15
                            root1x = root1x + 15 + 2
                            ruby = 6
                            root1y = 2
                        ElseIf dm1.Substring(loop2, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, root1x, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, root1x, yy - 4)
                            root1x = root1x + 14
                        ElseIf dm1.Substring(loop2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, root1x + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, root1x + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) >= "a" And dm1.Substring(loop2, 1) <= "z" Then
                            g.DrawString(dm1.Substring(loop2, 1), fonttype3, Brushes.Black, root1x, yy - 12 - 5)
                            root1x = root1x + 14
                        Else
                            g.DrawString(dm1.Substring(loop2, 1), fonttype1, Brushes.Black, root1x, yy - 12)
                            root1x = root1x + 14
                        End If
                        If ruby = 6 Then
                            If dm1.Substring(loop2, 1) = "+" Or dm1.Substring(loop2, 1) = "-" Then
                                aki = root1x + 5 - 14
                            End If
                        End If
                    Next
                    ' With a root in the numerator, the overline runs from 5 px after the sign to
                    ' the end of the numerator. If a + or - follows the root, it stops at the last
                    ' such sign (aki), leaving later terms outside the root. For "√3+1" starting
                    ' at p: ruby1 = p+20, the + is drawn at p+31, aki = p+36 and ruby2 = p+64, so
                    ' the line runs from p+20 to p+36.
                    If ruby = 6 Then
                        ruby2 = root1x + 5
                        If ruby2 > aki And aki > 0 Then
                            g.DrawLine(pen1b, ruby1, yy - 11, aki, yy - 11)
                        Else
                            g.DrawLine(pen1b, ruby1, yy - 11, ruby2, yy - 11)
                        End If
                    End If
                    For loop2 = 0 To dm2.Length - 1
                        If dm2.Substring(loop2, 1) >= "a" And dm2.Substring(loop2, 1) <= "z" Then
                            g.DrawString(dm2.Substring(loop2, 1), fonttype3, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12 - 5 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12 + 2)
                        ElseIf dm2.Substring(loop2, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 8)
                            kotaflg = True
                            g.DrawLine(pen1b, xx + col + 15 + col2 + root1y + (15 * (loop2 + 1)), 25 + yy - 9, xx + col + 15 + col2 + root1y + (15 * (loop2 + 1)) + 10, 25 + yy - 9)
                        ElseIf dm2.Substring(loop2, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 8)
                            kotaflg = True
                            g.DrawLine(pen1b, xx + col + 15 + col2 + root1y + (15 * (loop2 + 1)), 25 + yy - 9, xx + col + 15 + col2 + root1y + (15 * (loop2 + 1)) + 25, 25 + yy - 9)
                        ElseIf kotaflg = False Then
                            g.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12)
                        Else
                            g.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 8)
                        End If
                    Next
                    ' Bar width follows the numerator: 14 px per character plus 5, widened by 6
                    ' when a root is present. col then moves on by fcol + 7 + ruby.
                    fcol = dm1.ToString.Length * 14 + 5
                    '大きい方'
                    g.DrawLine(pen1b, xx + col + 5, 25 + yy - 12, xx + col + fcol + 7 + ruby, 25 + yy - 12)
                    col = col + fcol + 7 + 5 + ruby - 5
                    n = n + dm1.ToString.Length + 1
                End If

            Else
                ' Any other character is drawn in fonttype1. One-byte Shift_JIS characters advance
                ' 14 px and count 1. Two-byte ones advance 28 px and count 2, except ° at 12 px.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + col, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    col = col + 14
                    n = n + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        col = col + 12
                    Else
                        col = col + 28
                    End If
                    n = n + 2
                End If
            End If
            ' Wrap check after every character. With su = 20, twenty full-width characters reach n
            ' = 40, and col = 560 also passes 27*20 = 540, so the row breaks right after the 20th.
            If n >= su * 2 Or col > 27 * su Then
                ' A 。 or a comma right after the break point is drawn at the end of the current
                ' row and skipped, so it never starts the next row. The appended space keeps st
                ' long enough for the remaining passes.
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + col, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                dp = col
                n = 0
                yy = yy + kai
                col = 0
            End If
            ' Drops the character just handled. After a span, this is the closing marker left at
            ' the front.
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Same renderer as gyou2, drawing into img3 through g3. It has no kotaflg markers, its letter
    ''' test is a plain a-to-z range, and its fraction denominators draw only letters and plain
    ''' characters. Row breaks work the same way: n against su*2, col against 27*su, 40 px per row.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)

        Dim col, fcol, fcol2 As Integer
        Dim i, n, kai, ruby, aki, loop1, ruby1, ruby2 As Integer
        Dim col2, dp, loop2 As Integer
        Dim mini As String
        Dim dm1, dm2 As String
        Dim s, s1, s2 As String
        Dim img4 As Bitmap = New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        Dim root1x As Integer
        Dim root1y As Integer
        Dim root1x0 As Integer
        Dim rootlen As Integer
        kai = 40
        yy = 12 + yy
        col = 0
        n = 0
        For loop1 = 1 To st.Length 'charの数だけ繰り返す
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + col, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    col = col + 22
                Else
                    col = col + 15
                End If
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("$")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g3.DrawString(dm1, fnti, Brushes.Black, xx + col + 3, yy)
                col = col + dm1.Length * 32
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + col + 5, yy - 12, 50, 200)
                col = col + 11
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + col + 3, yy - 12, 50, 200)
                col = col + 14 - 5 + 3
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img4, xx + col + 5, yy - 12, 50, 200)
                col = col + 11
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img4, xx + col + 3, yy - 12, 50, 200)
                col = col + 14 - 5 + 3
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("&")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                ' Unlike gyou2, the root span ignores the chosen font set: the sign and digits
                ' always use fnt and letters use fntcc.
                g3.DrawString("√", fnt, Brushes.Black, xx + col + 3, yy)
                col = col + 19
                n = n + 1
                s = dm1
                For loop2 = 1 To dm1.Length
                    If Microsoft.VisualBasic.Left(s, 1) >= "a" And Microsoft.VisualBasic.Left(s, loop1) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fntcc, Brushes.Black, xx + col, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            col = col + 18
                        Else
                            col = col + 18
                        End If
                        n = n + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + col, yy)
                        col = col + 10
                        n = n + 1
                    ElseIf Microsoft.VisualBasic.Left(s, 1) >= "'" And Microsoft.VisualBasic.Left(s, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fnt, Brushes.Black, xx + col, yy - 6 + 7)
                        col = col + 15
                        n = n + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(s, 1), fnt, Brushes.Black, xx + col, yy - 6 + 7)
                        col = col + 23
                        n = n + 1
                    End If
                    s = s.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + col - (dm1.Length * 16) + 10, yy + 1, xx + col + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("@")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g3.DrawString(dm1, fonttype1, Brushes.Black, xx + col + 3, yy)
                col = col + dm1.Length * 16
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                aki = st.IndexOf("¢")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                mini = ""
                For loop2 = 1 To dm1.Length + 2
                    mini += " "
                Next
                st = st.Remove(0, aki) + mini
                g3.DrawString(dm1, fonttype1, Brushes.Black, xx + col + 3, yy)
                If dm1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + col + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + col + 8, yy - 2, 36, 10, 185, 170)
                End If
                col = col + dm1.Length * 16
                n = n + dm1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + col + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + col + 3, yy + 8)
                col = col + 17
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + col + 3, yy - 12)
                col = col + 12
                n = n + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                aki = st.IndexOf("/")
                dm1 = (Microsoft.VisualBasic.Left(st, aki))
                st = st.Remove(0, aki + 1) + "                   　  "
                aki = st.IndexOf("#")
                dm2 = (Microsoft.VisualBasic.Left(st, aki))
                st = st.Remove(0, aki) + "                    　 "
                col = col + 2
                If dm1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + col, yy)
                    col = col + 15
                    n = n + 1
                ElseIf dm2 = "1" Then
                    g3.DrawString(dm1, fonttype1, Brushes.Black, xx + col, yy)
                    col = col + dm1.Length * 15
                    n = n + dm1.ToString.Length
                ElseIf dm1.ToString.Length < dm2.ToString.Length Then
                    col2 = (dm2.ToString.Length - dm1.ToString.Length) * 7
                    root1x = xx + col + 5
                    ruby = 0
                    ruby1 = 0
                    ruby2 = 0
                    root1y = 0
                    aki = 0
                    For loop2 = 0 To dm1.Length - 1
                        If dm1.Substring(loop2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, root1x + col2, yy - 12)
                            ruby1 = root1x + 5 + 15
                            root1x = root1x + 15 + 2
                            ruby = 6
                            root1y = 2
                            root1x0 = root1x
                            rootlen = dm1.Length - dm1.IndexOf("√")
                        ElseIf dm1.Substring(loop2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, root1x + col2, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, root1x + col2, yy - 4)
                            root1x = root1x + 14
                        ElseIf dm1.Substring(loop2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, root1x + col2 + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) >= "a" And dm1.Substring(loop2, 1) <= "z" Then
                            g3.DrawString(dm1.Substring(loop2, 1), fonttype3, Brushes.Black, root1x + col2, yy - 12 - 5 + 2)
                            root1x = root1x + 14
                        Else
                            g3.DrawString(dm1.Substring(loop2, 1), fonttype1, Brushes.Black, root1x + col2, yy - 12)
                            root1x = root1x + 14
                        End If
                        If ruby = 6 Then
                            If dm1.Substring(loop2, 1) = "+" Or dm1.Substring(loop2, 1) = "-" Then
                                aki = root1x + 5 - 14
                            End If
                        End If
                    Next
                    If dm1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, root1x0 + col2, yy - 11, root1x0 + col2 + 15 * rootlen - 7, yy - 11)
                    End If
                    ' Denominators here have no ^, ~, ß or á handling, so those characters are
                    ' drawn as plain text.
                    For loop2 = 0 To dm2.Length - 1
                        If dm2.Substring(loop2, 1) >= "a" And dm2.Substring(loop2, 1) <= "z" Then
                            g3.DrawString(dm2.Substring(loop2, 1), fonttype3, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + (15 * loop2), 23 + yy - 12)
                        End If
                    Next
                    fcol = dm2.ToString.Length * 13 + 5
                    '大きい方'
                    g3.DrawLine(pen1b, xx + col + 5, 25 + yy - 12, xx + col + fcol + 13, 25 + yy - 12)
                    col = col + fcol + 7 + 5
                    n = n + dm2.ToString.Length + 1
                Else '短い方
                    col2 = (dm1.ToString.Length - dm2.ToString.Length) * 7
                    root1x = xx + col + 5
                    ruby = 0
                    ruby1 = 0
                    ruby2 = 0
                    root1y = 0
                    aki = 0
                    For loop2 = 0 To dm1.Length - 1
                        If dm1.Substring(loop2, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, root1x, yy - 12)
                            ruby1 = root1x + 5 + 15
                            root1x = root1x + 15 + 2
                            ruby = 6
                            root1y = 2
                        ElseIf dm1.Substring(loop2, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, root1x, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, root1x, yy - 4)
                            root1x = root1x + 14
                        ElseIf dm1.Substring(loop2, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, root1x + 4, yy - 12)
                            root1x = root1x + 10
                        ElseIf dm1.Substring(loop2, 1) >= "a" And dm1.Substring(loop2, 1) <= "z" Then
                            g3.DrawString(dm1.Substring(loop2, 1), fonttype3, Brushes.Black, root1x, yy - 12 - 5 + 2)
                            root1x = root1x + 14
                        Else
                            g3.DrawString(dm1.Substring(loop2, 1), fonttype1, Brushes.Black, root1x, yy - 12)
                            root1x = root1x + 14
                        End If
                        If ruby = 6 Then
                            If dm1.Substring(loop2, 1) = "+" Or dm1.Substring(loop2, 1) = "-" Then
                                aki = root1x + 5 - 14
                            End If
                        End If
                    Next
                    If ruby = 6 Then
                        ruby2 = root1x + 5
                        If ruby2 > aki And aki > 0 Then
                            g3.DrawLine(pen1b, ruby1, yy - 11, aki, yy - 11)
                        Else
                            g3.DrawLine(pen1b, ruby1, yy - 11, ruby2, yy - 11)
                        End If
                    End If
                    For loop2 = 0 To dm2.Length - 1
                        If dm2.Substring(loop2, 1) >= "a" And dm2.Substring(loop2, 1) <= "z" Then
                            g3.DrawString(dm2.Substring(loop2, 1), fonttype3, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(dm2.Substring(loop2, 1), fonttype1, Brushes.Black, xx + col + 5 + col2 + root1y + (15 * loop2), 23 + yy - 12)
                        End If
                    Next
                    fcol = dm1.ToString.Length * 14 + 5
                    '大きい方'
                    g3.DrawLine(pen1b, xx + col + 5, 25 + yy - 12, xx + col + fcol + 7 + ruby, 25 + yy - 12)
                    col = col + fcol + 7 + 5 + ruby - 5
                    n = n + dm1.ToString.Length + 1
                End If

            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + col, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    col = col + 14
                    n = n + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        col = col + 12
                    Else
                        col = col + 28
                    End If
                    n = n + 2
                End If
            End If
            If n >= su * 2 Or col > 27 * su Then
                If Microsoft.VisualBasic.Mid(st, 2, 1) = "。" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "，" Or Microsoft.VisualBasic.Mid(st, 2, 1) = "," Or Microsoft.VisualBasic.Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Microsoft.VisualBasic.Mid(st, 2, 1), fonttype1, Brushes.Black, xx + col, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                dp = col
                n = 0
                yy = yy + kai
                col = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once when the form opens. It picks the fonts, copies the data from
    ''' Form61 and paints img white. It then draws titles and optional name boxes for both halves,
    ''' lays out the problems for layout 1 or 4, and finally shows img in PictureBox1.
    ''' </summary>
    Private Sub Form64_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim d As Integer
        Dim n As Integer
        Dim st As String
        Dim dm1 As String
        Dim dm2 As String
        Dim dm3 As String
        Dim dm4 As String
        Dim m As Integer
        Dim i As Integer
        Dim loop1 As Integer

        ' RadioButton1 on Form61 selects the bold set (fntb, fnttb, fntccb, fntTaitol2); otherwise
        ' the regular set is used. This has to run before any gyou2 call.
        If Form61.RadioButton1.Checked = True Then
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

        ' Copies indices 0 to 100 of the four arrays. mondai entries 101 to 120 stay Nothing.
        For loop1 = 0 To 100
            Me.mondai(loop1) = Form61.mondai(loop1)
            Me.moniti(loop1) = Form61.moniti(loop1)
            Me.monstkota(loop1) = Form61.monstkota(loop1)
            Me.monkotas(loop1) = Form61.monkotas(loop1)
        Next

        ' Layout codes 2 and 22 are drawn with layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' The page is filled white first so it is opaque, and all text is then drawn in black on
        ' top.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' With RadioButton40, the title is a fixed prefix plus TextBox1 at x = 190; otherwise it
        ' is TextBox2 at x = 100. fonttype4 gives the 40-point title size.
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form61.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If

        ' Optional name box at the right: a 550×60 rectangle from x = 740, with its label at x =
        ' 800.
        If Form61.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If
        ' d = 1040 is the y offset of the answer half, a little below the middle of the 1940 px
        ' page, and every answer-side call adds it. n = 70 indents the answer lines under the
        ' problem text.
        d = 1040
        n = 70
        If Form61.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form61.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + d)
        Else
            g.DrawString(Form61.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + d)
        End If

        If Form61.RadioButton3.Checked Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + d)
            g.DrawRectangle(pen1b, 740, 30 + d, 550, 60)
        End If

        'ガスレジ'
        If moniti(1) = 1 Then
            ' Layout 1: heading mondai(0) wraps at 20 units, then problems mondai(7) to mondai(10)
            ' go in two columns, odd numbers at x = 0 and even at x = 650. The y formulas pair
            ' them: (1) and (2) both land at 180, (3) and (4) at 560.
            gyou2(0, 90, mondai(0), 20)
            For loop1 = 1 To 4
                If loop1 Mod 2 = 0 Then
                    ' StrConv with vbWide makes the digit full-width, so the label counts as two
                    ' units in gyou2.
                    gyou2(650, (190 * loop1) - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")  " + mondai(loop1 + 6), 30)
                Else
                    gyou2(0, (190 * loop1) + 190 - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")  " + mondai(loop1 + 6), 30)
                End If
            Next
        End If
        'ガスレジ'
        If moniti(1) = 1 Then
            gyou2(0, 90 + d, mondai(0), 20)
            For loop1 = 1 To 4
                If loop1 Mod 2 = 0 Then
                    ' The answer half wraps at 35 units instead of 30, so problem lines here may
                    ' break at different points than in the question half.
                    gyou2(650, (190 * loop1) + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")  " + mondai(loop1 + 6), 35)
                    ' Up to three answer lines per problem come from monstkota(k+6), (k+16) and
                    ' (k+26). Each is prefixed with = and placed 50, 100 and 150 px below the
                    ' problem; empty entries are skipped.
                    If monstkota(loop1 + 6) <> "" Then
                        gyou2(n + 650, (190 * loop1) + d - 200 + 50, "=" + monstkota(loop1 + 6), 35)
                    End If
                    If monstkota(loop1 + 10 + 6) <> "" Then
                        gyou2(n + 650, (190 * loop1) + d + 50 - 200 + 50, "=" + monstkota(loop1 + 10 + 6), 35)
                    End If
                    If monstkota(loop1 + 20 + 6) <> "" Then
                        gyou2(n + 650, (190 * loop1) + d + 100 - 200 + 50, "=" + monstkota(loop1 + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, (190 * loop1) + 190 + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")  " + mondai(loop1 + 6), 35)
                    If monstkota(loop1 + 6) <> "" Then
                        gyou2(n, (190 * loop1) + 190 + d - 200 + 50, "=" + monstkota(loop1 + 6), 35)
                    End If
                    If monstkota(loop1 + 10 + 6) <> "" Then
                        gyou2(n, (190 * loop1) + 190 + d + 50 - 200 + 50, "=" + monstkota(loop1 + 10 + 6), 35)
                    End If
                    If monstkota(loop1 + 20 + 6) <> "" Then
                        gyou2(n, (190 * loop1) + 190 + d + 100 - 200 + 50, "=" + monstkota(loop1 + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ' Reset for layout 4: d goes back to 0 for the question half, with no indent.
        d = 0
        n = 0
        ' m widens the layout-4 rule by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            m = 30
        Else
            m = 0
        End If
        ' Layout 4: each problem string holds three parts separated by backslashes. dm1 goes on
        ' the top row 140 px in. dm2 at 100 px and dm3 at 140 px share the row 30 px lower. A rule
        ' 180 + m px long sits 72 px below the label's y. The string must contain two backslashes,
        ' or IndexOf gives −1 and Substring throws.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For loop1 = 1 To 4
                dm1 = ""
                dm2 = ""
                dm3 = ""
                dm4 = mondai(loop1 + 6)
                ' E.g. "a\b\c" gives dm1 "a", then dm4 "b\c", dm2 "b" and dm3 "c". Any further
                ' backslashes stay in dm3.
                i = dm4.IndexOf("\")
                dm1 = dm4.Substring(0, i)
                dm4 = dm4.Substring(i + 1)
                i = dm4.IndexOf("\")
                dm2 = dm4.Substring(0, i)
                dm3 = dm4.Substring(i + 1)
                If loop1 Mod 2 = 0 Then
                    gyou2(650 + n, (190 * loop1) + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")", 35)
                    gyou2(650 + n + 100, (190 * loop1) + d - 200 + 30, dm2, 15)
                    gyou2(650 + n + 100 + 40, (190 * loop1) + d - 200, dm1, 15)
                    gyou2(650 + n + 100 + 40, (190 * loop1) + d - 200 + 30, dm3, 15)
                    g.DrawLine(pen1b, 650 + n + 100, (190 * loop1) + d - 200 + 72, 650 + n + 100 + 180 + m, (190 * loop1) + d - 200 + 72)
                Else
                    gyou2(0 + n, (190 * loop1) + 190 + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")", 35)
                    gyou2(100 + n, (190 * loop1) + 190 - 200 + d + 30, dm2, 15)
                    gyou2(100 + n + 40, (190 * loop1) + 190 - 200 + d, dm1, 15)
                    gyou2(100 + n + 40, (190 * loop1) + 190 - 200 + d + 30, dm3, 15)
                    g.DrawLine(pen1b, 100 + n, (190 * loop1) + d + 190 - 200 + 72, 100 + n + 180 + m, (190 * loop1) + d + 190 - 200 + 72)
                End If
            Next
        End If
        ' Answer half of layout 4: the same positions shifted by d, plus monkotas(k+6) drawn 60 px
        ' below the label. Because gyou2 adds 12, its text starts at the rule's y.
        d = 1040
        n = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + d, mondai(0), 20)
            For loop1 = 1 To 4
                dm1 = ""
                dm2 = ""
                dm3 = ""
                dm4 = mondai(loop1 + 6)
                i = dm4.IndexOf("\")
                dm1 = dm4.Substring(0, i)
                dm4 = dm4.Substring(i + 1)
                i = dm4.IndexOf("\")
                dm2 = dm4.Substring(0, i)
                dm3 = dm4.Substring(i + 1)
                If loop1 Mod 2 = 0 Then
                    gyou2(650 + n, (190 * loop1) + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")", 35)
                    gyou2(650 + n + 100, (190 * loop1) + d - 200 + 30, dm2, 15)
                    gyou2(650 + n + 100 + 40, (190 * loop1) + d - 200, dm1, 15)
                    gyou2(650 + n + 100 + 40, (190 * loop1) + d - 200 + 30, dm3, 15)
                    g.DrawLine(pen1b, 650 + n + 100, (190 * loop1) + d - 200 + 72, 650 + n + 100 + 180 + m, (190 * loop1) + d - 200 + 72)
                    gyou2(650 + n + 100 + 40, (190 * loop1) + d - 200 + 60, monkotas(loop1 + 6), 15)
                Else
                    gyou2(0 + n, (190 * loop1) + 190 + d - 200, "(" + StrConv(loop1.ToString, vbWide, 0) + ")", 35)
                    gyou2(100 + n, (190 * loop1) + 190 - 200 + d + 30, dm2, 15)
                    gyou2(100 + n + 40, (190 * loop1) + 190 - 200 + d, dm1, 15)
                    gyou2(100 + n + 40, (190 * loop1) + 190 - 200 + d + 30, dm3, 15)
                    g.DrawLine(pen1b, 100 + n, (190 * loop1) + d + 190 - 200 + 72, 100 + n + 180 + m, (190 * loop1) + d + 190 - 200 + 72)
                    gyou2(100 + n + 40, (190 * loop1) + d + 190 - 200 + 60, monkotas(loop1 + 6), 15)
                End If
            Next
        End If
        ' Assigning img last means the picture box, the print handler and the clipboard copy all
        ' work with the finished page.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the page image on the clipboard. The True argument keeps
    ''' the data on the clipboard after the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim button As DialogResult
        button = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Asterisk)
        'MessageBox.Show()メソッドの戻り値によって処理を分ける'
        If button = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
