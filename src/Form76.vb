' Builds a printable worksheet image for a short test: a 1310 by 1940 bitmap whose upper part
' lists six chosen questions and whose lower part, from y 1040, repeats them with their answers.
' The Load handler reads the font choice, the question tables and the six question numbers from
' Form71. It then lays out the page through gyou2, which walks a marked-up string one character at
' a time and draws plain text, small raised digits, tall brackets, roots, arcs and stacked
' fractions, with its own line wrapping. GyouIti applies the same width rules without drawing, so
' that continuation answer lines can be shifted until their equals signs line up. The finished
' bitmap is shown in PictureBox1, where it can be printed scaled to the page or copied to the
' clipboard. Load must set the fonttype fields before any rendering helper runs.
Imports System.Text
Imports System.Drawing.Drawing2D
Imports System.Drawing.Printing
Imports _2年小テスト.Form71
Public Class Form76
    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' Worksheet bitmap that Load draws and PictureBox1 displays. g is its Graphics and is the
    ''' surface gyou2 and gkakko draw on. The question sheet uses the upper part, and the answer
    ''' sheet repeats the layout starting 1040 px lower, so the question half has 1040 px of height
    ''' before the answer half begins.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' Second drawing surface, 300 by 600 px. Its Graphics g3 is the target of gyou23 and kakko.
    ''' Methods that declare their own local g3 shadow this field, which is why kakko reaches it as
    ''' Me.g3.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)
    'フォントの宣言
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)

    ''' <summary>
    ''' Regular and bold variants come in pairs: fnt/fntb, fntt/fnttb, fntcc/fntccb and
    ''' fntTaitol1/fntTaitol2. Load copies one member of each pair into fonttype1 to fonttype4
    ''' according to Form71.RadioButton1, so the renderers switch weight without touching these
    ''' fields.
    ''' </summary>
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
    ''' pen1b, one pixel wide, is the pen for every fraction bar, root overline, arc, name box and
    ''' answer rule drawn in this class.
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
    ''' Load fills moniti, mondai, monstkota and monkotas from the same-named arrays on Form71,
    ''' slots 0 to 100. moniti(1) picks the sheet layout, moniti(2) the answer column in layout 3,
    ''' and moniti(10) the rule length in layout 4. mondai holds the question texts, with mondai(0)
    ''' as the heading. monstkota holds up to three answer lines per question q, at q, q + 10 and q
    ''' + 20. monkotas holds the single answer used by layout 4.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' Fonts the renderers actually use: fonttype1 for body text, fonttype2 for small raised or
    ''' lowered digits, fonttype3 for letters and fonttype4 for titles. They stay Nothing until Load
    ''' assigns them, so gyou2 and gyou23 must not run before Load; DrawString throws when given a
    ''' Nothing font.
    ''' </summary>
    Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font
    ''' <summary>
    ''' Returns the byte length of the text in Shift_JIS. The renderers compare it with the
    ''' character count to tell single-byte characters, where the two are equal, from double-byte
    ''' characters such as kana and kanji, which get twice the width.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than iLength.
    ''' For example, sRight("abcde", 2) gives "de" and sRight("ab", 5) gives "ab". A Nothing string
    ''' throws at .Length, and a negative iLength makes Substring throw.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then

            Return stTarget.Substring(stTarget.Length - iLength)

        Else

            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. sLeft("abcde",
    ''' 2) gives "ab", and zero gives an empty string. A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then

            Return stTarget.Substring(0, iLength)

        Else

            Return stTarget

        End If

    End Function

    ''' <summary>
    ''' Prints the worksheet. The print dialog opens first and the page setup dialog second, and the
    ''' page is printed only if both return OK; cancelling either leaves nothing printed. Both
    ''' dialogs share one PrintDocument, so the printer chosen in the first and the paper and
    ''' margins chosen in the second apply to the same job, and pd_PrintPage supplies the page
    ''' content.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()


        'イベントハンドラを追加 
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        '印刷ダイアログの作成 
        Dim pdl As New PrintDialog()
        'PrintDocumentの指定 
        pdl.Document = pd

        'ページ設定ダイアログの作成 
        Dim psdlg As New PageSetupDialog()
        'PrintDocumentの指定 
        psdlg.Document = pd
        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on each side. They are set
        ' before the setup dialog opens, so the dialog shows them as starting values that the user
        ' can still change.
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150

        '印刷ダイアログを表示する 
        If pdl.ShowDialog() = DialogResult.OK Then
            'ページ設定ダイアログを表示する 
            If psdlg.ShowDialog() = DialogResult.OK Then
                '印刷 
                pd.Print()
            End If
        End If

    End Sub
    ''' <summary>
    ''' Draws PictureBox1's image into the margin rectangle, scaled by the smaller of the width and
    ''' height ratios so the whole sheet fits without distortion, anchored at the top-left margin
    ''' corner. For a 527 by 869 margin box and the 1310 by 1940 sheet, the ratios are 0.402 and
    ''' 0.448, so the scale is 0.402 and the image prints at 527 by 780. PictureBox1.Image must be
    ''' set, which Load does.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object,
        ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        '余白を表す、長方形の座標を取得 
        Dim rectangle1 As Rectangle = e.MarginBounds
        Dim pimg As Image = Me.PictureBox1.Image
        Dim scale As Double = Math.Min(rectangle1.Width / pimg.Width, rectangle1.Height / pimg.Height)
        rectangle1 = New Rectangle(rectangle1.X, rectangle1.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

        '印刷する 
        e.Graphics.DrawImage(Me.PictureBox1.Image, rectangle1)
        ' The sheet always prints as one page, so no further PrintPage events follow.
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a stretched opening brace. A '{' is written into a 30 by 60 white scratch bitmap, and
    ''' that bitmap is drawn 30 px wide and bai px tall onto the field g3, placed 10 px left of and
    ''' 13 px above (xx, yy). bai is the brace height in pixels, so bai = 120 doubles the scratch
    ''' height. The scratch bitmap and its Graphics are disposed on return.
    ''' </summary>
    Public Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Me.g3 is the 300 by 600 field surface; the unqualified g3 in this method is the local
        ' scratch Graphics.
        Me.g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, but onto g, the main worksheet bitmap.
    ''' </summary>
    Public Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub
    Public Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim a As Integer, b As Integer, d As Integer, c As Integer, e As Integer, f As Integer, cn As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer
        Dim stk1, stk2, stk As String, yy2 As Integer, xx2 As Integer, col2 As Integer
        ' Scratch surface for the tall brackets. Each bracket clears it to white, writes one glyph
        ' into it and stretches it onto g.
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        ' zbl moves denominator characters 4 px lower. Þ in st turns it on and Ý turns it off, and
        ' a ß or á inside a denominator also turns it on for the rest of the call.
        Dim zbl As Boolean
        zbl = False
        ' c is the line pitch: each wrap moves yy down 40 px.
        c = 40

        ' The working baseline sits 12 px below the caller's y, so raised digits and fraction
        ' numerators, drawn at yy - 12, land about on the caller's y.
        yy = 12 + yy
        a = 0
        b = 0
        ' The upper bound is read once, from the original length, so the loop makes exactly that
        ' many passes. A multi-character token is used up in a single pass, so each token branch
        ' appends spaces to st to leave enough characters for the remaining passes. Those trailing
        ' spaces reach the plain-character branch, draw nothing visible, and still advance a and
        ' b.
        For col2 = 1 To st.Length
            ' The marker characters only switch zbl; they draw nothing and leave a and b
            ' unchanged.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                zbl = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                zbl = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, col2) < "{" Then
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' Parsing steps shared by $, &, @ and ¢. The opening marker is dropped and three
                ' spaces are added; the text up to the closing marker is taken; st is cut back to
                ' start at the closing marker, which the Remove at the end of the pass deletes;
                ' then len + 2 more spaces are added to replace the characters the token used. A
                ' missing closing marker makes IndexOf return -1, and Left then throws.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g.DrawString(stk1, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + stk1.Length * 32
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(img3, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img3, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g.DrawImage(img3, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g.DrawImage(img3, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                b = b + 1

                stk = stk1
                Dim col As Integer
                For col = 1 To stk1.Length
                    If Microsoft.VisualBasic.Left(stk, 1) >= "a" And Microsoft.VisualBasic.Left(stk, col2) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(stk, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(stk, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1

                    ElseIf Microsoft.VisualBasic.Left(stk, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(stk, 1) >= "'" And Microsoft.VisualBasic.Left(stk, 1) < ":" Then
                        g.DrawString(Microsoft.VisualBasic.Left(stk, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        b = b + 1
                    Else
                        g.DrawString(Microsoft.VisualBasic.Left(stk, 1), fonttype1, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 23
                        b = b + 1
                    End If
                    stk = stk.Remove(0, 1)
                Next
                ' The overline starts 16 px per character back from the end, plus 10, and ends 5
                ' px past the end, 1 px below the baseline. With a = 0 and the text 12, the root
                ' sign takes a to 19 and the two digits take it to 49, so the line spans xx + 27
                ' to xx + 54.
                g.DrawLine(pen1b, xx + a - stk1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g.DrawString(stk1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + stk1.Length * 16
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g.DrawString(stk1, fonttype1, Brushes.Black, xx + a + 3, yy)

                If stk1.Length = 2 Then
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + stk1.Length * 16
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")
                stk2 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                ' Leaves 2 px of space before the fraction.
                a = a + 2
                ' A numerator of exactly 0 is shown as a plain 0 and the denominator is ignored. A
                ' denominator of exactly 1 shows the numerator alone at 15 px per character, so
                ' #5/1# prints 5.
                If stk1 = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                ElseIf stk2 = "1" Then
                    g.DrawString(stk1, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + stk1.Length * 15
                    b = b + stk1.ToString.Length
                ElseIf stk1.ToString.Length < stk2.ToString.Length Then
                    ' For #1/23# at a = 0: a becomes 2 and f = 7. The 1 is drawn at xx + 14 and
                    ' the denominator digits at xx + 7 and xx + 22. h = 31, the bar spans xx + 7
                    ' to xx + 46, and a ends at 45.
                    f = (stk2.ToString.Length - stk1.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        ' A root sign in the numerator records where its overline goes. xx2 is the
                        ' x just after the sign, and yy2 is the number of characters from the sign
                        ' to the end of the numerator, sign included. The overline drawn after the
                        ' loop is 15 * yy2 - 7 px long at yy - 11, so for √2 it is 23 px.
                        If stk1.Substring(cn, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, i + f, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            xx2 = i
                            yy2 = (stk1.Length - stk1.IndexOf("√"))
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, i + f, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, i + f, yy - 4)
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, i + f + 4, yy - 12)
                            i = i + 10
                        ElseIf stk1.Substring(cn, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, i + f + 4, yy - 12)
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                                g.DrawString(stk1.Substring(cn, 1), fonttype3, Brushes.Black, i + f, yy - 12 - 5 + 2)
                            Else
                                g.DrawString(stk1.Substring(cn, 1), fonttype1, Brushes.Black, i + f, yy - 12)
                            End If
                            i = i + 14
                        End If

                        ' After a root, each + or - sets m to 5 px into that sign's cell. Only the
                        ' longer-numerator branch uses m, to end the overline there.
                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    If stk1.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, xx2 + f, yy - 11, xx2 + f + 15 * yy2 - 7, yy - 11)

                    End If


                    ' Denominator characters are spaced a flat 15 px apart from xx + a + 5.
                    ' Letters use fonttype3 and sit 3 px higher, ^ and ~ become a small 2 and 3,
                    ' and other characters drop 4 px once zbl is on.
                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                            g.DrawString(stk2.Substring(cn, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12 - 5 + 2)
                        ElseIf stk2.Substring(cn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * cn, 23 + yy - 12 + 2)
                        ElseIf stk2.Substring(cn, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + 5 + 15 * cn, 23 + yy - 12 + 2)
                        ElseIf stk2.Substring(cn, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12 + 4)
                            zbl = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (cn + 1), 25 + yy - 12 + 3, xx + a + 15 + 15 * (cn + 1) + 10, 25 + yy - 12 + 3)
                        ElseIf stk2.Substring(cn, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12 + 4)
                            zbl = True
                            g.DrawLine(pen1b, xx + a + 15 + 15 * (cn + 1), 25 + yy - 12 + 3, xx + a + 15 + 15 * (cn + 1) + 25, 25 + yy - 12 + 3)
                        ElseIf zbl = False Then
                            g.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12)
                        Else
                            g.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12 + 4)
                        End If
                    Next
                    ' The bar is 13 px per denominator character plus 5, with 8 more px added at
                    ' the end. The pen then moves h + 12 px, and the unit count grows by the
                    ' denominator length plus one.
                    h = stk2.ToString.Length * 13 + 5

                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                    a = a + h + 7 + 5
                    b = b + stk2.ToString.Length + 1
                Else
                    f = (stk1.ToString.Length - stk2.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        If stk1.Substring(cn, 1) = "√" Then
                            ' In this branch the numerator is not offset by f; it starts at xx + a
                            ' + 5. A root sign sets k (the overline start, 20 px past the sign's
                            ' x), j = 6 (6 px of extra bar width) and n.
                            g.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        ElseIf stk1.Substring(cn, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                                g.DrawString(stk1.Substring(cn, 1), fonttype3, Brushes.Black, i, yy - 12 - 5)
                            Else
                                g.DrawString(stk1.Substring(cn, 1), fonttype1, Brushes.Black, i, yy - 12)
                            End If
                            i = i + 14
                        End If

                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline ends at m, the last + or - after the root, when one was seen
                    ' and it lies left of the numerator's end l; otherwise it runs to l. For √3+1
                    ' over 2 with the numerator starting at x0: k = x0 + 20, the + gives m = x0 +
                    ' 36, and l = x0 + 64, so the overline covers only the 3.
                    If j = 6 Then
                        l = i + 5
                        If l > m And m > 0 Then
                            g.DrawLine(pen1b, k, yy - 11, m, yy - 11)
                        Else
                            g.DrawLine(pen1b, k, yy - 11, l, yy - 11)
                        End If

                    End If

                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                            g.DrawString(stk2.Substring(cn, 1), fonttype3, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12 - 5 + 2)
                        ElseIf stk2.Substring(cn, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + a + 5 + 5 + f + n + 15 * cn, 23 + yy - 12 + 2)
                        ElseIf stk2.Substring(cn, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + a + 5 + 5 + f + n + 15 * cn, 23 + yy - 12 + 2)
                        ElseIf stk2.Substring(cn, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12 + 4)
                            zbl = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (cn + 1), 25 + yy - 12 + 3, xx + a + 15 + f + n + 15 * (cn + 1) + 10, 25 + yy - 12 + 3)
                        ElseIf stk2.Substring(cn, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12 + 4)
                            zbl = True
                            g.DrawLine(pen1b, xx + a + 15 + f + n + 15 * (cn + 1), 25 + yy - 12 + 3, xx + a + 15 + f + n + 15 * (cn + 1) + 25, 25 + yy - 12 + 3)
                        ElseIf zbl = False Then
                            g.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12)
                        Else
                            g.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12 + 4)
                        End If
                    Next

                    ' The bar length is 14 px per numerator character plus 5, plus j when there is
                    ' a root. For √3+1 over 2: h = 61, the bar spans xx + a + 5 to xx + a + 74, a
                    ' grows by 74, and the 2 sits at xx + a + 28 (f = 21 plus n = 2).
                    h = stk1.ToString.Length * 14 + 5

                    g.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                    a = a + h + 7 + 5 + j - 5
                    b = b + stk1.ToString.Length + 1
                End If
            Else
                g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1

                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If

                    b = b + 2
                End If
            End If
            ' Wrap test: the line ends once the unit count reaches 2 * su or the pixel offset
            ' passes 27 * su. For su = 35 that is 70 units or more than 945 px. Both counters are
            ' reset and yy moves down by c.
            If b >= su * 2 Or a > 27 * su Then
                ' If the next character is a full stop or comma mark, it is drawn at the end of
                ' the current line instead of starting the new one. Appending a space and then
                ' removing the current character keeps st's length in step with the remaining
                ' passes, and the Remove below discards the mark.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            ' Each pass drops one character here. Any token branch has already cut st back to its
            ' closing marker, so this removes that marker.
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' Uses the same markup and wrapping as gyou2, but draws onto the 300 by 600 field surface g3
    ''' instead of the worksheet, with g4 as the bracket scratch. It differs in detail: it has no
    ''' Þ/Ý or zbl handling, it tests letters plainly as a to z, root contents use the fixed fntcc
    ''' and fnt fonts, and each denominator character is either a letter in fonttype3 or anything
    ''' else in fonttype1.
    ''' </summary>
    Public Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim a As Integer, b As Integer, d As Integer, c As Integer, e As Integer, f As Integer, cn As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer
        Dim stk1, stk2, stk As String, yy2 As Integer, xx2 As Integer, col2 As Integer
        Dim img4 As New Bitmap(50, 100)
        Dim g4 As Graphics = Graphics.FromImage(img4)
        c = 40

        yy = 12 + yy
        a = 0
        b = 0
        For col2 = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                ' g3 here is the class field, not a local, so all text from this method lands on
                ' img3.
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + a, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g3.DrawString(stk1, fnti, Brushes.Black, xx + a + 3, yy)
                a = a + stk1.Length * 32
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("(", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString(")", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("{", fonttype1, Brushes.Black, -7, 0)

                g3.DrawImage(img4, xx + a + 5, yy - 12, 50, 200)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g4.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g4.DrawString("}", fonttype1, Brushes.Black, -4, 0)

                g3.DrawImage(img4, xx + a + 3, yy - 12, 50, 200)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g3.DrawString("√", fnt, Brushes.Black, xx + a + 3, yy)
                a = a + 19
                b = b + 1

                stk = stk1
                Dim col As Integer
                For col = 1 To stk1.Length
                    ' Inside the root, letters use fntcc and other characters use fnt, whatever
                    ' font set Load picked.
                    If Microsoft.VisualBasic.Left(stk, 1) >= "a" And Microsoft.VisualBasic.Left(stk, col2) < "{" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(stk, 1), fntcc, Brushes.Black, xx + a, yy - 6 + 3)
                        If Microsoft.VisualBasic.Left(stk, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1

                    ElseIf Microsoft.VisualBasic.Left(stk, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + a, yy)
                        a = a + 10
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(stk, 1) >= "'" And Microsoft.VisualBasic.Left(stk, 1) < ":" Then
                        g3.DrawString(Microsoft.VisualBasic.Left(stk, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 15
                        b = b + 1
                    Else
                        g3.DrawString(Microsoft.VisualBasic.Left(stk, 1), fnt, Brushes.Black, xx + a, yy - 6 + 7)
                        a = a + 23
                        b = b + 1
                    End If
                    stk = stk.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + a - stk1.Length * 16 + 10, yy + 1, xx + a + 5, yy + 1)
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g3.DrawString(stk1, fonttype1, Brushes.Black, xx + a + 3, yy)
                a = a + stk1.Length * 16
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                g3.DrawString(stk1, fonttype1, Brushes.Black, xx + a + 3, yy)

                If stk1.Length = 2 Then
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + a + 8, yy - 2, 36, 10, 185, 170)
                End If
                a = a + stk1.Length * 16
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + a + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + a + 3, yy + 8)
                a = a + 17
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + a + 3, yy - 12)
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")
                stk2 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                a = a + 2
                If stk1 = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + a, yy)
                    a = a + 15
                    b = b + 1
                ElseIf stk2 = "1" Then
                    g3.DrawString(stk1, fonttype1, Brushes.Black, xx + a, yy)
                    a = a + stk1.Length * 15
                    b = b + stk1.ToString.Length
                ElseIf stk1.ToString.Length < stk2.ToString.Length Then
                    f = (stk2.ToString.Length - stk1.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        If stk1.Substring(cn, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, i + f, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            xx2 = i
                            yy2 = (stk1.Length - stk1.IndexOf("√"))
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, i + f, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, i + f, yy - 4)
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, i + f + 4, yy - 12)
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                                g3.DrawString(stk1.Substring(cn, 1), fonttype3, Brushes.Black, i + f, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stk1.Substring(cn, 1), fonttype1, Brushes.Black, i + f, yy - 12)
                            End If
                            i = i + 14
                        End If

                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    If stk1.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, xx2 + f, yy - 11, xx2 + f + 15 * yy2 - 7, yy - 11)
                    End If


                    ' Denominators here have no special symbols: letters are drawn 3 px higher in
                    ' fonttype3 and everything else in fonttype1, 15 px apart.
                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                            g3.DrawString(stk2.Substring(cn, 1), fonttype3, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + 15 * cn, 23 + yy - 12)
                        End If
                    Next
                    h = stk2.ToString.Length * 13 + 5

                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 13, 25 + yy - 12)
                    a = a + h + 7 + 5
                    b = b + stk2.ToString.Length + 1
                Else
                    f = (stk1.ToString.Length - stk2.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        If stk1.Substring(cn, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, i, yy - 12)
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, i, yy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, i, yy - 4)
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, i + 4, yy - 12)
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                                g3.DrawString(stk1.Substring(cn, 1), fonttype3, Brushes.Black, i, yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(stk1.Substring(cn, 1), fonttype1, Brushes.Black, i, yy - 12)
                            End If
                            i = i + 14
                        End If

                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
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

                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                            g3.DrawString(stk2.Substring(cn, 1), fonttype3, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12 - 5 + 2)
                        Else
                            g3.DrawString(stk2.Substring(cn, 1), fonttype1, Brushes.Black, xx + a + 5 + f + n + 15 * cn, 23 + yy - 12)
                        End If
                    Next

                    h = stk1.ToString.Length * 14 + 5

                    g3.DrawLine(pen1b, xx + a + 5, 25 + yy - 12, xx + a + h + 7 + j, 25 + yy - 12)
                    a = a + h + 7 + 5 + j - 5
                    b = b + stk1.ToString.Length + 1
                End If
            Else
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + a, yy)
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If

                    b = b + 2
                End If
            End If
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + a, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        g4.Dispose()
        img4.Dispose()
    End Sub

    ''' <summary>
    ''' Measures a string with gyou2's width rules, without drawing on the worksheet, and returns
    ''' the x offset at which the last = begins, measured from the start of its line (0 if there is
    ''' no =). Only constants and character counts feed a, so the result does not depend on xx or
    ''' yy. Each case's advance must stay equal to gyou2's, or lines shifted by the difference of
    ''' two results will not align. For 3+4=7 the three characters before = take 14 px each, so it
    ''' returns 42.
    ''' </summary>
    Public Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim a As Integer, b As Integer, d As Integer, c As Integer, e As Integer, f As Integer, cn As Integer
        Dim h As Integer, i As Integer, j As Integer, k As Integer, l As Integer, m As Integer, n As Integer, g1 As Integer
        Dim stk1, stk2, stk As String, yy2 As Integer, xx2 As Integer, col2 As Integer
        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        Dim zbl As Boolean
        zbl = False
        c = 40

        yy = 12 + yy
        a = 0
        b = 0
        For col2 = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                zbl = True
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                zbl = False
            ElseIf Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, col2) < "{" Then
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    a = a + 22
                Else
                    a = a + 15
                End If
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "=" Then
                ' Records the offset in front of "=". The "=" then advances 14 px, as in
                ' gyou2.
                g1 = a
                a = a + 14
                b = b + 1

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "$" Then
                ' Token parsing and padding match gyou2 exactly, so the loop consumes st in the
                ' same passes and the measured offsets stay in step.
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("$")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                a = a + stk1.Length * 32
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                ' The bracket branches still paint the local scratch bitmap, but nothing reaches
                ' the worksheet; only the advance matters here.
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                a = a + 11
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                a = a + 14 - 5 + 3
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("&")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                a = a + 19
                b = b + 1

                stk = stk1
                Dim col As Integer
                For col = 1 To stk1.Length
                    If Microsoft.VisualBasic.Left(stk, 1) >= "a" And Microsoft.VisualBasic.Left(stk, col2) < "{" Then
                        If Microsoft.VisualBasic.Left(stk, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            a = a + 18
                        Else
                            a = a + 18
                        End If
                        b = b + 1

                    ElseIf Microsoft.VisualBasic.Left(stk, 1) = "^" Then
                        a = a + 10
                        b = b + 1
                    ElseIf Microsoft.VisualBasic.Left(stk, 1) >= "'" And Microsoft.VisualBasic.Left(stk, 1) < ":" Then
                        a = a + 15
                        b = b + 1
                    Else
                        a = a + 23
                        b = b + 1
                    End If
                    stk = stk.Remove(0, 1)
                Next

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("@")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2

                a = a + stk1.Length * 16
                b = b + stk1.Length

            ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                e = st.IndexOf("¢")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                stk2 = ""
                For k = 1 To stk1.Length + 2
                    stk2 = stk2 + " "
                Next
                st = st.Remove(0, e) + stk2
                If stk1.Length = 2 Then
                Else
                End If
                a = a + stk1.Length * 16
                b = b + stk1.Length
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                a = a + 17
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                a = a + 12
                b = b + 1
            ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                e = st.IndexOf("/")
                stk1 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e + 1) + "                   　  "
                e = st.IndexOf("#")
                stk2 = Microsoft.VisualBasic.Left(st, e)
                st = st.Remove(0, e) + "                    　 "
                a = a + 2
                If stk1 = "0" Then
                    a = a + 15
                    b = b + 1
                ElseIf stk2 = "1" Then
                    a = a + stk1.Length * 15
                    b = b + stk1.ToString.Length
                ElseIf stk1.ToString.Length < stk2.ToString.Length Then
                    f = (stk2.ToString.Length - stk1.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        If stk1.Substring(cn, 1) = "√" Then
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                            xx2 = i
                            yy2 = (stk1.Length - stk1.IndexOf("√"))
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                            Else

                            End If
                            i = i + 14
                        End If

                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
                                m = i + 5 - 14
                            End If
                        End If
                    Next
                    If stk1.IndexOf("√") > 0 Then

                    End If


                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                        ElseIf stk2.Substring(cn, 1) = "^" Then
                        ElseIf stk2.Substring(cn, 1) = "ß" Then
                            zbl = True
                        ElseIf stk2.Substring(cn, 1) = "á" Then
                            zbl = True
                        ElseIf zbl = False Then
                        Else
                        End If
                    Next
                    h = stk2.ToString.Length * 13 + 5


                    a = a + h + 7 + 5
                    b = b + stk2.ToString.Length + 1
                Else
                    f = (stk1.ToString.Length - stk2.ToString.Length) * 7
                    i = xx + a + 5
                    j = 0
                    k = 0
                    l = 0
                    n = 0
                    m = 0
                    For cn = 0 To stk1.Length - 1
                        If stk1.Substring(cn, 1) = "√" Then
                            k = i + 15 + 5
                            i = i + 15 + 2
                            j = 6
                            n = 2
                        ElseIf stk1.Substring(cn, 1) = "Æ" Then
                            i = i + 14
                        ElseIf stk1.Substring(cn, 1) = "^" Then
                            i = i + 10
                        Else
                            If stk1.Substring(cn, 1) >= "a" And stk1.Substring(cn, 1) <= "z" Then
                            Else
                            End If
                            i = i + 14
                        End If

                        If j = 6 Then
                            If stk1.Substring(cn, 1) = "+" Or stk1.Substring(cn, 1) = "-" Then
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

                    For cn = 0 To stk2.Length - 1
                        If stk2.Substring(cn, 1) >= "a" And stk2.Substring(cn, 1) <= "z" Then
                        ElseIf stk2.Substring(cn, 1) = "^" Then
                        ElseIf stk2.Substring(cn, 1) = "ß" Then
                            zbl = True
                        ElseIf stk2.Substring(cn, 1) = "á" Then
                            zbl = True
                        ElseIf zbl = False Then
                        Else
                        End If
                    Next

                    h = stk1.ToString.Length * 14 + 5

                    a = a + h + 7 + 5 + j - 5
                    b = b + stk1.ToString.Length + 1
                End If
            Else
                If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                    a = a + 14
                    b = b + 1
                Else
                    If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                        a = a + 12
                    Else
                        a = a + 28
                    End If

                    b = b + 2
                End If
            End If
            ' Uses the same wrap rule as gyou2, so an = that follows a wrap is measured from the
            ' start of its new line.
            If b >= su * 2 Or a > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                d = a
                b = 0
                yy = yy + c
                a = 0
            End If
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
        Return g1
    End Function

    ''' <summary>
    ''' Builds the whole worksheet once, when the form loads. It picks the font set, copies the
    ''' question data and the six chosen question numbers from Form71, and draws the titles and
    ''' optional name boxes for both the question half and the answer half (1040 px lower). It then
    ''' draws the six questions in the layout chosen by moniti(1) and shows img in PictureBox1.
    ''' Questions sit in two columns, odd ones at x 0 and even ones at x 650, in rows 250 px apart.
    ''' </summary>
    Private Sub Form76_Load(sender As Object, e As EventArgs) Handles Me.Load
        Dim moni(6) As Integer
        Dim i, j, k, l As Integer, m, n As Integer, dal(6), stk, stk2 As String, kotab As Integer, kotab2 As Integer, ans(4) As String
        Dim gy, gy2, gy3, xx, yy As Integer
        ' RadioButton1 on Form71 selects the bold font set; otherwise the regular set is used.
        If Form71.RadioButton1.Checked = True Then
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
        ' Copies slots 0 to 100, so Form71's arrays need at least 101 elements; slots 101 to 120
        ' of mondai stay Nothing.
        For i = 0 To 100
            mondai(i) = Form71.mondai(i)
            moniti(i) = Form71.moniti(i)
            monstkota(i) = Form71.monstkota(i)
            monkotas(i) = Form71.monkotas(i)
        Next

        ' The six question numbers come from text boxes through implicit String to Integer
        ' conversion, so empty or non-numeric text throws here. Each number indexes mondai and
        ' monstkota, and layouts 1 and 3 also read monstkota(q + 20), so for those layouts it must
        ' lie between 0 and 80.
        moni(1) = Form71.TextBox3.Text
        moni(2) = Form71.TextBox4.Text
        moni(3) = Form71.TextBox5.Text
        moni(4) = Form71.TextBox6.Text
        moni(5) = Form71.TextBox7.Text
        moni(6) = Form71.TextBox8.Text
        ' Layout codes 2 and 22 are drawn exactly like layout 1.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' Clears the sheet to white first, because a new bitmap starts fully transparent.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 selects a title made of 小テスト plus TextBox1's text at x 190; otherwise
        ' TextBox2's text is drawn at x 100. RadioButton3 adds a name line inside a 550 by 60 box
        ' at the top right.
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)

        End If

        ' From here, gy = 1040 moves everything onto the answer half, and gy2 = 70 indents the
        ' answer lines of layout 1.
        gy = 1040
        gy2 = 70
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form71.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + gy)
        Else
            g.DrawString(Form71.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + gy)
        End If

        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + gy)
            g.DrawRectangle(pen1b, 740, 30 + gy, 550, 60)

        End If

        ' Layout 1, question half: the heading mondai(0) goes at y 90 with 20-character lines,
        ' then each question is prefixed by its full-width number, as in (１), with 30-character
        ' lines.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    ' An even question i goes to the right column at y = 125 * i - 100, and an odd
                    ' one to the left column at 125 * i + 25. So questions 1 and 2 share y 150, 3
                    ' and 4 share y 400, and 5 and 6 share y 650.
                    gyou2(650, (125 * i) - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 30)

                Else
                    gyou2(0, (125 * i + 125) - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 30)

                End If

            Next
        End If
        ' Layout 1, answer half: the same questions with 35-character lines, each followed by up
        ' to three answer lines, monstkota(q), (q + 10) and (q + 20). Each answer line is prefixed
        ' with = and placed 70 px in and 50, 100 and 150 px below its question; empty entries are
        ' skipped.
        If moniti(1) = 1 Then
            gyou2(0, 90 + gy, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, (125 * i) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 35)
                    If monstkota(moni(i)) <> "" Then
                        gyou2(gy2 + 650, (125 * i) + gy - 100 + 50, "=" + monstkota(moni(i)), 35)

                    End If

                    If monstkota(moni(i) + 10) <> "" Then
                        gyou2(gy2 + 650, (125 * i) + gy + 50 - 100 + 50, "=" + monstkota(moni(i) + 10), 35)
                    End If

                    If monstkota(moni(i) + 20) <> "" Then
                        gyou2(gy2 + 650, (125 * i) + gy + 100 - 100 + 50, "=" + monstkota(moni(i) + 20), 35)
                    End If
                Else
                    gyou2(0, (125 * i + 125) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 35)
                    If monstkota(moni(i)) <> "" Then
                        gyou2(gy2, (125 * i + 125) + gy - 100 + 50, "=" + monstkota(moni(i)), 35)

                    End If

                    If monstkota(moni(i) + 10) <> "" Then
                        gyou2(gy2, (125 * i + 125) + gy + 50 - 100 + 50, "=" + monstkota(moni(i) + 10), 35)
                    End If

                    If monstkota(moni(i) + 20) <> "" Then
                        gyou2(gy2, (125 * i + 125) + gy + 100 - 100 + 50, "=" + monstkota(moni(i) + 20), 35)

                    End If

                End If

            Next
        End If
        ' Layout 4 starts again on the question half, and gy3 lengthens its rule by 30 px when
        ' moniti(10) is 3.
        gy = 0
        If moniti(10) = 3 Then
            gy3 = 30
        Else
            gy3 = 0
        End If
        ' Layout 4, question half: each question string holds three parts separated by
        ' backslashes. pp2 starts the lower row, pp1 goes on the top row 40 px further right, and
        ' pp3 sits under pp1. A rule 180 px long (210 px with gy3) is drawn 72 px below the row.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                Dim ttt As String = ""
                Dim pp1 As String = ""
                Dim pp2 As String = ""
                Dim pp3 As String = ""
                Dim pm As Integer
                ttt = mondai(moni(i))
                ' A string with fewer than two backslashes makes IndexOf return -1, and Substring
                ' then throws.
                pm = ttt.IndexOf("\")
                pp1 = ttt.Substring(0, pm)
                ttt = ttt.Substring(pm + 1)
                pm = ttt.IndexOf("\")
                pp2 = ttt.Substring(0, pm)
                pp3 = ttt.Substring(pm + 1)
                If i Mod 2 = 0 Then
                    gyou2(650, (125 * i) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)

                    gyou2(750, (125 * i) + gy - 100 + 30, pp2, 15)

                    gyou2(790, (125 * i) + gy - 100, pp1, 15)

                    gyou2(790, (125 * i) + gy - 100 + 30, pp3, 15)

                    g.DrawLine(pen1b, 750, (125 * i) + gy - 100 + 72, 930 + gy3, (125 * i) + gy - 100 + 72)
                Else
                    gyou2(0, (125 * i + 125) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)

                    gyou2(100, (125 * i + 125) - 100 + gy + 30, pp2, 15)

                    gyou2(140, (125 * i + 125) - 100 + gy, pp1, 15)

                    gyou2(140, (125 * i + 125) - 100 + gy + 30, pp3, 15)

                    g.DrawLine(pen1b, 100, (125 * i + 125) - 100 + 72, 280 + gy3, (125 * i + 125) - 100 + 72)

                End If

            Next
        End If
        ' gy2 is reset to 0, so the answer half of layout 4 uses the same x positions as its
        ' question half.
        gy2 = 0
        gy = 1040
        If moniti(1) = 4 Then
            gyou2(0, 90 + gy, mondai(0), 20)
            For i = 1 To 6
                Dim ttt As String = ""
                Dim pp1 As String = ""
                Dim pp2 As String = ""
                Dim pp3 As String = ""
                Dim pm As Integer
                ttt = mondai(moni(i))
                pm = ttt.IndexOf("\")
                pp1 = ttt.Substring(0, pm)
                ttt = ttt.Substring(pm + 1)
                pm = ttt.IndexOf("\")
                pp2 = ttt.Substring(0, pm)
                pp3 = ttt.Substring(pm + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + gy2, (125 * i) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)

                    gyou2(650 + gy2 + 100, (125 * i) + gy - 100 + 30, pp2, 15)

                    gyou2(650 + gy2 + 100 + 40, (125 * i) + gy - 100, pp1, 15)

                    gyou2(650 + gy2 + 100 + 40, (125 * i) + gy - 100 + 30, pp3, 15)

                    g.DrawLine(pen1b, 650 + gy2 + 100, (125 * i) + gy - 100 + 72, 650 + gy2 + 100 + 180 + gy3, (125 * i) + gy - 100 + 72)

                    ' The answer half adds the layout 4 answer monkotas(q) 60 px below the
                    ' question row, in line with pp1 and pp3.
                    gyou2(650 + gy2 + 100 + 40, (125 * i) + gy - 100 + 60, monkotas(moni(i)), 15)
                Else
                    gyou2(0 + gy2, (125 * i + 125) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)

                    gyou2(100 + gy2, (125 * i + 125) - 100 + gy + 30, pp2, 15)

                    gyou2(100 + gy2 + 40, (125 * i + 125) - 100 + gy, pp1, 15)

                    gyou2(100 + gy2 + 40, (125 * i + 125) - 100 + gy + 30, pp3, 15)

                    g.DrawLine(pen1b, 100 + gy2, (125 * i) + gy + 125 - 100 + 72, 100 + gy2 + 180 + gy3, (125 * i) + gy + 125 - 100 + 72)

                    gyou2(100 + gy2 + 40, (125 * i) + gy + 125 - 100 + 60, monkotas(moni(i)), 15)

                End If

            Next
        End If
        ' kotab keeps the offset GyouIti returns for a question's first answer line, and kotab2
        ' the offset for a continuation line; kotab2 is recomputed just before each use.
        kotab = 0
        kotab2 = 20
        gy = 0

        ' Layout 3, question half: placed the same way as layout 1.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, (125 * i) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 30)

                Else
                    gyou2(0, (125 * i + 125) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 30)

                End If

            Next
        End If
        gy = 1040


        ' The answer column for layout 3 is 300 px from the question's x, moved to 350 or 420 when
        ' moniti(2) is 2 or 3.
        If moniti(1) = 3 Then gy2 = 300
        If moniti(2) = 2 Then gy2 = 350
        If moniti(2) = 3 Then gy2 = 420
        If moniti(1) = 3 Then

            gyou2(0, 90 + gy, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(650, (125 * i) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 35)
                    If monstkota(moni(i)) <> "" Then
                        ' In layout 3 the first answer sits on the question's own row, beside it,
                        ' and GyouIti records where its = begins.
                        gyou2(gy2 + 650, (125 * i) + gy - 100, monstkota(moni(i)), 35)
                        kotab = GyouIti(gy2 + 650, (125 * i) + gy - 100, monstkota(moni(i)), 35)
                    End If
                    If monstkota(moni(i) + 10) <> "" Then
                        kotab2 = GyouIti(gy2 + 650, (125 * i) + gy - 100, monstkota(moni(i) + 10), 35)
                        gyou2(gy2 + 650 + kotab - kotab2, (125 * i) + gy - 100 + 50, monstkota(moni(i) + 10).ToString, 35)
                    End If
                    If monstkota(moni(i) + 20) <> "" Then
                        kotab2 = GyouIti(gy2 + 650, (125 * i) + gy - 100, monstkota(moni(i) + 20), 35)

                        gyou2(gy2 + 650 + kotab - kotab2, (125 * i) + gy - 100 + 100, monstkota(moni(i) + 20), 35)
                    End If
                Else
                    gyou2(0, (125 * i + 125) + gy - 100, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(moni(i)), 35)
                    If monstkota(moni(i)) <> "" Then
                        gyou2(gy2, (125 * i + 125) + gy - 100, monstkota(moni(i)), 35)
                        kotab = GyouIti(gy2, (125 * i + 125) + gy - 100, monstkota(moni(i)), 35)

                    End If

                    If monstkota(moni(i) + 10) <> "" Then
                        kotab2 = GyouIti(gy2, (125 * i + 125) + gy - 100, monstkota(moni(i) + 10), 35)
                        gyou2(gy2 + kotab - kotab2, (125 * i + 125) + gy - 100 + 50, monstkota(moni(i) + 10), 35)
                    End If

                    If monstkota(moni(i) + 20) <> "" Then
                        kotab2 = GyouIti(gy2, (125 * i + 125) + gy - 100, monstkota(moni(i) + 20), 35)
                        gyou2(gy2 + kotab - kotab2, (125 * i + 125) + gy - 100 + 100, monstkota(moni(i) + 20), 35)

                    End If
                End If

            Next
        End If
        ' The picture box gets img itself, so printing and clipboard copying both work from this
        ' bitmap.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks before copying. Passing True to SetDataObject keeps the image on the clipboard after
    ''' the application exits.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult
        ret = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        '「はい」ボタンがクリックされたとき
        If ret = DialogResult.Yes Then

            With PictureBox1
                If (.Image IsNot Nothing) Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
