' Builds a printable quiz sheet of four problems, written with mathematical notation, together
' with an answer copy, then lets the user print it or copy it to the clipboard. On load the form
' copies problem strings and type codes from Form51 and picks a regular or bold font set. It
' paints everything onto the 1310×1940 bitmap img through its Graphics g: questions in the top
' half, and from y=1040 the same layout with answers added. Text goes through gyou2, which walks a
' string one character per pass, reads certain characters as markup for raised digits, tall
' brackets, roots, arcs and stacked fractions, and wraps lines by a width budget. gyou23 repeats
' that renderer against the smaller img3, and kakko/gkakko stretch a brace onto either surface.
' The finished img is given to PictureBox1, and the print and clipboard handlers read it from
' there, so Load must have run before they do.
Imports System.Drawing
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing

Public Class Form54
    ''' <summary>
    ''' Counts bytes in Shift_JIS. gyou2 and gyou23 compare this with the character count to tell a
    ''' one-byte (half-width) character from a two-byte one: "A" gives 1, equal to its Length, while
    ''' "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length;
    ''' e.g. sRight("abcde", 2) = "de" and sRight("ab", 5) = "ab". A negative iLength puts the start
    ''' past the end, and Substring throws.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' e.g. sLeft("abcde", 2) = "ab". A negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function
    Dim memoryImage As Bitmap

    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself. Load paints the questions in y 0–1039 and the answer copy from y 1040,
    ''' then hands this bitmap to PictureBox1. gyou2 and gkakko draw here through g.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' A smaller surface that gyou23 and kakko draw on through g3. Load does not put it in
    ''' PictureBox1.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Font palette. Load copies one of two sets into fonttype1–4, so most text in the renderers is
    ''' drawn through those four fields instead of naming a font directly.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 20)
    Dim fntb As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New System.Drawing.Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New System.Drawing.Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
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
    ''' pen1b draws every rule line, overline and arc in gyou2 and gyou23.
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
    ''' Type codes copied from Form51 in Load. moniti(1) chooses the problem layout (1 or 4, with 2
    ''' and 22 mapped to 1), and moniti(10)=3 widens the answer underline of layout 4 by 30 px.
    ''' </summary>
    Public moniti(100) As Integer

    ''' <summary>
    ''' Per-problem strings copied from Form51; problems 1–4 use indices 7–10 (j+6). mondai(0) is
    ''' the heading line, and monstkota holds up to three answer lines per problem, at j+6, j+16 and
    ''' j+26. monkotas holds the single answer used by layout 4.
    ''' </summary>
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Assigned once in Load from the RadioButton1 choice: fonttype1 is body text, fonttype2 small
    ''' digits for exponents, fonttype3 italic Latin letters, and fonttype4 the title. gyou2 and
    ''' gyou23 read them, so calling those before Load passes Nothing as a font to DrawString, which
    ''' throws.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Builds a PrintDocument whose PrintPage handler draws PictureBox1's image, then shows the
    ''' printer dialog followed by the page-setup dialog. Printing starts only if both return OK;
    ''' cancelling either one prints nothing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        'プリントを設定-----------------　
        Dim pd As New System.Drawing.Printing.PrintDocument()
        '印刷するときに呼び出されるイベントハンドラを追加
        AddHandler pd.PrintPage, New _
        System.Drawing.Printing.PrintPageEventHandler( _
            AddressOf pd_PrintPage)

        'PrintDialogの作成
        Dim pdlg As New PrintDialog()
        'PrintDocumentの指定
        pdlg.Document = pd

        'PageSetupDialogの作成
        Dim psdlg As New PageSetupDialog()
        'PrintDocumentの指定
        psdlg.Document = pd
        'PageSettingsの設定
        psdlg.PageSettings.Margins.Top = 150
        ' With Top above, all four margins are set in hundredths of an inch, so 150 means 1.5
        ' inches per side. They are set before the setup dialog opens, so it shows them as
        ' starting values that the user may still change.
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        'ダイアログを表示する
        If pdlg.ShowDialog() = DialogResult.OK Then
            ' Both dialogs work on pd, so the printer chosen first and the paper and margins
            ' chosen here are what pd.Print uses.
            If psdlg.ShowDialog() = DialogResult.OK Then
                'PictureBox1を印刷
                pd.Print()

            End If
        End If
    End Sub
    ''' <summary>
    ''' Scales the whole sheet to fit the margin rectangle, keeping its aspect ratio.
    ''' Everything is printed on one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        ' MarginBounds is the page minus the margins, in the same hundredths-of-an-inch units the
        ' print Graphics uses by default.
        Dim drawRect As System.Drawing.Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' VB's / yields a Double, so neither ratio truncates to 0. Taking the smaller one keeps
        ' the whole image inside the margins without distortion; e.g. for 550×800 margins,
        ' min(550/1310, 800/1940) = min(0.420, 0.412) = 0.412, giving 540×800, so the height fills
        ' and the width falls short.
        Dim scale As Double = Math.Min(drawRect.Width / pimg.Width, drawRect.Height / pimg.Height)
        ' The top-left stays at the margin corner; the image is not centred in any leftover width
        ' or height.
        drawRect = New Rectangle(drawRect.X, drawRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        'PictureBox1のイメージを描く
        e.Graphics.DrawImage(PictureBox1.Image, drawRect)

        '続きを印刷する必要がある時はTrueを指定
        e.HasMorePages = False
    End Sub
    ''' <summary>
    ''' Renders "{" in fntc into a 30×60 white tile, then stretches it onto g3 at 30 wide by bai
    ''' tall, offset 10 px left and 13 px up from (xx, yy); e.g. bai=120 doubles the brace's height.
    ''' The tile is built and disposed on each call, and its white background covers whatever lies
    ''' beneath.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)

        g3.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub
    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto g, the sheet shown in PictureBox1.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img4 As New Bitmap(30, 60)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        g4.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g4.DrawString("{", fntc, Brushes.Black, 0, 0)

        g.DrawImage(img4, xx - 10, yy - 13, 30, bai)
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Draws st onto g from (xx, yy), one leading character per pass. Each pass inspects Left(st,
    ''' 1), draws it or the construct it opens, advances xpos (pixels) and xnum (half-width units),
    ''' then removes one character at the end. A paired marker consumes its whole span in one pass
    ''' and pads st with spaces, so the fixed pass count never removes from an empty string; the
    ''' leftover passes draw those spaces. su is the line width in full-width characters. Every
    ''' construct must be closed: an unpaired marker makes IndexOf return -1, and Left throws.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgm As New Bitmap(50, 100)
        Dim gm As Graphics = Graphics.FromImage(imgm)
        ' Set by the Þ/Ý markers and by the root marks ß/á inside a denominator. While it is True,
        ' plain denominator characters are drawn 4 px lower. Only Ý sets it back to False, so it
        ' carries over from one fraction to the next.
        Dim flag As Boolean = False

        ' Line pitch: each wrap moves yy down 40 px.
        Dim yinc As Integer = 40
        ' After this shift, numerators and raised digits drawn at yy-12 land at the caller's y,
        ' and the main line sits 12 px below it.
        yy = 12 + yy
        Dim xpos As Integer = 0
        Dim xnum As Integer = 0
        Dim xpos1 As Integer
        Dim xpos2 As Integer
        Dim xnum1 As Integer
        Dim xnum2 As Integer
        Dim xink As Integer
        Dim xink1 As Integer
        Dim ichi As Integer
        '>>>20200203
        Dim i, j, k, l, m, n As Integer
        Dim s1, s2, s3, s4, s5 As String
        '<<<20200203
        For cnt As Integer = 1 To st.Length

            ' VB evaluates the For upper bound once, so the pass count is the original length of
            ' st even though st is rebuilt inside the loop. cnt itself is used only in the
            ' Left(..., cnt) tests below.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then '"マクロセット
                ' Neither marker draws anything or moves xpos or xnum, but each still uses up one
                ' pass.
                flag = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then '"マクロエンド
                flag = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, cnt) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + xpos, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpos = xpos + 22
                Else
                    xpos = xpos + 15
                End If
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1)
                st = st & "   "

                ' i is the length of the text between the markers, so st.Remove(0, i) below leaves
                ' the closing $ first.
                i = st.IndexOf("$")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                ' s2 replaces the i removed characters plus 2 more. Together with the three
                ' spaces, st ends the pass 3 characters longer than it began, so later passes
                ' always find a character to remove.
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g.DrawString(s1, fnti, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + s1.Length * 32
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgm, xx + xpos + 5, yy - 12, 50, 200)

                xpos = xpos + 11
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgm, xx + xpos + 3, yy - 12, 50, 200)

                ' 14-5+3 = 12 px advance for a closing bracket, one more than the 11 px for an
                ' opening one.
                xpos = xpos + 14 - 5 + 3
                xnum = xnum + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(imgm, xx + xpos + 5, yy - 12, 50, 200)

                xpos = xpos + 11
                xnum = xnum + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then

                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(imgm, xx + xpos + 3, yy - 12, 50, 200)

                xpos = xpos + 14 - 5 + 3
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("&")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g.DrawString("√", fnt, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 19
                xnum = xnum + 1
                s4 = s1
                For k = 1 To s1.Length

                    If Microsoft.VisualBasic.Left(s4, 1) >= "a" And Microsoft.VisualBasic.Left(s4, cnt) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s4, 1), fonttype3, Brushes.Black, xx + xpos, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s4, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            xpos = xpos + 18
                        Else
                            xpos = xpos + 18
                        End If
                        xnum = xnum + 1
                    ElseIf Microsoft.VisualBasic.Left(s4, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + xpos, yy)
                        xpos = xpos + 10
                        xnum = xnum + 1
                    ElseIf Microsoft.VisualBasic.Left(s4, 1) >= "'" And Microsoft.VisualBasic.Left(s4, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(s4, 1), fonttype1, Brushes.Black, xx + xpos, yy - 6 + 7)
                        xpos = xpos + 15
                        xnum = xnum + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(s4, 1), fonttype1, Brushes.Black, xx + xpos, yy - 6 + 7)
                        xpos = xpos + 23
                        xnum = xnum + 1
                    End If
                    s4 = s4.Remove(0, 1)
                Next
                ' The overline's length assumes 16 px per character and ends 5 px past the last
                ' one. For example, "&12&" at xpos 0: the √ moves xpos to 19 and the digits to 49,
                ' so the line runs from xx+27 to xx+54 at yy+1.
                g.DrawLine(pen1b, xx + xpos - s1.Length * 16 + 10, yy + 1, xx + xpos + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("@")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g.DrawString(s1, fonttype1, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + s1.Length * 16
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("¢")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g.DrawString(s1, fonttype1, Brushes.Black, xx + xpos + 3, yy)
                If s1.Length = 2 Then
                    g.DrawArc(pen1b, xx + xpos + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + xpos + 8, yy - 2, 36, 10, 185, 170)
                End If
                xpos = xpos + s1.Length * 16
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + xpos + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + xpos + 3, yy + 8)
                xpos = xpos + 17
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then

                g.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then

                st = st.Remove(0, 1)
                st = st & "  "

                j = st.IndexOf("/")
                s2 = (Microsoft.VisualBasic.Left(st, j))
                st = st.Remove(0, j + 1)
                st = st & "                   　  "
                j = st.IndexOf("#")
                s3 = (Microsoft.VisualBasic.Left(st, j))
                st = st.Remove(0, j)
                st = st & "                    　 "

                xpos = xpos + 2

                ' Two cases draw inline: a numerator of "0" prints just 0, and a denominator of
                ' "1" prints the numerator alone at 15 px per character, so "#5/1#" draws 5.
                If s2 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + xpos, yy)
                    xpos = xpos + 15
                    xnum = xnum + 1
                ElseIf s3 = "1" Then
                    g.DrawString(s2, fonttype1, Brushes.Black, xx + xpos, yy)
                    xpos = xpos + s2.Length * 15
                    xnum = xnum + s2.ToString.Length
                Else
                    ' Numerator shorter: it is shifted right by xpos2 = 7 px per missing character
                    ' so it sits over the denominator, and the bar is sized from the denominator.
                    If s2.ToString.Length < s3.ToString.Length Then
                        xpos2 = (s3.ToString.Length - s2.ToString.Length) * 7
                        xink = xx + xpos + 5
                        l = 0
                        xpos1 = 0
                        xnum1 = 0
                        m = 0
                        n = 0
                        ' xink walks the numerator left to right in absolute coordinates. A √
                        ' makes the rest of the numerator its radicand and records where the
                        ' overline starts (xink1) and how many characters it covers (xnum2,
                        ' counted from the first √ to the end).
                        For j = 0 To s2.Length - 1
                            If s2.Substring(j, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xink + xpos2, yy - 12)
                                xpos1 = xink + 15 + 5
                                xink = xink + 15 + 2
                                l = 6
                                m = 2
                                xink1 = xink
                                xnum2 = s2.Length - s2.IndexOf("√")
                            ElseIf s2.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xink + xpos2, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xink + xpos2, yy - 4)
                                xink = xink + 14
                            ElseIf s2.Substring(j, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, xink + xpos2 + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xink + xpos2 + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                                g.DrawString(s2.Substring(j, 1), fonttype3, Brushes.Black, xink + xpos2, yy - 12 - 5 + 2)
                                xink = xink + 14

                            Else

                                g.DrawString(s2.Substring(j, 1), fonttype1, Brushes.Black, xink + xpos2, yy - 12)
                                xink = xink + 14
                            End If

                            ' After a √ has been seen, n holds the x just before the latest + or
                            ' -; each later sign overwrites it.
                            If l = 6 Then
                                If s2.Substring(j, 1) = "+" Or s2.Substring(j, 1) = "-" Then
                                    n = xink + 5 - 14
                                End If

                            End If

                        Next
                        ' The overline spans 15 px per radicand character, less 7. For example,
                        ' numerator "√3" gives xnum2 = 2, so the line is 23 px long at yy-11.
                        If s2.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, xink1 + xpos2, yy - 11, xink1 + xpos2 + 15 * xnum2 - 7, yy - 11)
                        End If
                        ' Denominator characters sit 23 px below the numerator at 15 px spacing. ß
                        ' and á draw a √ with a 10 or 25 px overline and set flag, after which
                        ' plain characters drop 4 px to sit under that overline.
                        For j = 0 To s3.Length - 1
                            If s3.Substring(j, 1) >= "a" And s3.Substring(j, 1) <= "z" Then
                                g.DrawString(s3.Substring(j, 1), fonttype3, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            ElseIf s3.Substring(j, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 5 + 5 + 15 * j, 23 + yy - 12 + 2)
                            ElseIf s3.Substring(j, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 5 + 5 + 15 * j, 23 + yy - 12 + 2)
                            ElseIf s3.Substring(j, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + xpos + 15 + 15 * (j + 1), 25 + yy - 9, xx + xpos + 15 + 15 * (j + 1) + 10, 25 + yy - 9)

                            ElseIf s3.Substring(j, 1) = "á" Then

                                g.DrawString("√", fonttype1, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 8)
                                flag = True

                                g.DrawLine(pen1b, xx + xpos + 15 + 15 * (j + 1), 25 + yy - 9, xx + xpos + 15 + 15 * (j + 1) + 25, 25 + yy - 9)

                            Else
                                If flag = False Then
                                    g.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 12)

                                Else

                                    g.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 8)
                                End If

                            End If


                        Next
                        ' The bar and the advance come from the denominator's length. For
                        ' "#1/12#": xpos2 = 7 and ichi = 2*13+5 = 31, so the bar runs from
                        ' xx+xpos+5 to xx+xpos+44 at yy+13, then xpos grows by 43 and xnum by 3.
                        ichi = s3.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + xpos + 5, 25 + yy - 12, xx + xpos + ichi + 13, 25 + yy - 12)
                        xpos = xpos + ichi + 7 + 5
                        xnum = xnum + s3.ToString.Length + 1
                    Else
                        xpos2 = (s2.ToString.Length - s3.ToString.Length) * 7
                        xink = xx + xpos + 5
                        l = 0
                        xpos1 = 0
                        xnum1 = 0
                        m = 0
                        n = 0
                        For j = 0 To s2.Length - 1
                            If s2.Substring(j, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xink, yy - 12)
                                xpos1 = xink + 15 + 5
                                xink = xink + 15 + 2
                                l = 6
                                m = 2
                            ElseIf s2.Substring(j, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, xink, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, xink, yy - 4)
                                xink = xink + 14
                            ElseIf s2.Substring(j, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, xink + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xink + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                                g.DrawString(s2.Substring(j, 1), fonttype3, Brushes.Black, xink, yy - 12 - 5)
                                xink = xink + 14

                            Else

                                g.DrawString(s2.Substring(j, 1), fonttype1, Brushes.Black, xink, yy - 12)
                                xink = xink + 14
                            End If

                            If l = 6 Then
                                If s2.Substring(j, 1) = "+" Or s2.Substring(j, 1) = "-" Then
                                    n = xink + 5 - 14
                                End If

                            End If

                        Next
                        ' The radical's overline starts 20 px after the √ and ends either before
                        ' the last + or - that follows it or at the numerator's end. For "√3+1"
                        ' starting at x0: n = x0+36 and xnum1 = x0+64, so the line runs from x0+20
                        ' to x0+36 and covers only the 3.
                        If l = 6 Then
                            xnum1 = xink + 5
                            If xnum1 > n And n > 0 Then
                                g.DrawLine(pen1b, xpos1, yy - 11, n, yy - 11)
                            Else
                                g.DrawLine(pen1b, xpos1, yy - 11, xnum1, yy - 11)
                            End If
                        End If

                        For j = 0 To s3.Length - 1
                            If s3.Substring(j, 1) >= "a" And s3.Substring(j, 1) <= "z" Then
                                g.DrawString(s3.Substring(j, 1), fonttype3, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12 - 5 + 2)
                            ElseIf s3.Substring(j, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12 + 2)
                            ElseIf s3.Substring(j, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12 + 2)
                            ElseIf s3.Substring(j, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + xpos + 15 + xpos2 + m + 15 * (j + 1), 25 + yy - 9, xx + xpos + 15 + xpos2 + m + 15 * (j + 1) + 10, 25 + yy - 9)
                            ElseIf s3.Substring(j, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 8)
                                flag = True
                                g.DrawLine(pen1b, xx + xpos + 15 + xpos2 + m + 15 * (j + 1), 25 + yy - 9, xx + xpos + 15 + xpos2 + m + 15 * (j + 1) + 25, 25 + yy - 9)
                            Else
                                If flag = False Then
                                    g.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12)
                                Else

                                    g.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 8)
                                End If
                            End If


                        Next
                        ' Example: a 3-character numerator without √ gives ichi = 47, so the bar
                        ' runs from +5 to +54, and xpos grows by 54 and xnum by 4.
                        ichi = s2.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + xpos + 5, 25 + yy - 12, xx + xpos + ichi + 7 + l, 25 + yy - 12)
                        xpos = xpos + ichi + 7 + 5 + l - 5
                        xnum = xnum + s2.ToString.Length + 1
                    End If

                End If
            Else
                ' Any other character is drawn in fonttype1 on the main line, and its Shift_JIS
                ' width decides the advance. One byte moves 14 px and 1 unit; two bytes move 28 px
                ' and 2 units, except °, which moves 12 px but still counts 2 units.
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + xpos, yy)

                If Microsoft.VisualBasic.Left(st, 1).Length = Form54.LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    xpos = xpos + 14
                    xnum = xnum + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        xpos = xpos + 12

                    Else
                        xpos = xpos + 28
                    End If
                    xnum = xnum + 2
                End If


            End If
            ' Wrap when the line holds su*2 half-width units or xpos exceeds 27 px per full-width
            ' character; e.g. su = 20 wraps after 40 units or past 540 px. The test runs after the
            ' current item is drawn, so a wide construct can run past the limit before the wrap.
            If xnum >= su * 2 Or xpos > 27 * su Then

                ' Mid(st, 2, 1) is the next character, since the current one is still first in st.
                ' A following 。 ， , or ｡ is drawn at the end of this line instead of starting the
                ' next one. It is consumed by this Remove plus the one at the end of the pass, and
                ' the appended space keeps the pass count covered.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xpos, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xpos1 = xpos
                xnum = 0
                yy = yy + yinc
                xpos = 0
            End If
            ' Consumes the character this pass handled, or the closing marker of a construct.
            st = st.Remove(0, 1)
        Next cnt
        ' The tile is local to this call and released here.
        gm.Dispose()
        imgm.Dispose()
    End Sub

    ''' <summary>
    ''' Copy of gyou2 that draws onto g3 (the 300×600 img3) instead of g, with the same widths and
    ''' wrap rule. It differs in several ways: there are no Þ/Ý markers or flag, so those characters
    ''' are drawn as ordinary text. Root contents use fntcc and fnt instead of the bold-switchable
    ''' fonttype fields. "~" is not handled inside numerators, and in denominators only a–z is
    ''' treated specially.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim imgm As New Bitmap(50, 100)
        Dim gm As Graphics = Graphics.FromImage(imgm)
        Dim yinc As Integer = 40

        yy = 12 + yy
        Dim xpos As Integer = 0
        Dim xnum As Integer = 0
        Dim xpos1 As Integer
        Dim xpos2 As Integer
        Dim xnum1 As Integer
        Dim xink As Integer
        Dim xnum2 As Integer
        Dim xink1 As Integer
        Dim ichi As Integer
        '>>>20200203
        Dim i, j, k, l, m, n As Integer
        Dim s1, s2, s3, s4, s5 As String
        '<<<20200203
        For cnt As Integer = 1 To st.Length

            ' Letters a–z are tested directly here, then drawn italic with the same 22/15 px
            ' widths as in gyou2.
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + xpos, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    xpos = xpos + 22
                Else
                    xpos = xpos + 15
                End If
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("$")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g3.DrawString(s1, fnti, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + s1.Length * 32
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgm, xx + xpos + 5, yy - 12, 50, 200)

                xpos = xpos + 11
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgm, xx + xpos + 3, yy - 12, 50, 200)

                xpos = xpos + 14 - 5 + 3
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(imgm, xx + xpos + 5, yy - 12, 50, 200)

                xpos = xpos + 11
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then

                gm.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gm.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(imgm, xx + xpos + 3, yy - 12, 50, 200)

                xpos = xpos + 14 - 5 + 3
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("&")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g3.DrawString("√", fnt, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 19
                xnum = xnum + 1
                s4 = s1
                For k = 1 To s1.Length

                    ' Inside this root, letters use fntcc and other characters use fnt, so the
                    ' bold choice made in Load does not reach them.
                    If Microsoft.VisualBasic.Left(s4, 1) >= "a" And Microsoft.VisualBasic.Left(s4, cnt) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(s4, 1), fntcc, Brushes.Black, xx + xpos, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(s4, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            xpos = xpos + 18
                        Else
                            xpos = xpos + 18
                        End If
                        xnum = xnum + 1
                    ElseIf Microsoft.VisualBasic.Left(s4, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + xpos, yy)
                        xpos = xpos + 10
                        xnum = xnum + 1
                    ElseIf Microsoft.VisualBasic.Left(s4, 1) >= "'" And Microsoft.VisualBasic.Left(s4, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(s4, 1), fnt, Brushes.Black, xx + xpos, yy - 6 + 7)
                        xpos = xpos + 15
                        xnum = xnum + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(s4, 1), fnt, Brushes.Black, xx + xpos, yy - 6 + 7)
                        xpos = xpos + 23
                        xnum = xnum + 1
                    End If
                    s4 = s4.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + xpos - s1.Length * 16 + 10, yy + 1, xx + xpos + 5, yy + 1)

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("@")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + s1.Length * 16
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1)
                st = st & "   "

                i = st.IndexOf("¢")
                s1 = (Microsoft.VisualBasic.Left(st, i))
                s2 = ""
                For j = 1 To s1.Length + 2
                    s2 = s2 & " "
                Next
                st = st.Remove(0, i)
                st = st & s2
                g3.DrawString(s1, fonttype1, Brushes.Black, xx + xpos + 3, yy)
                If s1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + xpos + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + xpos + 8, yy - 2, 36, 10, 185, 170)
                End If
                xpos = xpos + s1.Length * 16
                xnum = xnum + s1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + xpos + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + xpos + 3, yy + 8)
                xpos = xpos + 17
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then

                g3.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + xpos + 3, yy - 12)
                xpos = xpos + 12
                xnum = xnum + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then

                st = st.Remove(0, 1)
                st = st & "  "

                j = st.IndexOf("/")
                s2 = (Microsoft.VisualBasic.Left(st, j))
                st = st.Remove(0, j + 1)
                st = st & "                   　  "
                j = st.IndexOf("#")
                s3 = (Microsoft.VisualBasic.Left(st, j))
                st = st.Remove(0, j)
                st = st & "                    　 "

                xpos = xpos + 2

                If s2 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + xpos, yy)
                    xpos = xpos + 15
                    xnum = xnum + 1
                ElseIf s3 = "1" Then
                    g3.DrawString(s2, fonttype1, Brushes.Black, xx + xpos, yy)
                    xpos = xpos + s2.Length * 15
                    xnum = xnum + s2.ToString.Length
                Else
                    ' Same centring as in gyou2: the shorter numerator moves right 7 px per
                    ' missing character, and the bar is sized from the denominator.
                    If s2.ToString.Length < s3.ToString.Length Then
                        xpos2 = (s3.ToString.Length - s2.ToString.Length) * 7
                        xink = xx + xpos + 5
                        l = 0
                        xpos1 = 0
                        xnum1 = 0
                        m = 0
                        n = 0
                        For j = 0 To s2.Length - 1
                            If s2.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xink + xpos2, yy - 12)
                                xpos1 = xink + 15 + 5
                                xink = xink + 15 + 2
                                l = 6
                                m = 2
                                xink1 = xink
                                xnum2 = s2.Length - s2.IndexOf("√")
                            ElseIf s2.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xink + xpos2, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xink + xpos2, yy - 4)
                                xink = xink + 14
                            ElseIf s2.Substring(j, 1) = "^" Then

                                g3.DrawString("2", fonttype2, Brushes.Black, xink + xpos2 + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                                g3.DrawString(s2.Substring(j, 1), fonttype3, Brushes.Black, xink + xpos2, yy - 12 - 5 + 2)
                                xink = xink + 14

                            Else

                                g3.DrawString(s2.Substring(j, 1), fonttype1, Brushes.Black, xink + xpos2, yy - 12)
                                xink = xink + 14
                            End If

                            If l = 6 Then
                                If s2.Substring(j, 1) = "+" Or s2.Substring(j, 1) = "-" Then
                                    n = xink + 5 - 14
                                End If

                            End If

                        Next
                        If s2.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, xink1 + xpos2, yy - 11, xink1 + xpos2 + 15 * xnum2 - 7, yy - 11)
                        End If
                        ' Denominator characters: a–z in fonttype3, everything else in fonttype1;
                        ' ^, ~, ß and á get no special drawing here.
                        For j = 0 To s3.Length - 1
                            If s3.Substring(j, 1) >= "a" And s3.Substring(j, 1) <= "z" Then
                                g3.DrawString(s3.Substring(j, 1), fonttype3, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + 15 * j, 23 + yy - 12)
                            End If

                        Next
                        ichi = s3.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + xpos + 5, 25 + yy - 12, xx + xpos + ichi + 13, 25 + yy - 12)
                        xpos = xpos + ichi + 7 + 5
                        xnum = xnum + s3.ToString.Length + 1
                    Else
                        xpos2 = (s2.ToString.Length - s3.ToString.Length) * 7
                        xink = xx + xpos + 5
                        l = 0
                        xpos1 = 0
                        xnum1 = 0
                        m = 0
                        n = 0
                        For j = 0 To s2.Length - 1
                            If s2.Substring(j, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, xink, yy - 12)
                                xpos1 = xink + 15 + 5
                                xink = xink + 15 + 2
                                l = 6
                                m = 2
                            ElseIf s2.Substring(j, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, xink, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, xink, yy - 4)
                                xink = xink + 14
                            ElseIf s2.Substring(j, 1) = "^" Then

                                g3.DrawString("2", fonttype2, Brushes.Black, xink + 4, yy - 12)
                                xink = xink + 10
                            ElseIf s2.Substring(j, 1) >= "a" And s2.Substring(j, 1) <= "z" Then
                                g3.DrawString(s2.Substring(j, 1), fonttype3, Brushes.Black, xink, yy - 12 - 5 + 2)
                                xink = xink + 14

                            Else

                                g3.DrawString(s2.Substring(j, 1), fonttype1, Brushes.Black, xink, yy - 12)
                                xink = xink + 14
                            End If

                            If l = 6 Then
                                If s2.Substring(j, 1) = "+" Or s2.Substring(j, 1) = "-" Then
                                    n = xink + 5 - 14
                                End If

                            End If

                        Next
                        If l = 6 Then
                            xnum1 = xink + 5
                            If xnum1 > n And n > 0 Then
                                g3.DrawLine(pen1b, xpos1, yy - 11, n, yy - 11)
                            Else
                                g3.DrawLine(pen1b, xpos1, yy - 11, xnum1, yy - 11)
                            End If
                        End If

                        For j = 0 To s3.Length - 1
                            If s3.Substring(j, 1) >= "a" And s3.Substring(j, 1) <= "z" Then
                                g3.DrawString(s3.Substring(j, 1), fonttype3, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(s3.Substring(j, 1), fonttype1, Brushes.Black, xx + xpos + 5 + xpos2 + m + 15 * j, 23 + yy - 12)
                            End If
                        Next
                        ichi = s2.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + xpos + 5, 25 + yy - 12, xx + xpos + ichi + 7 + l, 25 + yy - 12)
                        xpos = xpos + ichi + 7 + 5 + l - 5
                        xnum = xnum + s2.ToString.Length + 1
                    End If

                End If
            Else
                ' Same Shift_JIS width rule as gyou2: one byte moves 14 px, two bytes 28 px, and °
                ' 12 px.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + xpos, yy)

                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    xpos = xpos + 14
                    xnum = xnum + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        xpos = xpos + 12

                    Else
                        xpos = xpos + 28
                    End If
                    xnum = xnum + 2
                End If


            End If
            ' Same wrap limits and hanging punctuation as gyou2, drawn on g3.
            If xnum >= su * 2 Or xpos > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + xpos, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                xpos1 = xpos
                xnum = 0
                yy = yy + yinc
                xpos = 0
            End If
            st = st.Remove(0, 1)
        Next cnt
        ' The tile is local to this call and released here.
        gm.Dispose()
        imgm.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once when the form opens. It chooses fonts, copies the data, paints
    ''' the titles for both halves, draws the four problems in layout 1 or 4, and finally shows img
    ''' in PictureBox1.
    ''' </summary>
    Private Sub Form54_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' RadioButton1 on Form51 selects the bold set (fntb, fnttb, fntccb, fntTaitol2); otherwise
        ' the regular set is used.
        If Form51.RadioButton1.Checked = True Then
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

        '21以下を取得-------------
        For j As Integer = 0 To 100
            ' Form51's four arrays must each have at least 101 elements, or this loop throws
            ' IndexOutOfRangeException.
            mondai(j) = Form51.mondai(j)
            moniti(j) = Form51.moniti(j)
            monstkota(j) = Form51.monstkota(j)

            monkotas(j) = Form51.monkotas(j)

        Next

        ' Types 2 and 22 are drawn with the type-1 layout. Only this form's copy is changed.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If



        '-----------
        '問題ここから
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' Title: with RadioButton40 checked it reads "小テスト" plus TextBox1 at x=190; otherwise
        ' TextBox2 alone at x=100. fonttype4 is the 40-pt title font.
        If Form51.RadioButton40.Checked = True Then

            g.DrawString("小テスト" & Form51.TextBox1.Text, fonttype4, Brushes.Black, 10 * 19, 10)
        Else
            g.DrawString(Form51.TextBox2.Text, fonttype4, Brushes.Black, 10 * 10, 10)
        End If

        ' Optional name field: the label sits at x=800, y=50 inside a 550×60 box at (740, 30). The
        ' box ends at x=1290, within the 1310 px width.
        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 50 * 16, 50)
            g.DrawRectangle(pen1b, 740, 30, 500 + 50, 60)
        End If


        ' p1 = 1040 is the y offset of the answer half; everything drawn for the answers repeats
        ' the question coordinates plus p1. qq indents each answer line by 70 px.
        Dim p1 As Integer = 1040
        Dim qq As Integer
        qq = 70
        '------------
        If Form51.RadioButton40.Checked = True Then

            ' The answer half repeats the title with 解答 appended, and the name field below.
            g.DrawString("小テスト" & Form51.TextBox1.Text & "解答", fonttype4, Brushes.Black, 10 * 19, 10 + p1)
        Else
            g.DrawString(Form51.TextBox2.Text & "解答", fonttype4, Brushes.Black, 10 * 10, 10 + p1)
        End If

        If Form51.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 50 * 16, 50 + p1)
            g.DrawRectangle(pen1b, 740, 30 + p1, 500 + 50, 60)
        End If
        '-----------

        If moniti(1) = 1 Then
            ' Layout 1: mondai(0) is the heading, wrapped at 20 characters. Problems 1–4 from
            ' mondai(7–10) form a 2×2 grid: odd j at x=0 with y = 190j-10 (180, 560), even j at
            ' x=650 with y = 190j-200 (180, 560). Problems 1 and 2 therefore share a row, as do 3
            ' and 4.
            gyou2(0, 90, mondai(0), 20)
            For j As Integer = 1 To 4
                If j Mod 2 = 0 Then

                    ' StrConv Wide makes the label full-width, e.g. "(２)  "; in gyou2 the wide
                    ' digit counts 2 units and 28 px.
                    gyou2(650, 190 * (j) - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 30)

                Else

                    gyou2(0, 190 * (j) + 190 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 30)

                End If
            Next
        End If


        ' Answer half of layout 1: the same grid shifted by p1 and wrapped at 35 characters, plus
        ' up to three answer lines per problem. Each is "=" with monstkota(j+6), (j+16) or (j+26),
        ' indented by qq and placed 50, 100 or 150 px below the problem. An entry that is empty or
        ' Nothing compares equal to "" in VB and is skipped, leaving its gap.
        If moniti(1) = 1 Then
            gyou2(0, 90 + p1, mondai(0), 20)
            For j As Integer = 1 To 4
                If j Mod 2 = 0 Then

                    gyou2(650, 190 * (j) + p1 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 35)

                    If monstkota(j + 6) <> "" Then
                        gyou2(qq + 650, 190 * (j) + p1 - 200 + 50, "=" & monstkota(j + 6), 35)
                    End If


                    If monstkota(j + 10 + 6) <> "" Then
                        gyou2(qq + 650, 190 * (j) + p1 + 50 - 200 + 50, "=" & monstkota(j + 10 + 6), 35)
                    End If
                    If monstkota(j + 20 + 6) <> "" Then
                        gyou2(qq + 650, 190 * (j) + p1 + 100 - 200 + 50, "=" & monstkota(j + 20 + 6), 35)
                    End If

                Else

                    gyou2(0, 190 * (j) + 190 + p1 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")  " & mondai(j + 6), 35)
                    If monstkota(j + 6) <> "" Then
                        gyou2(qq, 190 * (j) + 190 + p1 - 200 + 50, "=" & monstkota(j + 6), 35)
                    End If


                    If monstkota(j + 10 + 6) <> "" Then
                        gyou2(qq, 190 * (j) + 190 + p1 + 50 - 200 + 50, "=" & monstkota(j + 10 + 6), 35)
                    End If
                    If monstkota(j + 20 + 6) <> "" Then
                        gyou2(qq, 190 * (j) + 190 + p1 + 100 - 200 + 50, "=" & monstkota(j + 20 + 6), 35)
                    End If

                End If

            Next

        End If

        Dim p2, p3 As Integer
        p2 = 0
        p3 = 0
        Dim p4 As Integer
        ' p4 lengthens the underline of layout 4 by 30 px when moniti(10) = 3.
        If moniti(10) = 3 Then
            p4 = 30
        Else
            p4 = 0
        End If
        ' Layout 4: each problem string must contain two "\" separators and is split into s1, s2
        ' and s3. Without them IndexOf gives -1 and Substring throws ArgumentOutOfRangeException.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)
            For j As Integer = 1 To 4
                Dim s1 As String
                s1 = ""
                Dim s2 As String
                s2 = ""
                Dim s3 As String
                s3 = ""
                Dim num As String
                num = (mondai(j + 6))
                Dim i As Integer
                i = num.IndexOf("\")
                s1 = num.Substring(0, i)
                num = (num.Substring(i + 1))
                i = num.IndexOf("\")
                s2 = num.Substring(0, i)
                s3 = num.Substring(i + 1)
                If j Mod 2 = 0 Then

                    ' Per problem: the label at the cell origin, s2 100 px right and 30 px down,
                    ' s1 140 px right on the top row, and s3 under s1. A 180 px line (210 px with
                    ' p4) runs 72 px below the origin. All parts wrap at 15 characters.
                    gyou2(650 + p3, 190 * (j) + p2 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(650 + p3 + 100, 190 * (j) + p2 - 200 + 30, s2, 15)

                    gyou2(650 + p3 + 100 + 40, 190 * (j) + p2 - 200, s1, 15)

                    gyou2(650 + p3 + 100 + 40, 190 * (j) + p2 - 200 + 30, s3, 15)

                    g.DrawLine(pen1b, 650 + p3 + 100, 190 * (j) + p2 - 200 + 72, 650 + p3 + 100 + 180 + p4, 190 * (j) + p2 - 200 + 72)

                Else
                    ' The odd problems use the left column with the same +190 row shift as layout
                    ' 1, so problems 1 and 2 share y=180.
                    gyou2(0 + p3, 190 * (j) + 190 + p2 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(100 + p3, 190 * (j) + 190 - 200 + p2 + 30, s2, 15)

                    gyou2(100 + p3 + 40, 190 * (j) + 190 - 200 + p2, s1, 15)

                    gyou2(100 + p3 + 40, 190 * (j) + 190 - 200 + p2 + 30, s3, 15)

                    g.DrawLine(pen1b, 100 + p3, 190 * (j) + p2 + 190 - 200 + 72, 100 + p3 + 180 + p4, 190 * (j) + p2 + 190 - 200 + 72)


                End If

            Next

        End If
        ' The answer half of layout 4 repeats the same drawing offset by p2 = 1040, equal to p1,
        ' and adds the answer.
        p2 = 1040
        p3 = 0
        If moniti(1) = 4 Then

            gyou2(0, 90 + p2, mondai(0), 20)
            For j As Integer = 1 To 4
                Dim s1 As String
                s1 = ""
                Dim s2 As String
                s2 = ""
                Dim s3 As String
                s3 = ""
                Dim num As String
                num = (mondai(j + 6))
                Dim i As Integer
                i = num.IndexOf("\")
                s1 = num.Substring(0, i)
                num = (num.Substring(i + 1))
                i = num.IndexOf("\")
                s2 = num.Substring(0, i)
                s3 = num.Substring(i + 1)
                If j Mod 2 = 0 Then

                    gyou2(650 + p3, 190 * (j) + p2 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(650 + p3 + 100, 190 * (j) + p2 - 200 + 30, s2, 15)

                    gyou2(650 + p3 + 100 + 40, 190 * (j) + p2 - 200, s1, 15)

                    gyou2(650 + p3 + 100 + 40, 190 * (j) + p2 - 200 + 30, s3, 15)

                    g.DrawLine(pen1b, 650 + p3 + 100, 190 * (j) + p2 - 200 + 72, 650 + p3 + 100 + 180 + p4, 190 * (j) + p2 - 200 + 72)

                    ' monkotas is passed y+60, which gyou2's 12 px shift turns into y+72, the same
                    ' height as the line drawn just above.
                    gyou2(650 + p3 + 100 + 40, 190 * (j) + p2 - 200 + 60, monkotas(j + 6), 15)
                Else
                    gyou2(0 + p3, 190 * (j) + 190 + p2 - 200, "(" & StrConv(j.ToString, VbStrConv.Wide, 0) & ")", 35)

                    gyou2(100 + p3, 190 * (j) + 190 - 200 + p2 + 30, s2, 15)

                    gyou2(100 + p3 + 40, 190 * (j) + 190 - 200 + p2, s1, 15)

                    gyou2(100 + p3 + 40, 190 * (j) + 190 - 200 + p2 + 30, s3, 15)

                    g.DrawLine(pen1b, 100 + p3, 190 * (j) + p2 + 190 - 200 + 72, 100 + p3 + 180 + p4, 190 * (j) + p2 + 190 - 200 + 72)

                    ' Same answer placement for the left column, on its underline.
                    gyou2(100 + p3 + 40, 190 * (j) + p2 + 190 - 200 + 60, monkotas(j + 6), 15)
                End If

            Next

        End If

        '20200128

        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Offers to copy the sheet shown in PictureBox1 to the clipboard after a Yes/No prompt.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult
        result = MessageBox.Show("クリックボードにコピーしますか？", "",
                                 MessageBoxButtons.YesNo,
                                 MessageBoxIcon.Asterisk)

        If result = System.Windows.Forms.DialogResult.Yes Then
            With PictureBox1
                ' SetDataObject with copy=True leaves the image on the clipboard after the program
                ' exits. With no image nothing is copied, yet the confirmation below still
                ' appears.
                If Not .Image Is Nothing Then
                    'PictureBox1の画像をクリップボードにコピーする
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
