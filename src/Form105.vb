' Draws vertically stretched curly braces and offers string helpers for a Windows form. The form
' keeps a 600 by 610 bitmap, and g, bound to it at construction, draws onto it. Gkakko renders
' onto that bitmap, while Kakko renders through g3. Both need fntc, and Kakko also needs g3,
' assigned before they are called.
Partial Public Class Form105
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox4 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton1 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton2 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox3 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton4 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton3 As System.Windows.Forms.RadioButton
    Friend WithEvents GroupBox7 As System.Windows.Forms.GroupBox
    Friend WithEvents RadioButton6 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton7 As System.Windows.Forms.RadioButton
    Friend WithEvents RadioButton5 As System.Windows.Forms.RadioButton

    Dim img As New Bitmap(600, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim g3 As Graphics
    Dim fntc As Font

    ''' <summary>
    ''' Counts bytes in Shift_JIS, where a full-width character takes two bytes, so "A" plus one
    ''' full-width kana gives 3.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer

        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)

    End Function

    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A length beyond the string returns it whole instead of throwing, but a negative length
        ' still reaches Substring and throws.
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength > stTarget.Length Then
            Return stTarget
        End If

        Return stTarget.Substring(0, iLength)
    End Function

    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        ' The brace is drawn at natural size on a white 30 by 60 tile, then stretched to 30 wide
        ' and bai tall, so bai 120 doubles its height.
        Dim b As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(b)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        g3.DrawImage(b, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        b.Dispose()
    End Sub

    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)
        Dim b As New Bitmap(30, 60)
        Dim g2 As Graphics = Graphics.FromImage(b)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Same as Kakko, but targets the form's bitmap through g.
        g.DrawImage(b, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        b.Dispose()
    End Sub

End Class
