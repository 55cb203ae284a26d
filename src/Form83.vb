' Builds one bitmap with a block of six problems at the top and a second copy 1040 px lower that
' adds the monstkota and monkotas entries, drawn in a small inline markup for fractions, radicals,
' small digits and tall brackets. Form83_Load copies the data and options from Form81, picks a
' bold or regular font set and, by moniti(1), places each text run through gyou2 and each tall
' brace through gkakko, all onto img through g. GyouIti repeats gyou2's width arithmetic without
' drawing and returns the offset of an "=", so later lines can be shifted to line up under the
' first. The finished image goes to PictureBox1, from which Button1 prints it scaled into the page
' margins and a click copies it to the clipboard. gyou23 and kakko do the same rendering onto the
' smaller img3.
Imports System.Drawing.Printing

''' <summary>
''' All methods share their drawing state through fields rather than parameters: g and img, g3 and
''' img3, the pens, and the four fonttype fields. gyou2, gyou23 and GyouIti read fonttype1 to
''' fonttype3, which are Nothing until Form83_Load assigns them, so those methods must not run
''' before the Load handler has chosen the fonts.
''' </summary>
Public Class Form83

    ''' <summary>
    ''' Counts the bytes the string takes in Shift_JIS, where half-width characters take one byte
    ''' and full-width ones two. The renderers compare this count with Length for a single
    ''' character: "A" gives 1 against a length of 1 (half-width), while "あ" gives 2 against 1
    ''' (full-width).
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' Returns the last iLength characters, or the whole string when iLength exceeds its length.
    ''' For ("abcdef", 2) it takes Substring(6 - 2), which is "ef". A negative iLength passes the
    ''' guard, and Substring then throws ArgumentOutOfRangeException.
    ''' </summary>
    Public Shared Function sRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        Dim iStrLen As Integer
        '文字列の長さを取得
        iStrLen = stTarget.Length
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            '右からiLength文字を返す
            Return stTarget.Substring(iStrLen - iLength)
        End If
    End Function

    ''' <summary>
    ''' Returns the first iLength characters, or the whole string when iLength is larger. ("abcdef",
    ''' 2) gives "ab", and an iLength equal to the length returns all six characters through
    ''' Substring(0, 6).
    ''' </summary>
    Public Shared Function sLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        Dim iStrLen As Integer
        '文字列の長さを取得
        iStrLen = stTarget.Length
        If iLength > stTarget.Length Then
            Return stTarget
        Else
            '左からiLength文字を返す
            Return stTarget.Substring(0, iLength)
        End If
    End Function

    Private memoryImage As Bitmap
    Public canvas As Bitmap = New Bitmap(1310, 1940)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' img is the sheet that every gyou2 and gkakko call paints through g and that Form83_Load
    ''' finally gives to PictureBox1. Its 1940 px height holds the top block at y near 0 and the
    ''' second block starting 1040 px lower.
    ''' </summary>
    Private img As Bitmap = New Bitmap(1310, 1940)
    Private g As Graphics = Graphics.FromImage(img)

    Private img2 As Bitmap = New Bitmap(600, 600)
    Private g2 As Graphics = Graphics.FromImage(img2)

    ''' <summary>
    ''' img3 and g3 are the target of gyou23 and kakko, which draw the same way as gyou2 and gkakko
    ''' but onto this 300×600 bitmap instead of img.
    ''' </summary>
    Private img3 As Bitmap = New Bitmap(300, 600)
    Private g3 As Graphics = Graphics.FromImage(img3)

    Private pic As Bitmap = New Bitmap(600, 600)
    Private pg As Graphics = Graphics.FromImage(pic)

    Dim fntcm As New System.Drawing.Font("Times New Roman", 23)
    Dim fnts As New System.Drawing.Font("ＭＳ Ｐ明朝", 16)

    ''' <summary>
    ''' fnt/fntb, fntt/fnttb, fntcc/fntccb and fntTaitol1/fntTaitol2 are regular and bold pairs.
    ''' Form83_Load copies one member of each pair into fonttype1 to fonttype4, so the whole sheet
    ''' changes weight together.
    ''' </summary>
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntb As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fntTaitol1 As New Font("ＭＳ 明朝", 40)
    Dim fntTaitol2 As New Font("ＭＳ 明朝", 40, FontStyle.Bold)

    ''' <summary>
    ''' fnti draws whole $ runs, and fntc (Times New Roman 26) supplies the "{" that kakko and
    ''' gkakko stretch. fnt is also the font of the √ sign that opens an &amp; run in gyou2, and
    ''' fntt draws the small 2 for "^" inside a radicand.
    ''' </summary>
    Dim fntn As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fnti As New System.Drawing.Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New System.Drawing.Font("Times New Roman", 26)
    Dim fntcc As New System.Drawing.Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntccb As New System.Drawing.Font("Times New Roman", 22, FontStyle.Bold Or FontStyle.Italic)
    Dim fntg As New System.Drawing.Font("ＭＳ 明朝", 16)
    Dim fntgi As New System.Drawing.Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New System.Drawing.Font("Times New Roman", 16, FontStyle.Italic)

    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnttb As New Font("ＭＳ Ｐゴシック", 12, FontStyle.Bold)
    Dim fnte As New System.Drawing.Font("Times New Roman", 32, FontStyle.Italic)
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    Dim rnd As New Random
    ''' <summary>
    ''' moniti, monkotas and monstkota have indexes 0 to 100, and mondai has 0 to 120. Form83_Load
    ''' copies indexes 0 to 100 of each from Form81. moniti(1) selects the layout and moniti(2) and
    ''' moniti(10) adjust spacing. mondai(0) is the heading line and mondai(1) to mondai(6) are the
    ''' six problems. monstkota is read at i, i + 10 and i + 20 as up to three extra lines for
    ''' problem i.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(120) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' fonttype1 is the body font, fonttype2 the small digits drawn raised or on the line,
    ''' fonttype3 the italic for lowercase letters and fonttype4 the title font.
    ''' </summary>
    Dim fonttype1 As Font
    Dim fonttype2 As Font
    Dim fonttype3 As Font
    Dim fonttype4 As Font
    ''' <summary>
    ''' Printing happens only when both dialogs return OK, the printer dialog first and then page
    ''' setup. All four margins are preset to 150 hundredths of an inch (1.5 in) before page setup
    ''' opens, so that is the starting value it shows. pd_PrintPage later reads the resulting
    ''' MarginBounds.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim pd As New PrintDocument()
        AddHandler pd.PrintPage, AddressOf pd_PrintPage
        Dim pdi As New PrintDialog
        pdi.Document = pd
        Dim pdsi As New PageSetupDialog
        pdsi.Document = pd
        pdsi.PageSettings.Margins.Top = 150
        pdsi.PageSettings.Margins.Bottom = 150
        pdsi.PageSettings.Margins.Right = 150
        pdsi.PageSettings.Margins.Left = 150
        If pdi.ShowDialog() = Windows.Forms.DialogResult.OK Then
            If pdsi.ShowDialog() = Windows.Forms.DialogResult.OK Then
                pd.Print()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Prints PictureBox1.Image as a single page. Math.Min takes the smaller of the width and
    ''' height ratios so that neither side spills past the margins. The scaled rectangle keeps the
    ''' margin box's top-left corner, so any spare space falls at the right or the bottom.
    ''' </summary>
    Private Sub pd_PrintPage(sender As Object, e As PrintPageEventArgs)
        'PrintPageイベントハンドラ

        'ページ全体に画像を印刷する
        Dim pRect As Rectangle = e.MarginBounds
        Dim pimg As Image = PictureBox1.Image
        Dim scale As Double = Math.Min(pRect.Width / pimg.Width, pRect.Height / pimg.Height)
        pRect = New Rectangle(pRect.X, pRect.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))
        ' The image is scaled to fit the margin box, keeping its 1310:1940 shape. On A4 portrait
        ' (827×1169 hundredths of an inch) the box is 527×869, so the sheet fills its width.
        e.Graphics.DrawImage(PictureBox1.Image, pRect)

        ' 印刷終了（2ページ以上ある場合は次ページの印刷を行う）
        e.HasMorePages = False
    End Sub

    ''' <summary>
    ''' Draws "{" in fntc into a white 30×60 scratch bitmap and stretches it onto img3 at 30 px wide
    ''' and bai px high, shifted 10 px left and 13 px up from (xx, yy). With bai = 150 the glyph is
    ''' stretched 2.5 times vertically. The white background is copied as well, so it blanks
    ''' whatever was already inside that 30×bai box.
    ''' </summary>
    Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim kakko As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(kakko)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(kakko, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        kakko.Dispose()
    End Sub

    ''' <summary>
    ''' Same as kakko, but the brace goes onto img through g. Form83_Load calls it with bai = 150 to
    ''' place one tall brace in front of the two-line problems in layouts 5, 6 and 7.
    ''' </summary>
    Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim kakko As New Bitmap(30, 60)
        Dim gk As Graphics = Graphics.FromImage(kakko)
        gk.FillRectangle(Brushes.White, 0, 0, 30, 60)
        gk.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(kakko, xx - 10, yy - 13, 30, bai)
        gk.Dispose()
        kakko.Dispose()
    End Sub

    Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim kigou As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(kigou)
        ' When True, the plain characters of a fraction's denominator are drawn 4 px lower (gyouy
        ' - 8 instead of gyouy - 12). "Þ" turns it on and "Ý" turns it off. A "ß" or "á" inside a
        ' denominator turns it on for the rest of the call.
        Dim torimatu As Boolean = False

        Dim gyoux As Integer
        Dim gyouy As Integer
        Dim bunretu As Integer
        Dim storu As String
        Dim sta As String
        Dim stb As String
        Dim sta1 As String

        Dim syuiti As Integer
        Dim bnsu As Integer

        ' gyoux is the line pitch: each wrap moves gyouy down 40 px and resets suuxx to 0, so
        ' every wrapped line starts again at xx.
        gyoux = 40
        gyouy = 12 + yy

        Dim suuxx As Integer
        Dim bunsuu As Integer
        Dim sta2 As String
        Dim kaisuu As Integer

        Dim hada As Integer

        Dim flg As Integer
        Dim hadaw As Integer

        Dim stc As Integer
        Dim stb1 As String
        Dim stb2 As String
        Dim hadaall As Integer
        Dim flghxx As Integer
        Dim flghaface As Integer
        Dim flgpm As Integer

        Dim w1 As Integer
        Dim w2 As Integer


        bnsu = 0
        syuiti = 0


        ' kaisuu only counts the passes; the character being handled is always the current first
        ' character of st.
        For kaisuu = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                torimatu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                torimatu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, kaisuu) < "{" Then        'ｉｗｍｔｏ
                g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + suuxx, gyouy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    suuxx = suuxx + 22
                Else
                    suuxx = suuxx + 15
                End If
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("$")
                sta = Strings.Left(st, bunretu)
                stb = ""
                ' Pads with sta.Length + 2 spaces, which covers the run's characters plus both
                ' markers against the fixed pass count.
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g.DrawString(sta, fnti, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + sta.Length * 32
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(kigou, xx + suuxx + 5, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(kigou, xx + suuxx + 3, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g.DrawImage(kigou, xx + suuxx + 5, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g.DrawImage(kigou, xx + suuxx + 3, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("&")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g.DrawString("√", fnt, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 19
                bnsu = bnsu + 1
                sta1 = sta
                For i As Integer = 1 To sta.Length
                    If Strings.Left(sta1, 1) >= "a" And Strings.Left(sta1, kaisuu) < "{" Then        'ｉｗｍｔｏ
                        g.DrawString(Strings.Left(sta1, 1), fonttype3, Brushes.Black, xx + suuxx, gyouy - 6 + 3)
                        If Strings.Left(sta1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            suuxx = suuxx + 18
                        Else
                            suuxx = suuxx + 18
                        End If
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + suuxx, gyouy)
                        suuxx = suuxx + 10
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) >= "'" And Strings.Left(sta1, 1) < ":" Then
                        g.DrawString(Strings.Left(sta1, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy - 6 + 7)
                        suuxx = suuxx + 15
                        bnsu = bnsu + 1
                    Else
                        g.DrawString(Strings.Left(sta1, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy - 6 + 7)
                        suuxx = suuxx + 23
                        bnsu = bnsu + 1
                    End If
                    sta1 = sta1.Remove(0, 1)
                Next
                ' The overline runs from sta.Length × 16 - 10 px before the pen to 5 px after it.
                ' For "&12&" starting at pen p, the √ ends at p + 19 and the digits at p + 49, so
                ' the line spans p + 27 to p + 54, over both digits.
                g.DrawLine(pen1b, xx + suuxx - sta.Length * 16 + 10, gyouy + 1, xx + suuxx + 5, gyouy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("@")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("¢")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx + 3, gyouy)
                If sta.Length = 2 Then
                    g.DrawArc(pen1b, xx + suuxx + 8, gyouy - 2, 12 * 2, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + suuxx + 8, gyouy - 2, 12 * 3, 10, 185, 170)
                End If

                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g.DrawString("+", fonttype1, Brushes.Black, xx + suuxx + 3, gyouy - 2)
                g.DrawString("-", fonttype1, Brushes.Black, xx + suuxx + 3, gyouy + 8)
                suuxx = suuxx + 17
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                bunretu = st.IndexOf("/")
                sta = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu + 1) + "                   　  "
                bunretu = st.IndexOf("#")
                stb = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu) + "                    　 "
                ' A 2 px gap precedes every fraction, including the 0 and denominator-1 cases that
                ' draw no bar.
                suuxx = suuxx + 2

                ' A numerator of exactly "0" prints just 0. A denominator of exactly "1" prints
                ' the numerator inline at 15 px per character. Neither case draws a bar.
                If sta = "0" Then
                    g.DrawString("0", fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    suuxx = suuxx + 15
                    bnsu = bnsu + 1
                ElseIf stb = "1" Then
                    g.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    suuxx = suuxx + sta.Length * 15
                    bnsu = bnsu + sta.ToString().Length
                ElseIf sta.ToString().Length < stb.ToString().Length Then
                    hada = (stb.ToString().Length - sta.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0

                    For ij As Integer = 0 To sta.Length - 1
                        ' A √ in the numerator draws the sign, skips 17 px and sets flg = 6. It
                        ' also stores in w1 the x just after the sign, which is where the overline
                        ' below starts.
                        If sta.Substring(ij, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, hadaw + hada, gyouy - 12)
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                            w1 = hadaw
                            w2 = sta.Length - sta.IndexOf("√")
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, hadaw + hada, gyouy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, hadaw + hada, gyouy - 4)
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, hadaw + hada + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, hadaw + hada + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            ' Numerator letters sit 3 px above the other numerator characters, in
                            ' the italic fonttype3; every numerator character except ^ advances 14
                            ' px.
                            g.DrawString(sta.Substring(ij, 1), fonttype3, Brushes.Black, hadaw + hada, gyouy - 12 - 5 + 2)
                            hadaw = hadaw + 14
                        Else
                            g.DrawString(sta.Substring(ij, 1), fonttype1, Brushes.Black, hadaw + hada, gyouy - 12)
                            hadaw = hadaw + 14
                        End If
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    ' In this branch the overline length comes from w2, the number of characters
                    ' from √ to the end of the numerator: 15 px each, minus 7. It is drawn
                    ' whenever the numerator holds a √.
                    If sta.IndexOf("√") >= 0 Then
                        g.DrawLine(pen1b, w1 + hada, gyouy - 11, w1 + hada + 15 * w2 - 7, gyouy - 11)
                    End If
                    ' Denominator characters sit 23 px below the numerator at a fixed 15 px pitch
                    ' from pen + 5. Letters use italic fonttype3, and "^" and "~" draw a small 2
                    ' and 3. "ß" and "á" draw a √ followed by an overline 10 or 25 px long.
                    ' Everything else is drawn in fonttype1, 4 px lower while torimatu is True.
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                            g.DrawString(stb.Substring(j, 1), fonttype3, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 12 - 5 + 2)
                        ElseIf stb.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 5 + 5 + 15 * j, 23 + gyouy - 12 + 2)
                        ElseIf stb.Substring(j, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 5 + 5 + 15 * j, 23 + gyouy - 12 + 2)
                        ElseIf stb.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 8)
                            torimatu = True
                            g.DrawLine(pen1b, xx + suuxx + 15 + 15 * (j + 1), 25 + gyouy - 9, xx + suuxx + 15 + 15 * (j + 1) + 10, 25 + gyouy - 9)
                        ElseIf stb.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 8)
                            torimatu = True
                            g.DrawLine(pen1b, xx + suuxx + 15 + 15 * (j + 1), 25 + gyouy - 9, xx + suuxx + 15 + 15 * (j + 1) + 25, 25 + gyouy - 9)
                        Else
                            If torimatu = False Then
                                g.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 12)
                            Else
                                g.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 8)
                            End If
                        End If
                    Next
                    ' The bar length follows the denominator at 13 px per character plus 5. bnsu
                    ' counts the denominator's characters plus one.
                    stc = stb.ToString().Length * 13 + 5
                    g.DrawLine(pen1b, xx + suuxx + 5, 25 + gyouy - 12, xx + suuxx + stc + 13, 25 + gyouy - 12)
                    suuxx = suuxx + stc + 7 + 5
                    bnsu = bnsu + stb.ToString().Length + 1
                Else

                    ' Numerator at least as long as the denominator: the numerator starts at the
                    ' left edge, and hada instead shifts the denominator right, by 2 px more
                    ' (flghaface) when the numerator has a √. For "#12/3#", hada = 7 and stc = 2 ×
                    ' 14 + 5 = 33. The bar runs from pen + 5 to pen + 40, and the pen advances 33
                    ' + 7 = 40 px.
                    hada = (sta.ToString().Length - stb.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0

                    For ij As Integer = 0 To sta.Length - 1
                        If sta.Substring(ij, 1) = "√" Then
                            g.DrawString("√", fonttype1, Brushes.Black, hadaw, gyouy - 12)
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            g.DrawString("+", fonttype1, Brushes.Black, hadaw, gyouy - 14)
                            g.DrawString("-", fonttype1, Brushes.Black, hadaw, gyouy - 4)
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, hadaw + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, hadaw + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            g.DrawString(sta.Substring(ij, 1), fonttype3, Brushes.Black, hadaw, gyouy - 12 - 5)
                            hadaw = hadaw + 14
                        Else
                            g.DrawString(sta.Substring(ij, 1), fonttype1, Brushes.Black, hadaw, gyouy - 12)
                            hadaw = hadaw + 14
                        End If
                        ' flgpm records, for each + or - that follows a √, the x where that sign
                        ' was drawn plus 5 px. A later sign overwrites an earlier one.
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    ' The overline starts 3 px after the √'s advance and stops at flgpm when a
                    ' sign follows the √; otherwise it runs to 5 px past the numerator. For "√3+1"
                    ' with the √ at h: the line starts at h + 20, and the 3 ends at h + 31. The +
                    ' is drawn at h + 31, so flgpm = h + 36, and the 1 ends at h + 59. The line
                    ' therefore covers h + 20 to h + 36, over the 3 only.
                    If flg = 6 Then
                        hadaall = hadaw + 5
                        If hadaall > flgpm And flgpm > 0 Then
                            g.DrawLine(pen1b, flghxx, gyouy - 11, flgpm, gyouy - 11)
                        Else
                            g.DrawLine(pen1b, flghxx, gyouy - 11, hadaall, gyouy - 11)
                        End If
                    End If
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                            g.DrawString(stb.Substring(j, 1), fonttype3, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12 - 5 + 2)
                        ElseIf stb.Substring(j, 1) = "^" Then
                            g.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 5 + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12 + 2)
                        ElseIf stb.Substring(j, 1) = "~" Then
                            g.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 5 + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12 + 2)
                        ElseIf stb.Substring(j, 1) = "ß" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 8)
                            torimatu = True
                            g.DrawLine(pen1b, xx + suuxx + 15 + hada + flghaface + 15 * (j + 1), 25 + gyouy - 9, xx + suuxx + 15 + hada + flghaface + 15 * (j + 1) + 10, 25 + gyouy - 9)
                        ElseIf stb.Substring(j, 1) = "á" Then
                            g.DrawString("√", fonttype1, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 8)
                            torimatu = True
                            g.DrawLine(pen1b, xx + suuxx + 15 + hada + flghaface + 15 * (j + 1), 25 + gyouy - 9, xx + suuxx + 15 + hada + flghaface + 15 * (j + 1) + 25, 25 + gyouy - 9)
                        Else
                            If torimatu = False Then
                                g.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12)
                            Else
                                g.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 8)
                            End If
                        End If
                    Next
                    ' Here the bar follows the numerator at 14 px per character plus 5. flg adds 6
                    ' px to both the bar and the pen advance when the numerator holds a √.
                    stc = sta.ToString().Length * 14 + 5
                    g.DrawLine(pen1b, xx + suuxx + 5, 25 + gyouy - 12, xx + suuxx + stc + 7 + flg, 25 + gyouy - 12)
                    suuxx = suuxx + stc + 7 + 5 + flg - 5
                    bnsu = bnsu + sta.ToString().Length + 1
                End If
            Else
                ' Any other character (spaces, digits, =, kana or kanji) is drawn in fonttype1.
                ' LenB tells half-width (14 px, 1 unit) from full-width (28 px, 2 units). ° counts
                ' as full-width but advances only 12 px.
                g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy)
                '文字種による幅
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    '半角
                    suuxx = suuxx + 14
                    bnsu = bnsu + 1
                Else
                    '全角
                    If Strings.Left(st, 1) = "°" Then
                        suuxx = suuxx + 12
                    Else
                        suuxx = suuxx + 28
                    End If
                    bnsu = bnsu + 2
                End If
            End If
            ' su is the number of full-width characters per line, so a line breaks once bnsu
            ' reaches 2 × su units or the pen passes 27 × su px. With su = 35 that is 70 units or
            ' 945 px, whichever comes first.
            If bnsu >= su * 2 Or suuxx > 27 * su Then         'su=漢字の数
                ' Line-end punctuation: if the character after the current one is 。，, or ｡, it is
                ' drawn at the end of this line rather than starting the next one. Appending a
                ' space and dropping the current character leaves the punctuation in front, so the
                ' removal at the end of the pass discards it without shortening st.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                bunsuu = suuxx
                bnsu = 0
                gyouy = gyouy + gyoux
                suuxx = 0
            End If
            st = st.Remove(0, 1)
        Next
        ' kigou and gk are scratch objects created per call and released here. g and img stay open
        ' for the next call.
        gk.Dispose()
        kigou.Dispose()


    End Sub

    ''' <summary>
    ''' Same markup renderer as gyou2, but painting img3 through g3. There is no Þ/Ý switch and no
    ''' torimatu. Denominators treat only lowercase letters specially, so ^, ~, ß and á print as
    ''' plain characters there, and neither numerator loop has a ~ case. A radicand is drawn in
    ''' fntcc and fnt rather than in fonttype3 and fonttype1.
    ''' </summary>
    Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)
        Dim w1 As Integer
        Dim w2 As Integer
        Dim kigou As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(kigou)

        Dim gyoux As Integer
        Dim gyouy As Integer
        Dim bunretu As Integer
        Dim storu As String
        Dim sta As String
        Dim stb As String
        Dim sta1 As String

        Dim syuiti As Integer
        Dim bnsu As Integer

        gyoux = 40
        gyouy = 12 + yy

        Dim suuxx As Integer
        Dim bunsuu As Integer
        Dim sta2 As String
        Dim kaisuu As Integer

        Dim hada As Integer

        Dim flg As Integer
        Dim hadaw As Integer

        Dim stc As Integer
        Dim stb1 As String
        Dim stb2 As String
        Dim hadaall As Integer
        Dim flghxx As Integer
        Dim flghaface As Integer
        Dim flgpm As Integer


        bnsu = 0
        syuiti = 0


        ' Widths, units and the wrap rule match gyou2, so a string occupies the same space on img3
        ' as it would on img.
        For kaisuu = 1 To st.Length
            If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then        'ｉｗｍｔｏ
                g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + suuxx, gyouy - 6 + 2)

                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    suuxx = suuxx + 22
                Else
                    suuxx = suuxx + 15
                End If
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("$")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g3.DrawString(sta, fnti, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + sta.Length * 32
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g3.DrawString("4", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(kigou, xx + suuxx + 5, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(kigou, xx + suuxx + 3, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                g3.DrawImage(kigou, xx + suuxx + 5, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                g3.DrawImage(kigou, xx + suuxx + 3, gyouy - 12, 50, 100 * 2)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("&")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g3.DrawString("√", fnt, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 19
                bnsu = bnsu + 1
                sta1 = sta
                For i As Integer = 1 To sta.Length
                    If Strings.Left(sta1, 1) >= "a" And Strings.Left(sta1, kaisuu) < "{" Then        'ｉｗｍｔｏ
                        g3.DrawString(Strings.Left(sta1, 1), fntcc, Brushes.Black, xx + suuxx, gyouy - 6 + 3)

                        If Strings.Left(sta1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            suuxx = suuxx + 18
                        Else
                            suuxx = suuxx + 18
                        End If
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) = "^" Then
                        g3.DrawString("2", fntt, Brushes.Black, xx + suuxx, gyouy)
                        suuxx = suuxx + 10
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) >= "'" And Strings.Left(sta1, 1) < ":" Then
                        g3.DrawString(Strings.Left(sta1, 1), fnt, Brushes.Black, xx + suuxx, gyouy - 6 + 7)
                        suuxx = suuxx + 15
                        bnsu = bnsu + 1
                    Else
                        g3.DrawString(Strings.Left(sta1, 1), fnt, Brushes.Black, xx + suuxx, gyouy - 6 + 7)
                        suuxx = suuxx + 23
                        bnsu = bnsu + 1
                    End If
                    sta1 = sta1.Remove(0, 1)
                Next
                g3.DrawLine(pen1b, xx + suuxx - sta.Length * 16 + 10, gyouy + 1, xx + suuxx + 5, gyouy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("@")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g3.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("¢")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                g3.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx + 3, gyouy)
                If sta.Length = 2 Then
                    g3.DrawArc(pen1b, xx + suuxx + 8, gyouy - 2, 12 * 2, 10, 185, 170)
                Else
                    g3.DrawArc(pen1b, xx + suuxx + 8, gyouy - 2, 12 * 3, 10, 185, 170)
                End If

                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                g3.DrawString("+", fonttype1, Brushes.Black, xx + suuxx + 3, gyouy - 2)
                g3.DrawString("-", fonttype1, Brushes.Black, xx + suuxx + 3, gyouy + 8)
                suuxx = suuxx + 17
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g3.DrawString("2", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g3.DrawString("3", fonttype2, Brushes.Black, xx + suuxx + 3, gyouy - 12)
                suuxx = suuxx + 12
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                ' Fraction parsing is the same as in gyou2: both "/" and the closing "#" are
                ' required, and the padding keeps st long enough for the fixed pass count.
                st = st.Remove(0, 1) + "  "
                bunretu = st.IndexOf("/")
                sta = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu + 1) + "                   　  "
                bunretu = st.IndexOf("#")
                stb = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu) + "                    　 "
                suuxx = suuxx + 2

                If sta = "0" Then
                    g3.DrawString("0", fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    suuxx = suuxx + 15
                    bnsu = bnsu + 1
                ElseIf stb = "1" Then
                    g3.DrawString(sta, fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    suuxx = suuxx + sta.Length * 15
                    bnsu = bnsu + sta.ToString().Length
                ElseIf sta.ToString().Length < stb.ToString().Length Then
                    hada = (stb.ToString().Length - sta.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0

                    For ij As Integer = 0 To sta.Length - 1
                        If sta.Substring(ij, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, hadaw + hada, gyouy - 12)
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                            w1 = hadaw
                            w2 = sta.Length - sta.IndexOf("√")
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, hadaw + hada, gyouy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, hadaw + hada, gyouy - 4)
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, hadaw + hada + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            g3.DrawString(sta.Substring(ij, 1), fonttype3, Brushes.Black, hadaw + hada, gyouy - 12 - 5 + 2)
                            hadaw = hadaw + 14
                        Else
                            g3.DrawString(sta.Substring(ij, 1), fonttype1, Brushes.Black, hadaw + hada, gyouy - 12)
                            hadaw = hadaw + 14
                        End If
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    If sta.IndexOf("√") >= 0 Then
                        g3.DrawLine(pen1b, w1 + hada, gyouy - 11, w1 + hada + 15 * w2 - 7, gyouy - 11)
                    End If

                    ' Every non-letter denominator character, including ^ and ~, is drawn as
                    ' itself in fonttype1 at the fixed 15 px pitch.
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                            g3.DrawString(stb.Substring(j, 1), fonttype3, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 12 - 5 + 2)
                        Else
                            g3.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + 15 * j, 23 + gyouy - 12)
                        End If
                    Next
                    stc = stb.ToString().Length * 13 + 5
                    g3.DrawLine(pen1b, xx + suuxx + 5, 25 + gyouy - 12, xx + suuxx + stc + 13, 25 + gyouy - 12)
                    suuxx = suuxx + stc + 7 + 5
                    bnsu = bnsu + stb.ToString().Length + 1
                Else

                    hada = (sta.ToString().Length - stb.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0


                    For ij As Integer = 0 To sta.Length - 1
                        If sta.Substring(ij, 1) = "√" Then
                            g3.DrawString("√", fonttype1, Brushes.Black, hadaw, gyouy - 12)
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            g3.DrawString("+", fonttype1, Brushes.Black, hadaw, gyouy - 14)
                            g3.DrawString("-", fonttype1, Brushes.Black, hadaw, gyouy - 4)
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            g3.DrawString("2", fonttype2, Brushes.Black, hadaw + 4, gyouy - 12)
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            g3.DrawString(sta.Substring(ij, 1), fonttype3, Brushes.Black, hadaw, gyouy - 12 - 5 + 2)
                            hadaw = hadaw + 14
                        Else
                            g3.DrawString(sta.Substring(ij, 1), fonttype1, Brushes.Black, hadaw, gyouy - 12)
                            hadaw = hadaw + 14
                        End If
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    If flg = 6 Then
                        hadaall = hadaw + 5
                        If hadaall > flgpm And flgpm > 0 Then
                            g3.DrawLine(pen1b, flghxx, gyouy - 11, flgpm, gyouy - 11)
                        Else
                            g3.DrawLine(pen1b, flghxx, gyouy - 11, hadaall, gyouy - 11)
                        End If
                    End If
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                            g3.DrawString(stb.Substring(j, 1), fonttype3, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12 - 5 + 2)
                        Else
                            g3.DrawString(stb.Substring(j, 1), fonttype1, Brushes.Black, xx + suuxx + 5 + hada + flghaface + 15 * j, 23 + gyouy - 12)
                        End If
                    Next
                    stc = sta.ToString().Length * 14 + 5
                    g3.DrawLine(pen1b, xx + suuxx + 5, 25 + gyouy - 12, xx + suuxx + stc + 7 + flg, 25 + gyouy - 12)
                    suuxx = suuxx + stc + 7 + 5 + flg - 5
                    bnsu = bnsu + sta.ToString().Length + 1
                End If
            Else
                g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy)
                '文字種による幅
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    '半角
                    suuxx = suuxx + 14
                    bnsu = bnsu + 1
                Else
                    '全角
                    If Strings.Left(st, 1) = "°" Then
                        suuxx = suuxx + 12
                    Else
                        suuxx = suuxx + 28
                    End If
                    bnsu = bnsu + 2
                End If
            End If
            ' Same wrap test and line-end punctuation handling as gyou2, drawing the punctuation
            ' on img3.
            If bnsu >= su * 2 Or suuxx > 27 * su Then         'su=漢字の数
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + suuxx, gyouy)
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                bunsuu = suuxx
                bnsu = 0
                gyouy = gyouy + gyoux
                suuxx = 0
            End If
            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        kigou.Dispose()

    End Sub


    ''' <summary>
    ''' Runs gyou2's parsing and width arithmetic on st without drawing on img. It returns syuiti,
    ''' the pen offset of the last "=" measured from the start of the line it sits on, or 0 when st
    ''' has no "=". xx and yy only feed positions that are never returned, so the result depends on
    ''' st and su alone. Callers subtract two such results to shift a later line so that its = falls
    ''' under the first line's =.
    ''' </summary>
    Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer
        Dim kigou As New Bitmap(50, 100)
        Dim gk As Graphics = Graphics.FromImage(kigou)
        Dim torimatu As Boolean = False

        Dim gyoux As Integer
        Dim gyouy As Integer
        Dim bunretu As Integer
        Dim storu As String
        Dim sta As String
        Dim stb As String
        Dim sta1 As String

        Dim syuiti As Integer
        Dim bnsu As Integer

        gyoux = 40
        gyouy = 12 + yy

        Dim suuxx As Integer
        Dim bunsuu As Integer
        Dim sta2 As String
        Dim kaisuu As Integer

        Dim hada As Integer

        Dim flg As Integer
        Dim hadaw As Integer

        Dim stc As Integer
        Dim stb1 As String
        Dim stb2 As String
        Dim hadaall As Integer
        Dim flghxx As Integer
        Dim flghaface As Integer
        Dim flgpm As Integer

        Dim w1 As Integer
        Dim w2 As Integer


        bnsu = 0
        syuiti = 0


        For kaisuu = 1 To st.Length
            If Strings.Left(st, 1) = "Þ" Then
                torimatu = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                torimatu = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, kaisuu) < "{" Then        'ｉｗｍｔｏ
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    suuxx = suuxx + 22
                Else
                    suuxx = suuxx + 15
                End If
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "=" Then
                ' Records the cursor before the = is counted, which is the spot where gyou2 draws
                ' it. The = then advances 14 px, as in gyou2.
                syuiti = suuxx
                suuxx = suuxx + 14
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("$")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                ' $, @ and ¢ runs are consumed and padded exactly as in gyou2, so the pass count
                ' stays in step. They add 32, 16 and 16 px per character.
                suuxx = suuxx + sta.Length * 32
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("(", fonttype1, Brushes.Black, -7, 0)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString(")", fonttype1, Brushes.Black, -4, 0)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("{", fonttype1, Brushes.Black, -7, 0)
                suuxx = suuxx + 11
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gk.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gk.DrawString("}", fonttype1, Brushes.Black, -4, 0)
                suuxx = suuxx + 14 - 5 + 3
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("&")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                ' The √ sign and each radicand character advance by the same amounts as in gyou2's
                ' & branch: 19 px for the sign, then 18, 10, 15 or 23 px per character.
                suuxx = suuxx + 19
                bnsu = bnsu + 1
                sta1 = sta
                For i As Integer = 1 To sta.Length
                    If Strings.Left(sta1, 1) >= "a" And Strings.Left(sta1, kaisuu) < "{" Then        'ｉｗｍｔｏ
                        If Strings.Left(sta1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                            suuxx = suuxx + 18
                        Else
                            suuxx = suuxx + 18
                        End If
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) = "^" Then
                        suuxx = suuxx + 10
                        bnsu = bnsu + 1
                    ElseIf Strings.Left(sta1, 1) >= "'" And Strings.Left(sta1, 1) < ":" Then
                        suuxx = suuxx + 15
                        bnsu = bnsu + 1
                    Else
                        suuxx = suuxx + 23
                        bnsu = bnsu + 1
                    End If
                    sta1 = sta1.Remove(0, 1)
                Next
            ElseIf Strings.Left(st, 1) = "@" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("@")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "¢" Then
                st = st.Remove(0, 1) + "   "
                bunretu = st.IndexOf("¢")
                sta = Strings.Left(st, bunretu)
                stb = ""
                For i As Integer = 1 To sta.Length + 2
                    stb = stb + " "
                Next
                st = st.Remove(0, bunretu) + stb
                If sta.Length = 2 Then
                Else
                End If

                suuxx = suuxx + sta.Length * 16
                bnsu = bnsu + sta.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                suuxx = suuxx + 17
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                suuxx = suuxx + 12
                bnsu = bnsu + 1

            ElseIf Strings.Left(st, 1) = "#" Then
                st = st.Remove(0, 1) + "  "
                bunretu = st.IndexOf("/")
                sta = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu + 1) + "                   　  "
                bunretu = st.IndexOf("#")
                stb = Strings.Left(st, bunretu)
                st = st.Remove(0, bunretu) + "                    　 "
                suuxx = suuxx + 2

                ' Fraction widths repeat gyou2's three cases: 15 px for "0", 15 px per character
                ' over a denominator of 1, otherwise the bar width plus 12 px, or plus 7 px and
                ' flg.
                If sta = "0" Then
                    suuxx = suuxx + 15
                    bnsu = bnsu + 1
                ElseIf stb = "1" Then
                    suuxx = suuxx + sta.Length * 15
                    bnsu = bnsu + sta.ToString().Length
                ElseIf sta.ToString().Length < stb.ToString().Length Then
                    hada = (stb.ToString().Length - sta.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0

                    For ij As Integer = 0 To sta.Length - 1
                        If sta.Substring(ij, 1) = "√" Then
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                            w1 = hadaw
                            w2 = sta.Length - sta.IndexOf("√")
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            hadaw = hadaw + 14
                        Else
                            hadaw = hadaw + 14
                        End If
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    If sta.IndexOf("√") > 0 Then
                    End If
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                        ElseIf stb.Substring(j, 1) = "^" Then
                        ElseIf stb.Substring(j, 1) = "ß" Then
                            torimatu = True
                        ElseIf stb.Substring(j, 1) = "á" Then
                            torimatu = True
                        Else
                            If torimatu = False Then
                            Else
                            End If
                        End If
                    Next
                    stc = stb.ToString().Length * 13 + 5
                    suuxx = suuxx + stc + 7 + 5
                    bnsu = bnsu + stb.ToString().Length + 1
                Else

                    hada = (sta.ToString().Length - stb.ToString().Length) * 7
                    hadaw = xx + suuxx + 5
                    flg = 0
                    flghxx = 0
                    hadaall = 0
                    flghaface = 0
                    flgpm = 0


                    For ij As Integer = 0 To sta.Length - 1
                        If sta.Substring(ij, 1) = "√" Then
                            flghxx = hadaw + 15 + 5
                            hadaw = hadaw + 15 + 2
                            flg = 6
                            flghaface = 2
                        ElseIf sta.Substring(ij, 1) = "Æ" Then
                            hadaw = hadaw + 14
                        ElseIf sta.Substring(ij, 1) = "^" Then
                            hadaw = hadaw + 10
                        ElseIf sta.Substring(ij, 1) >= "a" And sta.Substring(ij, 1) <= "z" Then
                            hadaw = hadaw + 14
                        Else
                            hadaw = hadaw + 14
                        End If
                        If flg = 6 Then
                            If sta.Substring(ij, 1) = "+" Or sta.Substring(ij, 1) = "-" Then
                                flgpm = hadaw + 5 - 14
                            End If
                        End If
                    Next
                    If flg = 6 Then
                        hadaall = hadaw + 5
                        If hadaall > flgpm And flgpm > 0 Then
                        Else
                        End If
                    End If
                    For j As Integer = 0 To stb.Length - 1
                        If stb.Substring(j, 1) >= "a" And stb.Substring(j, 1) <= "z" Then
                        ElseIf stb.Substring(j, 1) = "^" Then
                        ElseIf stb.Substring(j, 1) = "ß" Then
                            torimatu = True
                        ElseIf stb.Substring(j, 1) = "á" Then
                            torimatu = True
                        Else
                            If torimatu = False Then
                            Else
                            End If
                        End If
                    Next
                    stc = sta.ToString().Length * 14 + 5
                    suuxx = suuxx + stc + 7 + 5 + flg - 5
                    bnsu = bnsu + sta.ToString().Length + 1
                End If
            Else
                '文字種による幅
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    '半角
                    suuxx = suuxx + 14
                    bnsu = bnsu + 1
                Else
                    '全角
                    If Strings.Left(st, 1) = "°" Then
                        suuxx = suuxx + 12
                    Else
                        suuxx = suuxx + 28
                    End If
                    bnsu = bnsu + 2
                End If
            End If
            ' A wrap resets suuxx to 0 but leaves syuiti alone, so an "=" on a wrapped line is
            ' measured from that line's own start.
            If bnsu >= su * 2 Or suuxx > 27 * su Then         'su=漢字の数
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    st = st + " "
                    st = st.Remove(0, 1)
                End If

                bunsuu = suuxx
                bnsu = 0
                gyouy = gyouy + gyoux
                suuxx = 0
            End If
            st = st.Remove(0, 1)
        Next
        gk.Dispose()
        kigou.Dispose()
        Return syuiti
    End Function

    ''' <summary>
    ''' Builds the whole sheet once when the form opens. The top block gets the heading mondai(0)
    ''' and six problems; the second block, 1040 px lower, repeats them and adds the monstkota and
    ''' monkotas entries. moniti(1) chooses layout 1, 3, 4, 5, 6 or 7 (2 and 22 are treated as 1).
    ''' Any other value leaves only the titles and the name box.
    ''' </summary>
    Private Sub Form83_Load(sender As Object, e As EventArgs) Handles MyBase.Load

        ' RadioButton1 on Form81 selects the bold font set. Everything drawn afterwards uses these
        ' four fonttype fields.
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

        Dim xi, yi As Integer

        Dim i As Integer

        Dim stmondai As String
        Dim bunkai, bunkai2 As Integer
        Dim siraset As String
        Dim siras1, siras2, siras3, siras4, siras6 As String
        Dim sirase1, sirase2, sirase3, sirase4, sirase5 As String
        Dim sta1, sta2 As String

        Dim sta, stb, stc As String

        Dim ba As Integer
        ' Copies slots 0 to 100 of the four arrays from Form81. monstkota is later read up to
        ' index 26 (6 + 20).
        For i = 0 To 100
            mondai(i) = Form81.mondai(i)
            moniti(i) = Form81.moniti(i)
            monstkota(i) = Form81.monstkota(i)
            monkotas(i) = Form81.monkotas(i)
        Next

        If moniti(1) = 2 Or moniti(1) = 22 Then
            moniti(1) = 1
        End If
        ' Clears img to white before anything is drawn, since every later call paints over what is
        ' already there.
        g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)
        ' The title is either a fixed prefix plus TextBox1 at x = 190, or TextBox2 at x = 100.
        ' RadioButton3 adds the name line with a 550×60 box at x = 740. The same header is
        ' repeated 1040 px lower with a suffix added.
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form81.TextBox1.Text, fonttype4, Brushes.Black, 10 + 180, 10)
        Else
            g.DrawString(Form81.TextBox2.Text, fonttype4, Brushes.Black, 10 + 90, 10)
        End If
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 750 + 50, 30 + 20)
            g.DrawRectangle(pen1b, 5 + 710 + 25, 5 + 5 + 20, 500 + 50, 40 + 20)
        End If
        ' xi = 1040 is the y offset of the lower block, and yi = 70 is the x indent of the = lines
        ' in layout 1.
        xi = 1000 + 40
        yi = 60 + 10
        If Form81.RadioButton40.Checked = True Then
            g.DrawString("小テスト" + Form81.TextBox1.Text + "解答", fonttype4, Brushes.Black, 10 + 180, 10 + xi)
        Else
            g.DrawString(Form81.TextBox2.Text + "解答", fonttype4, Brushes.Black, 10 + 90, 10 + xi)
        End If
        If Form81.RadioButton3.Checked = True Then
            g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 750 + 50, 30 + 20 + xi)
            g.DrawRectangle(pen1b, 5 + 710 + 25, 5 + 5 + 20 + xi, 500 + 50, 40 + 20)
        End If

        ' Odd problems go in the left column at x = 0, y = 125 × i + 25, and even ones in the
        ' right column at x = 650, y = 125 × i - 100. So 1 and 2 share y = 150, 3 and 4 share y =
        ' 400, and 5 and 6 share y = 650: three rows 250 px apart. The label is (i) with the digit
        ' made full-width by StrConv.
        If moniti(1) = 1 Then
            gyou2(0, 60 + 30, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                End If
            Next
        End If

        ' Lower block of layout 1: each problem is followed by up to three lines, "=" +
        ' monstkota(i), (i + 10) and (i + 20), indented 70 px and placed 50, 100 and 150 px below
        ' it. Empty entries are skipped. su = 35 allows longer lines than the 30 used above.
        If moniti(1) = 1 Then

            gyou2(0, 60 + 30 + xi, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(yi + 620 + 30, 125 * i + xi - 100 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(yi + 620 + 30, 125 * i + xi + 50 - 100 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(yi + 620 + 30, 125 * i + xi + 100 - 100 + 50, "=" + monstkota(i + 20), 35)
                    End If
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(yi, 125 * i + 125 + xi - 100 + 50, "=" + monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        gyou2(yi, 125 * i + 125 + xi + 50 - 100 + 50, "=" + monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        gyou2(yi, 125 * i + 125 + xi + 100 - 100 + 50, "=" + monstkota(i + 20), 35)
                    End If
                End If
            Next
        End If


        xi = 0
        ' ba lengthens the rule under each layout-4 problem by 30 px when moniti(10) is 3.
        If moniti(10) = 3 Then
            ba = 30
        Else
            ba = 0
        End If


        ' Layout 4 expects each mondai(i) as three parts separated by two backslashes; with fewer,
        ' IndexOf returns -1 and Substring throws. In the left column the first part goes on the
        ' top line at x + 140, the second and third on the next line at x + 100 and x + 140, and a
        ' rule runs 72 px below the row top.
        If moniti(1) = 4 Then
            gyou2(0, 60 + 30, mondai(0), 20)
            For i = 1 To 6
                sta = ""
                stb = ""
                stc = ""
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stmondai = stmondai.Substring(bunkai + 1)
                bunkai = stmondai.IndexOf("\")
                stb = stmondai.Substring(0, bunkai)
                stc = stmondai.Substring(bunkai + 1)
                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(630 + 110 + 10, 125 * i + xi - 100 + 30, stb, 15)
                    gyou2(630 + 160, 125 * i + xi - 100, sta, 15)
                    gyou2(630 + 160, 125 * i + xi - 100 + 30, stc, 15)
                    g.DrawLine(pen1b, 630 + 10 + 110, 125 * i + xi - 100 + 72, 860 + 70 + ba, 125 * i + xi - 100 + 72)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(100, 125 * i + 125 - 100 + xi + 30, stb, 15)
                    gyou2(140, 125 * i + 125 - 100 + xi, sta, 15)
                    gyou2(140, 125 * i + 125 - 100 + xi + 30, stc, 15)
                    g.DrawLine(pen1b, 100, 125 * i + 125 - 100 + 72, 130 + 130 + 20 + ba, 125 * i + 125 - 100 + 72)
                End If
            Next
        End If

        yi = 0
        xi = 1000 + 40

        ' Lower block of layout 4: the same arrangement plus monkotas(i) 60 px below the row top,
        ' at the first part's x. yi is 0 here, so it shifts nothing.
        If moniti(1) = 4 Then
            gyou2(0, 60 + 30 + xi, mondai(0), 20)
            For i = 1 To 6
                sta = ""
                stb = ""
                stc = ""
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stmondai = stmondai.Substring(bunkai + 1)
                bunkai = stmondai.IndexOf("\")
                stb = stmondai.Substring(0, bunkai)
                stc = stmondai.Substring(bunkai + 1)
                If i Mod 2 = 0 Then
                    gyou2(620 + 30 + yi, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(630 + 110 + 10 + yi, 125 * i + xi - 100 + 30, stb, 15)
                    gyou2(630 + 160 + yi, 125 * i + xi - 100, sta, 15)
                    gyou2(630 + 160 + yi, 125 * i + xi - 100 + 30, stc, 15)
                    g.DrawLine(pen1b, 630 + 10 + 110 + yi, 125 * i + xi - 100 + 72, 630 + 10 + 110 + 180 + ba + yi, 125 * i + xi - 100 + 72)
                    gyou2(630 + 160 + yi, 125 * i + xi - 100 + 60, monkotas(i), 15)
                Else
                    gyou2(0 + yi, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gyou2(100 + yi, 125 * i + 125 - 100 + xi + 30, stb, 15)
                    gyou2(100 + 40 + yi, 125 * i + 125 - 100 + xi, sta, 15)
                    gyou2(100 + 40 + yi, 125 * i + 125 - 100 + xi + 30, stc, 15)
                    g.DrawLine(pen1b, 100 + yi, 125 * i + xi + 125 - 100 + 72, 100 + yi + 180 + ba, 125 * i + xi + 125 - 100 + 72)
                    gyou2(100 + 40 + yi, 125 * i + xi + 125 - 100 + 60, monkotas(i), 15)
                End If
            Next
        End If
        bunkai = 0
        bunkai2 = 20
        xi = 0
        If moniti(1) = 3 Then
            gyou2(0, 60 + 30, mondai(0), 20)
            For i = 1 To 6
                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 30)
                End If
            Next
        End If

        ' In the lower block of layout 3 the monstkota lines start on the problem's own row, yi px
        ' to the right: 300, or 350 and 420 when moniti(2) is 2 or 3. yi is not reset afterwards,
        ' so these moniti(2) tests also move everything drawn at 86 + yi in layouts 5, 6 and 7.
        xi = 1000 + 40
        If moniti(1) = 3 Then
            yi = 300
        End If
        If moniti(2) = 2 Then
            yi = 300 + 50
        End If
        If moniti(2) = 3 Then
            yi = 300 + 50 + 70
        End If

        If moniti(1) = 3 Then
            gyou2(0, 60 + 30 + xi, mondai(0), 20)
            For i = 1 To 6

                If i Mod 2 = 0 Then

                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 35)

                    ' The first line's = offset goes into bunkai, and each later line is drawn
                    ' bunkai - bunkai2 px further right so that its own = sits under the first.
                    ' For "x+1=2" the widths 15 + 14 + 14 give bunkai = 43; "=3" gives bunkai2 =
                    ' 0, so it is shifted 43 px right. When monstkota(i) is empty, bunkai keeps
                    ' its value from an earlier problem.
                    If monstkota(i) <> "" Then
                        gyou2(yi + 620 + 30, 125 * i + xi - 100, monstkota(i), 35)
                        bunkai = GyouIti(yi + 620 + 30, 125 * i + xi - 100, monstkota(i), 35)

                    End If
                    If monstkota(i + 10) <> "" Then
                        bunkai2 = GyouIti(yi + 620 + 30, 125 * i + xi - 100, monstkota(i + 10), 35)
                        gyou2(yi + 620 + 30 + bunkai - bunkai2, 125 * i + xi - 100 + 50, monstkota(i + 10).ToString, 35)
                    End If

                    If monstkota(i + 20) <> "" Then
                        bunkai2 = GyouIti(yi + 620 + 30, 125 * i + xi - 100, monstkota(i + 20), 35)
                        gyou2(yi + 620 + 30 + bunkai - bunkai2, 125 * i + xi - 100 + 100, monstkota(i + 20), 35)
                    End If

                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")  " + mondai(i), 35)
                    If monstkota(i) <> "" Then
                        gyou2(yi, 125 * i + 125 + xi - 100, monstkota(i), 35)
                        bunkai = GyouIti(yi, 125 * i + 125 + xi - 100, monstkota(i), 35)
                    End If
                    If monstkota(i + 10) <> "" Then
                        bunkai2 = GyouIti(yi, 125 * i + 125 + xi - 100, monstkota(i + 10), 35)
                        gyou2(yi + bunkai - bunkai2, 125 * i + 125 + xi - 100 + 50, monstkota(i + 10), 35)
                    End If
                    If monstkota(i + 20) <> "" Then
                        bunkai2 = GyouIti(yi, 125 * i + 125 + xi - 100, monstkota(i + 20), 35)
                        gyou2(yi + bunkai - bunkai2, 125 * i + 125 + xi - 100 + 100, monstkota(i + 20), 35)
                    End If
                End If


            Next
        End If

        xi = 0

        If moniti(1) = 5 Then
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)

                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(620 + 30 + 70, 125 * i + xi + 10 - 100, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)

                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                End If
            Next

            ' Lower block of layout 5: monkotas(i) must hold two backslash-separated parts and
            ' monstkota(i) five, or Substring throws. Right of the problem at x + 86 + yi + 200 to
            ' + 220, stc goes on the top row, siras2 and siras1 30 px down and sirase4 60 px down,
            ' with a 200 px rule at +70. monstkota(i + 10) and (i + 20) follow at +120 and +150,
            ' and the monkotas pair joined by a comma at +210.
            xi = 1000 + 40
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)
                stmondai = monkotas(i)
                bunkai = stmondai.IndexOf("\")
                sta1 = stmondai.Substring(0, bunkai)
                sta2 = stmondai.Substring(bunkai + 1)

                stmondai = monstkota(i)
                bunkai = stmondai.IndexOf("\")
                stc = stmondai.Substring(0, bunkai)
                siraset = stmondai.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                siras2 = siraset.Substring(0, bunkai)
                siraset = siraset.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                siras1 = siraset.Substring(0, bunkai)
                siraset = siraset.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                sirase4 = siraset.Substring(0, bunkai)
                siras6 = siraset.Substring(bunkai + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(620 + 30, 125 * i + xi - 100, "(10)", 35)
                    Else
                        gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    End If
                    gkakko(620 + 30 + 70, 125 * i + xi - 100 + 10, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 620 + 30 + 400, 125 * i + xi - 100 + 210, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100, stc, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 30, siras1, 20)
                    gyou2(86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 30, siras2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 60, sirase4, 20)
                    ' Only sirase4 is trimmed before the comparison, so a siras6 with surrounding
                    ' spaces counts as different and is drawn.
                    If sirase4.Trim() <> siras6 Then
                        gyou2(86 + yi + 620 + 30 + 250 + 70, 125 * i + xi - 100 + 60 + 30, siras6, 20)
                    End If
                    gyou2(86 + yi + 620 + 30 + 250, 125 * i + xi - 100 + 90 + 30, monstkota(i + 10), 20)
                    gyou2(86 + yi + 620 + 30 + 250 + 70, 125 * i + xi - 100 + 90 + 60, monstkota(i + 20), 20)
                    g.DrawLine(pen1b, 86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 70, 86 + yi + 620 + 30 + 400, 125 * i + xi - 100 + 70)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 400, 125 * i + 125 + xi - 100 + 210, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100, stc, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 30, siras1, 20)
                    gyou2(86 + yi + 200, 125 * i + 125 + xi - 100 + 30, siras2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 60, sirase4, 20)
                    If sirase4.Trim() <> siras6 Then
                        gyou2(86 + yi + 250 + 70, 125 * i + 125 + xi - 100 + 60 + 30, siras6, 20)
                    End If
                    gyou2(86 + yi + 250, 125 * i + 125 + xi - 100 + 90 + 30, monstkota(i + 10), 20)
                    gyou2(86 + yi + 250 + 70, 125 * i + 125 + xi - 100 + 90 + 60, monstkota(i + 20), 20)
                    g.DrawLine(pen1b, 86 + yi + 200, 125 * i + 125 + xi - 100 + 70, 86 + yi + 400, 125 * i + 125 + xi - 100 + 70)
                End If
            Next
        End If

        If moniti(1) = 6 Then
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(620 + 30, 125 * i + xi - 100, "(10)", 35)
                    Else
                        gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    End If
                    gkakko(620 + 30 + 70, 125 * i + xi - 100 + 10, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                End If
            Next

            ' Lower block of layout 6: monstkota(i) holds three backslash-separated parts. stc,
            ' sirase4 and sirase2 go on rows 0, 30 and 60, the last two shifted by bunkai -
            ' bunkai2 so that their = lines up under stc's. monstkota(i + 10) follows at +90 and
            ' the monkotas pair at +130. The y values passed to GyouIti differ between the two
            ' columns but do not affect the shift.
            xi = 1000 + 40
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)
                stmondai = monkotas(i)
                bunkai = stmondai.IndexOf("\")
                sta1 = stmondai.Substring(0, bunkai)
                sta2 = stmondai.Substring(bunkai + 1)

                stmondai = monstkota(i)
                bunkai = stmondai.IndexOf("\")
                stc = stmondai.Substring(0, bunkai)
                siraset = stmondai.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                sirase4 = siraset.Substring(0, bunkai)
                sirase2 = siraset.Substring(bunkai + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(620 + 30, 125 * i + xi - 100, "(10)", 35)
                    Else
                        gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    End If
                    gkakko(620 + 30 + 70, 125 * i + xi - 100 + 10, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 620 + 30 + 400, 125 * i + xi - 100 + 130, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100, stc, 20)
                    bunkai = GyouIti(86 + yi + 620 + 30 + 220, 125 * i + xi - 100, stc, 20)
                    bunkai2 = GyouIti(86 + yi + 620 + 30 + 220, 125 * i + xi - 100, sirase4, 20)
                    gyou2(86 + yi + 620 + 30 + 220 + bunkai - bunkai2, 125 * i + xi - 100 + 30, sirase4, 20)
                    bunkai2 = GyouIti(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 60, sirase2, 20)
                    gyou2(86 + yi + 620 + 30 + 220 + bunkai - bunkai2, 125 * i + xi - 100 + 60, sirase2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 90, monstkota(i + 10), 20)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 400, 125 * i + 125 + xi - 100 + 130, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100, stc, 20)
                    bunkai = GyouIti(86 + yi + 220, 125 * i + xi - 100, stc, 20)
                    bunkai2 = GyouIti(86 + yi + 220, 125 * i + xi - 100 + 125 + 30, sirase4, 20)
                    gyou2(86 + yi + 220 + bunkai - bunkai2, 125 * i + 125 + xi - 100 + 30, sirase4, 20)
                    bunkai2 = GyouIti(86 + yi + 220, 125 * i + xi - 100 + 125 + 60, sirase2, 20)
                    gyou2(86 + yi + 220 + bunkai - bunkai2, 125 * i + 125 + xi - 100 + 60, sirase2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 90, monstkota(i + 10), 20)
                End If
            Next

        End If

        If moniti(1) = 7 Then
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)

                If i Mod 2 = 0 Then
                    If i = 10 Then
                        gyou2(620 + 30, 125 * i + xi - 100, "(10)", 35)
                    Else
                        gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    End If
                    gkakko(620 + 30 + 70, 125 * i + xi - 100 + 10, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                End If
            Next

            ' Lower block of layout 7 needs five parts in monstkota(i) and five in monstkota(i +
            ' 10). Each set fills a block: the first part at +220, the second at +220 and the
            ' third at +200 one row 30 px down, the fourth at +220 a further 30 px down, the fifth
            ' at +470 20 px above the fourth, and a rule from +200 to +450 beneath. The second
            ' block sits 100 px below the first, and the monkotas pair goes at +350, 200 px down.
            xi = 1000 + 40
            gyou2(0, 60 + 30 + xi, mondai(0), 25)
            For i = 1 To 6
                stmondai = mondai(i)
                bunkai = stmondai.IndexOf("\")
                sta = stmondai.Substring(0, bunkai)
                stb = stmondai.Substring(bunkai + 1)
                stmondai = monkotas(i)
                bunkai = stmondai.IndexOf("\")
                sta1 = stmondai.Substring(0, bunkai)
                sta2 = stmondai.Substring(bunkai + 1)

                stmondai = monstkota(i)
                bunkai = stmondai.IndexOf("\")
                stc = stmondai.Substring(0, bunkai)
                siraset = stmondai.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                siras1 = siraset.Substring(0, bunkai)
                siraset = siraset.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                siras2 = siraset.Substring(0, bunkai)
                siraset = siraset.Substring(bunkai + 1)
                bunkai = siraset.IndexOf("\")
                siras3 = siraset.Substring(0, bunkai)
                siras4 = siraset.Substring(bunkai + 1)

                stmondai = monstkota(i + 10)
                bunkai = stmondai.IndexOf("\")
                sirase1 = stmondai.Substring(0, bunkai)
                stmondai = stmondai.Substring(bunkai + 1)
                bunkai = stmondai.IndexOf("\")
                sirase2 = stmondai.Substring(0, bunkai)
                stmondai = stmondai.Substring(bunkai + 1)
                bunkai = stmondai.IndexOf("\")
                sirase3 = stmondai.Substring(0, bunkai)
                stmondai = stmondai.Substring(bunkai + 1)
                bunkai = stmondai.IndexOf("\")
                sirase4 = stmondai.Substring(0, bunkai)
                sirase5 = stmondai.Substring(bunkai + 1)
                If i Mod 2 = 0 Then
                    gyou2(620 + 30, 125 * i + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(620 + 30 + 70, 125 * i + xi - 100 + 10, 150)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100, sta, 20)
                    gyou2(86 + yi + 620 + 30, 125 * i + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 620 + 30 + 350, 125 * i + xi - 100 + 200, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100, stc, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 30, siras1, 20)
                    gyou2(86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 30, siras2, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 60, siras3, 20)
                    gyou2(86 + yi + 620 + 30 + 220 + 250, 125 * i + xi - 100 + 60 - 20, siras4, 20)
                    g.DrawLine(pen1b, 86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 70, 86 + yi + 620 + 30 + 450, 125 * i + xi - 100 + 70)

                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 100, sirase1, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 130, sirase2, 20)
                    gyou2(86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 130, sirase3, 20)
                    gyou2(86 + yi + 620 + 30 + 220, 125 * i + xi - 100 + 160, sirase4, 20)
                    gyou2(86 + yi + 620 + 30 + 220 + 250, 125 * i + xi - 100 + 160 - 20, sirase5, 20)
                    g.DrawLine(pen1b, 86 + yi + 620 + 30 + 200, 125 * i + xi - 100 + 170, 86 + yi + 620 + 30 + 450, 125 * i + xi - 100 + 170)
                Else
                    gyou2(0, 125 * i + 125 + xi - 100, "(" + StrConv(i.ToString(), vbWide) + ")", 35)
                    gkakko(70, 125 * i + 125 + xi - 100 + 10, 150)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100, sta, 20)
                    gyou2(86 + yi, 125 * i + 125 + xi - 100 + 55, stb, 20)
                    gyou2(86 + yi + 350, 125 * i + 125 + xi - 100 + 200, sta1 + "," + sta2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100, stc, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 30, siras1, 20)
                    gyou2(86 + yi + 200, 125 * i + 125 + xi - 100 + 30, siras2, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 60, siras3, 20)
                    gyou2(86 + yi + 220 + 250, 125 * i + 125 + xi - 100 + 60 - 20, siras4, 20)

                    g.DrawLine(pen1b, 86 + yi + 200, 125 * i + 125 + xi - 100 + 70, 86 + yi + 450, 125 * i + 125 + xi - 100 + 70)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 100, sirase1, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 130, sirase2, 20)
                    gyou2(86 + yi + 200, 125 * i + 125 + xi - 100 + 130, sirase3, 20)
                    gyou2(86 + yi + 220, 125 * i + 125 + xi - 100 + 160, sirase4, 20)
                    gyou2(86 + yi + 220 + 250, 125 * i + 125 + xi - 100 + 160 - 20, sirase5, 20)
                    g.DrawLine(pen1b, 86 + yi + 200, 125 * i + 125 + xi - 100 + 170, 86 + yi + 450, 125 * i + 125 + xi - 100 + 170)

                End If

            Next

        End If
        ' Shows the finished img; the print handler and the clipboard copy both take their image
        ' from PictureBox1.
        PictureBox1.Image = img
    End Sub

    ''' <summary>
    ''' Asks for confirmation, then puts the displayed image on the clipboard. Passing True keeps
    ''' the data there after the application closes. Answering No returns without copying.
    ''' </summary>
    Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
        Dim Ans As DialogResult
        Ans = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)
        If Ans = DialogResult.Yes Then
            With PictureBox1
                If Not .Image Is Nothing Then
                    Clipboard.SetDataObject(.Image, True)
                End If
            End With
            MessageBox.Show("クリックボードにコピーしました。")
        Else
            Exit Sub
        End If
    End Sub
End Class
