' Renders a marked-up string onto g at a given point, advancing a pixel cursor and wrapping lines.
' Gyou2 reads the string from the front: each pass consumes one character or one whole delimited
' token, draws it, and moves the cursor. Token kinds include fractions, roots, raised digits,
' stretched brackets and arcs. LenB counts Shift_JIS bytes, which Gyou2 uses to tell half-width
' characters from full-width ones when it measures line length. Gkakko separately draws a
' vertically stretched brace onto the same g. All drawing relies on the form's shared g, fonts and
' pen1b.
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Returns the Shift_JIS byte count, which is 1 per half-width character and 2 per full-width
    ''' one; for example, "A" gives 1 and "あ" gives 2.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    ''' <summary>
    ''' Draws a tall "{" on g, stretched to height bai at a fixed 30 width, shifted up-left by (10, 13).
    ''' </summary>
    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        ' A new Bitmap starts transparent, so it is painted white first; this way the scaled copy
        ' covers whatever lies beneath it.
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The source is 30 by 60 and the target is 30 by bai, so only the height is scaled; for
        ' example, bai = 120 doubles the glyph vertically.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()

    End Sub

    ''' <summary>
    ''' Draws st starting at (xx, yy) and wraps to a new line once about su full-width characters
    ''' have been placed. The cursor i counts pixels from xx, and j counts width units, where
    ''' half-width adds 1 and full-width adds 2.
    ''' </summary>
    Public Sub Gyou2(xx As Integer, yy As Integer, st As String, su As Integer)
        Dim i1 As Integer
        Dim i2 As Integer
        Dim kona As Integer
        Dim bunshi As Integer
        Dim bunbo As Integer
        Dim ketalen As Integer
        Dim kino As Integer
        Dim x As Integer
        Dim x1 As Integer
        Dim x2 As Integer
        Dim x0 As Integer
        Dim x3 As Integer
        Dim x4 As Integer
        Dim rlen As Integer
        Dim xst As String
        Dim rt As String

        Dim kp As String
        Dim ks As String

        ' This scratch bitmap is reused for every stretched bracket, so each use repaints it white
        ' before drawing.
        Dim bp As New Bitmap(50, 100)
        Dim gp As Graphics = Graphics.FromImage(bp)

        ' Empty input draws nothing, but the scratch bitmap and its Graphics are still released.
        If st = "" Then gp.Dispose() : bp.Dispose() : Exit Sub
        Dim fugo As Boolean = False
        ' The line pitch: each wrap moves yy down 40 pixels.
        Dim p = 40
        ' Moves yy down 12 so that raised glyphs drawn at yy - 12 land on the caller's original y.
        yy = 12 + yy
        Dim i As Integer
        Dim j As Integer
        Dim k As Integer
        i = 0
        j = 0
        ' The upper bound is taken once from the original length, while st shrinks by one
        ' character at the end of each pass. Multi-character tokens pad st with spaces so it never
        ' runs dry. For example, "$ab$" is drawn in pass 1, and passes 2 to 4 consume padding
        ' spaces, which draw blank but still advance i.
        For k = 1 To st.Length
            ' These two markers only switch fugo; nothing is drawn for them and the cursor does
            ' not move. fugo lowers later plain denominator characters in fractions.
            If Strings.Left(st, 1) = "Þ" Then
                fugo = True
            ElseIf Strings.Left(st, 1) = "Ý" Then
                fugo = False
            ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, k) < "{" Then
                ' Lowercase letters use fntcc, drawn 4 pixels above the baseline; m and w get a
                ' wider 22-pixel advance.
                g.DrawString(Strings.Left(st, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
                    i = i + 22
                Else
                    i = i + 15
                End If
                j = j + 1
            ElseIf Strings.Left(st, 1) = "$" Then
                ' Starts a $...$ run. The opening $ is dropped, the text up to the closing $
                ' becomes rt, and that text is cut from st so the closing $ is left at the front
                ' for the final removal. A closing $ must follow, because otherwise IndexOf gives
                ' -1 and Strings.Left rejects it.
                st = st.Remove(0, 1) + "   "
                i1 = st.IndexOf("$")
                rt = Strings.Left(st, i1)
                xst = ""
                For x = 1 To rt.Length + 2
                    xst += " "
                Next
                st = st.Remove(0, i1) + xst
                g.DrawString(rt, fnti, Brushes.Black, xx + i + 3, yy)
                ' The run is drawn in fnti as one string, with a flat advance of 32 pixels per
                ' character.
                i = i + rt.Length * 32
                j = j + rt.Length
            ElseIf Strings.Left(st, 1) = "Ò" Then
                ' The digit is raised 12 pixels above the baseline.
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "~" Then
                ' The digit is drawn in fntt at the baseline rather than raised.
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "¡" Then
                g.DrawString("4", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Í" Then
                ' The bracket is drawn into the 50 by 100 scratch bitmap, then copied at 50 by
                ' 200, which doubles its height so it spans a taller line.
                gp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gp.DrawString("(", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bp, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ì" Then
                gp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gp.DrawString(")", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bp, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ú" Then
                gp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gp.DrawString("{", fnt, Brushes.Black, -7, 0)
                g.DrawImage(bp, xx + i + 5, yy - 12, 50, 200)
                i = i + 11
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ù" Then
                gp.FillRectangle(Brushes.White, 0, 0, 50, 100)
                gp.DrawString("}", fnt, Brushes.Black, -4, 0)
                g.DrawImage(bp, xx + i + 3, yy - 12, 50, 200)
                i = i + 14 - 5 + 3
                j = j + 1
            ElseIf Strings.Left(st, 1) = "&" Then
                ' Handles an &...& root. The content is parsed the same way as the $ run. The √ is
                ' drawn first, then each content character is drawn after it, and a line is drawn
                ' over that content afterwards.
                st = st.Remove(0, 1) + "   "
                i1 = st.IndexOf("&")
                rt = Strings.Left(st, i1)
                xst = ""
                For x = 1 To rt.Length + 2
                    xst += " "
                Next
                st = st.Remove(0, i1) + xst
                g.DrawString("√", fnt, Brushes.Black, xx + i + 3, yy)
                i = i + 22
                x3 = i
                ' This loop consumes rt one character per pass, so each test looks at its current
                ' first character.
                For x = 1 To rt.Length
                    If Strings.Left(rt, 1) >= "a" And Strings.Left(rt, k) < "{" Then
                        g.DrawString(Strings.Left(rt, 1), fntcc, Brushes.Black, xx + i, yy - 6 + 2)
                        If Strings.Left(rt, 1) = "m" Or Strings.Left(rt, 1) = "w" Then
                            i = i + 22
                        Else
                            i = i + 15
                        End If
                        j = j + 1
                    ElseIf Strings.Left(rt, 1) = "^" Then
                        g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                        i = i + 12
                        j = j + 1
                    Else
                        g.DrawString(Strings.Left(rt, 1), fnt, Brushes.Black, xx + i, yy)
                        ' Characters that pass this range test get a 14-pixel advance; all others
                        ' get 28.
                        If Strings.Left(rt, 1) >= "(" And Strings.Left(rt, k) < ":" Then
                            i = i + 14
                            j = j + 1
                        Else
                            i = i + 28
                            j = j + 1
                        End If
                    End If
                    rt = rt.Remove(0, 1)
                Next
                ' The line starts at x3, just after the √, and ends at the cursor after the last
                ' content character.
                g.DrawLine(pen1b, xx + x3, yy + 1, xx + i, yy + 1)
            ElseIf Strings.Left(st, 1) = "@" Then

                st = st.Remove(0, 1) + "   "
                i1 = st.IndexOf("@")
                rt = Strings.Left(st, i1)
                xst = ""
                For x = 1 To rt.Length + 2
                    xst += " "
                Next
                st = st.Remove(0, i1) + xst
                ' The @...@ run is drawn as one string in fnt at 16 pixels per character.
                g.DrawString(rt, fnt, Brushes.Black, xx + i + 3, yy)
                i = i + rt.Length * 16
                j = j + rt.Length
            ElseIf Strings.Left(st, 1) = "¢" Then

                st = st.Remove(0, 1) + "   "
                i1 = st.IndexOf("¢")
                rt = Strings.Left(st, i1)
                xst = ""
                For x = 1 To rt.Length + 2
                    xst += " "
                Next
                st = st.Remove(0, i1) + xst
                g.DrawString(rt, fnt, Brushes.Black, xx + i + 3, yy)
                ' The arc spans 185 to 355 degrees, so it bulges upward over the text. It is 24
                ' pixels wide for two-character content and 36 pixels wide otherwise.
                If rt.Length = 2 Then
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 24, 10, 185, 170)
                Else
                    g.DrawArc(pen1b, xx + i + 8, yy - 2, 36, 10, 185, 170)

                End If
                i = i + rt.Length * 16
                j = j + rt.Length
            ElseIf Strings.Left(st, 1) = "Æ" Then
                ' A plus is drawn 2 pixels up and a minus 8 pixels down at the same x, stacked
                ' into one 17-pixel glyph.
                g.DrawString("+", fnt, Brushes.Black, xx + i + 3, yy - 2)
                g.DrawString("-", fnt, Brushes.Black, xx + i + 3, yy + 8)
                i = i + 17
                j = j + 1
            ElseIf Strings.Left(st, 1) = "^" Then
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ò" Then
                g.DrawString("2", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "Ó" Then
                g.DrawString("3", fntt, Brushes.Black, xx + i + 3, yy - 12)
                i = i + 12
                j = j + 1
            ElseIf Strings.Left(st, 1) = "#" Then
                ' Parses a #numerator/denominator# fraction into kp and ks. The / and the closing
                ' # must both be present. Each removal is padded so the fixed-count outer loop
                ' keeps having characters; the closing # is left at the front for the final
                ' removal.
                st = st.Remove(0, 1) + "  "
                i1 = st.IndexOf("/")
                kp = Strings.Left(st, i1)
                st = st.Remove(0, i1 + 1) + "                   　  "
                i2 = st.IndexOf("#")
                ks = Strings.Left(st, i2)
                st = st.Remove(0, i2) + "                    　 "
                ' A fraction always starts 2 pixels after the previous glyph.
                i = i + 2
                ' A numerator of "0" is drawn as a lone 0 with no bar.
                If kp = "0" Then
                    g.DrawString("0", fnt, Brushes.Black, xx + i, yy)
                    i = i + 15
                    j = j + 1
                Else


                    ' A denominator of "1" is dropped, and the numerator is drawn inline at 15
                    ' pixels per character.
                    If ks = "1" Then
                        g.DrawString(kp, fnt, Brushes.Black, xx + i, yy)
                        i = i + kp.Length * 15
                        j = j + kp.ToString.Length
                    Else
                        If kp.ToString.Length < ks.ToString.Length Then
                            ' kona is half a 14-pixel character per extra denominator character,
                            ' which centres the shorter numerator. For example, kp "1" over ks
                            ' "123" gives kona = 14.
                            kona = (ks.ToString.Length - kp.ToString.Length) * 7
                            x2 = xx + i + 5
                            x0 = 0
                            x1 = 0
                            bunbo = 0
                            kino = 0
                            bunshi = 0
                            For x4 = 0 To kp.Length - 1
                                ' A √ in the numerator moves the next glyph 17 pixels right. x3
                                ' records where the overline begins, and rlen counts the
                                ' characters from the √ to the end of kp, which sets the overline
                                ' length.
                                If kp.Substring(x4, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, x2 + kona, yy - 12)
                                    x1 = x2 + 15 + 5
                                    x2 = x2 + 15 + 2
                                    x0 = 6
                                    kino = 2
                                    x3 = x2
                                    rlen = kp.Length - kp.IndexOf("√")
                                ElseIf kp.Substring(x4, 1) = "Æ" Then
                                    g.DrawString("+", fnt, Brushes.Black, x2 + kona, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, x2 + kona, yy - 4)
                                    x2 = x2 + 14
                                ElseIf kp.Substring(x4, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, x2 + kona + 4, yy - 12)
                                    x2 = x2 + 10
                                ElseIf kp.Substring(x4, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, x2 + kona + 4, yy - 12)
                                    x2 = x2 + 10
                                ElseIf kp.Substring(x4, 1) >= "a" And kp.Substring(x4, 1) <= "z" Then
                                    g.DrawString(kp.Substring(x4, 1), fntcc, Brushes.Black, x2 + kona, yy - 12 - 5 + 2)
                                    x2 = x2 + 14
                                Else
                                    g.DrawString(kp.Substring(x4, 1), fnt, Brushes.Black, x2 + kona, yy - 12)
                                    x2 = x2 + 14
                                End If

                                If x0 = 6 Then
                                    If kp.Substring(x4, 1) = "+" Or kp.Substring(x4, 1) = "-" Then
                                        bunshi = x2 + 5 - 14
                                    End If
                                End If
                            Next x4
                            If kp.IndexOf("√") >= 0 Then
                                ' The overline is drawn at yy - 11, just above the raised
                                ' numerator, and is about 15 pixels long per character from the √
                                ' onward.
                                g.DrawLine(pen1b, x3 + kona, yy - 11, x3 + kona + 15 * rlen - 7, yy - 11)
                            End If
                            ' Denominator characters sit 23 pixels below the numerator on a
                            ' 15-pixel grid that starts at xx + i + 5.
                            For x1 = 0 To ks.Length - 1
                                If ks.Substring(x1, 1) >= "a" And ks.Substring(x1, 1) <= "z" Then
                                    g.DrawString(ks.Substring(x1, 1), fntcc, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 12 - 5 + 2)
                                ElseIf ks.Substring(x1, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 12 + 2)
                                ElseIf ks.Substring(x1, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 12 + 2)
                                ElseIf ks.Substring(x1, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 8)
                                    fugo = True
                                    g.DrawLine(pen1b, xx + i + 15 + 15 * (x1 + 1), 25 + yy - 9, xx + i + 15 + 15 * (x1 + 1) + 10, 25 + yy - 9)
                                ElseIf ks.Substring(x1, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 8)
                                    fugo = True
                                    g.DrawLine(pen1b, xx + i + 15 + 15 * (x1 + 1), 25 + yy - 9, xx + i + 15 + 15 * (x1 + 1) + 25, 25 + yy - 9)
                                Else

                                    If fugo = False Then
                                        g.DrawString(ks.Substring(x1, 1), fnt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 12)
                                    Else
                                        g.DrawString(ks.Substring(x1, 1), fnt, Brushes.Black, xx + i + 5 + 15 * x1, 23 + yy - 8)
                                    End If


                                End If
                            Next x1
                            ' The bar follows the longer denominator. For example, ks "12" gives
                            ' ketalen = 31, a bar from xx+i+5 to xx+i+44, and an advance of 43.
                            ketalen = ks.ToString.Length * 13 + 5
                            g.DrawLine(pen1b, xx + i + 5, (25 + yy - 12), xx + i + ketalen + 13, (25 + yy - 12))
                            i = i + ketalen + 7 + 5
                            j = j + ks.ToString.Length + 1
                        Else
                            ' The numerator is at least as long as the denominator, so kona now
                            ' shifts the denominator right to centre it under the numerator.
                            kona = (kp.ToString.Length - ks.ToString.Length) * 7
                            x2 = xx + i + 5
                            x0 = 0
                            x1 = 0
                            bunbo = 0
                            kino = 0
                            bunshi = 0
                            For x4 = 0 To kp.Length - 1
                                If kp.Substring(x4, 1) = "√" Then
                                    g.DrawString("√", fnt, Brushes.Black, x2, yy - 12)
                                    x1 = x2 + 15 + 5
                                    x2 = x2 + 15 + 2
                                    x0 = 6
                                    kino = 2


                                ElseIf kp.Substring(x4, 1) = "Æ" Then

                                    g.DrawString("+", fnt, Brushes.Black, x2, yy - 14)
                                    g.DrawString("-", fnt, Brushes.Black, x2, yy - 4)
                                    x2 = x2 + 14
                                ElseIf kp.Substring(x4, 1) = "^" Then

                                    g.DrawString("2", fntt, Brushes.Black, x2 + 4, yy - 12)
                                    x2 = x2 + 10
                                ElseIf kp.Substring(x4, 1) = "~" Then

                                    g.DrawString("3", fntt, Brushes.Black, x2 + 4, yy - 12)
                                    x2 = x2 + 10
                                ElseIf kp.Substring(x4, 1) >= "a" And kp.Substring(x4, 1) <= "z" Then
                                    g.DrawString(kp.Substring(x4, 1), fntcc, Brushes.Black, x2, yy - 12 - 5)
                                    x2 = x2 + 14
                                Else
                                    g.DrawString(kp.Substring(x4, 1), fnt, Brushes.Black, x2, yy - 12)
                                    x2 = x2 + 14
                                End If
                                If x0 = 6 Then
                                    If kp.Substring(x4, 1) = "+" Or kp.Substring(x4, 1) = "-" Then
                                        ' bunshi ends up at the last + or - seen after the √ and
                                        ' marks where the overline should stop.
                                        bunshi = x2 + 5 - 14
                                    End If
                                End If
                            Next x4
                            ' With a root present, the overline runs from just past the √ to the
                            ' recorded sign if there is one, or else to the end of the numerator.
                            ' For example, with "√2+1" the line stops at the +.
                            If x0 = 6 Then
                                bunbo = x2 + 5
                                If bunbo > bunshi And bunshi > 0 Then
                                    g.DrawLine(pen1b, x1, yy - 11, bunshi, yy - 11)
                                Else
                                    g.DrawLine(pen1b, x1, yy - 11, bunbo, yy - 11)

                                End If
                            End If
                            ' The denominator is shifted by kona and by a further 2 pixels (kino)
                            ' when the numerator holds a root.
                            For x1 = 0 To ks.Length - 1
                                If ks.Substring(x1, 1) >= "a" And ks.Substring(x1, 1) <= "z" Then
                                    g.DrawString(ks.Substring(x1, 1), fntcc, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 12 - 5 + 2)
                                ElseIf ks.Substring(x1, 1) = "^" Then
                                    g.DrawString("2", fntt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 12 + 2)
                                ElseIf ks.Substring(x1, 1) = "~" Then
                                    g.DrawString("3", fntt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 12 + 2)
                                ElseIf ks.Substring(x1, 1) = "ß" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 8)
                                    fugo = True
                                    g.DrawLine(pen1b, xx + i + 15 + kona + kino + 15 * (x1 + 1), 25 + yy - 9, xx + i + 15 + kona + kino + 15 * (x1 + 1) + 10, 25 + yy - 9)
                                ElseIf ks.Substring(x1, 1) = "á" Then
                                    g.DrawString("√", fnt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 8)
                                    fugo = True
                                    g.DrawLine(pen1b, xx + i + 15 + kona + kino + 15 * (x1 + 1), 25 + yy - 9, xx + i + 15 + kona + kino + 15 * (x1 + 1) + 25, 25 + yy - 9)
                                Else
                                    If fugo = False Then
                                        g.DrawString(ks.Substring(x1, 1), fnt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 12)
                                    Else
                                        g.DrawString(ks.Substring(x1, 1), fnt, Brushes.Black, xx + i + 5 + kona + kino + 15 * x1, 23 + yy - 8)
                                    End If
                                End If
                            Next x1
                            ' The bar follows the numerator and is 6 pixels longer when it has a
                            ' root. For example, kp "12" with no root gives ketalen = 33 and a bar
                            ' to xx+i+40, and i also advances by 40.
                            ketalen = kp.ToString.Length * 14 + 5
                            g.DrawLine(pen1b, xx + i + 5, (25 + yy - 12), xx + i + ketalen + 7 + x0, (25 + yy - 12))
                            i = i + ketalen + 7 + 5 + x0 - 5
                            j = j + kp.ToString.Length + 1
                        End If
                    End If
                End If
            Else
                ' Any character not matched above is drawn as is in fnt.
                g.DrawString(Strings.Left(st, 1), fnt, Brushes.Black, xx + i, yy)

                ' When LenB equals the length, the character is single-byte in Shift_JIS, so it
                ' advances 14 pixels and counts 1 unit. Wide characters advance 28 pixels and
                ' count 2 units.
                If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
                    i = i + 14
                    j = j + 1
                ElseIf Strings.Left(st, 1) = "°" Then
                    i = i + 12
                    j = j + 2
                Else
                    i = i + 28
                    j = j + 2
                End If
            End If
            ' Wrapping is triggered by either limit. For example, with su = 10 a line breaks after
            ' 20 width units or once the cursor passes 270 pixels.
            If j >= su * 2 Or i > 27 * su Then
                ' If the next character is closing punctuation, it is drawn at the end of this
                ' line instead of starting the next one.
                If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
                    g.DrawString(Mid(st, 2, 1), fnt, Brushes.Black, xx + i, yy)
                    ' Padding and then dropping the current character leaves the punctuation at
                    ' the front, where the final removal consumes it without drawing it again.
                    st += " "
                    st = st.Remove(0, 1)

                End If
                x = i
                j = 0
                ' The next line starts at the left edge, 40 pixels lower, with the width count
                ' reset.
                yy = yy + p
                i = 0
            End If

            ' Removes the current first character so the next pass sees the following one.
            st = st.Remove(0, 1)
        Next
        ' The scratch Graphics is released before the bitmap it draws on.
        gp.Dispose()
        bp.Dispose()
    End Sub

End Class
