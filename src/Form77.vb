' Builds a two-part worksheet on one 1310x1940 bitmap and shows it in PictureBox1. Form77_Load
' copies question strings, layout codes and choices from Form71 and selects a bold or regular font
' set. It draws four questions in the top half and repeats them with their answers in the bottom
' half, which starts 1040 px lower. gyou2 turns each string, with its inline marker characters for
' fractions, roots, small digits and tall brackets, into glyphs on the shared Graphics g. GyouIti
' repeats gyou2's width arithmetic without drawing so that answer lines can line up their "=".
' Button1 prints the finished image on one page, and clicking the picture copies it to the
' clipboard.
Imports System.Windows.Forms.Design
Imports System.Drawing.Printing

Public Class Form77
	Dim memoryImage As Bitmap
	Public canvas As New Bitmap(1310, 1940)
	Public gc As Graphics = Graphics.FromImage(canvas)
	''' <summary>
	''' Main sheet. Form77_Load and gyou2/gkakko draw into it through g, and it becomes
	''' PictureBox1.Image. Its 1940 px height holds the question half (from y = 0) and the answer
	''' half (from y = 1040).
	''' </summary>
	Dim img As New Bitmap(1310, 1940) '仮想キャンバスへ
	Dim g As Graphics = Graphics.FromImage(img)
	Dim img2 As New Bitmap(600, 600) '仮想キャンバスへ
	Dim g2 As Graphics = Graphics.FromImage(img2)
	''' <summary>
	''' Smaller 300x600 surface. gyou23 and kakko draw into it through g3 instead of the main sheet.
	''' </summary>
	Dim img3 As New Bitmap(300, 600) '仮想キャンバスへ
	Dim g3 As Graphics = Graphics.FromImage(img3)
	Dim pic As New Bitmap(600, 600) '写真用
	Dim pg As Graphics = Graphics.FromImage(pic)


	''' <summary>
	''' Font pool. Form77_Load copies either the bold or the regular members into fonttype1 to
	''' fonttype4, and the layout routines draw with those four fields.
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
	''' pen1b draws the sheet's thin strokes: fraction bars, root overlines, arcs and the name box
	''' frame.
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
	''' These arrays are filled from Form71's arrays of the same names for indexes 0 to 100 on load.
	''' monstkota is read at dai(i), dai(i)+10 and dai(i)+20, so it holds up to three answer lines
	''' per question at a stride of 10.
	''' </summary>
	Public moniti(100) As Integer
	Public monkotas(100) As String
	Public mondai(120) As String
	Public monstkota(100) As String
	Public monnum As Integer
	''' <summary>
	''' These are Nothing until Form77_Load assigns them, so gyou2, gyou23 and GyouIti depend on
	''' Load having run first.
	''' </summary>
	Dim fonttype1, fonttype2, fonttype3, fonttype4 As Font

	''' <summary>
	''' Returns the Shift_JIS byte count. gyou2 compares it with the character count to tell
	''' one-byte characters such as "a" (1 byte) from full-width ones (2 bytes) and so pick a 14 or
	''' 28 px advance.
	''' </summary>
	Public Shared Function LenB(ByVal stTarget As String) As Integer
		Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
	End Function

	''' <summary>
	''' Last iLength characters, or the whole string when iLength is larger, e.g. ("abcde", 2) gives
	''' "de" and ("ab", 5) gives "ab". A negative iLength makes Substring start past the end, which
	''' throws.
	''' </summary>
	Public Shared Function sRight(ByVal stTarget As String,
		ByVal iLength As Integer) As String

		If iLength > stTarget.Length Then
			Return stTarget
		Else
			Return stTarget.Substring(stTarget.Length - iLength)
		End If
	End Function

	''' <summary>
	''' First iLength characters, or the whole string when iLength is larger, e.g. ("abcde", 2)
	''' gives "ab". A negative iLength makes Substring throw.
	''' </summary>
	Public Shared Function sLeft(ByVal stTarget As String,
ByVal iLength As Integer) As String

		If iLength > stTarget.Length Then
			Return stTarget
		Else
			Return stTarget.Substring(0, iLength)
		End If
	End Function
	''' <summary>
	''' The print dialog comes first, then the page setup dialog, and printing runs only if both
	''' return OK. The margins are written to the page settings the setup dialog took from pd. They
	''' are in hundredths of an inch, so 1.5 * 100 is 1.5 inches on every side unless the user edits
	''' them.
	''' </summary>
	Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click

		'PrintDocument オブジェクトの作成
		Dim pd As New PrintDocument()

		'PrintPage イベントハンドラを関係付ける
		AddHandler pd.PrintPage, AddressOf pd_PrintPage


		'PrintDialog オブジェクトの作成
		Dim pdg As New PrintDialog()

		'PrintDialog の Document プロパティに作成した PrintDocument のインスタンスを指定する
		pdg.Document = pd


		'PageSetupDialog オブジェクトの作成
		Dim psd As New PageSetupDialog()

		'PageSetupDialog の Document プロパティに作成した PrintDocument のインスタンスを指定する
		psd.Document = pd

		'余白の設定
		psd.PageSettings.Margins.Top = 1.5 * 100
		psd.PageSettings.Margins.Bottom = 1.5 * 100
		psd.PageSettings.Margins.Right = 1.5 * 100
		psd.PageSettings.Margins.Left = 1.5 * 100

		'印刷ダイアログを表示する
		If pdg.ShowDialog() = DialogResult.OK Then

			'ページ設定ダイアログを表示する
			If psd.ShowDialog() = DialogResult.OK Then

				'印刷の実行
				pd.Print()

			End If
		End If

	End Sub

	''' <summary>
	''' Scales the whole sheet to fit the margin rectangle, keeping its aspect ratio.
	''' Everything goes on one page.
	''' </summary>
	Private Sub pd_PrintPage(ByVal sender As Object,
ByVal e As PrintPageEventArgs)

		'余白を考慮した印刷可能領域を取得する
		Dim marginArea As Rectangle = e.MarginBounds
		' The printed image is whatever PictureBox1 holds, which Form77_Load sets. With no image,
		' pimg.Width would throw here.
		Dim pimg As Image = PictureBox1.Image
		' VB's / on integers yields a Double, so neither ratio is truncated. Taking the smaller
		' ratio makes the image fit both ways: a 650x900 margin area against the 1310x1940 sheet
		' gives min(0.496, 0.464) = 0.464, so the image prints at about 608x900.
		Dim scale As Double = Math.Min(marginArea.Width / pimg.Width, marginArea.Height / pimg.Height)
		' Only the size changes; the rectangle keeps the margin's top-left corner, so the image is
		' anchored there rather than centered.
		marginArea = New Rectangle(marginArea.X, marginArea.Y, CInt(pimg.Width * scale), CInt(pimg.Height * scale))

		'印刷可能領域に描画する
		e.Graphics.DrawImage(PictureBox1.Image, marginArea)

		'印刷する情報がもうない場合はFalseを設定する
		e.HasMorePages = False

	End Sub

	''' <summary>
	''' Renders "{" at its natural size on a white 30x60 scratch bitmap, then stretches that bitmap
	''' onto g3 at 30 px wide and bai px tall, offset 10 px left and 13 px up. The white background
	''' is drawn as well, so it covers anything already under that rectangle. The scratch objects
	''' are created and disposed on every call.
	''' </summary>
	Sub kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

		Dim img2 As New Bitmap(30, 60) '仮想キャンバスへ
		Dim g2 As Graphics = Graphics.FromImage(img2)
		g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
		g2.DrawString("{", fntc, Brushes.Black, 0, 0)
		g3.DrawImage(img2, xx - 10, yy - 13, 30, bai)
		g2.Dispose()
		img2.Dispose()

	End Sub
	''' <summary>
	''' Same as kakko, but the stretched brace goes onto the main sheet through g.
	''' </summary>
	Sub gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

		Dim img2 As New Bitmap(30, 60) '仮想キャンバスへ
		Dim g2 As Graphics = Graphics.FromImage(img2)
		g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
		g2.DrawString("{", fntc, Brushes.Black, 0, 0)
		g.DrawImage(img2, xx - 10, yy - 13, 30, bai)
		g2.Dispose()
		img2.Dispose()

	End Sub

	''' <summary>
	''' Draws st on g starting at (xx, yy + 12) and wraps after su full-width characters. Each pass
	''' handles the first character of st and then removes it. Multi-character groups ($...$,
	''' &amp;...&amp;, @...@, ¢...¢ and #num/den#) are cut out whole and replaced by trailing
	''' spaces, so one pass consumes a whole group.
	''' </summary>
	Sub gyou2(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

		Dim bai, taka, tyousuu As Integer
		Dim haba, hosu, nokori, hoseimax, kugiri, slash, kugiri2, slash2, k As Integer
		Dim st1, st2, st3, st4 As String
		Dim img2 As New Bitmap(50, 100) '仮想キャンバスへ
		Dim g2 As Graphics = Graphics.FromImage(img2)

		Dim rootflug As Boolean = False

		' taka is the line pitch: a wrap moves yy down 40 px.
		taka = 40


		' The 12 px shift gives room above the baseline for raised digits and fraction numerators,
		' which are drawn at yy - 12.
		yy = 12 + yy

		haba = 0
		tyousuu = 0
		Dim oldhaba, oldyou As Integer
		' The loop count is fixed at the starting length while st shrinks and is padded. The
		' padding spaces keep st non-empty for every remaining pass, so Remove(0, 1) at the bottom
		' never sees an empty string. Those spaces draw as blanks that advance 14 px each.
		For i As Integer = 1 To st.Length
			' "Þ" and "Ý" draw nothing; they switch rootflug on and off. rootflug lowers plain
			' fraction-denominator characters by 4 px (yy - 8 instead of yy - 12).
			If Strings.Left(st, 1) = "Þ" Then
				rootflug = True
			ElseIf Strings.Left(st, 1) = "Ý" Then
				rootflug = False

			ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then '英字なら
				g.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + haba, yy - 6 + 2)
				If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
					haba = haba + 22
				Else
					haba = haba + 15


				End If
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "$" Then
				' "$" group: the opening "$" is removed and 3 spaces are appended, kugiri finds
				' the closing "$", and st1 is the text between. The text is then replaced by len +
				' 2 spaces, and the closing "$" is left for the Remove at the end of the pass. A
				' group with no closing "$" gives kugiri = -1, and Strings.Left throws.
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("$")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				' The group is drawn as one string in fnti and measured at a flat 32 px per
				' character.
				g.DrawString(st1, fnti, Brushes.Black, xx + haba + 3, yy)
				haba = haba + st1.Length * 32
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Ò" Then
				' "Ò" and "Ó" draw a small 2 or 3 raised 12 px above the line top. "~", "¡" and
				' "^" below draw small digits at the line top itself. Each advances 12 px.
				g.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				g.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "~" Then
				g.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "¡" Then
				g.DrawString("4", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Í" Then
				' Bracket markers draw the bracket on a white 50x100 scratch bitmap and paste it
				' stretched to 50x200, so the bracket is twice the scratch height, e.g. to span a
				' stacked fraction. The white background is pasted opaque over the full 50x200
				' area, yet the pen advances only 11 or 12 px.
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
				g.DrawImage(img2, xx + haba + 5, yy - 12, 50, 200)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ì" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
				g.DrawImage(img2, xx + haba + 3, yy - 12, 50, 200)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ú" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
				g.DrawImage(img2, xx + haba + 5, yy - 12, 50, 200)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ù" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
				g.DrawImage(img2, xx + haba + 3, yy - 12, 50, 200)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "&" Then
				' "&" group: "√" is drawn first (19 px), then each enclosed character is laid out
				' with its own width: letters 18, "^" 10, characters from "'" to "9" 15, anything
				' else 23.
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("&")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g.DrawString("√", fnt, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 19
				tyousuu = tyousuu + 1
				st3 = st1
				For i0 As Integer = 1 To st1.Length
					If Strings.Left(st3, 1) >= "a" And Strings.Left(st3, i) < "{" Then '英字なら
						g.DrawString(Strings.Left(st3, 1), fonttype3, Brushes.Black, xx + haba, yy - 6 + 3)
						If Strings.Left(st3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
							haba = haba + 18
						Else
							haba = haba + 18
						End If
						tyousuu = tyousuu + 1
					ElseIf Strings.Left(st3, 1) = "^" Then
						g.DrawString("2", fntt, Brushes.Black, xx + haba, yy)
						haba = haba + 10
						tyousuu = tyousuu + 1

					ElseIf Strings.Left(st3, 1) >= "'" And Strings.Left(st3, 1) < ":" Then '数字なら
						g.DrawString(Strings.Left(st3, 1), fonttype1, Brushes.Black, xx + haba, yy - 6 + 7)
						haba = haba + 15
						tyousuu = tyousuu + 1
					Else
						g.DrawString(Strings.Left(st3, 1), fonttype1, Brushes.Black, xx + haba, yy - 6 + 7)
						haba = haba + 23
						tyousuu = tyousuu + 1
					End If
					st3 = st3.Remove(0, 1)

				Next
				' The overline's left end is estimated as 16 px per enclosed character back from
				' the current pen, not from where the root started. E.g. "ab" ends at start + 55,
				' so the line runs from start + 33 to start + 60 at yy + 1.
				g.DrawLine(pen1b, xx + haba - st1.Length * 16 + 10, yy + 1, xx + haba + 5, yy + 1)

			ElseIf Strings.Left(st, 1) = "@" Then
				' "@" group: the enclosed text is drawn as one string in fonttype1 and advances 16
				' px per character.
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("@")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g.DrawString(st1, fonttype1, Brushes.Black, xx + haba + 3, yy)
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "¢" Then
				' "¢" group: like "@", plus an arc from 185° sweeping 170°, which draws the upper
				' part of a 10 px high ellipse over the text. The arc is 24 px wide for two
				' characters and 36 px otherwise.
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("¢")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g.DrawString(st1, fonttype1, Brushes.Black, xx + haba + 3, yy)
				If st1.Length = 2 Then
					g.DrawArc(pen1b, xx + haba + 8, yy - 2, 24, 10, 185, 170)
				Else
					g.DrawArc(pen1b, xx + haba + 8, yy - 2, 36, 10, 185, 170)
				End If
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Æ" Then
				' "Æ" stacks "+" 2 px above and "-" 8 px below the line top in one 17 px slot.
				g.DrawString("+", fonttype1, Brushes.Black, xx + haba + 3, yy - 2)
				g.DrawString("-", fonttype1, Brushes.Black, xx + haba + 3, yy + 8)
				haba = haba + 17
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "^" Then
				g.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ò" Then
				g.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				g.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "#" Then
				' "#num/den#" fraction. After the "#" is removed, st1 takes everything up to "/"
				' and st2 everything up to the closing "#", and both pieces are replaced by
				' padding. For "#1/12#": st1 = "1", st2 = "12". A missing "/" or closing "#" gives
				' IndexOf = -1, and Strings.Left throws.
				st = st.Remove(0, 1) + "  "

				kugiri2 = st.IndexOf("/")
				st1 = Strings.Left(st, kugiri2)
				st = st.Remove(0, kugiri2 + 1) + "                   　  "
				kugiri = st.IndexOf("#")
				st2 = Strings.Left(st, kugiri)
				st = st.Remove(0, kugiri) + "                    　 "

				haba = haba + 2
				' Degenerate fractions are drawn inline: numerator "0" draws just "0", and
				' denominator "1" draws the numerator alone at 15 px per character.
				If st1 = "0" Then
					g.DrawString("0", fonttype1, Brushes.Black, xx + haba, yy)
					haba = haba + 15
					tyousuu = tyousuu + 1
				ElseIf st2 = "1" Then
					g.DrawString(st1, fonttype1, Brushes.Black, xx + haba, yy)
					haba = haba + st1.Length * 15
					tyousuu = tyousuu + st1.ToString.Length
				Else
					' The numerator is shorter, so it is centered over the denominator by hoseimax
					' = 7 px per character of length difference. For "#1/12#", hoseimax = 7.
					If st1.ToString.Length < st2.ToString.Length Then
						hoseimax = (st2.ToString.Length - st1.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							' A "√" in the numerator records where its overline starts (slash,
							' kugiri2), sets kugiri = 6 so the bar is widened by 6 px, and sets
							' oldyou = 2. slash2 counts the characters from the first "√" to the
							' end for the overline length.
							If Mid(st1, i0 + 1, 1) = "√" Then
								g.DrawString("√", fonttype1, Brushes.Black, hosu + hoseimax, yy - 12)
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2
								kugiri2 = hosu
								slash2 = st1.Length - st1.IndexOf("√")
							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								g.DrawString("+", fonttype1, Brushes.Black, hosu + hoseimax, yy - 14)
								g.DrawString("-", fonttype1, Brushes.Black, hosu + hoseimax, yy - 4)
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								g.DrawString("2", fonttype2, Brushes.Black, hosu + hoseimax + 4, yy - 12)
								hosu = hosu + 10
							ElseIf Mid(st1, i0 + 1, 1) = "~" Then
								g.DrawString("3", fonttype2, Brushes.Black, hosu + hoseimax + 4, yy - 12)
								hosu = hosu + 10
							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
									g.DrawString(Mid(st1, i0 + 1, 1), fonttype3, Brushes.Black, hosu + hoseimax, yy - 12 - 5 + 2)
								Else
									g.DrawString(Mid(st1, i0 + 1, 1), fonttype1, Brushes.Black, hosu + hoseimax, yy - 12)
								End If
								hosu = hosu + 14
							End If
							' After a root, each "+" or "-" moves nokori to just before that sign.
							' The overline can then stop before the sign instead of covering the
							' whole remainder.
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						If st1.IndexOf("√") >= 0 Then
							' In this branch the overline length comes from the character count
							' after the root, at 15 px each less 7: "√2" gives slash2 = 2, a 23 px
							' line.
							g.DrawLine(pen1b, kugiri2 + hoseimax, yy - 11, kugiri2 + hoseimax + 15 * slash2 - 7, yy - 11)
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then
								g.DrawString(Mid(st2, i0 + 1, 1), fonttype3, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 12 - 5 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "^" Then
								g.DrawString("2", fonttype2, Brushes.Black, xx + haba + 5 + 5 + 15 * i0, 23 + yy - 12 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "~" Then
								g.DrawString("3", fonttype2, Brushes.Black, xx + haba + 5 + 5 + 15 * i0, 23 + yy - 12 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "ß" Then
								g.DrawString("√", fonttype1, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 8)
								rootflug = True
								g.DrawLine(pen1b, xx + haba + 15 + 15 * (i0 + 1), 25 + yy - 9, xx + haba + 15 + 15 * (i0 + 1) + 10, 25 + yy - 9)
							ElseIf Mid(st2, i0 + 1, 1) = "á" Then
								g.DrawString("√", fonttype1, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 8)
								rootflug = True
								g.DrawLine(pen1b, xx + haba + 15 + 15 * (i0 + 1), 25 + yy - 9, xx + haba + 15 + 15 * (i0 + 1) + 25, 25 + yy - 9)
							Else
								If rootflug = False Then
									g.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 12)
								Else
									g.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 8)
								End If

							End If
						Next
						' The bar follows the longer denominator at 13 px per character plus 5.
						' For "#1/12#", k = 31: the bar spans xx + haba + 5 to xx + haba + 44, the
						' pen advances k + 12 = 43 px, and the fraction counts as len(den) + 1
						' units.
						k = st2.ToString.Length * 13 + 5
						g.DrawLine(pen1b, xx + haba + 5, 25 + yy - 12, xx + haba + k + 13, 25 + yy - 12)
						haba = haba + k + 7 + 5

						tyousuu = tyousuu + st2.ToString.Length + 1
					Else
						' The numerator is at least as long, so the denominator is the part
						' shifted right by hoseimax, plus oldyou when the numerator holds a root.
						hoseimax = (st1.ToString.Length - st2.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							If Mid(st1, i0 + 1, 1) = "√" Then
								g.DrawString("√", fonttype1, Brushes.Black, hosu, yy - 12)
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2

							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								g.DrawString("+", fonttype1, Brushes.Black, hosu, yy - 14)
								g.DrawString("-", fonttype1, Brushes.Black, hosu, yy - 4)
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								g.DrawString("2", fonttype2, Brushes.Black, hosu + 4, yy - 12)
								hosu = hosu + 10
							ElseIf Mid(st1, i0 + 1, 1) = "~" Then
								g.DrawString("3", fonttype2, Brushes.Black, hosu + 4, yy - 12)
								hosu = hosu + 10

							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
									g.DrawString(Mid(st1, i0 + 1, 1), fonttype3, Brushes.Black, hosu, yy - 12 - 5)
								Else
									g.DrawString(Mid(st1, i0 + 1, 1), fonttype1, Brushes.Black, hosu, yy - 12)
								End If
								hosu = hosu + 14
							End If
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						' Overline trace for numerator "√3+1" starting at h: slash = h + 20, then
						' "3" ends at h + 31 and "+" ends at h + 45, giving nokori = h + 36. The
						' pen ends at h + 59, so oldhaba = h + 64. Since nokori is positive and
						' below oldhaba, the line runs from h + 20 to h + 36 and covers only "3".
						If kugiri = 6 Then
							oldhaba = hosu + 5
							If oldhaba > nokori And nokori > 0 Then
								g.DrawLine(pen1b, slash, yy - 11, nokori, yy - 11)
							Else
								g.DrawLine(pen1b, slash, yy - 11, oldhaba, yy - 11)
							End If
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then
								' Denominator characters are spaced a fixed 15 px apart, whatever
								' their glyph width.
								g.DrawString(Mid(st2, i0 + 1, 1), fonttype3, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12 - 5 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "^" Then
								g.DrawString("2", fonttype2, Brushes.Black, xx + haba + 5 + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "~" Then
								g.DrawString("3", fonttype2, Brushes.Black, xx + haba + 5 + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12 + 2)
							ElseIf Mid(st2, i0 + 1, 1) = "ß" Then
								g.DrawString("√", fonttype1, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 8)
								rootflug = True
								g.DrawLine(pen1b, xx + haba + 15 + hoseimax + oldyou + 15 * (i0 + 1), 25 + yy - 9, xx + haba + 15 + hoseimax + oldyou + 15 * (i0 + 1) + 10, 25 + yy - 9)
							ElseIf Mid(st2, i0 + 1, 1) = "á" Then
								g.DrawString("√", fonttype1, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 8)
								rootflug = True
								g.DrawLine(pen1b, xx + haba + 15 + hoseimax + oldyou + 15 * (i0 + 1), 25 + yy - 9, xx + haba + 15 + hoseimax + oldyou + 15 * (i0 + 1) + 25, 25 + yy - 9)
							Else
								If rootflug = False Then
									g.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12)
								Else
									g.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 8)
								End If
							End If
						Next
						' In this branch the bar follows the numerator at 14 px per character plus
						' 5, lengthened by kugiri (6 px) when a root was present.
						k = st1.ToString.Length * 14 + 5
						g.DrawLine(pen1b, xx + haba + 5, 25 + yy - 12, xx + haba + k + 7 + kugiri, 25 + yy - 12)
						haba = haba + k + 7 + 5 + kugiri - 5
						tyousuu = tyousuu + st1.ToString.Length + 1
					End If

				End If

			Else
				' Plain characters use fonttype1. One-byte characters advance 14 px and count 1
				' unit. "°" advances 12 px but counts 2 units. Other two-byte characters advance
				' 28 px and count 2.
				g.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + haba, yy)
				If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
					haba = haba + 14
					tyousuu = tyousuu + 1

				ElseIf Strings.Left(st, 1) = "°" Then
					haba = haba + 12
					tyousuu = tyousuu + 2
				Else
					haba = haba + 28
					tyousuu = tyousuu + 2
				End If
			End If
			' A line wraps once the units reach su * 2 or the pen passes 27 * su px. With su = 20
			' that is 40 half-width units or 540 px; with su = 35 it is 70 units or 945 px.
			If tyousuu >= su * 2 Or haba > 27 * su Then
				' If the next character is one of these commas or periods, it is drawn at the end
				' of the current line and consumed here. The current character is removed and a
				' space appended to keep the length, and the bottom Remove then drops the
				' punctuation, so it never starts the next line.
				If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
					g.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + haba, yy)
					st = st + " "
					st = st.Remove(0, 1)
				End If
				oldhaba = haba
				tyousuu = 0
				yy = yy + taka
				haba = 0

			End If
			st = st.Remove(0, 1)
		Next
		g2.Dispose()
		img2.Dispose()


	End Sub
	''' <summary>
	''' Same layout rules as gyou2 but drawn onto g3. Letters are tested with the closed range "a"
	''' to "z". There are no "Þ"/"Ý" markers, no rootflug, and no "~" case in numerators.
	''' Denominator characters are handled only as letters or plain characters.
	''' </summary>
	Sub gyou23(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer)

		Dim bai, taka, tyousuu As Integer
		Dim haba, hosu, nokori, hoseimax, kugiri, slash, kugiri2, slash2, k As Integer
		Dim st1, st2, st3, st4 As String

		Dim img2 As New Bitmap(50, 100) '仮想キャンバスへ
		Dim g2 As Graphics = Graphics.FromImage(img2)


		taka = 40


		yy = 12 + yy

		haba = 0
		tyousuu = 0
		Dim oldhaba, oldyou As Integer
		For i As Integer = 1 To st.Length
			If Strings.Left(st, 1) >= "a" And Strings.Left(st, 1) <= "z" Then '英字なら
				g3.DrawString(Strings.Left(st, 1), fonttype3, Brushes.Black, xx + haba, yy - 6 + 2)
				If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
					haba = haba + 22
				Else
					haba = haba + 15


				End If
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "$" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("$")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g3.DrawString(st1, fnti, Brushes.Black, xx + haba + 3, yy)
				haba = haba + st1.Length * 32
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Ò" Then
				g3.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				g3.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "~" Then
				g3.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "¡" Then
				g3.DrawString("4", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Í" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
				g3.DrawImage(img2, xx + haba + 5, yy - 12, 50, 200)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ì" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
				g3.DrawImage(img2, xx + haba + 3, yy - 12, 50, 200)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ú" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
				g3.DrawImage(img2, xx + haba + 5, yy - 12, 50, 200)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ù" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
				g3.DrawImage(img2, xx + haba + 3, yy - 12, 50, 200)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "&" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("&")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g3.DrawString("√", fnt, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 19
				tyousuu = tyousuu + 1
				st3 = st1
				For i0 As Integer = 1 To st1.Length
					If Strings.Left(st3, 1) >= "a" And Strings.Left(st3, i) < "{" Then '英字なら
						' Inside a root group, this routine uses fntcc for letters and fnt for
						' other characters, not the selected fonttype fonts, so its root contents
						' do not follow the bold setting.
						g3.DrawString(Strings.Left(st3, 1), fntcc, Brushes.Black, xx + haba, yy - 6 + 3)
						If Strings.Left(st3, 1) = "m" Or Strings.Left(st, 1) = "w" Then
							haba = haba + 18
						Else
							haba = haba + 18
						End If
						tyousuu = tyousuu + 1
					ElseIf Strings.Left(st3, 1) = "^" Then
						g3.DrawString("2", fntt, Brushes.Black, xx + haba, yy)
						haba = haba + 10
						tyousuu = tyousuu + 1

					ElseIf Strings.Left(st3, 1) >= "'" And Strings.Left(st3, 1) < ":" Then '数字なら
						g3.DrawString(Strings.Left(st3, 1), fnt, Brushes.Black, xx + haba, yy - 6 + 7)
						haba = haba + 15
						tyousuu = tyousuu + 1
					Else
						g3.DrawString(Strings.Left(st3, 1), fnt, Brushes.Black, xx + haba, yy - 6 + 7)
						haba = haba + 23
						tyousuu = tyousuu + 1
					End If
					st3 = st3.Remove(0, 1)

				Next
				g3.DrawLine(pen1b, xx + haba - st1.Length * 16 + 10, yy + 1, xx + haba + 5, yy + 1)

			ElseIf Strings.Left(st, 1) = "@" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("@")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g3.DrawString(st1, fonttype1, Brushes.Black, xx + haba + 3, yy)
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "¢" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("¢")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				g3.DrawString(st1, fonttype1, Brushes.Black, xx + haba + 3, yy)
				If st1.Length = 2 Then
					g3.DrawArc(pen1b, xx + haba + 8, yy - 2, 24, 10, 185, 170)
				Else
					g3.DrawArc(pen1b, xx + haba + 8, yy - 2, 36, 10, 185, 170)
				End If
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Æ" Then
				g3.DrawString("+", fonttype1, Brushes.Black, xx + haba + 3, yy - 2)
				g3.DrawString("-", fonttype1, Brushes.Black, xx + haba + 3, yy + 8)
				haba = haba + 17
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "^" Then
				g3.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ò" Then
				g3.DrawString("2", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				g3.DrawString("3", fonttype2, Brushes.Black, xx + haba + 3, yy - 12)
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "#" Then
				st = st.Remove(0, 1) + "  "

				kugiri2 = st.IndexOf("/")
				st1 = Strings.Left(st, kugiri2)
				st = st.Remove(0, kugiri2 + 1) + "                   　  "
				kugiri = st.IndexOf("#")
				st2 = Strings.Left(st, kugiri)
				st = st.Remove(0, kugiri) + "                    　 "

				haba = haba + 2
				If st1 = "0" Then
					g3.DrawString("0", fonttype1, Brushes.Black, xx + haba, yy)
					haba = haba + 15
					tyousuu = tyousuu + 1
				ElseIf st2 = "1" Then
					g3.DrawString(st1, fonttype1, Brushes.Black, xx + haba, yy)
					haba = haba + st1.Length * 15
					tyousuu = tyousuu + st1.ToString.Length
				Else
					If st1.ToString.Length < st2.ToString.Length Then
						hoseimax = (st2.ToString.Length - st1.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							If Mid(st1, i0 + 1, 1) = "√" Then
								g3.DrawString("√", fonttype1, Brushes.Black, hosu + hoseimax, yy - 12)
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2
								kugiri2 = hosu
								slash2 = st1.Length - st1.IndexOf("√")
							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								g3.DrawString("+", fonttype1, Brushes.Black, hosu + hoseimax, yy - 14)
								g3.DrawString("-", fonttype1, Brushes.Black, hosu + hoseimax, yy - 4)
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								g3.DrawString("2", fonttype2, Brushes.Black, hosu + hoseimax + 4, yy - 12)
								hosu = hosu + 10

							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
									g3.DrawString(Mid(st1, i0 + 1, 1), fonttype3, Brushes.Black, hosu + hoseimax, yy - 12 - 5 + 2)
								Else
									g3.DrawString(Mid(st1, i0 + 1, 1), fonttype1, Brushes.Black, hosu + hoseimax, yy - 12)
								End If
								hosu = hosu + 14
							End If
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						If st1.IndexOf("√") >= 0 Then
							g3.DrawLine(pen1b, kugiri2 + hoseimax, yy - 11, kugiri2 + hoseimax + 15 * slash2 - 7, yy - 11)
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then
								g3.DrawString(Mid(st2, i0 + 1, 1), fonttype3, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 12 - 5 + 2)
							Else
								g3.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + 15 * i0, 23 + yy - 12)
							End If
						Next
						k = st2.ToString.Length * 13 + 5
						g3.DrawLine(pen1b, xx + haba + 5, 25 + yy - 12, xx + haba + k + 13, 25 + yy - 12)
						haba = haba + k + 7 + 5

						tyousuu = tyousuu + st2.ToString.Length + 1
					Else
						hoseimax = (st1.ToString.Length - st2.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							If Mid(st1, i0 + 1, 1) = "√" Then
								g3.DrawString("√", fonttype1, Brushes.Black, hosu, yy - 12)
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2

							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								g3.DrawString("+", fonttype1, Brushes.Black, hosu, yy - 14)
								g3.DrawString("-", fonttype1, Brushes.Black, hosu, yy - 4)
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								g3.DrawString("2", fonttype2, Brushes.Black, hosu + 4, yy - 12)
								hosu = hosu + 10

							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
									g3.DrawString(Mid(st1, i0 + 1, 1), fonttype3, Brushes.Black, hosu, yy - 12 - 5 + 2)
								Else
									g3.DrawString(Mid(st1, i0 + 1, 1), fonttype1, Brushes.Black, hosu, yy - 12)
								End If
								hosu = hosu + 14
							End If
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						If kugiri = 6 Then
							oldhaba = hosu + 5
							If oldhaba > nokori And nokori > 0 Then
								g3.DrawLine(pen1b, slash, yy - 11, nokori, yy - 11)
							Else
								g3.DrawLine(pen1b, slash, yy - 11, oldhaba, yy - 11)
							End If
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then
								g3.DrawString(Mid(st2, i0 + 1, 1), fonttype3, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12 - 5 + 2)
							Else
								g3.DrawString(Mid(st2, i0 + 1, 1), fonttype1, Brushes.Black, xx + haba + 5 + hoseimax + oldyou + 15 * i0, 23 + yy - 12)

							End If
						Next
						k = st1.ToString.Length * 14 + 5
						g3.DrawLine(pen1b, xx + haba + 5, 25 + yy - 12, xx + haba + k + 7 + kugiri, 25 + yy - 12)
						haba = haba + k + 7 + 5 + kugiri - 5
						tyousuu = tyousuu + st1.ToString.Length + 1
					End If

				End If
			Else
				g3.DrawString(Strings.Left(st, 1), fonttype1, Brushes.Black, xx + haba, yy)
				If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
					haba = haba + 14
					tyousuu = tyousuu + 1

				ElseIf Strings.Left(st, 1) = "°" Then
					haba = haba + 12
					tyousuu = tyousuu + 2
				Else
					haba = haba + 28
					tyousuu = tyousuu + 2
				End If
			End If
			If tyousuu >= su * 2 Or haba > 27 * su Then
				If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
					g3.DrawString(Mid(st, 2, 1), fonttype1, Brushes.Black, xx + haba, yy)
					st = st + " "
					st = st.Remove(0, 1)
				End If
				oldhaba = haba
				tyousuu = 0
				yy = yy + taka
				haba = 0

			End If
			st = st.Remove(0, 1)
		Next
		g2.Dispose()
		img2.Dispose()


	End Sub

	''' <summary>
	''' Runs gyou2's width and wrap arithmetic on the same input without drawing, and returns the
	''' pen offset (relative to xx) of the last "=" met. If "=" follows a wrap, the offset is within
	''' its own line. With no "=", the result is 0. For "x=2", "x" advances 15 px, so the result is
	''' 15.
	''' </summary>
	Function GyouIti(ByVal xx As Integer, ByVal yy As Integer, ByVal st As String, ByVal su As Integer) As Integer

		Dim bai, taka, tyousuu As Integer
		Dim Itimojix, haba, hosu, nokori, hoseimax, kugiri, slash, kugiri2, slash2, k As Integer
		Dim st1, st2, st3, st4 As String
		Dim img2 As New Bitmap(50, 100) '仮想キャンバスへ
		Dim g2 As Graphics = Graphics.FromImage(img2)

		Dim rootflug As Boolean = False

		taka = 40


		yy = 12 + yy

		haba = 0
		tyousuu = 0
		Dim oldhaba, oldyou As Integer
		For i As Integer = 1 To st.Length
			If Strings.Left(st, 1) = "Þ" Then
				rootflug = True
			ElseIf Strings.Left(st, 1) = "Ý" Then
				rootflug = False

			ElseIf Strings.Left(st, 1) >= "a" And Strings.Left(st, i) < "{" Then '英字なら
				If Strings.Left(st, 1) = "m" Or Strings.Left(st, 1) = "w" Then
					haba = haba + 22
				Else
					haba = haba + 15


				End If
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "=" Then
				' "=" records its offset and then advances 14 px, as gyou2 draws it 14 px wide.
				Itimojix = haba
				haba = haba + 14
				tyousuu = tyousuu + 1
			ElseIf Strings.Left(st, 1) = "$" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("$")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				haba = haba + st1.Length * 32
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Ò" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "~" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "¡" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Í" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("(", fonttype1, Brushes.Black, -7, 0)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ì" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString(")", fonttype1, Brushes.Black, -4, 0)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ú" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("{", fonttype1, Brushes.Black, -7, 0)
				haba = haba + 11
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ù" Then
				g2.FillRectangle(Brushes.White, 0, 0, 50, 100)
				g2.DrawString("}", fonttype1, Brushes.Black, -4, 0)
				haba = haba + 14 - 5 + 3
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "&" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("&")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				haba = haba + 19
				tyousuu = tyousuu + 1
				' Width rules match gyou2's root contents (18, 10, 15 or 23 px), so the measured
				' offsets agree with what gyou2 draws.
				For i0 As Integer = 1 To st1.Length
					If Strings.Left(st1, 1) >= "a" And Strings.Left(st1, i) < "{" Then '英字なら
						If Strings.Left(st1, 1) = "m" Or Strings.Left(st, 1) = "w" Then
							haba = haba + 18
						Else
							haba = haba + 18
						End If
						tyousuu = tyousuu + 1
					ElseIf Strings.Left(st1, 1) = "^" Then
						haba = haba + 10
						tyousuu = tyousuu + 1

					ElseIf Strings.Left(st1, 1) >= "'" And Strings.Left(st1, 1) < ":" Then '数字なら
						haba = haba + 15
						tyousuu = tyousuu + 1
					Else
						haba = haba + 23
						tyousuu = tyousuu + 1
					End If
					st1 = st1.Remove(0, 1)

				Next

			ElseIf Strings.Left(st, 1) = "@" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("@")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "¢" Then
				st = st.Remove(0, 1) + "   "
				kugiri = st.IndexOf("¢")
				st1 = Strings.Left(st, kugiri)
				st2 = ""
				For j As Integer = 1 To st1.Length + 2
					st2 = st2 & " "
				Next
				st = st.Remove(0, kugiri) + st2
				If st1.Length = 2 Then
				Else
				End If
				haba = haba + st1.Length * 16
				tyousuu = tyousuu + st1.Length

			ElseIf Strings.Left(st, 1) = "Æ" Then
				haba = haba + 17
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "^" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ò" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "Ó" Then
				haba = haba + 12
				tyousuu = tyousuu + 1

			ElseIf Strings.Left(st, 1) = "#" Then
				st = st.Remove(0, 1) + "  "

				kugiri2 = st.IndexOf("/")
				st1 = Strings.Left(st, kugiri2)
				st = st.Remove(0, kugiri2 + 1) + "                   　  "
				kugiri = st.IndexOf("#")
				st2 = Strings.Left(st, kugiri)
				st = st.Remove(0, kugiri) + "                    　 "

				haba = haba + 2
				If st1 = "0" Then
					haba = haba + 15
					tyousuu = tyousuu + 1
				ElseIf st2 = "1" Then
					haba = haba + st1.Length * 15
					tyousuu = tyousuu + st1.ToString.Length
				Else
					If st1.ToString.Length < st2.ToString.Length Then
						hoseimax = (st2.ToString.Length - st1.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							If Mid(st1, i0 + 1, 1) = "√" Then
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2
								kugiri2 = hosu
								slash2 = st1.Length - st1.IndexOf("√")
							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								hosu = hosu + 10
							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
								Else
								End If
								hosu = hosu + 14
							End If
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						If st1.IndexOf("√") > 0 Then
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then

							ElseIf Mid(st2, i0 + 1, 1) = "^" Then
							ElseIf Mid(st2, i0 + 1, 1) = "ß" Then
								rootflug = True
							ElseIf Mid(st2, i0 + 1, 1) = "á" Then
								rootflug = True
							Else
								If rootflug = False Then

								Else
								End If
							End If
						Next
						k = st2.ToString.Length * 13 + 5
						haba = haba + k + 7 + 5

						tyousuu = tyousuu + st2.ToString.Length + 1
					Else
						hoseimax = (st1.ToString.Length - st2.ToString.Length) * 7
						hosu = xx + haba + 5
						kugiri = 0
						slash = 0
						oldyou = 0
						nokori = 0
						oldhaba = 0
						For i0 As Integer = 0 To st1.Length - 1
							If Mid(st1, i0 + 1, 1) = "√" Then
								slash = hosu + 15 + 5
								hosu = hosu + 15 + 2
								kugiri = 6
								oldyou = 2

							ElseIf Mid(st1, i0 + 1, 1) = "Æ" Then
								hosu = hosu + 14
							ElseIf Mid(st1, i0 + 1, 1) = "^" Then
								hosu = hosu + 10

							Else
								If Mid(st1, i0 + 1, 1) >= "a" And Mid(st1, i0 + 1, 1) <= "z" Then
								Else
								End If
								hosu = hosu + 14
							End If
							If kugiri = 6 Then
								If Mid(st1, i0 + 1, 1) = "+" Or Mid(st1, i0 + 1, 1) = "-" Then

									nokori = hosu + 5 - 14
								End If
							End If
						Next
						If kugiri = 6 Then
							oldhaba = hosu + 5
							If oldhaba > nokori And nokori > 0 Then
							Else
							End If
						End If
						For i0 As Integer = 0 To st2.Length - 1
							If Mid(st2, i0 + 1, 1) >= "a" And Mid(st2, i0 + 1, 1) <= "z" Then

							ElseIf Mid(st2, i0 + 1, 1) = "^" Then
							ElseIf Mid(st2, i0 + 1, 1) = "ß" Then
								rootflug = True
							ElseIf Mid(st2, i0 + 1, 1) = "á" Then
								rootflug = True
							Else
								If rootflug = False Then

								Else
								End If
							End If
						Next
						k = st1.ToString.Length * 14 + 5
						haba = haba + k + 7 + 5 + kugiri - 5
						tyousuu = tyousuu + st1.ToString.Length + 1
					End If

				End If
			Else
				If Strings.Left(st, 1).Length = LenB(Strings.Left(st, 1)) Then
					haba = haba + 14
					tyousuu = tyousuu + 1

				ElseIf Strings.Left(st, 1) = "°" Then
					haba = haba + 12
					tyousuu = tyousuu + 2
				Else
					haba = haba + 28
					tyousuu = tyousuu + 2
				End If
			End If
			If tyousuu >= su * 2 Or haba > 27 * su Then
				If Mid(st, 2, 1) = "。" Or Mid(st, 2, 1) = "，" Or Mid(st, 2, 1) = "," Or Mid(st, 2, 1) = "｡" Then
					st = st + " "
					st = st.Remove(0, 1)
				End If
				oldhaba = haba
				tyousuu = 0
				yy = yy + taka
				haba = 0

			End If
			st = st.Remove(0, 1)
		Next
		g2.Dispose()
		img2.Dispose()
		' Form77_Load compares these offsets between answer lines to align their "=" signs.
		Return Itimojix


	End Function

	''' <summary>
	''' Lays out the whole sheet. moniti(1) selects the question layout (1, 3 or 4; 2 and 22 are
	''' folded into 1). The same questions are drawn twice: at y offset 0 without answers, and at ii
	''' = 1040 with answers from monstkota or monkotas. The result is handed to PictureBox1.
	''' </summary>
	Private Sub Form77_Load(sender As Object, e As EventArgs) Handles MyBase.Load

		Dim taka, tyousuu As Integer
		Dim dai(4) As Integer
		' RadioButton1 selects the bold font set; otherwise the regular set is used. fonttype4 is
		' the title font.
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

		' Only indexes 0 to 100 are copied, so mondai(101) to mondai(120) stay Nothing here.
		For n As Integer = 0 To 100
			mondai(n) = Form71.mondai(n)
			moniti(n) = Form71.moniti(n)
			monstkota(n) = Form71.monstkota(n)
			monkotas(n) = Form71.monkotas(n)
		Next
		' The text boxes give the four selected question numbers through implicit conversion to
		' Integer. Non-numeric text throws here, and a number above 80 puts dai(i) + 20 past the
		' end of monstkota.
		dai(1) = Form71.TextBox3.Text
		dai(2) = Form71.TextBox4.Text
		dai(3) = Form71.TextBox5.Text
		dai(4) = Form71.TextBox6.Text

		' Codes 2 and 22 are drawn with layout 1.
		If moniti(1) = 2 Or moniti(1) = 22 Then
			moniti(1) = 1
		End If

		' The sheet is cleared to white first, since the stretched bracket pastes also paint
		' white.
		g.FillRectangle(Brushes.White, 0, 0, img.Width, img.Height)

		Dim xx, yy, x1 As Integer
		Dim hyouji As Boolean
		Dim kotaiti As String
		' With RadioButton40 the title is a fixed prefix plus TextBox1 at x = 190; otherwise
		' TextBox2 is drawn at x = 100.
		If Form71.RadioButton40.Checked = True Then
			g.DrawString("小テスト" & Form71.TextBox1.Text, fonttype4, Brushes.Black, 190, 10)
		Else
			g.DrawString(Form71.TextBox2.Text, fonttype4, Brushes.Black, 100, 10)
		End If

		If Form71.RadioButton3.Checked = True Then
			g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50)
			g.DrawRectangle(pen1b, 740, 30, 550, 60)
		End If

		' ii is the vertical offset of the answer half, and jj is how far answer lines are
		' indented under a question in layout 1.
		Dim ii As Integer = 1040
		Dim s As String
		Dim ss As Integer
		Dim jj As Integer = 70

		If Form71.RadioButton40.Checked = True Then
			g.DrawString("小テスト" & Form71.TextBox1.Text & "解答", fonttype4, Brushes.Black, 190, 10 + ii)
		Else
			g.DrawString(Form71.TextBox2.Text & "解答", fonttype4, Brushes.Black, 100, 10 + ii)
		End If
		If Form71.RadioButton3.Checked = True Then
			g.DrawString("年 　組   番　氏名", fonttype1, Brushes.Black, 800, 50 + ii)
			g.DrawRectangle(pen1b, 740, 30 + ii, 550, 60)
		End If

		' Layout 1: the instruction text mondai(0) goes at y = 90, and the questions go in two
		' columns. Odd i is at x = 0, even i at x = 650. y = 190*i + 190 - 200 for odd i and 190*i
		' - 200 for even i, so questions 1 and 2 share y = 180 and questions 3 and 4 share y =
		' 560.
		If moniti(1) = 1 Then
			gyou2(0, 90, mondai(0), 20)

			For i As Integer = 1 To 4
				If i Mod 2 = 0 Then
					' The label is "(n)" with n converted to a full-width digit, so it is measured
					' as a two-unit character.
					gyou2(650, 190 * i - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 30)
				Else
					gyou2(0, 190 * i + 190 - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 30)
				End If
			Next
		End If

		If moniti(1) = 1 Then
			gyou2(0, 90 + ii, mondai(0), 20)

			For i As Integer = 1 To 4
				If i Mod 2 = 0 Then
					gyou2(650, 190 * i + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 35)
					' Up to three answer lines per question are drawn 50, 100 and 150 px below it,
					' each prefixed with "=". They come from monstkota at dai(i), dai(i) + 10 and
					' dai(i) + 20, and empty entries are skipped.
					If monstkota(dai(i)) <> "" Then
						gyou2(jj + 650, 190 * i + ii - 200 + 50, "=" & monstkota(dai(i)), 35)
					End If
					If monstkota(dai(i) + 10) <> "" Then
						gyou2(jj + 650, 190 * i + ii + 50 - 200 + 50, "=" & monstkota(dai(i) + 10), 35)
					End If
					If monstkota(dai(i) + 20) <> "" Then
						gyou2(jj + 650, 190 * i + ii + 100 - 200 + 50, "=" & monstkota(dai(i) + 20), 35)
					End If
				Else
					gyou2(0, 190 * i + 190 + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 35)
					If monstkota(dai(i)) <> "" Then
						gyou2(jj, 190 * i + 190 + ii - 200 + 50, "=" & monstkota(dai(i)), 35)
					End If
					If monstkota(dai(i) + 10) <> "" Then
						gyou2(jj, 190 * i + 190 + ii + 50 - 200 + 50, "=" & monstkota(dai(i) + 10), 35)
					End If
					If monstkota(dai(i) + 20) <> "" Then
						gyou2(jj, 190 * i + 190 + ii + 100 - 200 + 50, "=" & monstkota(dai(i) + 20), 35)
					End If
				End If
			Next
		End If

		ii = 0
		jj = 0

		Dim hajime As Integer
		' When moniti(10) is 3, the horizontal line drawn in layout 4 is 30 px longer.
		If moniti(10) = 3 Then
			hajime = 30
		Else
			hajime = 0
		End If

		If moniti(1) = 4 Then
			gyou2(0, 90, mondai(0), 20)

			For i As Integer = 1 To 4
				Dim s1 As String = ""
				Dim s2 As String = ""
				Dim s3 As String = ""
				Dim s4 As String = mondai(dai(i))
				' Layout 4 needs mondai(dai(i)) to hold two "\" separators, splitting it into s1,
				' s2 and s3. With fewer, IndexOf returns -1 and Substring throws.
				ss = s4.IndexOf("\")
				s1 = s4.Substring(0, ss)
				s4 = s4.Substring(ss + 1)
				ss = s4.IndexOf("\")
				s2 = s4.Substring(0, ss)
				s3 = s4.Substring(ss + 1)
				If i Mod 2 = 0 Then
					gyou2(650 + jj, 190 * i + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)


					gyou2(650 + jj + 100, 190 * i + ii - 200 + 30, s2, 15)

					gyou2(650 + jj + 100 + 40, 190 * i + ii - 200, s1, 15)
					gyou2(650 + jj + 100 + 40, 190 * i + ii - 200 + 30, s3, 15)
					g.DrawLine(pen1b, 650 + jj + 100, 190 * i + ii - 200 + 72, 650 + jj + 100 + 180 + hajime, 190 * i + ii - 200 + 72)
				Else
					gyou2(0 + jj, 190 * i + 190 + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
					gyou2(100 + jj, 190 * i + 190 - 200 + ii + 30, s2, 15)
					gyou2(100 + jj + 40, 190 * i + 190 - 200 + ii, s1, 15)
					gyou2(100 + jj + 40, 190 * i + 190 - 200 + ii + 30, s3, 15)
					g.DrawLine(pen1b, 100 + jj, 190 * i + ii + 190 - 200 + 72, 100 + jj + 180 + hajime, 190 * i + ii + 190 - 200 + 72)
				End If
			Next
		End If

		ii = 1040
		jj = 0
		If moniti(1) = 4 Then
			gyou2(0, 90 + ii, mondai(0), 20)

			For i As Integer = 1 To 4
				Dim s1 As String = ""
				Dim s2 As String = ""
				Dim s3 As String = ""
				Dim s4 As String = mondai(dai(i))
				ss = s4.IndexOf("\")
				s1 = s4.Substring(0, ss)
				s4 = s4.Substring(ss + 1)
				ss = s4.IndexOf("\")
				s2 = s4.Substring(0, ss)
				s3 = s4.Substring(ss + 1)
				If i Mod 2 = 0 Then
					gyou2(650 + jj, 190 * i + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)


					gyou2(650 + jj + 100, 190 * i + ii - 200 + 30, s2, 15)

					gyou2(650 + jj + 100 + 40, 190 * i + ii - 200, s1, 15)
					gyou2(650 + jj + 100 + 40, 190 * i + ii - 200 + 30, s3, 15)
					g.DrawLine(pen1b, 650 + jj + 100, 190 * i + ii - 200 + 72, 650 + jj + 100 + 180 + hajime, 190 * i + ii - 200 + 72)
					' The answer half adds monkotas(dai(i)) 60 px below the row top, under the
					' s1/s3 column.
					gyou2(650 + jj + 100 + 40, 190 * i + ii - 200 + 60, monkotas(dai(i)), 15)
				Else
					gyou2(0 + jj, 190 * i + 190 + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")", 35)
					gyou2(100 + jj, 190 * i + 190 - 200 + ii + 30, s2, 15)
					gyou2(100 + jj + 40, 190 * i + 190 - 200 + ii, s1, 15)
					gyou2(100 + jj + 40, 190 * i + 190 - 200 + ii + 30, s3, 15)
					g.DrawLine(pen1b, 100 + jj, 190 * i + ii + 190 - 200 + 72, 100 + jj + 180 + hajime, 190 * i + ii + 190 - 200 + 72)
					gyou2(100 + jj + 40, 190 * i + ii + 190 - 200 + 60, monkotas(dai(i)), 15)
				End If
			Next
		End If

		tyousuu = 0
		Dim Itimojix As Integer

		Dim hentai As Integer = 20
		ii = 0
		If moniti(1) = 3 Then
			gyou2(0, 90, mondai(0), 20)

			For i As Integer = 1 To 4
				If i Mod 2 = 0 Then
					gyou2(650, 190 * i + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 30)

				Else
					gyou2(0, 190 * i + 190 + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 30)
				End If
			Next
		End If


		' jj sets how far right of its question's column a layout 3 answer starts: 300, or 350
		' when moniti(2) = 2, or 420 when moniti(2) = 3. The later tests override the earlier
		' ones.
		ii = 1040
		If moniti(1) = 3 Then
			jj = 300
		End If
		If moniti(2) = 2 Then
			jj = 350
		End If
		If moniti(2) = 3 Then
			jj = 420
		End If
		If moniti(1) = 3 Then
			gyou2(0, 90 + ii, mondai(0), 20)

			For i As Integer = 1 To 4
				If i Mod 2 = 0 Then
					gyou2(650, 190 * i + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 35)
					If monstkota(dai(i)) <> "" Then
						gyou2(jj + 650, 190 * i + ii - 200, monstkota(dai(i)), 35)
						' Layout 3 draws the first answer on the question's own row and remembers
						' where its "=" falls. Itimojix is set only when that first answer exists;
						' otherwise it keeps the value from an earlier question, or 0.
						Itimojix = GyouIti(jj + 650, 190 * i + ii - 200, monstkota(dai(i)), 35)
					End If
					If monstkota(dai(i) + 10) <> "" Then
						tyousuu = GyouIti(jj + 650, 190 * i + ii - 200, monstkota(dai(i) + 10), 35)
						gyou2(jj + 650 + Itimojix - tyousuu, 190 * i + ii - 200 + 50, monstkota(dai(i) + 10).ToString, 35)
					End If
					If monstkota(dai(i) + 20) <> "" Then
						tyousuu = GyouIti(jj + 650, 190 * i + ii - 200, monstkota(dai(i) + 20), 35)
						gyou2(jj + 650 + Itimojix - tyousuu, 190 * i + ii - 200 + 100, monstkota(dai(i) + 20), 35)
					End If
				Else
					gyou2(0, 190 * i + 190 + ii - 200, "(" & StrConv(i.ToString, VbStrConv.Wide, 0) & ")  " & mondai(dai(i)), 35)
					If monstkota(dai(i)) <> "" Then
						gyou2(jj, 190 * i + 190 + ii - 200, monstkota(dai(i)), 35)
						Itimojix = GyouIti(jj, 190 * i + 190 + ii - 200, monstkota(dai(i)), 35)
					End If
					If monstkota(dai(i) + 10) <> "" Then
						tyousuu = GyouIti(jj, 190 * i + 190 + ii - 200, monstkota(dai(i) + 10), 35)
						gyou2(jj + Itimojix - tyousuu, 190 * i + 190 + ii - 200 + 50, monstkota(dai(i) + 10), 35)
					End If
					If monstkota(dai(i) + 20) <> "" Then
						tyousuu = GyouIti(jj, 190 * i + 190 + ii - 200, monstkota(dai(i) + 20), 35)
						gyou2(jj + Itimojix - tyousuu, 190 * i + 190 + ii - 200 + 100, monstkota(dai(i) + 20), 35)
					End If
				End If
			Next
		End If

		' The picture box receives the same bitmap that g draws on. Printing and copying both read
		' it from PictureBox1.Image.
		PictureBox1.Image = img
	End Sub

	''' <summary>
	''' Asks before copying. The completion message appears whenever Yes is chosen, including when
	''' there is no image to copy.
	''' </summary>
	Private Sub PictureBox1_Click(sender As Object, e As EventArgs) Handles PictureBox1.Click
		Dim ret As DialogResult = MessageBox.Show("クリックボードにコピーしますか？", "", MessageBoxButtons.YesNo, MessageBoxIcon.Information)

		If (ret = DialogResult.Yes) Then
			With PictureBox1
				If (.Image IsNot Nothing) Then
					' Passing True keeps the copied image on the clipboard after the application
					' exits.
					Clipboard.SetDataObject(.Image, True)
				End If
			End With

			MessageBox.Show("クリックボードにコピーしました。")
		End If
	End Sub


End Class
