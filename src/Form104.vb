' Draws a brace glyph at a chosen height and measures and trims strings by character or Shift_JIS
' byte count, for use by the rest of Form104. Kakko and Gkakko each render "{" in the current fntc
' font onto a small white bitmap, then stretch it onto a target surface: Kakko onto g3, Gkakko
' onto g, which backs the off-screen image img.
Option Strict Off
Partial Public Class Form104
    Inherits System.Windows.Forms.Form

    Friend WithEvents RadioButton39 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton40 As System.Windows.Forms.RadioButton
    Friend WithEvents Label8 As System.Windows.Forms.Label
    Friend WithEvents TextBox8 As System.Windows.Forms.TextBox
    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton

    ''' <summary>
    ''' A 600x610 off-screen bitmap; g stays bound to it for the form's lifetime, so anything Gkakko
    ''' draws lands in img.
    ''' </summary>
    Dim img As New Bitmap(600, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim g3 As Graphics
    Dim fntc As Font

    ''' <summary>
    ''' Full-width characters count 2 bytes in Shift_JIS and half-width ones count 1, so "aあ" gives
    ''' 3.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer '全角の時2に
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' iLengthがstTargetの文字数より大きい場合は、stTargetをそのまま返す
        ' （例外を防止するため）
        If iLength > stTarget.Length Then _
            Return stTarget
        ' Keeps the last iLength characters, e.g. SRight("abcde", 2) gives "de".
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function
    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' iLengthがstTargetの文字数より大きい場合は、stTargetをそのまま返す
        ' （例外を防止するため）
        If iLength > stTarget.Length Then _
            Return stTarget
        Return stTarget.Substring(0, iLength)
    End Function

    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) ':( )｝】〕〉》」』

        Dim bmp As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The 30x60 glyph is stretched to width 30 and height bai, with its top-left 10 left of
        ' and 13 above (xx, yy), so bai sets the brace's drawn height.
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()

    End Sub
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) ':( )｝】〕〉》」』

        Dim bmp As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)

        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Same steps as Kakko, but drawn through g into img instead of onto g3.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()

    End Sub

End Class
