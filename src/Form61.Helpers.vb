' Counts Shift_JIS bytes, cuts strings from the left or right without overrunning their length,
' and draws a brace glyph onto a white 30x60 bitmap that is then stretched onto a drawing surface.
' The brace routines use fntc, and g3 or g, from outside these methods, so these must be set up
' before either is called.
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Each ASCII character counts one byte and each kana two, so "aあ" gives 3.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").
                                           GetByteCount(stTarget)

    End Function
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String
        ' A negative length still reaches Substring and throws.
        If iLength <= stTarget.Length Then  '文字列の長さより指定された切出し長の方が小さい場合
            '右から指定文字数を取りだし
            Return stTarget.Substring(stTarget.Length - iLength)
        Else
            '文字列の長さより指定された（大きな）長さの場合
            '引数で指定された文字列をそのまま返す
            Return stTarget
        End If
    End Function

    Public Shared Function SLeft(ByVal stTarget As String, ByVal iLength As Integer) As String
        If iLength <= stTarget.Length Then  '文字列の長さより指定された切出し長の方が小さい場合
            '左から指定文字数を取りだし
            Return stTarget.Substring(0, iLength)
        Else
            '文字列の長さより指定された（大きな）長さの場合
            '引数で指定された文字列をそのまま返す
            Return stTarget
        End If
    End Function

    Public Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' Stretches the bitmap to height bai, with its corner 10 left of and 13 above (xx, yy).
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()
    End Sub
    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer)

        Dim bmp As Bitmap
        bmp = New Bitmap(30, 60)
        Dim g2 As Graphics
        g2 = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g2.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' This differs from Kakko only in drawing onto g instead of g3.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai)
        g2.Dispose()
        bmp.Dispose()

    End Sub
End Class
