' Builds a printable quiz sheet on one 1310×1940 bitmap from the arrays and controls of Form41.
' The questions go in the top half, and the same questions with their answers go in the half that
' starts 1040 px down. Form47_Load copies the data, picks a bold or regular font set, and lays out
' titles and problems, sending every piece of text through gyou2. gyou2 reads a markup with one
' character per step for exponents, roots, stacked fractions and tall brackets, and wraps lines
' itself. The finished bitmap goes into PictureBox1, and both printing and the clipboard copy read
' it from there. gyou23 and kakko draw the same way into the smaller img3.
Imports System.Drawing.Printing
Public Class Form47

    Dim memoryImage As Bitmap
    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Main sheet that gyou2 and gkakko draw on. Form47_Load assigns this same bitmap to
    ''' PictureBox1.Image, so the print handler and the clipboard copy see exactly these pixels. The
    ''' question half is laid out from the top and the answer half from y = 1040.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' Smaller 300×600 surface. Of the code here, only gyou23 and kakko draw on it.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Each form instance creates these fonts once. Form47_Load points fonttype1 to fonttype4 at
    ''' either the bold or the regular members. fnti, fnt, fntt, fntcc and fntc are used directly by
    ''' particular markup branches or by kakko, so changing one of them affects only those branches.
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
    Dim fntccb As New Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' Every fraction bar, root overline, ¢ arc and name box below is drawn with pen1b, one pixel
    ''' wide.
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
    ''' Form47_Load fills these from Form41 for indexes 0–100. mondai has 121 slots, but slots
    ''' 101–120 are never filled, so a question number in that range yields Nothing. The &amp;
    ''' concatenation in Form47_Load turns that into an empty string.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String ''小テスト4の答えの入った文字列
    Public mondai(120) As String
    Public monstkota(100) As String ''単語の答えの入った文字列
    Public monnum As Integer

    ''' <summary>
    ''' These stay Nothing until Form47_Load assigns them. gyou2 and gyou23 pass them straight to
    ''' DrawString, so calling either one before the load would hand DrawString a null font and
    ''' throw.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS, which is how the code tells half-width from full-width text. "A"
    ''' gives 1, a kana or kanji gives 2, and a string gives the sum over its characters. gyou2
    ''' compares this with the character count to choose a 14 px or a 28 px step.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        LenB = System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter. Examples:
    ''' sRight("abcde", 2) = "de" and sRight("ab", 5) = "ab". A negative iLength makes Substring
    ''' start past the end and throw ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter. Example:
    ''' sLeft("abcde", 2) = "ab". A negative iLength reaches Substring with a negative length and
    ''' throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        '印刷ドキュメントオブジェクトの作成
        Dim pd As New PrintDocument()
        'PrintPageイベントハンドラの追加
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        '印刷ダイアログの作成と表示
        Dim ps As New PrintDialog()
        ' Both dialogs are bound to the same PrintDocument. The printer chosen in the first dialog
        ' and the paper and margins chosen in the second are therefore what pd.Print uses.
        ps.Document = pd
        Dim pss As New PageSetupDialog()
        pss.Document = pd
        ' PageSettings margins are in hundredths of an inch, so 150 leaves 1.5 in on every side.
        ' They are set before the setup dialog opens, so the dialog shows these values as its
        ' starting point.
        pss.PageSettings.Margins.Top = 150
        pss.PageSettings.Margins.Bottom = 150
        pss.PageSettings.Margins.Right = 150
        pss.PageSettings.Margins.Left = 150
        ' Printing runs only if both dialogs are confirmed, the printer dialog first. Cancelling
        ' either one ends the click without printing.
        If (ps.ShowDialog() = DialogResult.OK) Then
            ''ページ設定ダイアログの作成と表示
            If pss.ShowDialog() = DialogResult.OK Then
                '印刷の実行
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' The whole sheet is scaled to fit the margin rectangle, keeping its 1310:1940 ratio, and
    ''' always onto one page.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, _
            ByVal e As PrintPageEventArgs)
        'イメージを印刷する
        Dim rc As Rectangle = e.MarginBounds
        ' Reads the bitmap that Form47_Load assigned. If PictureBox1 held no image, pimg.Width
        ' would throw NullReferenceException.
        Dim pimg As Image = PictureBox1.Image
        ' VB's / operator always divides as Double, so neither ratio is truncated. Example: an
        ' 827×1169 page with 1.5 in margins gives a 527×869 margin box. 527/1310 ≈ 0.402 and
        ' 869/1940 ≈ 0.448, so the width sets the scale and the sheet prints at 527×780.
        Dim scale As Double = Math.Min(rc.Width / pimg.Width, rc.Height / pimg.Height)
        ' The scaled rectangle keeps the margin box's top-left corner, so any spare space ends up
        ' at the right or the bottom rather than being centred.
        rc = New Rectangle(rc.X, rc.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rc)
        'これ以上印刷しない
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall "{" on img3. The brace is rendered in fntc onto a white 30×60 scratch bitmap,
    ''' then stretched to 30 px wide and bai px tall at (xx−10, yy−13). The source is 60 px tall, so
    ''' bai = 60 keeps its size and bai = 120 doubles it. The scratch image is opaque, so the whole
    ''' 30×bai area is painted white under the brace.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub
    ''' <summary>
    ''' Works like kakko but stamps the stretched brace onto the main sheet through g.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Draws marked-up text on the main sheet with its top-left at (xx, yy+12) and wraps the text
    ''' itself. su is the line length in full-width characters. A line breaks when the half-width
    ''' count reaches 2·su or the pen passes 27·su px, and each new line is 40 px lower. Example: su
    ''' = 20 wraps after 20 full-width characters (40 units, 560 px &gt; 540) or after 39 ASCII
    ''' characters (546 px).
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim temp As String 'テキストサイズ
        Dim stt As String
        Dim tys As Integer
        Dim tyss As Integer
        Dim tyy As Integer
        Dim tysa As Integer
        Dim tyst As Integer
        Dim tyxx As Integer
        Dim tyy2 As Integer
        Dim tyxx1 As Integer
        Dim tyxx2 As Integer
        Dim stuti As Integer
        Dim fracn As String
        Dim fracd As String
        Dim st2 As String
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim fracmae As Boolean = False
        tysa = 40
        yy += 12
        tyxx = 0
        stuti = 0
        ' The pass count is fixed at the starting length, and each pass handles the first
        ' character of st and then removes it. Multi-character tokens consume their body in one
        ' pass, so they append spaces to keep st long enough for the remaining passes. The surplus
        ' passes draw those spaces, which move the pen invisibly and can still cause a wrap.
        For x = 1 To st.Length
            ' Þ and Ý draw nothing and move no pen. They only set or clear fracmae, which lowers
            ' later fraction denominators by 4 px.
            If Microsoft.VisualBasic.Left(st, 1) = "Þ" Then
                fracmae = True
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "Ý" Then
                    fracmae = False
                Else
                    ' Latin lowercase letters use the italic Latin font fonttype3, drawn 4 px
                    ' higher than other text. The wide m and w step 22 px and the rest step 15 px,
                    ' and each letter counts as one half-width unit.
                    If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, x) < "{" Then
                        g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + tyxx, yy - 6 + 2)
                        If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                            tyxx += 22
                        Else
                            tyxx += 15
                        End If
                        stuti += 1
                    Else
                        ' $…$ draws the enclosed text as one string in the italic Mincho font fnti
                        ' and reserves 32 px per character. st is cut so that it starts at the
                        ' closing $, which the removal at the end of the pass then drops. If the
                        ' closing $ is missing, IndexOf returns −1 and the Left call throws
                        ' ArgumentException.
                        If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                            st = st.Remove(0, 1) & "   "
                            tys = st.IndexOf("$")
                            fracn = Microsoft.VisualBasic.Left(st, tys)
                            stt = ""
                            For sa = 1 To fracn.Length + 2
                                stt = stt & " "
                            Next
                            st = st.Remove(0, tys) & stt
                            g.DrawString(fracn, fnti, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += fracn.Length * 32
                            stuti += fracn.Length
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                            g.DrawString("4", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                            ' Í, Ì, Ú and Ù give tall brackets. The glyph is drawn on a white
                            ' 50×100 scratch bitmap and stretched to 50×200, which doubles only
                            ' its height. The white block starts 12 px above the line and paints
                            ' over anything already there. The pen then moves only 11 px for an
                            ' opening bracket or 12 px for a closing one, so the following
                            ' characters land on that block.
                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                            g.DrawImage(img1, xx + tyxx + 5, yy - 12, 50, 200)
                            tyxx += 11
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                            g.DrawImage(img1, xx + tyxx + 3, yy - 12, 50, 200)
                            tyxx += 14 - 5 + 3
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                            g.DrawImage(img1, xx + tyxx + 5, yy - 12, 50, 200)
                            tyxx += 11
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                            g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                            g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                            g.DrawImage(img1, xx + tyxx + 3, yy - 12, 50, 200)
                            tyxx += 14 - 5 + 3
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                            ' &…& draws a root: √ in fnt with a 19 px step, then the body one
                            ' character at a time. Letters step 18 px. ^ prints a small 2 with a
                            ' 10 px step. Characters from ' through 9 (digits and most ASCII
                            ' punctuation) step 15 px, and anything else steps 23 px.
                            st = st.Remove(0, 1) & "   "
                            tys = st.IndexOf("&")
                            fracn = Microsoft.VisualBasic.Left(st, tys)
                            stt = ""
                            For sa = 1 To fracn.Length + 2
                                stt = stt & " "
                            Next
                            st = st.Remove(0, tys) & stt
                            g.DrawString("√", fnt, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += 19
                            stuti += 1
                            st2 = fracn
                            For z = 1 To fracn.Length
                                If Microsoft.VisualBasic.Left(st2, 1) >= "a" And Microsoft.VisualBasic.Left(st2, x) < "{" Then
                                    g.DrawString(Microsoft.VisualBasic.Left(st2, 1), fonttype3, Brushes.Black, xx + tyxx, yy - 6 + 3)
                                    If Microsoft.VisualBasic.Left(st2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                        tyxx += 18
                                    Else
                                        tyxx += 18
                                    End If
                                    stuti += 1
                                Else
                                    If Microsoft.VisualBasic.Left(st2, 1) = "^" Then
                                        g.DrawString("2", fntt, Brushes.Black, xx + tyxx, yy)
                                        tyxx += 10
                                        stuti += 1
                                    ElseIf Microsoft.VisualBasic.Left(st2, 1) >= "'" And Microsoft.VisualBasic.Left(st2, 1) < ":" Then
                                        g.DrawString(Microsoft.VisualBasic.Left(st2, 1), fonttype1, Brushes.Black, xx + tyxx, yy - 6 + 7)
                                        tyxx += 15
                                        stuti += 1
                                    Else
                                        g.DrawString(Microsoft.VisualBasic.Left(st2, 1), fonttype1, Brushes.Black, xx + tyxx, yy - 6 + 7)
                                        tyxx += 23
                                        stuti += 1
                                    End If
                                End If
                                st2 = st2.Remove(0, 1)
                            Next
                            ' The overline is measured back from where the body ended and spans 16
                            ' px per body character minus 5, whatever the real glyph steps were.
                            ' Example: for &3&, the pen ends 34 px past its start and the bar runs
                            ' from 28 px to 39 px past that start.
                            g.DrawLine(pen1b, xx + tyxx - fracn.Length * 16 + 10, yy + 1, xx + tyxx + 5, yy + 1)
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then 'underlineだけ
                            st = st.Remove(0, 1) & "   "
                            tys = st.IndexOf("@")
                            fracn = Microsoft.VisualBasic.Left(st, tys)
                            stt = ""
                            For sa = 1 To fracn.Length + 2
                                stt = stt & " "
                            Next
                            st = st.Remove(0, tys) & stt
                            ' @…@ prints its body in fonttype1 as one string and steps 16 px per
                            ' character.
                            g.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += fracn.Length * 16
                            stuti += fracn.Length
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then 'underlineつき
                            st = st.Remove(0, 1) & "   "
                            tys = st.IndexOf("¢")
                            fracn = Microsoft.VisualBasic.Left(st, tys)
                            stt = ""
                            For sa = 1 To fracn.Length + 2
                                stt = stt & " "
                            Next
                            st = st.Remove(0, tys) & stt
                            ' ¢…¢ draws the body with an arc over it. The ellipse's box is 10 px
                            ' tall and starts 2 px above the text, and angles 185° to 355° trace
                            ' its upper half. The arc is 24 px wide for a two-character body and
                            ' 36 px wide for any other length.
                            g.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx + 3, yy)
                            If fracn.Length = 2 Then
                                g.DrawArc(pen1b, xx + tyxx + 8, yy - 2, 24, 10, 185, 170)
                            Else
                                g.DrawArc(pen1b, xx + tyxx + 8, yy - 2, 36, 10, 185, 170)
                            End If
                            tyxx += fracn.Length * 16
                            stuti += fracn.Length
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                            ' Æ builds ± by stacking "+" with "-" 10 px lower, then steps 17 px.
                            g.DrawString("+", fonttype1, Brushes.Black, xx + tyxx + 3, yy - 2)
                            g.DrawString("-", fonttype1, Brushes.Black, xx + tyxx + 3, yy + 8)
                            tyxx += 17
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                            ' ^ prints a small 2 top-aligned with the line, so it sits high beside
                            ' full-size text, and steps 12 px.
                            g.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                            tyxx += 12
                            stuti += 1
                        ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 'fraction
                            ' Parses #numerator/denominator#. Trace for "#3/4#x": dropping the #
                            ' gives "3/4#x  ", "/" is at index 1 so fracn = "3", and the remainder
                            ' "4#x…" gives fracd = "4". st is left starting at "#", which the
                            ' end-of-pass removal drops. A missing "/" or closing # makes IndexOf
                            ' return −1 and Left throw.
                            st = st.Remove(0, 1) & "  "
                            tys = st.IndexOf("/")
                            fracn = Microsoft.VisualBasic.Left(st, tys)
                            st = st.Remove(0, tys + 1) & "                   　  "
                            tys = st.IndexOf("#")
                            fracd = Microsoft.VisualBasic.Left(st, tys)
                            st = st.Remove(0, tys) & "                    　 "
                            tyxx = tyxx + 2
                            ' Fractions get 2 px of space before them. A numerator of exactly "0"
                            ' prints a lone 0, so #0/7# shows 0. A denominator of exactly "1"
                            ' prints the numerator inline at 15 px per character, so #5/1# shows
                            ' 5.
                            If fracn = "0" Then
                                g.DrawString("0", fonttype1, Brushes.Black, xx + tyxx, yy)
                                tyxx += 15
                                stuti += 1
                            ElseIf fracd = "1" Then
                                g.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx, yy)
                                tyxx += fracn.Length * 15
                                stuti += fracn.ToString.Length
                            Else
                                If fracn.ToString.Length < fracd.ToString.Length Then
                                    Dim tyw As Integer
                                    ' The numerator is shorter here, so it is shifted right by 7
                                    ' px for each character of difference, half the 14 px step,
                                    ' which centres it over the denominator. Example: #1/12# gives
                                    ' tyw = 7.
                                    tyw = (fracd.ToString.Length - fracn.ToString.Length) * 7
                                    Dim tyx1 As Integer = xx + tyxx + 5
                                    Dim tym As Integer = 0
                                    Dim tyym1 As Integer = 0
                                    Dim tyym2 As Integer = 0
                                    Dim mmn As Integer = 0
                                    Dim ttt As Integer = 0

                                    ' Numerator characters are drawn 12 px above the line,
                                    ' stepping 14 px (√ steps 17 and ^ steps 10). A √ also records
                                    ' where its overline starts (tyxx1) and how many characters it
                                    ' covers (tyxx2).
                                    For tsa = 0 To fracn.Length - 1
                                        If fracn.Substring(tsa, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, tyx1 + tyw, yy - 12)
                                            tyym1 = tyx1 + 15 + 5
                                            tyx1 += 15 + 2
                                            tym = 6
                                            mmn = 2
                                            tyxx1 = tyx1
                                            tyxx2 = fracn.Length - fracn.IndexOf("√")
                                        ElseIf fracn.Substring(tsa, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, tyx1 + tyw, yy - 12 - 2)
                                            g.DrawString("-", fonttype1, Brushes.Black, tyx1 + tyw, yy - 4)
                                            tyx1 += 14
                                        ElseIf fracn.Substring(tsa, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, tyx1 + tyw + 4, yy - 12)
                                            tyx1 += 10
                                        Else
                                            If fracn.Substring(tsa, 1) >= "a" And fracn.Substring(tsa, 1) <= "z" Then
                                                g.DrawString(fracn.Substring(tsa, 1), fonttype3, Brushes.Black, tyx1 + tyw, yy - 12 - 5 + 2)
                                            Else
                                                g.DrawString(fracn.Substring(tsa, 1), fonttype1, Brushes.Black, tyx1 + tyw, yy - 12)
                                            End If
                                            tyx1 += 14
                                        End If
                                        If tym = 6 Then
                                            If fracn.Substring(tsa, 1) = "+" Or fracn.Substring(tsa, 1) = "-" Then
                                                ttt = tyx1 + 5 - 14
                                            End If
                                        End If
                                    Next
                                    ' tyxx1 and tyxx2 hold where the numerator's root starts and
                                    ' how many characters it spans, √ included. The overline is 15
                                    ' px per character less 7, and it is drawn whenever the
                                    ' numerator holds a √. Example: for "2√3", tyxx2 =
                                    ' 2, so the bar is 23 px.
                                    If fracn.IndexOf("√") >= 0 Then
                                        g.DrawLine(pen1b, tyxx1 + tyw, yy - 11, tyxx1 + tyw + 15 * tyxx2 - 7, yy - 11)
                                    End If

                                    ' Denominator characters sit 11 px below the line top at a
                                    ' fixed 15 px pitch, starting 5 px past the pen. Letters use
                                    ' fonttype3, and ^ prints a small 2.
                                    For tsa = 0 To fracd.Length - 1
                                        If fracd.Substring(tsa, 1) >= "a" And fracd.Substring(tsa, 1) <= "z" Then
                                            g.DrawString(fracd.Substring(tsa, 1), fonttype3, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 12 - 5 + 2)
                                        Else
                                            If fracd.Substring(tsa, 1) = "^" Then
                                                g.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 12 + 2)
                                            Else
                                                If fracd.Substring(tsa, 1) = "ß" Then
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 8)
                                                    fracmae = True
                                                    ' ß and á put a √ in the denominator, with an
                                                    ' overline that starts one 15 px slot further right.
                                                    ' For the first character the √ sits at +5, and the
                                                    ' line runs from +30 to +40 for ß or to +55 for á,
                                                    ' 16 px below the line top. Both also set fracmae,
                                                    ' which stays set for the rest of this call.
                                                    g.DrawLine(pen1b, xx + tyxx + 15 + 15 * (tsa + 1), yy + 25 - 9, xx + tyxx + 15 + 15 * (tsa + 1) + 10, yy + 25 - 9)
                                                Else
                                                    If fracd.Substring(tsa, 1) = "á" Then
                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 8)
                                                        fracmae = True
                                                        g.DrawLine(pen1b, xx + tyxx + 15 + 15 * (tsa + 1), yy + 25 - 9, xx + tyxx + 15 + 15 * (tsa + 1) + 25, yy + 25 - 9)
                                                    Else
                                                        ' While fracmae is set, by Þ or by an earlier ß or
                                                        ' á, plain denominator characters drop from 11 px to
                                                        ' 15 px below the line top.
                                                        If fracmae = False Then
                                                            g.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 12)
                                                        Else
                                                            g.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 8)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' The bar width follows the denominator. Example: for #1/12#,
                                    ' tyy2 = 2·13+5 = 31, the bar runs from +5 to +44, the pen
                                    ' advances 43 px and the half-width count rises by 3.
                                    tyy2 = fracd.ToString.Length * 13 + 5
                                    g.DrawLine(pen1b, xx + tyxx + 5, yy + 25 - 12, xx + tyxx + tyy2 + 13, yy + 25 - 12)
                                    tyxx += tyy2 + 7 + 5
                                    stuti += fracd.ToString.Length + 1
                                Else
                                    Dim tyw As Integer
                                    ' The numerator is at least as long here. The denominator, not
                                    ' the numerator, is shifted right by 7 px per character of
                                    ' difference, plus mmn (2 px once a root appears). Example:
                                    ' #12/5# gives tyw = 7.
                                    tyw = (fracn.ToString.Length - fracd.ToString.Length) * 7
                                    Dim tyx1 As Integer = xx + tyxx + 5
                                    Dim tym As Integer = 0
                                    Dim tyym1 As Integer = 0
                                    Dim tyym2 As Integer = 0
                                    Dim mmn As Integer = 0
                                    Dim ttt As Integer = 0
                                    For tsa = 0 To fracn.Length - 1
                                        ' In this branch a √ sets tym = 6, which widens the bar
                                        ' and the pen step by 6 px. tyym1 marks where the overline
                                        ' starts, 3 px past the pen's new position.
                                        If fracn.Substring(tsa, 1) = "√" Then
                                            g.DrawString("√", fonttype1, Brushes.Black, tyx1, yy - 12)
                                            tyym1 = tyx1 + 15 + 5
                                            tyx1 += 15 + 2
                                            tym = 6
                                            mmn = 2
                                        ElseIf fracn.Substring(tsa, 1) = "Æ" Then
                                            g.DrawString("+", fonttype1, Brushes.Black, tyx1, yy - 12 - 2)
                                            g.DrawString("-", fonttype1, Brushes.Black, tyx1, yy - 4)
                                            tyx1 += 14
                                        ElseIf fracn.Substring(tsa, 1) = "^" Then
                                            g.DrawString("2", fonttype2, Brushes.Black, tyx1 + 4, yy - 12)
                                            tyx1 += 10
                                        Else
                                            If fracn.Substring(tsa, 1) >= "a" And fracn.Substring(tsa, 1) <= "z" Then
                                                g.DrawString(fracn.Substring(tsa, 1), fonttype3, Brushes.Black, tyx1, yy - 12 - 5)
                                            Else
                                                g.DrawString(fracn.Substring(tsa, 1), fonttype1, Brushes.Black, tyx1, yy - 12)
                                            End If
                                            tyx1 += 14
                                        End If
                                        If tym = 6 Then
                                            ' After a root, a plain "+" or "-" in the numerator
                                            ' sets ttt to just past that sign, so the overline
                                            ' stops before it. Æ does not count as a sign here.
                                            If fracn.Substring(tsa, 1) = "+" Or fracn.Substring(tsa, 1) = "-" Then
                                                ttt = tyx1 + 5 - 14
                                            End If
                                        End If
                                    Next
                                    ' Example for #√3+1/2#, with s the numerator start: √ puts
                                    ' tyym1 at s+20, "+" sets ttt to s+36, and the pen ends at
                                    ' s+59. The overline therefore covers only the 3, from s+20 to
                                    ' s+36. With no sign, ttt stays 0 and the line runs to the pen
                                    ' position plus 5.
                                    If tym = 6 Then
                                        tyym2 = tyx1 + 5
                                        If tyym2 > ttt And ttt > 0 Then
                                            g.DrawLine(pen1b, tyym1, yy - 11, ttt, yy - 11)
                                        Else
                                            g.DrawLine(pen1b, tyym1, yy - 11, tyym2, yy - 11)
                                        End If
                                    End If
                                    For tsa = 0 To fracd.Length - 1
                                        If fracd.Substring(tsa, 1) >= "a" And fracd.Substring(tsa, 1) <= "z" Then
                                            g.DrawString(fracd.Substring(tsa, 1), fonttype3, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 12 - 5 + 2)
                                        Else
                                            If fracd.Substring(tsa, 1) = "^" Then
                                                g.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 12 + 2)
                                            Else
                                                If fracd.Substring(tsa, 1) = "ß" Then
                                                    g.DrawString("√", fonttype1, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 8)
                                                    fracmae = True
                                                    g.DrawLine(pen1b, xx + tyxx + 15 + tyw + mmn + 15 * (tsa + 1), yy + 25 - 9, xx + tyxx + 15 + tyw + mmn + 15 * (tsa + 1) + 10, yy + 25 - 9)
                                                Else
                                                    If fracd.Substring(tsa, 1) = "á" Then
                                                        g.DrawString("√", fonttype1, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 8)
                                                        fracmae = True
                                                        g.DrawLine(pen1b, xx + tyxx + 15 + tyw + mmn + 15 * (tsa + 1), yy + 25 - 9, xx + tyxx + 15 + tyw + mmn + 15 * (tsa + 1) + 25, yy + 25 - 9)
                                                    Else
                                                        If fracmae = False Then
                                                            g.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 12)
                                                        Else
                                                            g.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 8)
                                                        End If
                                                    End If
                                                End If
                                            End If
                                        End If
                                    Next
                                    ' Example: for #12/5#, tyy2 = 2·14+5 = 33. The bar runs from
                                    ' +5 to +40, and the pen advances 40 px because the +5 and −5
                                    ' cancel. A root adds 6 to both.
                                    tyy2 = fracn.ToString.Length * 14 + 5
                                    g.DrawLine(pen1b, xx + tyxx + 5, yy + 25 - 12, xx + tyxx + tyy2 + 7 + tym, yy + 25 - 12)
                                    tyxx += tyy2 + 7 + 5 + tym - 5
                                    stuti += fracn.ToString.Length + 1
                                End If
                            End If
                        Else
                            ' Any other character is printed in fonttype1. One Shift_JIS byte
                            ' means half-width: 14 px and one unit. Otherwise it is full-width: 28
                            ' px and two units, except ° (two bytes), which steps only 12 px but
                            ' still counts two units.
                            g.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + tyxx, yy)
                            If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                                tyxx += 14
                                stuti += 1
                            Else
                                If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                                    tyxx += 12
                                Else
                                    tyxx += 28
                                End If
                                stuti += 2
                            End If
                        End If
                    End If
                End If
            End If
            ' Tested after every character, including the invisible marker passes. On a break, the
            ' half-width count and the pen go back to 0 and yy moves down one 40 px line.
            If stuti >= su * 2 Or tyxx > 27 * su Then
                ' Mid(st, 2, 1) is the character after the current one. A closing 。 ， , or ｡ is
                ' drawn at the end of the line being closed instead of starting the next one. st
                ' then drops it while keeping its length, so the pass count still matches.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + tyxx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                tyst = tyxx
                stuti = 0
                yy += tysa
                tyxx = 0
            End If
            ' Drops the character just handled, or the closing marker that a token branch left at
            ' the front.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap and its Graphics are released. g stays open because the whole
        ' form shares it.
        g1.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Same markup and wrapping as gyou2, but without the Þ/Ý markers or the ß/á denominator roots.
    ''' Output goes to g3 (img3, 300×600).
    ''' Root bodies use fntcc and fnt instead of fonttype3 and fonttype1.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim temp As String 'テキストサイズ
        Dim stt As String
        Dim tys As Integer
        Dim tyss As Integer
        Dim tyy As Integer
        Dim tysa As Integer
        Dim tyst As Integer
        Dim tyxx As Integer
        Dim tyy2 As Integer
        Dim tyxx1 As Integer
        Dim tyxx2 As Integer
        Dim stuti As Integer
        Dim fracn As String
        Dim fracd As String
        Dim st2 As String
        Dim img1 As New Bitmap(50, 100)
        Dim g1 As Graphics = Graphics.FromImage(img1)
        Dim fracmae As Boolean
        tysa = 40
        yy += 12
        tyxx = 0
        stuti = 0
        ' Uses the same fixed-count loop as gyou2, drawing every piece on g3. Here letters are
        ' matched by a plain a–z range test.
        For x = 1 To st.Length
            If Microsoft.VisualBasic.Left(st, 1) >= "a" And Microsoft.VisualBasic.Left(st, 1) <= "z" Then
                g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype3, Brushes.Black, xx + tyxx, yy - 6 + 2)
                If Microsoft.VisualBasic.Left(st, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                    tyxx += 22
                Else
                    tyxx += 15
                End If
                stuti += 1
            Else
                If Microsoft.VisualBasic.Left(st, 1) = "$" Then
                    st = st.Remove(0, 1) & "   "
                    tys = st.IndexOf("$")
                    fracn = Microsoft.VisualBasic.Left(st, tys)
                    stt = ""
                    For sa = 1 To fracn.Length + 2
                        stt = stt & " "
                    Next
                    st = st.Remove(0, tys) & stt
                    g3.DrawString(fracn, fnti, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += fracn.Length * 32
                    stuti += fracn.Length
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "~" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "¡" Then
                    g3.DrawString("4", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Í" Then
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img1, xx + tyxx + 5, yy - 12, 50, 200)
                    tyxx += 11
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ì" Then
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img1, xx + tyxx + 3, yy - 12, 50, 200)
                    tyxx += 14 - 5 + 3
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ú" Then
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                    g3.DrawImage(img1, xx + tyxx + 5, yy - 12, 50, 200)
                    tyxx += 11
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ù" Then
                    g1.FillRectangle(Brushes.White, 0, 0, 50, 100)
                    g1.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                    g3.DrawImage(img1, xx + tyxx + 3, yy - 12, 50, 200)
                    tyxx += 14 - 5 + 3
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "&" Then
                    st = st.Remove(0, 1) & "   "
                    tys = st.IndexOf("&")
                    fracn = Microsoft.VisualBasic.Left(st, tys)
                    stt = ""
                    For sa = 1 To fracn.Length + 2
                        stt = stt & " "
                    Next
                    st = st.Remove(0, tys) & stt
                    g3.DrawString("√", fnt, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += 19
                    stuti += 1
                    st2 = fracn
                    For z = 1 To fracn.Length
                        If Microsoft.VisualBasic.Left(st2, 1) >= "a" And Microsoft.VisualBasic.Left(st2, x) < "{" Then
                            g3.DrawString(Microsoft.VisualBasic.Left(st2, 1), fntcc, Brushes.Black, xx + tyxx, yy - 6 + 3)
                            If Microsoft.VisualBasic.Left(st2, 1) = "m" Or Microsoft.VisualBasic.Left(st, 1) = "w" Then
                                tyxx += 18
                            Else
                                tyxx += 18
                            End If
                            stuti += 1
                        Else
                            If Microsoft.VisualBasic.Left(st2, 1) = "^" Then
                                g3.DrawString("2", fntt, Brushes.Black, xx + tyxx, yy)
                                tyxx += 10
                                stuti += 1
                            ElseIf Microsoft.VisualBasic.Left(st2, 1) >= "'" And Microsoft.VisualBasic.Left(st2, 1) < ":" Then
                                g3.DrawString(Microsoft.VisualBasic.Left(st2, 1), fnt, Brushes.Black, xx + tyxx, yy - 6 + 7)
                                tyxx += 15
                                stuti += 1
                            Else
                                g3.DrawString(Microsoft.VisualBasic.Left(st2, 1), fnt, Brushes.Black, xx + tyxx, yy - 6 + 7)
                                tyxx += 23
                                stuti += 1
                            End If
                        End If
                        st2 = st2.Remove(0, 1)
                    Next
                    g3.DrawLine(pen1b, xx + tyxx - fracn.Length * 16 + 10, yy + 1, xx + tyxx + 5, yy + 1)
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "@" Then 'underlineだけ
                    st = st.Remove(0, 1) & "   "
                    tys = st.IndexOf("@")
                    fracn = Microsoft.VisualBasic.Left(st, tys)
                    stt = ""
                    For sa = 1 To fracn.Length + 2
                        stt = stt & " "
                    Next
                    st = st.Remove(0, tys) & stt
                    g3.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += fracn.Length * 16
                    stuti += fracn.Length
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "¢" Then 'underlineつき
                    st = st.Remove(0, 1) & "   "
                    tys = st.IndexOf("¢")
                    fracn = Microsoft.VisualBasic.Left(st, tys)
                    stt = ""
                    For sa = 1 To fracn.Length + 2
                        stt = stt & " "
                    Next
                    st = st.Remove(0, tys) & stt
                    g3.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx + 3, yy)
                    If fracn.Length = 2 Then
                        g3.DrawArc(pen1b, xx + tyxx + 8, yy - 2, 24, 10, 185, 170)
                    Else
                        g3.DrawArc(pen1b, xx + tyxx + 8, yy - 2, 36, 10, 185, 170)
                    End If
                    tyxx += fracn.Length * 16
                    stuti += fracn.Length
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Æ" Then
                    g3.DrawString("+", fonttype1, Brushes.Black, xx + tyxx + 3, yy - 2)
                    g3.DrawString("-", fonttype1, Brushes.Black, xx + tyxx + 3, yy + 8)
                    tyxx += 17
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "^" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ò" Then
                    g3.DrawString("2", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "Ó" Then
                    g3.DrawString("3", fonttype2, Brushes.Black, xx + tyxx + 3, yy - 12)
                    tyxx += 12
                    stuti += 1
                ElseIf Microsoft.VisualBasic.Left(st, 1) = "#" Then 'fraction
                    st = st.Remove(0, 1) & "  "
                    tys = st.IndexOf("/")
                    fracn = Microsoft.VisualBasic.Left(st, tys)
                    st = st.Remove(0, tys + 1) & "                   　  "
                    tys = st.IndexOf("#")
                    fracd = Microsoft.VisualBasic.Left(st, tys)
                    st = st.Remove(0, tys) & "                    　 "
                    tyxx = tyxx + 2
                    If fracn = "0" Then
                        g3.DrawString("0", fonttype1, Brushes.Black, xx + tyxx, yy)
                        tyxx += 15
                        stuti += 1
                    ElseIf fracd = "1" Then
                        g3.DrawString(fracn, fonttype1, Brushes.Black, xx + tyxx, yy)
                        tyxx += fracn.Length * 15
                        stuti += fracn.ToString.Length
                    Else
                        If fracn.ToString.Length < fracd.ToString.Length Then
                            Dim tyw As Integer
                            tyw = (fracd.ToString.Length - fracn.ToString.Length) * 7
                            Dim tyx1 As Integer = xx + tyxx + 5
                            Dim tym As Integer = 0
                            Dim tyym1 As Integer = 0
                            Dim tyym2 As Integer = 0
                            Dim mmn As Integer = 0
                            Dim ttt As Integer = 0

                            For tsa = 0 To fracn.Length - 1
                                If fracn.Substring(tsa, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, tyx1 + tyw, yy - 12)
                                    tyym1 = tyx1 + 15 + 5
                                    tyx1 += 15 + 2
                                    tym = 6
                                    mmn = 2
                                    tyxx1 = tyx1
                                    tyxx2 = fracn.Length - fracn.IndexOf("√")
                                Else
                                    If fracn.Substring(tsa, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, tyx1 + tyw, yy - 12 - 2)
                                        g3.DrawString("-", fonttype1, Brushes.Black, tyx1 + tyw, yy - 4)
                                        tyx1 += 14
                                    Else
                                        If fracn.Substring(tsa, 1) = "^" Then
                                            g3.DrawString("2", fonttype2, Brushes.Black, tyx1 + tyw + 4, yy - 12)
                                            tyx1 += 10
                                        Else
                                            If fracn.Substring(tsa, 1) >= "a" And fracn.Substring(tsa, 1) <= "z" Then
                                                g3.DrawString(fracn.Substring(tsa, 1), fonttype3, Brushes.Black, tyx1 + tyw, yy - 12 - 5 + 2)
                                            Else
                                                g3.DrawString(fracn.Substring(tsa, 1), fonttype1, Brushes.Black, tyx1 + tyw, yy - 12)
                                            End If
                                            tyx1 += 14
                                        End If
                                    End If
                                End If
                                If tym = 6 Then
                                    If fracn.Substring(tsa, 1) = "+" Or fracn.Substring(tsa, 1) = "-" Then
                                        ttt = tyx1 + 5 - 14
                                    End If
                                End If
                            Next
                            If fracn.IndexOf("√") >= 0 Then
                                g3.DrawLine(pen1b, tyxx1 + tyw, yy - 11, tyxx1 + tyw + 15 * tyxx2 - 7, yy - 11)
                            End If

                            ' Unlike gyou2, the denominator gives no character a special meaning.
                            ' ^, ß and á are drawn as literal glyphs, and denominators are never
                            ' lowered.
                            For tsa = 0 To fracd.Length - 1
                                If fracd.Substring(tsa, 1) >= "a" And fracd.Substring(tsa, 1) <= "z" Then
                                    g3.DrawString(fracd.Substring(tsa, 1), fonttype3, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 12 - 5 + 2)
                                Else
                                    g3.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + 15 * tsa, yy + 23 - 12)
                                End If
                            Next
                            tyy2 = fracd.ToString.Length * 13 + 5
                            g3.DrawLine(pen1b, xx + tyxx + 5, yy + 25 - 12, xx + tyxx + tyy2 + 13, yy + 25 - 12)
                            tyxx += tyy2 + 7 + 5
                            stuti += fracd.ToString.Length + 1
                        Else
                            Dim tyw As Integer
                            tyw = (fracn.ToString.Length - fracd.ToString.Length) * 7
                            Dim tyx1 As Integer = xx + tyxx + 5
                            Dim tym As Integer = 0
                            Dim tyym1 As Integer = 0
                            Dim tyym2 As Integer = 0
                            Dim mmn As Integer = 0
                            Dim ttt As Integer = 0
                            For tsa = 0 To fracn.Length - 1
                                If fracn.Substring(tsa, 1) = "√" Then
                                    g3.DrawString("√", fonttype1, Brushes.Black, tyx1, yy - 12)
                                    tyym1 = tyx1 + 15 + 5
                                    tyx1 += 15 + 2
                                    tym = 6
                                    mmn = 2
                                Else
                                    If fracn.Substring(tsa, 1) = "Æ" Then
                                        g3.DrawString("+", fonttype1, Brushes.Black, tyx1, yy - 12 - 2)
                                        g3.DrawString("-", fonttype1, Brushes.Black, tyx1, yy - 4)
                                        tyx1 += 14
                                    Else
                                        If fracn.Substring(tsa, 1) = "^" Then
                                            g3.DrawString("2", fonttype2, Brushes.Black, tyx1 + 4, yy - 12)
                                            tyx1 += 10
                                        Else
                                            If fracn.Substring(tsa, 1) >= "a" And fracn.Substring(tsa, 1) <= "z" Then
                                                g3.DrawString(fracn.Substring(tsa, 1), fonttype3, Brushes.Black, tyx1, yy - 12 - 5 + 2)
                                            Else
                                                g3.DrawString(fracn.Substring(tsa, 1), fonttype1, Brushes.Black, tyx1, yy - 12)
                                            End If
                                            tyx1 += 14
                                        End If
                                    End If
                                End If
                                If tym = 6 Then
                                    If fracn.Substring(tsa, 1) = "+" Or fracn.Substring(tsa, 1) = "-" Then
                                        ttt = tyx1 + 5 - 14
                                    End If
                                End If
                            Next
                            If tym = 6 Then
                                tyym2 = tyx1 + 5
                                If tyym2 > ttt And ttt > 0 Then
                                    g3.DrawLine(pen1b, tyym1, yy - 11, ttt, yy - 11)
                                Else
                                    g3.DrawLine(pen1b, tyym1, yy - 11, tyym2, yy - 11)
                                End If
                            End If
                            For tsa = 0 To fracd.Length - 1
                                If fracd.Substring(tsa, 1) >= "a" And fracd.Substring(tsa, 1) <= "z" Then
                                    g3.DrawString(fracd.Substring(tsa, 1), fonttype3, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 12 - 5 + 2)
                                Else
                                    g3.DrawString(fracd.Substring(tsa, 1), fonttype1, Brushes.Black, xx + tyxx + 5 + tyw + mmn + 15 * tsa, yy + 23 - 12)
                                End If
                            Next
                            tyy2 = fracn.ToString.Length * 14 + 5
                            g3.DrawLine(pen1b, xx + tyxx + 5, yy + 25 - 12, xx + tyxx + tyy2 + 7 + tym, yy + 25 - 12)
                            tyxx += tyy2 + 7 + 5 + tym - 5
                            stuti += fracn.ToString.Length + 1
                        End If
                    End If
                Else
                    g3.DrawString(Microsoft.VisualBasic.Left(st, 1), fonttype1, Brushes.Black, xx + tyxx, yy)
                    If Microsoft.VisualBasic.Left(st, 1).Length = LenB(Microsoft.VisualBasic.Left(st, 1)) Then
                        tyxx += 14
                        stuti += 1
                    Else
                        If Microsoft.VisualBasic.Left(st, 1) = "°" Then
                            tyxx += 12
                        Else
                            tyxx += 28
                        End If
                        stuti += 2
                    End If
                End If
            End If
            ' Applies gyou2's wrap rule and punctuation hanging to g3, starting each new line at
            ' xx again, 40 px lower.
            If stuti >= su * 2 Or tyxx > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + tyxx, yy)
                    st = st & " "
                    st = st.Remove(0, 1)
                End If
                tyst = tyxx
                stuti = 0
                yy += tysa
                tyxx = 0
            End If
            st = st.Remove(0, 1)
        Next
        g1.Dispose()
        img1.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet from Form41's current state: the font set, the copied arrays and the
    ''' four chosen question numbers. Then come titles and name boxes for both halves, followed by
    ''' questions and answers in one of two layouts chosen by moniti(1): 1 for expressions with
    ''' answer lines, 4 for three-part items split on "\". Any other value leaves only the headings.
    ''' </summary>
    Private Sub Form47_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        Dim tx As Integer
        Dim ty As Integer

        Dim num(4) As Integer
        ' RadioButton1 selects the bold set. fonttype1 is body text, fonttype2 the small exponent
        ' font, fonttype3 the italic Latin font and fonttype4 the title font.
        If Form41.RadioButton1.Checked = True Then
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
        Dim gyouwaku, gyouwakuka As Integer
        Dim temp, temp2, mg1, mg2 As String
        Dim temp1, temp3 As Integer
        ' Copies indexes 0–100 of all four arrays, so later reads beyond 100 in mondai see
        ' Nothing.
        For temp3 = 0 To 100
            mondai(temp3) = Form41.mondai(temp3)
            moniti(temp3) = Form41.moniti(temp3)
            monstkota(temp3) = Form41.monstkota(temp3)
            monkotas(temp3) = Form41.monkotas(temp3)
        Next
        ' CType throws InvalidCastException on non-numeric text, which stops the load. Each number
        ' must stay within the arrays: at most 120 for mondai, at most 100 for monkotas in layout
        ' 4, and at most 80 in layout 1, because that layout also reads monstkota(num + 20).
        num(1) = CType(Form41.TextBox3.Text, Integer)
        num(2) = CType(Form41.TextBox4.Text, Integer)
        num(3) = CType(Form41.TextBox5.Text, Integer)
        num(4) = CType(Form41.TextBox6.Text, Integer)
        ' Values 2 and 22 go through the layout for 1 unchanged.
        If moniti(1) = 2 Or moniti(1) = 22 Then moniti(1) = 1 ''小テスト1の図形移動全部がランダムのとき
        ' A new Bitmap starts fully transparent, so the sheet is filled white before anything is
        ' drawn on it.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' RadioButton40 chooses a numbered "小テスト" title at x = 190. Otherwise the free text of
        ' TextBox2 is used at x = 100.
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form41.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name box is 550×60 at the top right, with its label drawn inside it.
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' tx is the vertical offset of the answer half, and ty is the horizontal indent of the
        ' answer lines under each question.
        tx = 1040
        ty = 70
        If Form41.RadioButton40.Checked = True Then
            g.DrawString("小テスト" & Form41.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + tx)
        Else
            g.DrawString(Form41.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + tx)
        End If
        If Form41.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + tx)
            g.DrawRectangle(pen1b, 740, 30 + tx, 550, 60)
        End If

        ' Questions are laid out two per row. With the 12 px that gyou2 adds, (1) and (3) start at
        ' x = 0 and (2) and (4) at x = 650, at y = 180 and 560 (drawn at 192 and 572). Question
        ' text wraps at 30 full-width characters.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For gyou = 1 To 4
                If gyou Mod 2 = 0 Then
                    gyou2(650, 190 * gyou - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")  " & mondai(num(gyou)), 30)
                Else
                    gyou2(0, 190 * gyou + 190 - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")  " & mondai(num(gyou)), 30)
                End If
            Next
        End If

        ' The answer half repeats the questions 1040 px lower with a 35-character wrap. Each one
        ' gets up to three "=" lines, from monstkota at num, num+10 and num+20, placed 50, 100 and
        ' 150 px below it and indented 70 px.
        If moniti(1) = 1 Then
            gyou2(0, 90 + tx, mondai(0), 20)
            For gyou = 1 To 4
                If gyou Mod 2 = 0 Then
                    gyou2(650, 190 * gyou + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")  " & mondai(num(gyou)), 35)
                    ' In VB, a Nothing string compares equal to "", so both missing and empty
                    ' answers are skipped.
                    If monstkota(num(gyou)) <> "" Then
                        gyou2(ty + 650, 190 * gyou + tx - 200 + 50, "=" & monstkota(num(gyou)), 35)
                    End If
                    If monstkota(num(gyou) + 10) <> "" Then
                        gyou2(ty + 650, 190 * gyou + tx + 50 - 200 + 50, "=" & monstkota(num(gyou) + 10), 35)
                    End If
                    If monstkota(num(gyou) + 20) <> "" Then
                        gyou2(ty + 650, 190 * gyou + tx + 100 - 200 + 50, "=" & monstkota(num(gyou) + 20), 35)
                    End If
                Else
                    gyou2(0, 190 * gyou + 190 + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")  " & mondai(num(gyou)), 35)
                    If monstkota(num(gyou)) <> "" Then
                        gyou2(ty, 190 * gyou + 190 + tx - 200 + 50, "=" & monstkota(num(gyou)), 35)
                    End If
                    If monstkota(num(gyou) + 10) <> "" Then
                        gyou2(ty, 190 * gyou + 190 + tx + 50 - 200 + 50, "=" & monstkota(num(gyou) + 10), 35)
                    End If
                    If monstkota(num(gyou) + 20) <> "" Then
                        gyou2(ty, 190 * gyou + 190 + tx + 100 - 200 + 50, "=" & monstkota(num(gyou) + 20), 35)
                    End If
                End If
            Next
        End If

        ' Layout 4 reuses the same offsets, with ty = 0 so items are not indented and tx = 0 for
        ' the question half.
        ty = 0
        tx = 0
        Dim yy2 As Integer
        Dim kokokara As Integer
        ' When moniti(10) is 3, every layout-4 rule is drawn 30 px longer.
        If moniti(10) = 3 Then kokokara = 30 Else kokokara = 0
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For gyou = 1 To 4
                Dim tyw1 As String = ""
                Dim tyw2 As String = ""
                Dim tyw3 As String = ""
                Dim tsaa As String
                Dim w1 As Integer
                tsaa = mondai(num(gyou))
                ' Each item is split on its first two backslashes. Example: "a\b\c" gives tyw1 =
                ' "a", tyw2 = "b" and tyw3 = "c", and further backslashes stay in tyw3. If either
                ' separator is missing, IndexOf returns −1 and Substring(0, −1) throws
                ' ArgumentOutOfRangeException.
                w1 = tsaa.IndexOf("\")  '分子
                tyw1 = tsaa.Substring(0, w1)
                tsaa = tsaa.Substring(w1 + 1)
                w1 = tsaa.IndexOf("\")  '分母
                tyw2 = tsaa.Substring(0, w1)
                tyw3 = tsaa.Substring(w1 + 1)

                If gyou Mod 2 = 0 Then
                    ' Relative to the item's corner (x, y): the label goes at x, tyw2 at x+100 on
                    ' the lower row, tyw1 at x+140 on the upper row and tyw3 at x+140 on the lower
                    ' row, 30 px below. A rule at y+72 runs 180 px (210 px) from x+100. Each part
                    ' wraps at 15 characters.
                    gyou2(650 + ty, 190 * gyou + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ty + 100, 190 * gyou + tx - 200 + 30, tyw2, 15)

                    gyou2(650 + ty + 100 + 40, 190 * gyou + tx - 200, tyw1, 15)
                    gyou2(650 + ty + 100 + 40, 190 * gyou + tx - 200 + 30, tyw3, 15)
                    g.DrawLine(pen1b, 650 + ty + 100, 190 * gyou + tx - 200 + 72, 650 + ty + 100 + 180 + kokokara, 190 * gyou + tx - 200 + 72)
                Else
                    gyou2(0 + ty, 190 * gyou + 190 + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ty, 190 * gyou + 190 - 200 + tx + 30, tyw2, 15)

                    gyou2(100 + ty + 40, 190 * gyou + 190 - 200 + tx, tyw1, 15)
                    gyou2(100 + ty + 40, 190 * gyou + 190 - 200 + tx + 30, tyw3, 15)
                    g.DrawLine(pen1b, 100 + ty, 190 * gyou + tx + 190 - 200 + 72, 100 + ty + 180 + kokokara, 190 * gyou + tx + 190 - 200 + 72)
                End If
            Next
        End If

        ' The answer half repeats the same layout 1040 px lower and adds the answer.
        tx = 1040
        ty = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + tx, mondai(0), 20)
            For gyou = 1 To 4
                Dim tyw1 As String = ""
                Dim tyw2 As String = ""
                Dim tyw3 As String = ""
                Dim tsaa As String
                Dim w1 As Integer
                tsaa = mondai(num(gyou))
                w1 = tsaa.IndexOf("\")  '分子
                tyw1 = tsaa.Substring(0, w1)
                tsaa = tsaa.Substring(w1 + 1)
                w1 = tsaa.IndexOf("\")  '分母
                tyw2 = tsaa.Substring(0, w1)
                tyw3 = tsaa.Substring(w1 + 1)

                If gyou Mod 2 = 0 Then
                    gyou2(650 + ty, 190 * gyou + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(650 + ty + 100, 190 * gyou + tx - 200 + 30, tyw2, 15)

                    gyou2(650 + ty + 100 + 40, 190 * gyou + tx - 200, tyw1, 15)
                    gyou2(650 + ty + 100 + 40, 190 * gyou + tx - 200 + 30, tyw3, 15)
                    g.DrawLine(pen1b, 650 + ty + 100, 190 * gyou + tx - 200 + 72, 650 + ty + 100 + 180 + kokokara, 190 * gyou + tx - 200 + 72)

                    ' The answer from monkotas is placed 60 px down, and gyou2 adds 12 more, so
                    ' its text starts at the height of the rule and sits just under it.
                    gyou2(650 + ty + 100 + 40, 190 * gyou + tx - 200 + 60, monkotas(num(gyou)), 15)
                Else
                    gyou2(0 + ty, 190 * gyou + 190 + tx - 200, "(" & StrConv(gyou.ToString, VbStrConv.Wide) & ")", 35)
                    gyou2(100 + ty, 190 * gyou + 190 - 200 + tx + 30, tyw2, 15)

                    gyou2(100 + ty + 40, 190 * gyou + 190 - 200 + tx, tyw1, 15)
                    gyou2(100 + ty + 40, 190 * gyou + 190 - 200 + tx + 30, tyw3, 15)
                    g.DrawLine(pen1b, 100 + ty, 190 * gyou + tx + 190 - 200 + 72, 100 + ty + 180 + kokokara, 190 * gyou + tx + 190 - 200 + 72)

                    gyou2(100 + ty + 40, 190 * gyou + tx + 190 - 200 + 60, monkotas(num(gyou)), 15)
                End If
            Next
        End If

        ' The picture box holds img itself, so whatever was drawn through g is exactly what is
        ' printed and copied.
        PictureBox1.Image = img
    End Sub

    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim result As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If result = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True asks Windows to keep the image on the clipboard after this
                    ' application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
