' Shared helpers measure a string's Shift_JIS byte count and clip strings from either end,
' returning the whole string when it is shorter than asked; Kakko and Gkakko each draw a "{" in
' fntc on a white 30x60 bitmap and stretch it onto g3 or g.
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then
            ' SRight("abcde", 2) starts at index 3 and gives "de".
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

    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim k1 As Bitmap
        k1 = New Bitmap(30, 60)
        Dim m1 As Graphics
        m1 = Graphics.FromImage(k1)
        ' The white fill makes the stamped rectangle opaque, so it covers whatever lies beneath
        ' it.
        m1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        m1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The 30-pixel width is kept, bai sets the stretched height, and the image is shifted 10
        ' left and 13 up from (xx, yy).
        g3.DrawImage(k1, xx - 10, yy - 13, 30, bai)
        m1.Dispose()
        k1.Dispose()

    End Sub
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim k1 As Bitmap
        k1 = New Bitmap(30, 60)
        Dim m1 As Graphics
        m1 = Graphics.FromImage(k1)
        m1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        m1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(k1, xx - 10, yy - 13, 30, bai)
        m1.Dispose()
        k1.Dispose()

    End Sub
End Class
