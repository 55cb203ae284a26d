' Draws a brace glyph onto graphics surfaces and provides Shift_JIS-aware string helpers,
' alongside radio buttons grouped in boxes. Kakko and Gkakko render "{" with fntc onto a white
' 30x60 scratch bitmap, then stretch it onto g3 or onto the shared img canvas through g. fntc and
' g3 start as Nothing, so they must be assigned before these methods are called.
Option Explicit On
Imports Microsoft.VisualBasic.FileIO

Partial Public Class Form101
    Inherits System.Windows.Forms.Form

    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox7 As GroupBox
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton

    ''' <summary>
    ''' Canvas shared across calls; Gkakko paints onto it through g.
    ''' </summary>
    Dim img As New Bitmap(600, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim g3 As Graphics
    Dim fntc As Font
    ''' <summary>
    ''' Counts bytes, not characters: "aあ" gives 3, one byte for ASCII and two for full-width.
    ''' </summary>
    Public Shared Function LenB(ByVal stTarget As String) As Integer
        '取得対象の文字列をバイト数に変換する。
        Return System.Text.Encoding.GetEncoding("Shift_JIS").GetByteCount(stTarget)
    End Function

    ''' <summary>
    ''' An iLength past the string's length returns the whole string, so SRight("abc", 5) gives
    ''' "abc".
    ''' </summary>
    Public Shared Function SRight(ByVal stTarget As String, ByVal iLength As Integer) As String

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
    Public Sub Kakko(ByVal xx As Integer, ByVal yy As Integer, bai As Integer)
        Dim bmp1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(bmp1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        ' The 30x60 image is stretched to height bai, and drawn shifted 10 left and 13 up from xx,
        ' yy.
        g3.DrawImage(bmp1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        bmp1.Dispose()
    End Sub
    Public Sub Gkakko(ByVal xx As Integer, ByVal yy As Integer, bai As Integer)
        Dim bmp1 As New Bitmap(30, 60)
        Dim g1 As Graphics = Graphics.FromImage(bmp1)
        g1.FillRectangle(Brushes.White, 0, 0, 30, 60)
        g1.DrawString("{", fntc, Brushes.Black, 0, 0)
        g.DrawImage(bmp1, xx - 10, yy - 13, 30, bai)
        g1.Dispose()
        bmp1.Dispose()
    End Sub
End Class
