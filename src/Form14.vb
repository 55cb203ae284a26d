' Builds a 1310×1940 worksheet image when the form loads, using problem data read from Form11,
' shows it in PictureBox1, and lets the user print it or copy it to the clipboard. Form14_Load
' chooses a regular or bold font set, copies the problem arrays, and draws a heading for a
' question half at the top and an answer half starting 1040 px down. It then lays out four
' problems with gyou2. gyou2 is a one-pass typesetter: it eats its string one character at a time,
' reads marker characters as superscripts, tall brackets, roots, fractions or arcs, and wraps
' lines by counting half-width units. gyou23 does the same typesetting onto a smaller 300×600
' bitmap, and kakko and gkakko stretch a brace onto either target; the fonttype fields must be set
' in Form14_Load before gyou2 or gyou23 runs.
Imports System.Drawing.Printing

Public Class Form14
    Dim memoryImage As Bitmap

    Public canvas As New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' The sheet itself: Form14_Load paints everything through g and then assigns img to
    ''' PictureBox1, which printing and clipboard copy both read. Rows above y = 1040 hold the
    ''' questions and the rest hold the answers.
    ''' </summary>
    Dim img As New Bitmap(1310, 1940)
    Dim g As Graphics = Graphics.FromImage(img)

    Dim img2 As New Bitmap(600, 600)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' The smaller 300×600 target that gyou23 and kakko draw on through Me.g3. Those methods
    ''' declare locals with the same names, so the Me. prefix is what selects these fields rather
    ''' than the scratch bitmap.
    ''' </summary>
    Dim img3 As New Bitmap(300, 600)
    Dim g3 As Graphics = Graphics.FromImage(img3)

    Dim pic As New Bitmap(600, 600)
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' Fixed fonts. The layout routines mostly reach them through fonttype1–4, which Form14_Load
    ''' points at either the regular or the bold members of this list.
    ''' </summary>
    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)
    Dim fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New System.Drawing.Font("ＭＳ 明朝", 20)
    Dim fntb As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New System.Drawing.Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New System.Drawing.Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Dim fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New System.Drawing.Font("Times New Roman", 26)
    Dim fntcc As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic Or FontStyle.Bold)
    Dim fntg As New System.Drawing.Font("ＭＳ 明朝", 16)
    Dim fntgi As New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New System.Drawing.Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New System.Drawing.Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New System.Drawing.Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New System.Drawing.Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)

    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New System.Random()

    ''' <summary>
    ''' Filled from Form11 in Form14_Load for indices 0 to 100 only, so mondai entries above 100
    ''' stay Nothing. moniti(1) selects the layout, mondai holds instructions and problems,
    ''' monstkota holds the "=" answer steps and monkotas the answers for the split layout.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Set in Form14_Load. In gyou2 and gyou23, fonttype1 is ordinary text, fonttype2 the small
    ''' digits used as exponents, fonttype3 the italic font for lowercase Latin letters, and
    ''' fonttype4 the page titles.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Counts bytes in Shift_JIS, so a half-width character gives 1 and a full-width one gives 2.
    ''' gyou2 compares this with the character count to tell the two widths apart; "a" gives 1 = 1,
    ''' "あ" gives 2 ≠ 1.
    ''' </summary>
    Public Shared Function LenB(stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when it is shorter than that. For
    ''' example, sRight("abc", 2) is "bc" and sRight("abc", 5) is "abc". A negative length makes
    ''' Substring throw.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sRight = stTarget.Substring(stTarget.Length - iLength)
        Else
            sRight = stTarget
        End If
    End Function
    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when it is shorter: sLeft("abc",
    ''' 2) is "ab" and sLeft("abc", 9) is "abc". A negative length makes Substring throw.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String
        If iLength <= stTarget.Length Then
            sLeft = stTarget.Substring(0, iLength)
        Else
            sLeft = stTarget
        End If
    End Function

    ''' <summary>
    ''' Prints the sheet shown in PictureBox1. Both dialogs share one PrintDocument, so the printer
    ''' chosen in the first and the paper and margins chosen in the second reach pd_PrintPage
    ''' together.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument

        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim pdia As New PrintDialog
        pdia.Document = pd

        Dim pageset As New PageSetupDialog
        pageset.Document = pd

        ' Margins are in hundredths of an inch, so 150 means 1.5 inches on each side. Setting them
        ' before the page setup dialog opens makes them the values the user starts from.
        pageset.PageSettings.Margins.Top = 150
        pageset.PageSettings.Margins.Bottom = 150
        pageset.PageSettings.Margins.Right = 150
        pageset.PageSettings.Margins.Left = 150

        ' Nothing prints unless both dialogs return OK, and the print dialog always comes first.
        If pdia.ShowDialog() = DialogResult.OK Then
            If pageset.ShowDialog = DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Attached to the PrintPage event in Button1_Click. It draws the current PictureBox1 image
    ''' into the page's margin box.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        Dim rec As System.Drawing.Rectangle


        rec = e.MarginBounds

        ' The sheet is scaled to fit the margin box, keeping its 1310:1940 shape. Example: on A4
        ' the box is 527 × 869 hundredths of an inch, so the sheet fills its width and leaves
        ' room below. Only one page is ever produced.
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(rec.Width / pimg.Width, rec.Height / pimg.Height)
        rec = New Rectangle(rec.X, rec.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' Draws whatever image PictureBox1 holds at print time, which is the sheet Form14_Load
        ' assigned.
        e.Graphics.DrawImage(PictureBox1.Image, rec)

        e.HasMorePages = False

    End Sub


    ''' <summary>
    ''' Draws a "{" into a 30×60 white scratch bitmap, then stretches it to 30 px wide and bai px
    ''' tall onto the 300×600 field bitmap. The image is placed 10 px left of and 13 px above (xx,
    ''' yy). Its white background covers whatever lay under that rectangle.
    ''' </summary>
    Public Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Me.g3 is the field target; the local g3 only draws into the scratch bitmap. For example,
        ' bai = 120 doubles the 60 px glyph height.
        Me.g3.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Same stretched brace as kakko, but drawn onto the main sheet through g instead of the
    ''' 300×600 bitmap.
    ''' </summary>
    Public Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img3 As New Bitmap(30, 60)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        g3.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g3.DrawString("{", fntc, Brushes.Black, 0, 0)
        Me.g.DrawImage(img3, xx - 10, yy - 13, 30, bai)
        g3.Dispose()
        img3.Dispose()

    End Sub

    ''' <summary>
    ''' Typesets st onto the sheet from (xx, yy), wrapping every su full-width characters. The loop
    ''' runs once per character of the original string and each pass removes one leading character.
    ''' Marker characters are consumed as whole tokens, so st is padded with spaces to keep it long
    ''' enough. x is the pen offset in px, bb the line length in half-width units, and cc the 40 px
    ''' line step.
    ''' </summary>
    Public Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x As Integer

        Dim bb As Integer
        Dim cc As Integer
        Dim aa As Integer = 40

        Dim ls As Integer
        Dim le As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim y1 As Integer
        Dim s As Integer
        Dim t As Integer
        Dim u As Integer

        Dim st1 As String
        Dim stue As String
        Dim stshita As String

        Dim stsi As String
        Dim stsisi As String

        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)
        Dim sei As Boolean

        ' sei lowers the ordinary characters of a fraction denominator by 4 px. The Þ and Ý
        ' markers set and clear it, and a root inside a denominator also sets it; it then stays
        ' set for the rest of the call.
        sei = False

        cc = aa
        ' Moves the first baseline down 12 px; wrapped lines then step down by cc (40 px) each.
        yy = 12 + yy

        x = 0
        bb = 0

        Dim i As Integer
        ' The count is fixed at the starting length. Token branches that swallow several
        ' characters append spaces, so the later passes still find a character to remove; those
        ' spaces are drawn as 14 px blanks.
        i = st.Length
        For gg = 1 To i

            ' Þ and Ý are switches only: they draw nothing and advance nothing, but they still use
            ' up one pass.
            If Strings.Left(st, 1) = "Þ" Then
                sei = True
            Else
                If Strings.Left(st, 1) = "Ý" Then
                    sei = False
                Else

                    ' A lowercase Latin letter is drawn in the italic letter font, 4 px above the
                    ' text line. It advances 22 px for the wide m and w and 15 px for any other
                    ' letter, and counts as one half-width unit.
                    If Strings.Left(st, 1) >= "a" And Strings.Left(st, gg) < "{" Then


                        Me.g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)

                        If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 22
                        Else
                            x = x + 15
                        End If

                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "$" Then

                        ' Handles $text$. The opening $ is dropped and three spaces are appended;
                        ' le then finds the closing $ and st1 takes the text between. For
                        ' "$ab$cd", st1 = "ab" and st becomes "$cd   " plus four spaces. The
                        ' closing $ is removed at the end of the pass.
                        st = st.Remove(0, 1) + "   "
                        le = st.IndexOf("$")

                        st1 = Strings.Left(st, le)
                        stue = ""

                        For o = 1 To st1.Length + 2
                            stue = stue + " "
                        Next

                        ' Puts the closing marker at the front so the shared Remove(0, 1) at the
                        ' bottom of the loop drops it. st1.Length + 2 spaces make up for the
                        ' characters taken in this one pass.
                        st = st.Remove(0, le) + stue

                        Me.g.DrawString(st1, fnti, Brushes.Black, xx + x + 3, yy)

                        ' The italic run advances a fixed 32 px per character whatever the glyphs
                        ' are, so "ab" moves the pen 64 px and adds 2 units.
                        x = x + st1.Length * 32
                        bb = bb + st1.Length

                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        ' Ò and Ó draw a small 2 or 3 raised 12 px as an exponent, with a 12 px
                        ' advance. The same characters are tested again further down this chain.
                        Me.g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                        x = x + 12
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        Me.g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                        x = x + 12
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "~" Then
                        ' ~ and ¡ draw a small 3 or 4 at the text line instead of raised, like ^
                        ' does for 2.
                        Me.g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "¡" Then
                        Me.g.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "Í" Then

                        ' Í draws "(" on the 50×100 scratch bitmap, then doubles its height to 200
                        ' px on the sheet, starting 12 px above the line. The result is a bracket
                        ' tall enough for a stacked fraction, and the white box it carries covers
                        ' what is behind it.
                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                        Me.g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                        x = x + 11
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "Ì" Then


                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                        Me.g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                        ' 14 − 5 + 3 gives a 12 px advance for the closing bracket, against 11 px
                        ' for the opening one.
                        x = x + 14 - 5 + 3
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "Ú" Then


                        ' Ú and Ù do the same as the brackets above with braces.
                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                        Me.g.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)

                        x = x + 11
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "Ù" Then


                        g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                        g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                        Me.g.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)

                        x = x + 14 - 5 + 3
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "&" Then

                        ' Handles &radicand&, using the same cutting and padding as the $ token. A
                        ' √ is drawn and then each radicand character in turn, followed by a bar
                        ' over them.
                        st = st.Remove(0, 1) + "   "
                        le = st.IndexOf("&")

                        st1 = Strings.Left(st, le)
                        stue = ""

                        For o = 1 To st1.Length + 2
                            stue = stue + " "
                        Next

                        st = st.Remove(0, le) + stue

                        ' The √ uses fnt directly, so it stays regular weight even when the bold
                        ' set is chosen.
                        Me.g.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                        x = x + 19
                        bb = bb + 1

                        stshita = st1


                        ' Walks the radicand one character at a time. Letters take 18 px, ^ draws
                        ' a small 2 with a 10 px advance, characters from "'" through "9" take 15
                        ' px, and anything else takes 23 px.
                        For o = 1 To st1.Length
                            If Strings.Left(stshita, 1) >= "a" And Strings.Left(stshita, gg) < "{" Then

                                Me.g.DrawString(Strings.Left(stshita, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 3)
                                If Strings.Left(stshita, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                                    x = x + 18
                                Else
                                    x = x + 18
                                End If


                                bb = bb + 1
                            ElseIf Strings.Left(stshita, 1) = "^" Then
                                Me.g.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                                x = x + 10
                                bb = bb + 1
                            ElseIf Strings.Left(stshita, 1) >= "'" And Strings.Left(stshita, 1) < ":" Then
                                Me.g.DrawString(Strings.Left(stshita, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                                x = x + 15
                                bb = bb + 1
                            Else


                                Me.g.DrawString(Strings.Left(stshita, 1), fonttype1, Brushes.Black, xx + x, yy - 6 + 7)
                                x = x + 23
                                bb = bb + 1
                            End If
                            stshita = stshita.Remove(0, 1)
                        Next

                        ' The overline ends 5 px past the last radicand character and starts len ×
                        ' 16 − 10 px before the pen. For &3& with the pen at x0: the √ brings it
                        ' to x0 + 19, the digit to x0 + 34, and the line runs from x0 + 28 to x0 +
                        ' 39 (plus xx) at yy + 1.
                        Me.g.DrawLine(pen1b, xx + x - st1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)

                    ElseIf Strings.Left(st, 1) = "@" Then
                        ' Handles @text@ in the same way as $, but draws the run in the body font
                        ' and advances 16 px per character.
                        st = st.Remove(0, 1) + "   "
                        le = st.IndexOf("@")

                        st1 = Strings.Left(st, le)
                        stue = ""

                        For o = 1 To st1.Length + 2
                            stue = stue + " "
                        Next

                        st = st.Remove(0, le) + stue

                        Me.g.DrawString(st1, fonttype1, Brushes.Black, xx + x + 3, yy)
                        x = x + st1.Length * 16
                        bb = bb + st1.Length
                    ElseIf Strings.Left(st, 1) = "¢" Then
                        ' Handles ¢text¢. It draws the run and adds a shallow arc across its top.
                        ' An ellipse arc from 185° sweeping 170° lies in the upper half, because y
                        ' grows downward.
                        st = st.Remove(0, 1) + "   "
                        le = st.IndexOf("¢")

                        st1 = Strings.Left(st, le)
                        stue = ""

                        For o = 1 To st1.Length + 2
                            stue = stue + " "
                        Next

                        st = st.Remove(0, le) + stue

                        Me.g.DrawString(st1, fonttype1, Brushes.Black, xx + x + 3, yy)
                        ' The arc is 24 px wide for a two-character run and 36 px for any other
                        ' length. The pen then moves 16 px per character.
                        If st1.Length = 2 Then
                            Me.g.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                        Else
                            Me.g.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)

                        End If


                        x = x + st1.Length * 16
                        bb = bb + st1.Length
                    ElseIf Strings.Left(st, 1) = "Æ" Then
                        ' Æ makes a ± by drawing "+" 2 px up and "-" 8 px down at the same x, with
                        ' a 17 px advance.
                        Me.g.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                        Me.g.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                        x = x + 17
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "^" Then
                        Me.g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                        x = x + 12
                        bb = bb + 1
                    ElseIf Strings.Left(st, 1) = "Ò" Then
                        Me.g.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                        x = x + 12
                        bb = bb + 1


                    ElseIf Strings.Left(st, 1) = "Ó" Then
                        Me.g.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                        x = x + 12
                        bb = bb + 1

                    ElseIf Strings.Left(st, 1) = "#" Then
                        ' Handles #numerator/denominator#. For "#1/12#x" the code drops the "#",
                        ' cuts at "/" to give stsi = "1", removes "1/", cuts at the next "#" to
                        ' give stsisi = "12", and leaves "#x…". The closing # goes at the bottom
                        ' of the loop.
                        st = st.Remove(0, 1) + "  "
                        le = st.IndexOf("/")
                        stsi = Strings.Left(st, le)
                        ' Both pads, ending in a full-width space, keep st long enough for the
                        ' passes the fraction saves.
                        st = st.Remove(0, le + 1) + "                   　  "
                        le = st.IndexOf("#")
                        stsisi = Strings.Left(st, le)
                        st = st.Remove(0, le) + "                    　 "

                        x = x + 2

                        ' A numerator of "0" is drawn as a plain 0, and a denominator of "1"
                        ' prints the numerator inline. Only other cases build a stacked fraction.
                        If stsi = "0" Then
                            Me.g.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                            x = x + 15
                            bb = bb + 1
                        ElseIf stsisi = "1" Then

                            Me.g.DrawString(stsi, fonttype1, Brushes.Black, xx + x, yy)
                            x = x + stsi.Length * 15
                            bb = bb + stsi.ToString.Length
                        Else
                            ' Numerator shorter than denominator: the numerator is shifted right
                            ' by ls, half of a 14 px slot per extra character. For "#1/12#", ls =
                            ' (2 − 1) × 7 = 7.
                            If stsi.ToString.Length < stsisi.ToString.Length Then

                                ls = (stsisi.ToString.Length - stsi.ToString.Length) * 7
                                aa = xx + x + 5
                                y1 = 0
                                x1 = 0
                                x3 = 0
                                u = 0
                                x2 = 0


                                Dim jj As Integer

                                For jj = 0 To stsi.Length - 1
                                    If stsi.Substring(jj, 1) = "√" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, aa + ls, yy - 12)

                                        ' A √ in the numerator starts an overline. x1 and s mark
                                        ' where the radicand begins, y1 = 6 widens the fraction
                                        ' bar, and u = 2 nudges the denominator.
                                        x1 = aa + 15 + 5
                                        aa = aa + 15 + 2
                                        y1 = 6
                                        u = 2
                                        s = aa
                                        t = stsi.Length - stsi.IndexOf("√")


                                    ElseIf stsi.Substring(jj, 1) = "Æ" Then
                                        Me.g.DrawString("+", fonttype1, Brushes.Black, aa + ls, yy - 14)
                                        Me.g.DrawString("-", fonttype1, Brushes.Black, aa + ls, yy - 4)
                                        aa = aa + 14
                                    ElseIf stsi.Substring(jj, 1) = "^" Then
                                        Me.g.DrawString("2", fonttype2, Brushes.Black, aa + ls + 4, yy - 12)
                                        aa = aa + 10

                                    ElseIf stsi.Substring(jj, 1) >= "a" And stsi.Substring(jj, 1) <= "z" Then
                                        Me.g.DrawString(stsi.Substring(jj, 1), fonttype3, Brushes.Black, aa + ls, yy - 12 - 5 + 2)
                                        aa = aa + 14
                                    Else

                                        Me.g.DrawString(stsi.Substring(jj, 1), fonttype1, Brushes.Black, aa + ls, yy - 12)

                                        aa = aa + 14
                                    End If

                                    ' After a √, each + or - updates x2 to the start of that sign
                                    ' plus 5, so x2 ends up at the last one.
                                    If y1 = 6 Then
                                        If stsi.Substring(jj, 1) = "+" Or stsi.Substring(jj, 1) = "-" Then
                                            x2 = aa + 5 - 14

                                        End If
                                    End If
                                Next
                                ' This overline runs t characters at 15 px from just after the √.
                                ' It is drawn whenever the numerator holds a √.
                                If stsi.IndexOf("√") >= 0 Then
                                    Me.g.DrawLine(pen1b, s + ls, yy - 11, s + ls + 15 * t - 7, yy - 11)
                                End If

                                ' Denominator characters sit 23 px below the numerator on a fixed
                                ' 15 px grid from xx + x + 5. Letters use the italic font and ^
                                ' draws a small 2.
                                For jj = 0 To stsisi.Length - 1
                                    If stsisi.Substring(jj, 1) >= "a" And stsisi.Substring(jj, 1) <= "z" Then


                                        Me.g.DrawString(stsisi.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 - 5 + 2)
                                    ElseIf stsisi.Substring(jj, 1) = "^" Then
                                        Me.g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 + 2)
                                    ElseIf stsisi.Substring(jj, 1) = "ß" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                                        sei = True
                                        Me.g.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 10, 25 + yy - 9)
                                    ElseIf stsisi.Substring(jj, 1) = "á" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                                        sei = True
                                        Me.g.DrawLine(pen1b, xx + x + 15 + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + 15 * (jj + 1) + 25, 25 + yy - 9)

                                    Else
                                        ' yy − 12 + 23 is the normal denominator line; with sei
                                        ' set it sits 4 px lower, at yy − 8 + 23.
                                        If sei = False Then
                                            Me.g.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12)
                                        Else
                                            Me.g.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 8)
                                        End If

                                    End If
                                Next

                                ' The bar length follows the denominator at 13 px per character
                                ' plus 5. For "#1/12#": ls = 31, the bar runs from xx + x + 5 to
                                ' xx + x + 44 at yy + 13, and the pen moves on 43 px.
                                ls = stsisi.ToString.Length * 13 + 5
                                Me.g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ls + 13, 25 + yy - 12)

                                x = x + ls + 7 + 5

                                bb = bb + stsisi.ToString.Length + 1
                            Else
                                ' Numerator as long as or longer than the denominator: here ls
                                ' shifts the denominator instead, and the numerator starts flush
                                ' at xx + x + 5.
                                ls = (stsi.ToString.Length - stsisi.ToString.Length) * 7
                                aa = xx + x + 5
                                y1 = 0
                                x1 = 0
                                x3 = 0
                                u = 0
                                x2 = 0


                                Dim jj As Integer

                                For jj = 0 To stsi.Length - 1
                                    If stsi.Substring(jj, 1) = "√" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, aa, yy - 12)

                                        x1 = aa + 15 + 5
                                        aa = aa + 15 + 2
                                        y1 = 6
                                        u = 2
                                    ElseIf stsi.Substring(jj, 1) = "Æ" Then
                                        Me.g.DrawString("+", fonttype1, Brushes.Black, aa, yy - 14)
                                        Me.g.DrawString("-", fonttype1, Brushes.Black, aa, yy - 4)
                                        aa = aa + 14
                                    ElseIf stsi.Substring(jj, 1) = "^" Then
                                        Me.g.DrawString("2", fonttype2, Brushes.Black, aa + 4, yy - 12)
                                        aa = aa + 10
                                    ElseIf stsi.Substring(jj, 1) >= "a" And stsi.Substring(jj, 1) <= "z" Then
                                        Me.g.DrawString(stsi.Substring(jj, 1), fonttype3, Brushes.Black, aa, yy - 12 - 5)
                                        aa = aa + 14
                                    Else
                                        Me.g.DrawString(stsi.Substring(jj, 1), fonttype1, Brushes.Black, aa, yy - 12)
                                        aa = aa + 14
                                    End If

                                    If y1 = 6 Then
                                        If stsi.Substring(jj, 1) = "+" Or stsi.Substring(jj, 1) = "-" Then
                                            x2 = aa + 5 - 14

                                        End If
                                    End If
                                Next
                                ' The root bar stops at the last + or - after the √, if there is
                                ' one. Otherwise it runs to the end of the numerator. For "√3+1"
                                ' from a0: x1 = a0 + 20, the "+" sets x2 = a0 + 36, and x3 = a0 +
                                ' 64, so the bar covers only the 3.
                                If y1 = 6 Then
                                    x3 = aa + 5
                                    If x3 > x2 And x2 > 0 Then
                                        Me.g.DrawLine(pen1b, x1, yy - 11, x2, yy - 11)
                                    Else
                                        Me.g.DrawLine(pen1b, x1, yy - 11, x3, yy - 11)
                                    End If
                                End If
                                ' The denominator is centred by ls and moved 2 px more by u when
                                ' the numerator holds a root.
                                For jj = 0 To stsisi.Length - 1
                                    If stsisi.Substring(jj, 1) >= "a" And stsisi.Substring(jj, 1) <= "z" Then
                                        Me.g.DrawString(stsisi.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 12 - 5 + 2)
                                    ElseIf stsisi.Substring(jj, 1) = "^" Then
                                        Me.g.DrawString("2", fonttype2, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 12 + 2)

                                    ElseIf stsisi.Substring(jj, 1) = "ß" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 8)
                                        sei = True
                                        Me.g.DrawLine(pen1b, xx + x + 15 + ls + u + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + ls + u + 15 * (jj + 1) + 10, 25 + yy - 9)
                                    ElseIf stsisi.Substring(jj, 1) = "á" Then
                                        Me.g.DrawString("√", fonttype1, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 8)
                                        sei = True
                                        Me.g.DrawLine(pen1b, xx + x + 15 + ls + u + 15 * (jj + 1), 25 + yy - 9, xx + x + 15 + ls + u + 15 * (jj + 1) + 25, 25 + yy - 9)
                                    Else
                                        If sei = False Then
                                            Me.g.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 12)
                                        Else
                                            Me.g.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 8)
                                        End If
                                    End If
                                Next

                                ls = stsi.ToString.Length * 14 + 5
                                ' Bar length follows the numerator at 14 px per character plus 5,
                                ' plus 6 more if there is a root. For "#√3+1/2#": ls = 61, the bar
                                ' ends at xx + x + 74, and the pen moves 74 px.
                                Me.g.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ls + 7 + y1, 25 + yy - 12)

                                x = x + ls + 7 + 5 + y1 - 5
                                bb = bb + stsi.ToString.Length + 1
                            End If
                        End If

                    Else
                        ' Any other character is drawn in the body font. Its width class is
                        ' decided by its Shift_JIS byte count.
                        Me.g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                        ' Half-width characters take 14 px and one unit; full-width ones take 28
                        ' px and two units.
                        If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                            x = x + 14
                            bb = bb + 1                            '半角
                        Else
                            ' The degree sign is two bytes in Shift_JIS, so it counts as two
                            ' units, but it advances only 12 px to sit close to its number.
                            If Strings.Left(st, 1) = "°" Then
                                x = x + 12
                            Else

                                x = x + 28
                            End If

                            bb = bb + 2             ' 全角
                        End If
                    End If

                End If
            End If
            ' A line wraps once it holds su full-width units or passes 27 px per unit. With su =
            ' 20, twenty full-width characters give bb = 40 and x = 560, so the break comes after
            ' the twentieth.
            If bb >= su * 2 Or x > 27 * su Then

                ' Mid(st, 2, 1) is the next character, because the current one stays at the front
                ' until the Remove at the bottom. A following full stop or comma is drawn at the
                ' end of this line so it never begins the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    Me.g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    ' Adding a space and then removing the current character moves the punctuation
                    ' to the front, where the bottom Remove drops it. The length stays covered for
                    ' the remaining passes.
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x2 = x
                bb = 0
                yy = yy + cc
                x = 0

            End If
            ' Every pass ends by removing exactly one leading character, whatever the branch
            ' consumed.
            st = st.Remove(0, 1)
        Next
        ' Only the scratch bitmap for brackets is disposed; the sheet and its Graphics stay alive.
        g3.Dispose()
        img3.Dispose()
    End Sub
    ''' <summary>
    ''' The same typesetter as gyou2, drawing onto the 300×600 field bitmap through Me.g3. It has no
    ''' Þ/Ý switches and no sei, its radicand uses fixed regular fonts, and its denominators have no
    ''' root markers.
    ''' </summary>
    Public Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim x As Integer

        Dim bb As Integer
        Dim cc As Integer
        Dim aa As Integer = 40

        Dim ls As Integer
        Dim le As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x3 As Integer
        Dim y1 As Integer
        Dim u As Integer

        Dim st1 As String
        Dim stue As String
        Dim stshita As String

        Dim stsi As String
        Dim stsisi As String

        Dim img3 As New Bitmap(50, 100)
        Dim g3 As Graphics = Graphics.FromImage(img3)

        cc = aa
        yy = 12 + yy


        x = 0
        bb = 0

        Dim i As Integer
        i = st.Length
        For gg = 1 To i
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then


                ' Letters are tested against the range a to z directly. Every drawing call here
                ' goes through Me.g3, not the local scratch g3.
                Me.g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + x, yy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    x = x + 22
                Else
                    x = x + 15
                End If

                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) + "   "
                le = st.IndexOf("$")

                st1 = Strings.Left(st, le)
                stue = ""

                For o = 1 To st1.Length + 2
                    stue = stue + " "
                Next

                st = st.Remove(0, le) + stue

                Me.g3.DrawString(st1, fnti, Brushes.Black, xx + x + 3, yy)

                x = x + st1.Length * 32
                bb = bb + st1.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then
                Me.g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "Ó" Then
                Me.g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                Me.g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "¡" Then
                Me.g3.DrawString("4", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "Í" Then

                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                Me.g3.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "Ì" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                Me.g3.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "Ú" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                Me.g3.DrawImage(img3, xx + x + 5, yy - 12, 50, 200)
                x = x + 11
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "Ù" Then


                g3.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g3.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                Me.g3.DrawImage(img3, xx + x + 3, yy - 12, 50, 200)
                x = x + 14 - 5 + 3
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "&" Then

                st = st.Remove(0, 1) + "   "
                le = st.IndexOf("&")

                st1 = Strings.Left(st, le)
                stue = ""

                For o = 1 To st1.Length + 2
                    stue = stue + " "
                Next

                st = st.Remove(0, le) + stue

                Me.g3.DrawString("√", fnt, Brushes.Black, xx + x + 3, yy)
                x = x + 19
                bb = bb + 1

                stshita = st1


                For o = 1 To st1.Length
                    If Strings.Left(stshita, 1) >= "a" And Strings.Left(stshita, gg) < "{" Then

                        ' The radicand uses fntcc and fnt, not fonttype3 and fonttype1, so the
                        ' bold setting does not reach it here.
                        Me.g3.DrawString(Strings.Left(stshita, 1), fntcc, Brushes.Black, xx + x, yy - 6 + 3)
                        If Strings.Left(stshita, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            x = x + 18
                        Else

                            x = x + 18
                        End If


                        bb = bb + 1
                    ElseIf Strings.Left(stshita, 1) = "^" Then
                        Me.g3.DrawString("2", fntt, Brushes.Black, xx + x, yy)
                        x = x + 10
                        bb = bb + 1
                    ElseIf Strings.Left(stshita, 1) >= "'" And Strings.Left(stshita, 1) < ":" Then
                        Me.g3.DrawString(Strings.Left(stshita, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 15
                        bb = bb + 1
                    Else
                        Me.g3.DrawString(Strings.Left(stshita, 1), fnt, Brushes.Black, xx + x, yy - 6 + 7)
                        x = x + 23
                        bb = bb + 1
                    End If
                    stshita = stshita.Remove(0, 1)
                Next

                Me.g3.DrawLine(pen1b, xx + x - st1.Length * 16 + 10, yy + 1, xx + x + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                le = st.IndexOf("@")

                st1 = Strings.Left(st, le)
                stue = ""

                For o = 1 To st1.Length + 2
                    stue = stue + " "
                Next

                st = st.Remove(0, le) + stue

                Me.g3.DrawString(st1, fonttype1, Brushes.Black, xx + x + 3, yy)
                x = x + st1.Length * 16
                bb = bb + st1.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                le = st.IndexOf("¢")

                st1 = Strings.Left(st, le)
                stue = ""

                For o = 1 To st1.Length + 2
                    stue = stue + " "
                Next

                st = st.Remove(0, le) + stue

                Me.g3.DrawString(st1, fonttype1, Brushes.Black, xx + x + 3, yy)
                If st1.Length = 2 Then
                    Me.g3.DrawArc(pen1b, xx + x + 8, yy - 2, 24, 10, 185, 170)
                Else
                    Me.g3.DrawArc(pen1b, xx + x + 8, yy - 2, 36, 10, 185, 170)

                End If


                x = x + st1.Length * 16
                bb = bb + st1.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                Me.g3.DrawString("+", fonttype1, Brushes.Black, xx + x + 3, yy - 2)
                Me.g3.DrawString("-", fonttype1, Brushes.Black, xx + x + 3, yy + 8)
                x = x + 17
                bb = bb + 1

            ElseIf Strings.Left(st, 1) = "^" Then
                Me.g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy)
                x = x + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                Me.g3.DrawString("2", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                bb = bb + 1


            ElseIf Strings.Left(st, 1) = "Ó" Then
                Me.g3.DrawString("3", fonttype2, Brushes.Black, xx + x + 3, yy - 12)
                x = x + 12
                bb = bb + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                le = st.IndexOf("/")
                stsi = Strings.Left(st, le)
                st = st.Remove(0, le + 1) + "                   　  "
                le = st.IndexOf("#")
                stsisi = Strings.Left(st, le)
                st = st.Remove(0, le) + "                    　 "

                x = x + 2

                If stsi = "0" Then
                    Me.g3.DrawString("0", fonttype1, Brushes.Black, xx + x, yy)
                    x = x + 15
                    bb = bb + 1
                ElseIf stsisi = "1" Then

                    Me.g3.DrawString(stsi, fonttype1, Brushes.Black, xx + x, yy)
                    x = x + stsi.Length * 15
                    bb = bb + stsi.ToString.Length
                Else
                    If stsi.ToString.Length < stsisi.ToString.Length Then
                        ls = (stsisi.ToString.Length - stsi.ToString.Length) * 7
                        aa = xx + x + 5
                        y1 = 0
                        x1 = 0
                        x3 = 0
                        u = 0
                        x2 = 0


                        Dim jj As Integer

                        For jj = 0 To stsi.Length - 1
                            If stsi.Substring(jj, 1) = "√" Then
                                Me.g3.DrawString("√", fonttype1, Brushes.Black, aa + ls, yy - 12)
                                x1 = aa + 15 + 5
                                aa = aa + 15 + 2
                                y1 = 6
                                u = 2
                            ElseIf stsi.Substring(jj, 1) = "Æ" Then
                                Me.g3.DrawString("+", fonttype1, Brushes.Black, aa + ls, yy - 14)
                                Me.g3.DrawString("-", fonttype1, Brushes.Black, aa + ls, yy - 4)
                                aa = aa + 14
                            ElseIf stsi.Substring(jj, 1) = "^" Then
                                Me.g3.DrawString("2", fonttype2, Brushes.Black, aa + ls + 4, yy - 12)
                                aa = aa + 10
                            ElseIf stsi.Substring(jj, 1) >= "a" And stsi.Substring(jj, 1) <= "z" Then
                                Me.g3.DrawString(stsi.Substring(jj, 1), fonttype3, Brushes.Black, aa + ls, yy - 12 - 5 + 2)
                                aa = aa + 14
                            Else

                                Me.g3.DrawString(stsi.Substring(jj, 1), fonttype1, Brushes.Black, aa + ls, yy - 12)

                                aa = aa + 14
                            End If

                            If y1 = 6 Then
                                If stsi.Substring(jj, 1) = "+" Or stsi.Substring(jj, 1) = "-" Then
                                    x2 = aa + 5 - 14

                                End If
                            End If
                        Next
                        If stsi.IndexOf("√") >= 0 Then
                            ' x1 − 3 is the position just after the √, the same start gyou2 keeps
                            ' in s. The bar spans 15 px per character from the √ to the end of the
                            ' numerator, shifted by ls.
                            Me.g3.DrawLine(pen1b, x1 - 3 + ls, yy - 11, x1 - 3 + ls + 15 * (stsi.Length - stsi.IndexOf("√")) - 7, yy - 11)
                        End If

                        ' The denominator uses only two styles here, italic letters and body text,
                        ' at the unlowered line.
                        For jj = 0 To stsisi.Length - 1
                            If stsisi.Substring(jj, 1) >= "a" And stsisi.Substring(jj, 1) <= "z" Then


                                Me.g3.DrawString(stsisi.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12 - 5 + 2)
                            Else


                                Me.g3.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + 15 * jj, 23 + yy - 12)

                            End If
                        Next

                        ls = stsisi.ToString.Length * 13 + 5

                        Me.g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ls + 13, 25 + yy - 12)

                        x = x + ls + 7 + 5

                        bb = bb + stsisi.ToString.Length + 1
                    Else
                        ls = (stsi.ToString.Length - stsisi.ToString.Length) * 7
                        aa = xx + x + 5
                        y1 = 0
                        x1 = 0
                        x3 = 0
                        u = 0
                        x2 = 0


                        Dim jj As Integer

                        For jj = 0 To stsi.Length - 1
                            If stsi.Substring(jj, 1) = "√" Then
                                Me.g3.DrawString("√", fonttype1, Brushes.Black, aa, yy - 12)
                                x1 = aa + 15 + 5
                                aa = aa + 15 + 2
                                y1 = 6
                                u = 2
                            ElseIf stsi.Substring(jj, 1) = "Æ" Then
                                Me.g3.DrawString("+", fonttype1, Brushes.Black, aa, yy - 14)
                                Me.g3.DrawString("-", fonttype1, Brushes.Black, aa, yy - 4)
                                aa = aa + 14
                            ElseIf stsi.Substring(jj, 1) = "^" Then
                                Me.g3.DrawString("2", fonttype2, Brushes.Black, aa + 4, yy - 12)
                                aa = aa + 10
                            ElseIf stsi.Substring(jj, 1) >= "a" And stsi.Substring(jj, 1) <= "z" Then
                                Me.g3.DrawString(stsi.Substring(jj, 1), fonttype3, Brushes.Black, aa, yy - 12 - 5 + 2)
                                aa = aa + 14
                            Else
                                Me.g3.DrawString(stsi.Substring(jj, 1), fonttype1, Brushes.Black, aa, yy - 12)
                                aa = aa + 14
                            End If

                            If y1 = 6 Then
                                If stsi.Substring(jj, 1) = "+" Or stsi.Substring(jj, 1) = "-" Then
                                    x2 = aa + 5 - 14

                                End If
                            End If
                        Next
                        If y1 = 6 Then
                            x3 = aa + 5
                            If x3 > x2 And x2 > 0 Then
                                Me.g3.DrawLine(pen1b, x1, yy - 11, x2, yy - 11)
                            Else
                                Me.g3.DrawLine(pen1b, x1, yy - 11, x3, yy - 11)
                            End If
                        End If
                        For jj = 0 To stsisi.Length - 1
                            If stsisi.Substring(jj, 1) >= "a" And stsisi.Substring(jj, 1) <= "z" Then
                                Me.g3.DrawString(stsisi.Substring(jj, 1), fonttype3, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 12 - 5 + 2)
                            Else
                                Me.g3.DrawString(stsisi.Substring(jj, 1), fonttype1, Brushes.Black, xx + x + 5 + ls + u + 15 * jj, 23 + yy - 12)
                            End If
                        Next

                        ls = stsi.ToString.Length * 14 + 5
                        Me.g3.DrawLine(pen1b, xx + x + 5, 25 + yy - 12, xx + x + ls + 7 + y1, 25 + yy - 12)

                        x = x + ls + 7 + 5 + y1 - 5
                        bb = bb + stsi.ToString.Length + 1
                    End If
                End If


            Else
                Me.g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + x, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    x = x + 14
                    bb = bb + 1                            '半角
                Else
                    If Strings.Left(st, 1) = "°" Then
                        x = x + 12
                    Else

                        x = x + 28
                    End If

                    bb = bb + 2             ' 全角
                End If
            End If
            ' Same wrap rule and punctuation carry as in gyou2, applied to the smaller bitmap.
            If bb >= su * 2 Or x > 27 * su Then

                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    Me.g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + x, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                x2 = x
                bb = 0
                yy = yy + cc
                x = 0

            End If
            st = st.Remove(0, 1)
        Next
        g3.Dispose()
        img3.Dispose()
    End Sub

    ''' <summary>
    ''' Builds the whole sheet once when the form opens. It sets the fonts, copies the problem data,
    ''' clears the sheet, draws both headings, lays out layout 1 or 4, and finally shows the image.
    ''' </summary>
    Private Sub Form14_Load(sender As Object, e As EventArgs) Handles MyBase.Load
        ' Choosing the bold or regular set here must come before any gyou2 call, because gyou2
        ' reads fonttype1–3 and the titles read fonttype4.
        If Form11.RadioButton1.Checked Then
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

        Dim aa As Integer
        Dim bb As Integer

        Dim st As String
        Dim st1 As String

        Dim i As Integer


        Dim j As Integer
        Dim stsi As String
        Dim stsisi As String


        ' Copies indices 0 to 100 of each array; mondai's upper slots are not copied.
        For j = 0 To 100
            mondai(j) = Form11.mondai(j)
            moniti(j) = Form11.moniti(j)
            monstkota(j) = Form11.monstkota(j)
            monkotas(j) = Form11.monkotas(j)
        Next


        ' Clears the sheet to white, because a new Bitmap starts transparent and printed text
        ' would otherwise sit on nothing.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)


        ' The first title form prefixes "小テスト" to TextBox1 at x = 190; the other uses TextBox2
        ' alone at x = 100.
        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form11.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' An optional class and name box is drawn at the top right, 550×60 px from x = 740.
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)


        End If

        ' 1960 − 920 = 1040 is the vertical offset of the answer half. Every answer element is its
        ' question position plus aa.
        aa = 1960 - 920
        ' Answer-step lines are indented 70 px from their problem's column.
        bb = 70

        If Form11.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form11.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + aa)

        Else
            g.DrawString(Form11.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + aa)
        End If
        If Form11.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + aa)
            g.DrawRectangle(pen1b, 740, 30 + aa, 550, 60)
        End If


        ' Layout 1: the instructions in mondai(0) come first, then problems mondai(7) to
        ' mondai(10) are numbered with full-width digits, so i = 1 gives "(１)".
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    ' Odd problems go left at x = 0 and even ones right at x = 650, with rows
                    ' paired. i = 1 and 2 both land at y = 180, and i = 3 and 4 at y = 560.
                    gyou2(650, (i) * 190 - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(i + 6), 30)
                Else
                    gyou2(0, (i) * 190 + 190 - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(i + 6), 30)
                End If
            Next
        End If


        If moniti(1) = 1 Then
            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 4
                If i Mod 2 = 0 Then
                    ' The answer copy wraps at 35 units instead of 30, leaving room beside each
                    ' problem.
                    gyou2(650, (i) * 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(i + 6), 35)
                    ' Up to three "=" steps sit 50, 100 and 150 px below each problem, taken from
                    ' monstkota(i + 6), (i + 16) and (i + 26). An empty or Nothing entry is
                    ' skipped. For i = 1 they fall at y = 1270, 1320 and 1370.
                    If monstkota(i + 6) <> "" Then
                        gyou2(bb + 650, (i) * 190 + aa - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(bb + 650, (i) * 190 + aa + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(bb + 650, (i) * 190 + aa + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, (i) * 190 + 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")  " + mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(bb, (i) * 190 + 190 + aa - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(bb, (i) * 190 + 190 + aa + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(bb, (i) * 190 + 190 + aa + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        ' Resets the offset and indent so the question half of layout 4 starts at the top with no
        ' indent.
        aa = 0
        bb = 0
        Dim ss As Integer
        ' ss lengthens the drawn fraction lines by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            ss = 30
        Else
            ss = 0
        End If

        ' Layout 4 splits each problem on "\" into three parts placed around a drawn line. Each of
        ' mondai(7) to mondai(10) must contain two backslashes, or IndexOf gives −1 and Substring
        ' throws.
        If moniti(1) = 4 Then

            gyou2(0, 90, mondai(0), 20)
            For i = 1 To 4
                st1 = ""
                stsi = ""
                stsisi = ""
                st = mondai(i + 6)
                ' For "A\B\C": st1 = "A", stsi = "B" and stsisi = "C".
                j = st.IndexOf("\")
                st1 = st.Substring(0, j)
                st = st.Substring(j + 1)
                j = st.IndexOf("\")
                stsi = st.Substring(0, j)
                stsisi = st.Substring(j + 1)

                If i Mod 2 = 0 Then
                    ' Relative to the column base: the label sits at the base, stsi at +100 and 30
                    ' px down, st1 at +140 on the label row, and stsisi at +140 and 30 px down.
                    gyou2((650) + bb, (i) * 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2((650) + bb + 100, (i) * 190 + aa - 200 + 30, stsi, 15)
                    gyou2((650) + bb + 100 + 40, (i) * 190 + aa - 200, st1, 15)
                    gyou2((650) + bb + 100 + 40, (i) * 190 + aa - 200 + 30, stsisi, 15)
                    ' A 180 px line (plus ss) from base + 100, 72 px below the row; for i = 2 it
                    ' runs at y = 252.
                    g.DrawLine(pen1b, (650) + bb + 100, (i) * 190 + aa - 200 + 72, (650) + bb + 100 + 180 + ss, (i) * 190 + aa - 200 + 72)
                Else
                    gyou2((0) + bb, (i) * 190 + 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2((100) + bb, (i) * 190 + 190 - 200 + aa + 30, stsi, 15)
                    gyou2((100) + bb + 40, (i) * 190 + 190 - 200 + aa, st1, 15)
                    gyou2((100) + bb + 40, (i) * 190 + 190 - 200 + aa + 30, stsisi, 15)
                    g.DrawLine(pen1b, (100) + bb, (i) * 190 + aa + 190 - 200 + 72, (100) + bb + 180 + ss, (i) * 190 + aa + 190 - 200 + 72)
                End If
            Next
        End If

        aa = 1960 - 920
        bb = 0

        If moniti(1) = 4 Then

            gyou2(0, 90 + aa, mondai(0), 20)
            For i = 1 To 4
                st1 = ""
                stsi = ""
                stsisi = ""
                st = mondai(i + 6)
                j = st.IndexOf("\")
                st1 = st.Substring(0, j)
                st = st.Substring(j + 1)
                j = st.IndexOf("\")
                stsi = st.Substring(0, j)
                stsisi = st.Substring(j + 1)

                If i Mod 2 = 0 Then
                    gyou2((650) + bb, (i) * 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2((650) + bb + 100, (i) * 190 + aa - 200 + 30, stsi, 15)
                    gyou2((650) + bb + 100 + 40, (i) * 190 + aa - 200, st1, 15)
                    gyou2((650) + bb + 100 + 40, (i) * 190 + aa - 200 + 30, stsisi, 15)
                    g.DrawLine(pen1b, (650) + bb + 100, (i) * 190 + aa - 200 + 72, (650) + bb + 100 + 180 + ss, (i) * 190 + aa - 200 + 72)
                    ' The answer copy adds monkotas(i + 6) 60 px below the row in the st1 column.
                    gyou2((650) + bb + 100 + 40, (i) * 190 + aa - 200 + 60, monkotas(i + 6), 15)

                Else
                    gyou2((0) + bb, (i) * 190 + 190 + aa - 200, "(" + StrConv(i.ToString, VbStrConv.Wide) + ")", 35)
                    gyou2((100) + bb, (i) * 190 + 190 - 200 + aa + 30, stsi, 15)
                    gyou2((100) + bb + 40, (i) * 190 + 190 - 200 + aa, st1, 15)
                    gyou2((100) + bb + 40, (i) * 190 + 190 - 200 + aa + 30, stsisi, 15)
                    g.DrawLine(pen1b, (100) + bb, (i) * 190 + aa + 190 - 200 + 72, (100) + bb + 180 + ss, (i) * 190 + aa + 190 - 200 + 72)
                    gyou2((100) + bb + 40, (i) * 190 + aa + 190 - 200 + 60, monkotas(i + 6), 15)

                End If
            Next
        End If
        ' The finished sheet becomes PictureBox1's image, which both printing and the clipboard
        ' copy use.
        PictureBox1.Image = img

    End Sub

    ''' <summary>
    ''' Asks whether to copy the shown image to the clipboard, and copies it only if the answer is
    ''' Yes.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = _
        MessageBox.Show("クリックボードにコピーしますか？", _
                        "", _
                        MessageBoxButtons.YesNo, _
                        MessageBoxIcon.Information)
        If ret = Windows.Forms.DialogResult.Yes Then
            With Me.PictureBox1
                If Not .Image Is Nothing Then
                    ' Passing True keeps the image on the clipboard after the application exits.
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
