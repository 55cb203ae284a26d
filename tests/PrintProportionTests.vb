''' <summary>
''' Every print form of the front ends (Form101, 104, 105, 111, 121, 131)
''' prints its sheet inside the margins at the sheet's own shape, not stretched to the narrower
''' A4 margin box (as the fault listed for Form26.vb says). The chapters' sheets are checked
''' in their own ChapterNTests.
''' </summary>
Public Class PrintProportionTests
    ''' <summary>The A4 margin box (hundredths of an inch) of the sheets' preset margins of 150.</summary>
    Shared ReadOnly Margins As New Rectangle(150, 150, 527, 869)

    Shared Sub Click(f As Form, button As String)
        f.Show()
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
    End Sub

    ''' <summary>The part of an A4 page (827 × 1169) that a sheet's own PrintPage handler paints.</summary>
    Shared Function PrintedArea(sheet As Form) As Rectangle
        Using page As New Bitmap(827, 1169), pg = Graphics.FromImage(page)
            Dim e As New Printing.PrintPageEventArgs(pg, Margins, New Rectangle(0, 0, 827, 1169), Nothing)
            sheet.GetType().GetMethod("pd_PrintPage", Reflection.BindingFlags.NonPublic Or Reflection.BindingFlags.Instance).Invoke(sheet, {sheet, e})
            Dim data = page.LockBits(New Rectangle(0, 0, 827, 1169), Imaging.ImageLockMode.ReadOnly, Imaging.PixelFormat.Format32bppArgb)
            Dim px(827 * 1169 - 1) As Integer
            Runtime.InteropServices.Marshal.Copy(data.Scan0, px, 0, px.Length)
            page.UnlockBits(data)
            Dim x0 = 827, y0 = 1169, x1 = -1, y1 = -1
            For i = 0 To px.Length - 1
                If (px(i) >> 24 And 255) > 0 Then
                    x0 = Math.Min(x0, i Mod 827) : x1 = Math.Max(x1, i Mod 827)
                    y0 = Math.Min(y0, i \ 827) : y1 = Math.Max(y1, i \ 827)
                End If
            Next
            Return Rectangle.FromLTRB(x0, y0, x1 + 1, y1 + 1)
        End Using
    End Function

    ''' <summary>The sheet lands inside the margins with its picture's width-to-height ratio.</summary>
    Shared Sub AssertInProportion(sheet As Form)
        Dim img = CType(sheet.Controls.Find("PictureBox1", True)(0), PictureBox).Image
        Dim area = PrintedArea(sheet)
        Assert.True(Margins.Contains(area), sheet.Name & ": " & area.ToString())
        Assert.True(Math.Abs(area.Width / area.Height - img.Width / img.Height) < 0.01,
                    sheet.Name & ": printed " & area.ToString() & " for a " & img.Width & "x" & img.Height & " sheet")
    End Sub

    <Fact>
    Public Sub SheetsPrintInProportion()
        Dim f = _2年小テスト.My.MyProject.Forms
        ' Front ends: the lists (Button1) and the quiz sheets (Button2) on the type numbers their own tests use.
        Dim types As (Front As Form, Numbers As String())() = {
            (f.Form101, {"1", "5", "56", "12", "30", "81"}), (f.Form104, {"1", "5", "201", "208", "312", "313"}),
            (f.Form105, {"301", "303", "305", "307", "318", "319"}), (f.Form111, {"1", "20", "40", "56", "301", "318"}),
            (f.Form121, {"1", "20", "40", "70", "301", "305"})}
        For Each t In types
            For i = 0 To 5
                t.Front.Controls.Find("TextBox" & (i + 1), True)(0).Text = t.Numbers(i)
            Next
        Next
        Click(f.Form101, "Button1") : AssertInProportion(f.Form102)
        Click(f.Form101, "Button2") : AssertInProportion(f.Form103)
        Click(f.Form104, "Button1") : AssertInProportion(f.Form108)
        Click(f.Form104, "Button2") : AssertInProportion(f.Form109)
        Click(f.Form105, "Button1") : AssertInProportion(f.Form106)
        Click(f.Form105, "Button2") : AssertInProportion(f.Form107)
        Click(f.Form111, "Button1") : AssertInProportion(f.Form112) : AssertInProportion(f.Form113)
        Click(f.Form111, "Button2") : AssertInProportion(f.Form114)
        Click(f.Form121, "Button1") : AssertInProportion(f.Form122) : AssertInProportion(f.Form123)
        Click(f.Form121, "Button2") : AssertInProportion(f.Form127)
        ' Form124 and Form125 are opened by no button; they lay out Form121's problems when shown.
        f.Form124.Show() : AssertInProportion(f.Form124)
        f.Form125.Show() : AssertInProportion(f.Form125)
        Click(f.Form131, "Button4") : Click(f.Form131, "Button10") : AssertInProportion(f.Form132)
    End Sub
End Class
