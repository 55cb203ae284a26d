' Builds a one-page worksheet bitmap with four problems in the upper half and the same problems
' with worked answers in the lower half, shows it in PictureBox1, and lets the user print it or
' copy it to the clipboard. At load the form copies problem strings and layout codes from Form71,
' picks a regular or bold font set, and then calls gyou2 once per heading, problem and answer
' line. gyou2 walks a string one character at a time, reads marker characters as fractions, roots,
' exponents, tall brackets and arcs, draws onto the shared img bitmap and wraps lines itself.
' GyouIti repeats that width arithmetic without drawing, so later answer lines can be shifted
' until their = signs line up under the first. Companion routines draw the same notation, or a
' stretched brace, onto a smaller bitmap, and printing scales whatever image PictureBox1 holds
' onto one page.
Imports System.Drawing.Drawing2D
Imports System.Drawing.Text

''' <summary>
''' Every renderer writes through the shared Graphics fields, so calls paint onto the same bitmaps
''' in the order they are made, and later drawing covers earlier drawing.
''' </summary>
Public Class Form74
    Private memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' The whole sheet is 1310 by 1940 px. The problems occupy the top, and Form74_Load draws the
    ''' answer copy 1040 px lower. g is the surface every gyou2 call writes to, and img is the image
    ''' that ends up in PictureBox1.
    ''' </summary>
    Private img As Bitmap = New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)
    Private img2 As Bitmap = New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)
    ''' <summary>
    ''' A smaller 300 by 600 surface; only gyou23 and kakko draw on it, through g3.
    ''' </summary>
    Private img3 As Bitmap = New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Private pic As Bitmap = New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)

    Private fntcm As New Font("Times New Roman", 23)               '計算問題
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)               'データー
    Private fnt As New Font("ＭＳ 明朝", 20)                    '解説
    ''' <summary>
    ''' Form74_Load copies the bold members (fntb, fnttb, fntccb, fntTaitol2) into fonttype1 to
    ''' fonttype4 when Form71.RadioButton1 is checked; the regular ones are used otherwise.
    ''' </summary>
    Private fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)                    '解説
    Private fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Private fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)                     'グラフ式
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)     'グラフ運動年数
    Private fntccb As New Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Private fntg As New Font("ＭＳ 明朝", 16)                   '分数
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)                   '分数
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)                   '分数
    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)             '番号縦に
    Private fntt As New Font("ＭＳ Ｐゴシック", 12)             '番号縦に
    Private fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)             '番号縦に
    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)             '数式の型


    ''' <summary>
    ''' pen1b draws every fraction bar, root overline, arc and rule in the renderers below.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)                            'ペンの色 pen1 ... 細い線
    Private pen2b As New Pen(Color.Black, 2)                            'ペンの色 pen2 ... 太い線
    Private pen3b As New Pen(Color.Black, 3)                            'ペンの色 pen2 ... 太い線
    Private pen4b As New Pen(Color.Black, 4)                            'ペンの色 pen2 ... 太い線

    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' These are copies of Form71's arrays, filled for indexes 0 to 100 at load. mondai(0) is the
    ''' line drawn across the top, and mondai(7) to mondai(10) are the four problems. monstkota
    ''' holds up to three answer lines per problem, at offsets 6, 16 and 26. monkotas holds the
    ''' single mode-4 answer. moniti(1) selects the layout, moniti(2) the answer column and
    ''' moniti(10) the rule length.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' Form74_Load assigns these fonts: fonttype1 for body text, fonttype2 for small digits,
    ''' fonttype3 for italic letters and fonttype4 for titles. gyou2, gyou23 and GyouIti read them,
    ''' so none of those may run before the Load handler has set them, because DrawString rejects a
    ''' Nothing font.
    ''' </summary>
    Private fonttype1 As Font
    Private fonttype2 As Font
    Private fonttype3 As Font
    Private fonttype4 As Font

    ''' <summary>
    ''' Counts the bytes a string takes in Shift_JIS. The renderers compare this with the character
    ''' count to tell a one-byte (half-width) character, which advances 14 px, from a two-byte
    ''' (full-width) one, which advances 28 px. For example, a Latin letter gives 1 = 1, while a
    ''' kanji gives 2 against a length of 1.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function
    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length. A
    ''' negative iLength makes Substring throw, and a Nothing string fails on .Length.
    ''' </summary>
    Public Shared Function sRight(stTarget As String, iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget
        End If

    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength exceeds its length;
    ''' it has the same failures on a negative length or a Nothing string as sRight.
    ''' </summary>
    Public Shared Function sLeft(stTarget As String, iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If

    End Function
    ''' <summary>
    ''' Shows the printer dialog first and then page setup; cancelling either one returns without
    ''' printing.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New System.Drawing.Printing.PrintDocument()
        ' The handler draws PictureBox1's current image, so the printout shows whatever
        ' Form74_Load last put there.
        AddHandler pd.PrintPage, AddressOf pd_PrintPage

        Dim prdlg As New PrintDialog()
        prdlg.Document = pd

        ' The margins are written into PageSettings before the setup dialog opens, so it starts at
        ' 150 on each side. Margins are measured in hundredths of an inch, so this is 1.5 inches.
        Dim psdlg As New PageSetupDialog()
        psdlg.Document = pd
        psdlg.PageSettings.Margins.Top = 150
        psdlg.PageSettings.Margins.Bottom = 150
        psdlg.PageSettings.Margins.Right = 150
        psdlg.PageSettings.Margins.Left = 150
        If prdlg.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        If psdlg.ShowDialog() <> DialogResult.OK Then
            Exit Sub
        End If
        pd.Print()
    End Sub
    ''' <summary>
    ''' Prints one page only. The sheet is scaled to fit MarginBounds, keeping its 1310:1940 ratio.
    ''' </summary>
    Private Sub pd_PrintPage(ByVal sender As Object, ByVal e As System.Drawing.Printing.PrintPageEventArgs)
        Dim rect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        ' Both ratios are Double, because VB's / always divides in floating point. Example: a 550
        ' by 800 margin box gives min(550/1310, 800/1940) ≈ min(0.420, 0.412) = 0.412. The height
        ' decides, and the sheet prints at about 540 by 800.
        Dim scale As Double = Math.Min(rect.Width / pimg.Width, rect.Height / pimg.Height)
        ' The rectangle keeps the margin box's top-left corner and replaces only its size. A sheet
        ' limited by height therefore leaves the spare width on the right instead of being
        ' centred.
        rect = New Rectangle(rect.X, rect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        e.Graphics.DrawImage(PictureBox1.Image, rect)
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws a tall opening brace on img3. The brace is rendered at normal size into a 30 by 60
    ''' white tile, and the tile is then stretched to 30 px wide and bai px high at (xx-10, yy-13).
    ''' Because the tile is opaque white, everything under that rectangle is blanked, so the brace
    ''' has to be drawn before any text that shares the area.
    ''' </summary>
    Sub kakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img7 As Bitmap = New Bitmap(30, 60)
        Dim g7 As Graphics = Graphics.FromImage(img7)
        g7.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g7.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(img7, xx - 10, yy - 13, 30, bai)
        g7.Dispose()
        img7.Dispose()
    End Sub
    ''' <summary>
    ''' Draws the same stretched brace as kakko, but on the main sheet through g. For example, bai =
    ''' 120 doubles the 60-px tile in height, so it spans three 40-px lines.
    ''' </summary>
    Sub gkakko(xx As Integer, yy As Integer, bai As Integer)
        Dim img7 As Bitmap = New Bitmap(30, 60)
        Dim g7 As Graphics = Graphics.FromImage(img7)
        g7.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g7.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(img7, xx - 10, yy - 13, 30, bai)
        g7.Dispose()
        img7.Dispose()
    End Sub
    ''' <summary>
    ''' Lays out one marked-up string on img starting at (xx, yy) and wraps after about su
    ''' full-width characters. baia is the pen's horizontal offset in pixels from xx, and b counts
    ''' half-width units on the current line. hur selects a lowered baseline for plain denominator
    ''' characters. Each pass handles the first character of st and then removes it at the bottom of
    ''' the loop. A bracketed token is consumed whole in one pass, and st is padded with spaces so
    ''' that later Remove calls still find characters.
    ''' </summary>
    Sub gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim b As Integer
        Dim daia As Integer
        Dim daib As Integer
        Dim baib As Integer
        Dim baia As Integer
        Dim baid As Integer
        Dim bai As Integer
        Dim hikisize As Integer
        Dim hikix As Integer
        Dim hikiy As Integer
        Dim hikisuu As Integer
        Dim sizex As Integer
        Dim sizey As Integer
        Dim sizen As Integer
        Dim mozisu As Integer

        Dim baisu As String
        Dim bunbo As String
        Dim hensu As String
        Dim hensu2 As String
        Dim dainum As String

        ' Scratch tile for the bracket glyphs. It is filled white and redrawn for each bracket,
        ' then stretched to double height on the sheet.
        Dim img6 As Bitmap = New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)

        Dim hur As Boolean = False

        ' bai is the line pitch, so each wrap moves yy down 40 px. Adding 12 to yy means callers
        ' pass the top of the line; raised exponents and fraction numerators are then drawn 12 px
        ' above this adjusted baseline.
        bai = 40
        yy = 12 + yy
        baia = 0
        b = 0
        ' The count is fixed when the loop starts, so the loop runs once per character of the
        ' original string. Tokens that consume several characters leave that many extra passes,
        ' and those passes fall on the appended spaces, which are drawn as blank 14-px advances.
        For cnt As Integer = 1 To st.Length

            ' Þ and Ý switch hur on and off without drawing anything or moving the pen; the flag
            ' only changes how plain denominator characters are placed in later fractions.
            If Strings.Left(st, 1) = "Þ" Then
                hur = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hur = False
            ElseIf (Strings.Left(st, 1) >= "a") And (Strings.Left(st, cnt) < "{") Then
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + baia, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    baia = baia + 22
                Else
                    baia = baia + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("$")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                ' dainum holds hensu.Length + 2 spaces, which are appended to make up for the
                ' characters cut out on the next line.
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g.DrawString(hensu, fnti, Brushes.Black, xx + baia + 3, yy)
                baia = baia + hensu.Length * 32
                b = b + hensu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then

                g.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)

                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then

                g.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img6, xx + baia + 5, yy - 12, 50, 200)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img6, xx + baia + 3, yy - 12, 50, 200)
                baia = baia + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(img6, xx + baia + 5, yy - 12, 50, 200)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(img6, xx + baia + 3, yy - 12, 50, 200)
                baia = baia + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("&")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g.DrawString("√", fnt, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 19
                b = b + 1
                hensu2 = hensu
                For k As Integer = 1 To hensu.Length

                    If (Strings.Left(hensu2, 1) >= "a") And (Strings.Left(hensu2, cnt) < "{") Then
                        g.DrawString(Strings.Left(hensu2, 1), fonttype3, Brushes.Black, xx + baia, yy - 6 + 3)

                        If Strings.Left(hensu2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            baia = baia + 18
                        Else
                            baia = baia + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(hensu2, 1) = "^" Then
                        ' A ^ inside the radicand uses the 12-pt fntt instead of fonttype2, so it
                        ' stays regular even when the bold set is selected.
                        g.DrawString("2", fntt, Brushes.Black, xx + baia, yy)
                        baia = baia + 10
                        b = b + 1
                    ElseIf (Strings.Left(hensu2, 1) >= "'") And (Strings.Left(hensu2, 1) < ":") Then
                        g.DrawString(Strings.Left(hensu2, 1), fonttype1, Brushes.Black, xx + baia, yy - 6 + 7)
                        baia = baia + 15

                        b = b + 1
                    Else
                        g.DrawString(Strings.Left(hensu2, 1), fonttype1, Brushes.Black, xx + baia, yy - 6 + 7)
                        baia = baia + 23

                        b = b + 1
                    End If
                    hensu2 = hensu2.Remove(0, 1)
                Next
                g.DrawLine(pen1b, xx + baia - hensu.Length * 16 + 10, yy + 1, xx + baia + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("@")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g.DrawString(hensu, fonttype1, Brushes.Black, xx + baia + 3, yy)
                baia = baia + hensu.Length * 16
                b = b + hensu.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("¢")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g.DrawString(hensu, fonttype1, Brushes.Black, xx + baia + 3, yy)
                If hensu.Length = 2 Then
                    g.DrawArc(pen1b, xx + baia + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + baia + 8, yy - 2, 36, 10, 185, 170)
                End If

                baia = baia + hensu.Length * 16
                b = b + hensu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + baia + 3, yy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + baia + 3, yy + 8)
                baia = baia + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)
                baia = baia + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "#" Then

                st = st.Remove(0, 1) + "  "
                hikisize = st.IndexOf("/")
                baisu = Strings.Left(st, hikisize)
                st = st.Remove(0, hikisize + 1) + "                   　  "
                hikisize = st.IndexOf("#")
                bunbo = Strings.Left(st, hikisize)
                ' The closing # is left at the front of st so the Remove at the bottom of the loop
                ' discards it.
                st = st.Remove(0, hikisize) + "                    　 "
                ' A 2-px gap precedes every fraction, including the 0 and whole-number cases.
                baia = baia + 2

                ' A numerator of 0 prints just 0, and a denominator of 1 prints the numerator
                ' inline as a whole number, so neither case draws a bar. Because 0 is tested
                ' first, 0/1 also prints 0.
                If baisu = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + baia, yy)
                    baia = baia + 15
                    b = b + 1
                ElseIf bunbo = "1" Then
                    g.DrawString(baisu, fonttype1, Brushes.Black, xx + baia, yy)
                    baia = baia + baisu.Length * 15
                    b = b + baisu.ToString.Length
                Else
                    ' When the numerator is shorter than the denominator, it is shifted right by
                    ' baib, half of 14 px per missing character, to centre it. Example: for 3/16,
                    ' baib = (2-1)*7 = 7 and mozisu = 2*13+5 = 31. The bar runs from baia+5 to
                    ' baia+44, baia then advances 43 px (31+7+5), and b grows by 3.
                    If baisu.ToString.Length < bunbo.ToString.Length Then
                        baib = (bunbo.ToString.Length - baisu.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0
                        ' baid is the absolute x of the next numerator character and starts 5 px
                        ' into the fraction. Letters use the italic font and are lifted 3 px. ^
                        ' and ~ draw a small raised 2 and 3 and advance only 10 px. Everything
                        ' else advances 14 px.
                        For i As Integer = 0 To baisu.Length - 1
                            ' A root sign in the numerator records hikix, where the radicand
                            ' starts, and hikisuu, the number of characters from √ to the end. The
                            ' overline drawn after the loop is 15*hikisuu - 7 px long; for
                            ' example, √2 gives hikisuu 2 and a 23-px line over the radicand.
                            If baisu.Substring(i, 1) = "√" Then
                                g.DrawString("√", fonttype1, Brushes.Black, baid + baib, yy - 12)

                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                                hikix = baid
                                hikisuu = baisu.Length - baisu.IndexOf("√")
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, baid + baib, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, baid + baib, yy - 4)
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, baid + baib + 4, yy - 12)
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, baid + baib + 4, yy - 12)
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then
                                g.DrawString(baisu.Substring(i, 1), fonttype3, Brushes.Black, baid + baib, yy - 12 - 5 + 2)
                                baid = baid + 14
                            Else
                                g.DrawString(baisu.Substring(i, 1), fonttype1, Brushes.Black, baid + baib, yy - 12)
                                baid = baid + 14
                            End If
                            ' Once a root has been seen (daib = 6), each + or - records in sizex
                            ' the x 5 px right of that sign's left edge. Only the wider-numerator
                            ' branch uses sizex to cut the overline short.
                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If
                        Next

                        If baisu.IndexOf("√") >= 0 Then
                            g.DrawLine(pen1b, hikix + baib, yy - 11, hikix + baib + 15 * hikisuu - 7, yy - 11)
                        End If
                        ' Denominator characters sit 23 px below the numerator at a fixed 15-px
                        ' pitch. ß and á draw a root with a 10-px or 25-px overline and turn hur
                        ' on. After that, plain characters in this fraction and in later ones drop
                        ' 4 px (a yy-8 offset instead of yy-12) until a Ý marker resets the flag.
                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                g.DrawString(bunbo.Substring(i, 1), fonttype3, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 12 - 5 + 2)


                            ElseIf bunbo.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, xx + baia + 5 + 5 + 15 * (i), 23 + yy - 12 + 2)
                            ElseIf bunbo.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, xx + baia + 5 + 5 + 15 * (i), 23 + yy - 12 + 2)
                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 8)
                                hur = True
                                g.DrawLine(pen1b, xx + baia + 15 + 15 * (i + 1), 25 + yy - 9, xx + baia + 15 + 15 * (i + 1) + 10, 25 + yy - 9)
                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 8)
                                hur = True
                                g.DrawLine(pen1b, xx + baia + 15 + 15 * (i + 1), 25 + yy - 9, xx + baia + 15 + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If hur = False Then
                                    g.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 12)

                                Else
                                    g.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 8)
                                End If
                            End If
                        Next
                        ' Here the denominator is the longer part, so it sets the bar: 13 px per
                        ' character plus 5. The bar is drawn at yy+13, between the numerator row
                        ' at yy-12 and the denominator row at yy+11.
                        mozisu = bunbo.ToString.Length * 13 + 5
                        g.DrawLine(pen1b, xx + baia + 5, 25 + yy - 12, xx + baia + mozisu + 13, 25 + yy - 12)
                        baia = baia + mozisu + 7 + 5
                        b = b + bunbo.ToString.Length + 1
                    Else
                        ' When the numerator is at least as long as the denominator, the
                        ' denominator is the part that gets centred by baib. A root in the
                        ' numerator adds sizen = 2 px more to that shift and daib = 6 px to the
                        ' bar and to the advance.
                        baib = (baisu.ToString.Length - bunbo.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0

                        For i As Integer = 0 To baisu.Length - 1

                            If baisu.Substring(i, 1) = "√" Then

                                g.DrawString("√", fonttype1, Brushes.Black, baid, yy - 12)
                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                g.DrawString("+", fonttype1, Brushes.Black, baid, yy - 14)
                                g.DrawString("-", fonttype1, Brushes.Black, baid, yy - 4)
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                g.DrawString("2", fonttype2, Brushes.Black, baid + 4, yy - 12)
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) = "~" Then
                                g.DrawString("3", fonttype2, Brushes.Black, baid + 4, yy - 12)
                                baid = baid + 10

                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then
                                g.DrawString(baisu.Substring(i, 1), fonttype3, Brushes.Black, baid, yy - 12 - 5)
                                baid = baid + 14
                            Else
                                g.DrawString(baisu.Substring(i, 1), fonttype1, Brushes.Black, baid, yy - 12)
                                baid = baid + 14
                            End If


                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If

                        Next
                        ' The root's overline starts 20 px after the √ and ends at the last + or -
                        ' seen after it, or at the numerator's end if there is none. Example, with
                        ' B = xx+baia+5: √3+1 puts the + at B+31, so sizex = B+36 and the line
                        ' runs from B+20 to B+36, over just the 3. For 1+√3 no sign follows the
                        ' root, so the line runs from B+48 to sizey = B+64.
                        If daib = 6 Then
                            sizey = baid + 5
                            If sizey > sizex And sizex > 0 Then
                                g.DrawLine(pen1b, hikiy, yy - 11, sizex, yy - 11)
                            Else
                                g.DrawLine(pen1b, hikiy, yy - 11, sizey, yy - 11)
                            End If

                        End If

                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                ' Each denominator character is shifted by baib to centre it, and
                                ' by a further sizen when the numerator holds a root.
                                g.DrawString(bunbo.Substring(i, 1), fonttype3, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 12 - 5 + 2)
                            ElseIf bunbo.Substring(i, 1) = "^" Then

                                g.DrawString("2", fonttype2, Brushes.Black, xx + baia + 5 + 5 + baib + sizen + 15 * (i), 23 + yy - 12 + 2)
                            ElseIf bunbo.Substring(i, 1) = "~" Then

                                g.DrawString("3", fonttype2, Brushes.Black, xx + baia + 5 + 5 + baib + sizen + 15 * (i), 23 + yy - 12 + 2)
                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 8)
                                hur = True
                                g.DrawLine(pen1b, xx + baia + 15 + baib + sizen + 15 * (i + 1), 25 + yy - 9, xx + baia + 15 + baib + sizen + 15 * (i + 1) + 10, 25 + yy - 9)

                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                g.DrawString("√", fonttype1, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 8)
                                hur = True
                                g.DrawLine(pen1b, xx + baia + 15 + baib + sizen + 15 * (i + 1), 25 + yy - 9, xx + baia + 15 + baib + sizen + 15 * (i + 1) + 25, 25 + yy - 9)
                            Else
                                If hur = False Then
                                    g.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 12)
                                Else
                                    g.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 8)
                                End If
                            End If
                        Next

                        ' Here the numerator sets the bar: 14 px per character plus 5, extended by
                        ' daib when a root is present. Example: 12/5 gives mozisu 33, a bar from
                        ' baia+5 to baia+40 and an advance of 40 px, and the 5 is centred 7 px in.
                        mozisu = baisu.ToString.Length * 14 + 5
                        g.DrawLine(pen1b, xx + baia + 5, 25 + yy - 12, xx + baia + mozisu + 7 + daib, 25 + yy - 12)
                        baia = baia + mozisu + 7 + 5 + daib - 5
                        b = b + baisu.ToString.Length + 1

                    End If
                End If
            Else
                ' Any other character is drawn with the body font, and LenB decides its advance. A
                ' one-byte character takes 14 px and one unit of b. A two-byte character takes 28
                ' px and two units, except ° which advances 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + baia, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  '英数字
                    baia = baia + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        baia = baia + 12
                    Else
                        baia = baia + 28
                    End If

                    b = b + 2
                End If

            End If
            ' The line wraps when b reaches su*2 half-width units or the pen has moved more than
            ' 27*su px. Example: with su = 20, a line breaks after 20 full-width characters (b =
            ' 40) or past 540 px, whichever comes first. The test runs after a whole token, so a
            ' fraction or bracketed token stays on the line where it began.
            If b >= su * 2 Or baia > 27 * su Then
                ' If the character after the current one is a period or comma, it is drawn at the
                ' end of this line instead of opening the next one. The first Remove drops the
                ' current character and the bottom Remove drops the punctuation; the appended
                ' space makes up for the extra removal.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + baia, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                daia = baia
                b = 0
                ' yy moves down one line pitch and baia returns to xx. Wrapping ignores word
                ' boundaries.
                yy = yy + bai
                baia = 0
            End If
            st = st.Remove(0, 1)

        Next
        g6.Dispose()
        img6.Dispose()
    End Sub
    ''' <summary>
    ''' Applies the same layout rules as gyou2 but draws on img3 through g3. It has no Þ/Ý markers
    ''' and no hur state, and its letter test covers a through z. Inside &amp;…&amp; it uses the
    ''' fixed fntcc and fnt instead of the selected fonttype fonts. In fractions the numerator has
    ''' no ~ case, and the denominator distinguishes only letters from everything else.
    ''' </summary>
    Sub gyou23(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim hikix As Integer
        Dim hikisuu As Integer
        Dim b As Integer
        Dim daia As Integer
        Dim daib As Integer
        Dim baib As Integer
        Dim baia As Integer
        Dim baid As Integer
        Dim bai As Integer
        Dim hikisize As Integer
        Dim hikiy As Integer
        Dim sizex As Integer
        Dim sizey As Integer
        Dim sizen As Integer
        Dim mozisu As Integer

        Dim baisu As String
        Dim bunbo As String
        Dim hensu As String
        Dim hensu2 As String
        Dim dainum As String

        Dim img6 As Bitmap = New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)

        bai = 40
        yy = 12 + yy
        baia = 0
        b = 0
        ' The loop count is fixed at the starting length, and the padding added as tokens are
        ' consumed keeps st long enough, as in gyou2.
        For cnt As Integer = 1 To st.Length

            If (Strings.Left(st, 1) >= "a") And (Strings.Left(st, 1) <= "z") Then

                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + baia, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    baia = baia + 22
                Else
                    baia = baia + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then

                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("$")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g3.DrawString(hensu, fnti, Brushes.Black, xx + baia + 3, yy)
                baia = baia + hensu.Length * 32
                b = b + hensu.Length

            ElseIf Strings.Left(st, 1) = "Ò" Then

                g3.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)

                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then

                g3.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img6, xx + baia + 5, yy - 12, 50, 200)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img6, xx + baia + 3, yy - 12, 50, 200)
                baia = baia + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(img6, xx + baia + 5, yy - 12, 50, 200)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(img6, xx + baia + 3, yy - 12, 50, 200)
                baia = baia + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("&")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                ' Radicand letters use fntcc and other characters use fnt, both regular fonts, so
                ' this part does not turn bold with the bold font set.
                g3.DrawString("√", fnt, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 19
                b = b + 1
                hensu2 = hensu
                For k As Integer = 1 To hensu.Length

                    If (Strings.Left(hensu2, 1) >= "a") And (Strings.Left(hensu2, cnt) < "{") Then
                        g3.DrawString(Strings.Left(hensu2, 1), fntcc, Brushes.Black, xx + baia, yy - 6 + 3)
                        If Strings.Left(hensu2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            baia = baia + 18
                        Else
                            baia = baia + 18
                        End If
                        b = b + 1

                    ElseIf Strings.Left(hensu2, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + baia, yy)
                        baia = baia + 10
                        b = b + 1

                    ElseIf (Strings.Left(hensu2, 1) >= "'") And (Strings.Left(hensu2, 1) < ":") Then
                        g3.DrawString(Strings.Left(hensu2, 1), fnt, Brushes.Black, xx + baia, yy - 6 + 7)
                        baia = baia + 15

                        b = b + 1

                    Else
                        g3.DrawString(Strings.Left(hensu2, 1), fnt, Brushes.Black, xx + baia, yy - 6 + 7)
                        baia = baia + 23

                        b = b + 1

                    End If
                    hensu2 = hensu2.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + baia - hensu.Length * 16 + 10, yy + 1, xx + baia + 5, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("@")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g3.DrawString(hensu, fonttype1, Brushes.Black, xx + baia + 3, yy)
                baia = baia + hensu.Length * 16
                b = b + hensu.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("¢")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                g3.DrawString(hensu, fonttype1, Brushes.Black, xx + baia + 3, yy)
                If hensu.Length = 2 Then
                    g3.DrawArc(pen1b, xx + baia + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + baia + 8, yy - 2, 36, 10, 185, 170)
                End If

                baia = baia + hensu.Length * 16
                b = b + hensu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + baia + 3, yy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + baia + 3, yy + 8)
                baia = baia + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy)
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then

                g3.DrawString("2", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)

                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then

                g3.DrawString("3", fonttype2, Brushes.Black, xx + baia + 3, yy - 12)
                baia = baia + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                hikisize = st.IndexOf("/")
                baisu = Strings.Left(st, hikisize)
                st = st.Remove(0, hikisize + 1) + "                   　  "
                hikisize = st.IndexOf("#")
                bunbo = Strings.Left(st, hikisize)
                st = st.Remove(0, hikisize) + "                    　 "
                baia = baia + 2
                If baisu = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + baia, yy)
                    baia = baia + 15
                    b = b + 1
                ElseIf bunbo = "1" Then
                    g3.DrawString(baisu, fonttype1, Brushes.Black, xx + baia, yy)
                    baia = baia + baisu.Length * 15
                    b = b + baisu.ToString.Length
                Else
                    If baisu.ToString.Length < bunbo.ToString.Length Then
                        baib = (bunbo.ToString.Length - baisu.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0
                        For i As Integer = 0 To baisu.Length - 1
                            If baisu.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, baid + baib, yy - 12)

                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                                hikix = baid
                                hikisuu = baisu.Length - baisu.IndexOf("√")
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, baid + baib, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, baid + baib, yy - 4)
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, baid + baib + 4, yy - 12)
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then
                                g3.DrawString(baisu.Substring(i, 1), fonttype3, Brushes.Black, baid + baib, yy - 12 - 5 + 2)
                                baid = baid + 14
                            Else
                                g3.DrawString(baisu.Substring(i, 1), fonttype1, Brushes.Black, baid + baib, yy - 12)
                                baid = baid + 14
                            End If
                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If
                        Next
                        If baisu.IndexOf("√") >= 0 Then
                            g3.DrawLine(pen1b, hikix + baib, yy - 11, hikix + baib + 15 * hikisuu - 7, yy - 11)
                        End If

                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                g3.DrawString(bunbo.Substring(i, 1), fonttype3, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + 15 * (i), 23 + yy - 12)
                            End If
                        Next
                        mozisu = bunbo.ToString.Length * 13 + 5
                        g3.DrawLine(pen1b, xx + baia + 5, 25 + yy - 12, xx + baia + mozisu + 13, 25 + yy - 12)
                        baia = baia + mozisu + 7 + 5
                        b = b + bunbo.ToString.Length + 1
                    Else
                        baib = (baisu.ToString.Length - bunbo.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0

                        For i As Integer = 0 To baisu.Length - 1

                            If baisu.Substring(i, 1) = "√" Then
                                g3.DrawString("√", fonttype1, Brushes.Black, baid, yy - 12)
                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                g3.DrawString("+", fonttype1, Brushes.Black, baid, yy - 14)
                                g3.DrawString("-", fonttype1, Brushes.Black, baid, yy - 4)
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                g3.DrawString("2", fonttype2, Brushes.Black, baid + 4, yy - 12)
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then
                                g3.DrawString(baisu.Substring(i, 1), fonttype3, Brushes.Black, baid, yy - 12 - 5 + 2)
                                baid = baid + 14
                            Else
                                g3.DrawString(baisu.Substring(i, 1), fonttype1, Brushes.Black, baid, yy - 12)
                                baid = baid + 14
                            End If
                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If
                        Next
                        If daib = 6 Then
                            sizey = baid + 5
                            If sizey > sizex And sizex > 0 Then
                                g3.DrawLine(pen1b, hikiy, yy - 11, sizex, yy - 11)
                            Else
                                g3.DrawLine(pen1b, hikiy, yy - 11, sizey, yy - 11)
                            End If

                        End If

                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then
                                g3.DrawString(bunbo.Substring(i, 1), fonttype3, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 12 - 5 + 2)
                            Else
                                g3.DrawString(bunbo.Substring(i, 1), fonttype1, Brushes.Black, xx + baia + 5 + baib + sizen + 15 * (i), 23 + yy - 12)
                            End If
                        Next

                        mozisu = baisu.ToString.Length * 14 + 5
                        g3.DrawLine(pen1b, xx + baia + 5, 25 + yy - 12, xx + baia + mozisu + 7 + daib, 25 + yy - 12)
                        baia = baia + mozisu + 7 + 5 + daib - 5
                        b = b + baisu.ToString.Length + 1
                    End If
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + baia, yy)
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  '英数字
                    baia = baia + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        baia = baia + 12
                    Else
                        baia = baia + 28
                    End If

                    b = b + 2
                End If
            End If
            If b >= su * 2 Or baia > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + baia, yy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                daia = baia
                b = 0
                yy = yy + bai
                baia = 0
            End If
            st = st.Remove(0, 1)

        Next
        g6.Dispose()
        img6.Dispose()
    End Sub
    ''' <summary>
    ''' Runs gyou2's width arithmetic for a string without drawing on the sheet. It returns baia at
    ''' the last = met, that is, the = sign's offset from xx on its own line, or 0 when the string
    ''' has no =. xx and yy do not affect the result. Form74_Load subtracts two such results to
    ''' shift later answer lines under the first. Any change to an advance in gyou2 needs the same
    ''' change here, or the alignment drifts.
    ''' </summary>
    Function GyouIti(xx As Integer, yy As Integer, st As String, su As Integer) As Integer
        Dim b As Integer
        Dim daia As Integer
        Dim daib As Integer
        Dim baib As Integer
        Dim baia As Integer
        Dim baid As Integer
        Dim bai As Integer
        Dim hikisize As Integer
        Dim hikix As Integer
        Dim hikiy As Integer
        Dim hikisuu As Integer
        Dim sizex As Integer
        Dim sizey As Integer
        Dim sizen As Integer
        Dim yyi As Integer
        Dim mozisu As Integer

        Dim baisu As String
        Dim bunbo As String
        Dim hensu As String
        Dim hensu2 As String
        Dim dainum As String

        Dim img6 As Bitmap = New Bitmap(50, 100)
        Dim g6 As Graphics = Graphics.FromImage(img6)

        Dim hur As Boolean = False

        bai = 40
        yy = 12 + yy
        baia = 0
        b = 0
        For cnt As Integer = 1 To st.Length

            If Strings.Left(st, 1) = "Þ" Then
                hur = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                hur = False
            ElseIf (Strings.Left(st, 1) >= "a") And (Strings.Left(st, cnt) < "{") Then
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    baia = baia + 22
                Else
                    baia = baia + 15
                End If
                b = b + 1
            ElseIf Strings.Left(st, 1) = "=" Then
                ' Its left edge is returned, and the = then advances 14 px, exactly as in
                ' gyou2.
                yyi = baia
                baia = baia + 14
                b = b + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("$")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                baia = baia + hensu.Length * 32
                b = b + hensu.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                baia = baia + 14 - 5 + 3
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                baia = baia + 11
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                g6.FillRectangle(Brushes.White, 0, 0, 50, 100)
                g6.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                baia = baia + 14 - 5 + 3
                b = b + 1

            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("&")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                baia = baia + 19
                b = b + 1
                hensu2 = hensu
                For k As Integer = 1 To hensu.Length

                    If (Strings.Left(hensu2, 1) >= "a") And (Strings.Left(hensu2, cnt) < "{") Then
                        If Strings.Left(hensu2, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            baia = baia + 18
                        Else
                            baia = baia + 18
                        End If
                        b = b + 1
                    ElseIf Strings.Left(hensu2, 1) = "^" Then
                        baia = baia + 10
                        b = b + 1
                    ElseIf (Strings.Left(hensu2, 1) >= "'") And (Strings.Left(hensu2, 1) < ":") Then
                        baia = baia + 15
                        b = b + 1
                    Else
                        baia = baia + 23
                        b = b + 1

                    End If
                    hensu2 = hensu2.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("@")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                baia = baia + hensu.Length * 16
                b = b + hensu.Length

            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                hikisize = st.IndexOf("¢")
                hensu = Strings.Left(st, hikisize)
                dainum = ""
                For k As Integer = 1 To hensu.Length + 2
                    dainum = dainum + " "
                Next
                st = st.Remove(0, hikisize) + dainum
                If hensu.Length = 2 Then
                Else
                End If

                baia = baia + hensu.Length * 16
                b = b + hensu.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                baia = baia + 17
                b = b + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                baia = baia + 12
                b = b + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                baia = baia + 12
                b = b + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                hikisize = st.IndexOf("/")
                baisu = Strings.Left(st, hikisize)
                st = st.Remove(0, hikisize + 1) + "                   　  "
                hikisize = st.IndexOf("#")
                bunbo = Strings.Left(st, hikisize)
                st = st.Remove(0, hikisize) + "                    　 "
                baia = baia + 2

                If baisu = "0" Then
                    baia = baia + 15
                    b = b + 1
                ElseIf bunbo = "1" Then
                    baia = baia + baisu.Length * 15
                    b = b + baisu.ToString.Length
                Else
                    ' Fraction widths follow gyou2's two branches. A shorter numerator advances 13
                    ' px per denominator character plus 17. Otherwise the advance is 14 px per
                    ' numerator character plus 12, plus 6 when the numerator holds a root. Both
                    ' cases come on top of the 2-px gap.
                    If baisu.ToString.Length < bunbo.ToString.Length Then
                        baib = (bunbo.ToString.Length - baisu.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0

                        For i As Integer = 0 To baisu.Length - 1

                            If baisu.Substring(i, 1) = "√" Then

                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                                hikix = baid
                                hikisuu = baisu.Length - baisu.IndexOf("√")
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then

                                baid = baid + 14
                            Else

                                baid = baid + 14
                            End If
                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If
                        Next

                        If baisu.IndexOf("√") > 0 Then

                        End If
                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then

                            ElseIf bunbo.Substring(i, 1) = "^" Then

                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                hur = True
                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                hur = True
                            Else
                                If hur = False Then

                                Else
                                End If
                            End If
                        Next
                        mozisu = bunbo.ToString.Length * 13 + 5

                        baia = baia + mozisu + 7 + 5
                        b = b + bunbo.ToString.Length + 1
                    Else
                        baib = (baisu.ToString.Length - bunbo.ToString.Length) * 7
                        baid = xx + baia + 5
                        daib = 0
                        hikiy = 0
                        sizey = 0
                        sizen = 0
                        sizex = 0

                        For i As Integer = 0 To baisu.Length - 1

                            If baisu.Substring(i, 1) = "√" Then

                                hikiy = baid + 15 + 5

                                baid = baid + 15 + 2
                                daib = 6
                                sizen = 2
                            ElseIf baisu.Substring(i, 1) = "Æ" Then
                                baid = baid + 14
                            ElseIf baisu.Substring(i, 1) = "^" Then
                                baid = baid + 10
                            ElseIf baisu.Substring(i, 1) >= "a" And baisu.Substring(i, 1) <= "z" Then
                                baid = baid + 14
                            Else
                                baid = baid + 14
                            End If
                            If daib = 6 Then
                                If baisu.Substring(i, 1) = "+" Then
                                    sizex = baid + 5 - 14
                                ElseIf baisu.Substring(i, 1) = "-" Then
                                    sizex = baid + 5 - 14
                                End If
                            End If

                        Next
                        If daib = 6 Then
                            sizey = baid + 5
                            If sizey > sizex And sizex > 0 Then
                            Else
                            End If

                        End If

                        For i As Integer = 0 To bunbo.Length - 1
                            If bunbo.Substring(i, 1) >= "a" And bunbo.Substring(i, 1) <= "z" Then

                            ElseIf bunbo.Substring(i, 1) = "^" Then

                            ElseIf bunbo.Substring(i, 1) = "ß" Then
                                hur = True
                            ElseIf bunbo.Substring(i, 1) = "á" Then
                                hur = True
                            Else
                                If hur = False Then

                                Else
                                End If
                            End If
                        Next

                        mozisu = baisu.ToString.Length * 14 + 5


                        baia = baia + mozisu + 7 + 5 + daib - 5
                        b = b + baisu.ToString.Length + 1

                    End If
                End If
            Else
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then  '英数字
                    baia = baia + 14
                    b = b + 1
                Else
                    If Strings.Left(st, 1) = "°" Then
                        baia = baia + 12
                    Else
                        baia = baia + 28
                    End If

                    b = b + 2
                End If

            End If
            ' Wrapping resets baia to 0, so an = on a wrapped line is measured from the start of
            ' that line.
            If b >= su * 2 Or baia > 27 * su Then
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If
                daia = baia
                b = 0
                yy = yy + bai
                baia = 0
            End If
            st = st.Remove(0, 1)

        Next
        g6.Dispose()
        img6.Dispose()
        Return yyi
    End Function
    ''' <summary>
    ''' Builds the whole sheet in one pass. It picks fonts, copies data and draws the titles and
    ''' optional name box for both halves. It then draws problems and answers for the mode in
    ''' moniti(1) and shows img. The answer half sits kaso = 1040 px below the problem half. The
    ''' mode blocks are independent Ifs, so a mode other than 1, 3 or 4 leaves only the titles.
    ''' </summary>
    Private Sub Form74_Load(sender As Object, e As EventArgs) Handles Me.Load

        ' RadioButton1 selects the bold fonts for body text, small digits, italic letters and the
        ' title; otherwise the regular set is used.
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
        Dim kaso As Integer
        Dim kasa As Integer
        Dim num As String
        Dim st As String
        Dim num1 As String
        Dim num2 As String
        Dim yyi As Integer

        Dim yyii As Integer
        Dim k As Integer
        ' Only indexes 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing; every
        ' index read below is 30 or less.
        For x As Integer = 0 To 100
            mondai(x) = Form71.mondai(x)
            moniti(x) = Form71.moniti(x)
            monstkota(x) = Form71.monstkota(x)
            monkotas(x) = Form71.monkotas(x)
        Next
        ' Mode codes 2 and 22 share mode 1's layout. The rewrite changes only this form's copy,
        ' not Form71's array.
        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If

        ' The sheet is cleared to white first, because a new Bitmap starts fully transparent. The
        ' title is drawn at x 190 when the prefix is added and at x 100 otherwise.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
        Else
            g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
        End If
        ' The name box is a label plus a 550 by 60 rectangle at the top right, repeated in the
        ' answer half.
        If Form71.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
            g.DrawRectangle(pen1b, 740, 30, 550, 60)
        End If

        ' kaso is the vertical offset of the answer half, and kasa is the horizontal indent of the
        ' answer lines.
        kaso = 1040
        kasa = 70

        If Form71.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form71.TextBox1.Text + "解答", fonttype4, Brushes.Black, 190, 10 + kaso)
        Else
            g.DrawString(Form71.TextBox2.Text + "解答", fonttype4, Brushes.Black, 100, 10 + kaso)
        End If
        If Form71.RadioButton3.Checked = True Then

            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + kaso)
            g.DrawRectangle(pen1b, 740, 30 + kaso, 550, 60)
        End If

        ' In mode 1, mondai(0) runs across the top and the four problems sit in a 2 by 2 grid, odd
        ' numbers at x 0 and even numbers at x 650. i = 1 and 2 both land at y 180 (190*1+190-200
        ' and 190*2-200), and i = 3 and 4 at y 560. StrConv turns the labels into full-width
        ' digits.
        If moniti(1) = 1 Then
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 30)
                Else
                    gyou2(0, 190 * i + 190 - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 30)
                End If
            Next
        End If
        If moniti(1) = 1 Then

            ' The answer half of mode 1 repeats the grid 1040 px lower with a wider wrap of 35.
            ' Under each problem go up to three lines from monstkota(i+6), (i+16) and (i+26), each
            ' prefixed with = and indented 70 px, at 50, 100 and 150 px below it. An empty string
            ' skips its own line without moving the others up.
            gyou2(0, 90 + kaso, mondai(0), 20)
            For i As Integer = 1 To 4

                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(kasa + 650, 190 * i + kaso - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(kasa + 650, 190 * i + kaso + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(kasa + 650, 190 * i + kaso + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * i + 190 + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 35)
                    If monstkota(i + 6) <> "" Then
                        gyou2(kasa, 190 * i + 190 + kaso - 200 + 50, "=" + monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        gyou2(kasa, 190 * i + 190 + kaso + 50 - 200 + 50, "=" + monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        gyou2(kasa, 190 * i + 190 + kaso + 100 - 200 + 50, "=" + monstkota(i + 20 + 6), 35)
                    End If
                End If
            Next
        End If
        kaso = 0
        kasa = 0
        ' A moniti(10) of 3 lengthens the mode-4 rule by 30 px.
        If moniti(10) = 3 Then
            yyii = 30
        Else
            yyii = 0
        End If

        ' In mode 4, each problem string holds three parts separated by two backslashes, read as
        ' num, num1 and num2; with fewer than two backslashes, IndexOf returns -1 and Substring
        ' throws. num goes 140 px right of the label, num1 goes 100 px right and 30 px lower, and
        ' num2 sits beside num1. A rule 180 px long (210 with moniti(10) = 3) lies 72 px below the
        ' row.
        If moniti(1) = 4 Then
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 4
                num = ""
                num1 = ""
                num2 = ""
                st = mondai(i + 6)
                yyi = st.IndexOf("\")
                num = st.Substring(0, yyi)
                st = st.Substring(yyi + 1)
                yyi = st.IndexOf("\")
                num1 = st.Substring(0, yyi)
                num2 = st.Substring(yyi + 1)
                If i Mod 2 = 0 Then
                    ' The label wraps at 35 and each part at 15, so a part wider than 15
                    ' full-width characters or 405 px wraps 40 px down into the space of the next
                    ' part.
                    gyou2(650 + kasa, 190 * i + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + kasa + 100, 190 * i + kaso - 200 + 30, num1, 15)
                    gyou2(650 + kasa + 100 + 40, 190 * i + kaso - 200, num, 15)
                    gyou2(650 + kasa + 100 + 40, 190 * i + kaso - 200 + 30, num2, 15)

                    g.DrawLine(pen1b, 650 + kasa + 100, 190 * i + kaso - 200 + 72, 650 + kasa + 100 + 180 + yyii, 190 * i + kaso - 200 + 72)

                Else
                    gyou2(0 + kasa, 190 * i + 190 + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + kasa, 190 * i + 190 - 200 + kaso + 30, num1, 15)
                    gyou2(100 + kasa + 40, 190 * i + 190 - 200 + kaso, num, 15)
                    gyou2(100 + kasa + 40, 190 * i + 190 - 200 + kaso + 30, num2, 15)
                    g.DrawLine(pen1b, 100 + kasa, 190 * i + kaso + 190 - 200 + 72, 100 + kasa + 180 + yyii, 190 * i + kaso + 190 - 200 + 72)
                End If
            Next
        End If



        kaso = 1040
        kasa = 0
        If moniti(1) = 4 Then
            gyou2(0, 90 + kaso, mondai(0), 20)
            For i As Integer = 1 To 4
                num = ""
                num1 = ""
                num2 = ""
                st = mondai(i + 6)
                yyi = st.IndexOf("\")
                num = st.Substring(0, yyi)
                st = st.Substring(yyi + 1)
                yyi = st.IndexOf("\")
                num1 = st.Substring(0, yyi)
                num2 = st.Substring(yyi + 1)
                If i Mod 2 = 0 Then
                    gyou2(650 + kasa, 190 * i + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(650 + kasa + 100, 190 * i + kaso - 200 + 30, num1, 15)
                    gyou2(650 + kasa + 100 + 40, 190 * i + kaso - 200, num, 15)
                    gyou2(650 + kasa + 100 + 40, 190 * i + kaso - 200 + 30, num2, 15)

                    g.DrawLine(pen1b, 650 + kasa + 100, 190 * i + kaso - 200 + 72, 650 + kasa + 100 + 180 + yyii, 190 * i + kaso - 200 + 72)
                    ' The monkotas answer goes 60 px below the row. With gyou2's own +12, its text
                    ' starts at y+72, right on the rule.
                    gyou2(650 + kasa + 100 + 40, 190 * i + kaso - 200 + 60, monkotas(i + 6), 15)
                Else
                    gyou2(0 + kasa, 190 * i + 190 + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")", 35)
                    gyou2(100 + kasa, 190 * i + 190 - 200 + kaso + 30, num1, 15)
                    gyou2(100 + kasa + 40, 190 * i + 190 - 200 + kaso, num, 15)
                    gyou2(100 + kasa + 40, 190 * i + 190 - 200 + kaso + 30, num2, 15)
                    g.DrawLine(pen1b, 100 + kasa, 190 * i + kaso + 190 - 200 + 72, 100 + kasa + 180 + yyii, 190 * i + kaso + 190 - 200 + 72)
                    gyou2(100 + kasa + 40, 190 * i + kaso + 190 - 200 + 60, monkotas(i + 6), 15)
                End If
            Next
        End If

        yyi = 0
        k = 20
        kaso = 0
        ' Mode-3 problems use the same grid as mode 1 with a wrap of 30. Their answers go to the
        ' right of the problem on the same row instead of below it.
        If moniti(1) = 3 Then
            gyou2(0, 90, mondai(0), 20)
            For i As Integer = 1 To 4
                If i Mod 2 = 0 Then
                    gyou2(650, 190 * i + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 30)
                Else
                    gyou2(0, 190 * i + 190 + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 30)

                End If
            Next
        End If
        kaso = 1040

        ' kasa is the answer column's distance from the problem's x: 300 by default, or 350 or 420
        ' when moniti(2) is 2 or 3. The moniti(2) test runs in every mode, but only mode 3 reads
        ' kasa after this point.
        If moniti(1) = 3 Then
            kasa = 300
        End If
        If moniti(2) = 2 Then
            kasa = 350
        ElseIf moniti(2) = 3 Then
            kasa = 420
        End If
        If moniti(1) = 3 Then
            gyou2(0, 90 + kaso, mondai(0), 20)
            For i As Integer = 1 To 4

                If i Mod 2 = 0 Then

                    gyou2(650, 190 * i + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 35)

                    If monstkota(i + 6) <> "" Then
                        gyou2(kasa + 650, 190 * i + kaso - 200, monstkota(i + 6), 35)
                        ' GyouIti gets the same string and arguments that gyou2 just drew, so yyi
                        ' matches the = that gyou2 placed.
                        yyi = GyouIti(kasa + 650, 190 * i + kaso - 200, monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        k = GyouIti(kasa + 650, 190 * i + kaso - 200, monstkota(i + 10 + 6), 35)
                        gyou2(kasa + 650 + yyi - k, 190 * i + kaso - 200 + 50, monstkota(i + 10 + 6).ToString, 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        k = GyouIti(kasa + 650, 190 * i + kaso - 200, monstkota(i + 20 + 6), 35)
                        gyou2(kasa + 650 + yyi - k, 190 * i + kaso - 200 + 100, monstkota(i + 20 + 6), 35)
                    End If
                Else
                    gyou2(0, 190 * i + 190 + kaso - 200, "(" + StrConv(i.ToString(), VbStrConv.Wide, 0) + ")  " + mondai(i + 6), 35)

                    If monstkota(i + 6) <> "" Then
                        gyou2(kasa, 190 * i + 190 + kaso - 200, monstkota(i + 6), 35)
                        yyi = GyouIti(kasa, 190 * i + 190 + kaso - 200, monstkota(i + 6), 35)
                    End If
                    If monstkota(i + 10 + 6) <> "" Then
                        k = GyouIti(kasa, 190 * i + 190 + kaso - 200, monstkota(i + 10 + 6), 35)
                        gyou2(kasa + yyi - k, 190 * i + 190 + kaso - 200 + 50, monstkota(i + 10 + 6), 35)
                    End If
                    If monstkota(i + 20 + 6) <> "" Then
                        k = GyouIti(kasa, 190 * i + 190 + kaso - 200, monstkota(i + 20 + 6), 35)
                        gyou2(kasa + yyi - k, 190 * i + 190 + kaso - 200 + 100, monstkota(i + 20 + 6), 35)
                    End If

                End If
            Next
        End If

        ' The picture box holds a reference to img itself, so printing and the clipboard both use
        ' this bitmap.
        PictureBox1.Image = img
    End Sub
    ''' <summary>
    ''' Asks for confirmation, then puts the displayed image on the clipboard. Passing True to
    ''' SetDataObject keeps the data available after the program exits, and a Nothing image is
    ''' skipped.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If ret = DialogResult.Yes Then
            'クリップボードに画像データを設定する
            With PictureBox1
                If Not .Image Is Nothing Then Clipboard.SetDataObject(.Image, True)
            End With

            MessageBox.Show("クリックボードにコピーしました。")
        End If
    End Sub
End Class
