' Supplies Shift_JIS byte counting and string trimming, plus two routines that paint a stretched
' brace with the shared font fntc, which must be set first; the two differ only in drawing to g3
' or to g.
Partial Public Class Form111
    Inherits Form


    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Label23 As Label

    ''' <summary>
    ''' Full-width characters take two bytes in Shift_JIS, so "Aあ" gives 3.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String

        ' Asking for more characters than the string holds returns it unchanged.
        If iLength <= stTarget.Length Then
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            Return stTarget

        End If
    End Function

    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String

        If iLength <= stTarget.Length Then
            Return stTarget.Substring(0, iLength)
        Else
            Return stTarget
        End If
    End Function
    Dim img As New Bitmap(600, 610)
    ''' <summary>
    ''' g draws into img, a 600 by 610 canvas kept for the form's lifetime.
    ''' </summary>
    Dim g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' Kakko needs g3 assigned before it is called.
    ''' </summary>
    Dim g3 As Graphics
    Dim fntc As Font
    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim g_1 As Graphics = Graphics.FromImage(bmp)
        g_1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g_1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' bai sets the drawn height, so 120 doubles the 60-pixel glyph vertically; the -10, -13
        ' offset moves it from the anchor point.
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g_1.Dispose()
        bmp.Dispose()
    End Sub
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim bmp As New Bitmap(30, 60)
        Dim g_1 As Graphics = Graphics.FromImage(bmp)
        g_1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g_1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Same steps as Kakko, but the brace lands in img through g.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g_1.Dispose()
        bmp.Dispose()
    End Sub

End Class
