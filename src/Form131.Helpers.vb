' Shared helpers measure a string's length in Shift_JIS bytes and take characters from either end.
' Two routines draw a stretched opening curly brace. Each renders "{" in fntc onto a white 30x60
' bitmap, then scales that image onto g3 (Kakko) or g (Gkakko) at 10 left and 13 above the given
' point.
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    ' 文字列をバイト数で取得
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        ' Each full-width character counts as two bytes in Shift_JIS, so "aあ" gives 3 while its
        ' Length is 2.
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ' 右から文字列を取得
    Public Shared Function SRight(ByVal stTarget As String, _
                               ByVal iLength As Integer) As String

        ' Returning early avoids the exception Substring would raise, so SRight("abc", 5) gives
        ' "abc".
        If iLength > stTarget.Length Then Return stTarget

        ' For example, SRight("abcde", 2) takes Substring(3), which is "de".
        Return stTarget.Substring(stTarget.Length - iLength)
    End Function

    ' 左から文字列を取得
    Public Shared Function SLeft(ByVal stTarget As String, _
                               ByVal iLength As Integer) As String
        ' (引数で渡された文字数が、渡された文字列の文字数を超えている場合には元の文字列を返す)
        If iLength > stTarget.Length Then Return stTarget

        Return stTarget.Substring(0, iLength)
    End Function

    Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '{}を(int座標, int座標,int大きさ)
        Dim bmp As Bitmap = New Bitmap(30, 60) '画像作成
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60) '背景白
        g2.DrawString("{", fntc, Brushes.Black, 0, 0) '{の文字列表示
        ' The width stays 30 but the 60-pixel height is scaled to bai, so bai = 120 doubles the
        ' brace's height.
        g3.DrawImage(bmp, xx - 10, yy - 13, 30, bai) '画面表示
        g2.Dispose()
        bmp.Dispose()
    End Sub
    Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, ByVal bai As Integer) '{}を(int座標, int座標,int大きさ)
        Dim bmp As Bitmap = New Bitmap(30, 60) '画像作成
        Dim g2 As Graphics = Graphics.FromImage(bmp)
        g2.FillRectangle(Brushes.White, 0, 0, 30, 60) '背景白
        g2.DrawString("{", fntc, Brushes.Black, 0, 0) '{の文字列表示
        ' The drawing matches Kakko except that the result goes to g instead of g3.
        g.DrawImage(bmp, xx - 10, yy - 13, 30, bai) '画面表示
        g2.Dispose()
        bmp.Dispose()
    End Sub

End Class
