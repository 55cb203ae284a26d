''' <summary>
''' Every print form of the front ends (Form101, 104, 105, 111, 121, 131)
''' prints its sheet inside the margins at the sheet's own shape, not stretched to the narrower
''' A4 margin box (as the fault listed for Form26.vb says). The chapters' sheets are checked by
''' ChapterTests.
''' </summary>
Public Class PrintProportionTests
    Shared Sub Click(f As Form, button As String)
        f.Show()
        CType(f.Controls.Find(button, True)(0), Button).PerformClick()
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
        Click(f.Form101, "Button1") : ChapterTests.AssertPrintsInProportion(f.Form102)
        Click(f.Form101, "Button2") : ChapterTests.AssertPrintsInProportion(f.Form103)
        Click(f.Form104, "Button1") : ChapterTests.AssertPrintsInProportion(f.Form108)
        Click(f.Form104, "Button2") : ChapterTests.AssertPrintsInProportion(f.Form109)
        Click(f.Form105, "Button1") : ChapterTests.AssertPrintsInProportion(f.Form106)
        Click(f.Form105, "Button2") : ChapterTests.AssertPrintsInProportion(f.Form107)
        Click(f.Form111, "Button1") : ChapterTests.AssertPrintsInProportion(f.Form112) : ChapterTests.AssertPrintsInProportion(f.Form113)
        Click(f.Form111, "Button2") : ChapterTests.AssertPrintsInProportion(f.Form114)
        Click(f.Form121, "Button1") : ChapterTests.AssertPrintsInProportion(f.Form122) : ChapterTests.AssertPrintsInProportion(f.Form123)
        Click(f.Form121, "Button2") : ChapterTests.AssertPrintsInProportion(f.Form127)
        ' Form124 and Form125 are opened by no button; they lay out Form121's problems when shown.
        f.Form124.Show() : ChapterTests.AssertPrintsInProportion(f.Form124)
        f.Form125.Show() : ChapterTests.AssertPrintsInProportion(f.Form125)
        Click(f.Form131, "Button4") : Click(f.Form131, "Button10") : ChapterTests.AssertPrintsInProportion(f.Form132)
    End Sub
End Class
