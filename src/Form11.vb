' Partial designer half of a Windows Forms form: it declares the controls and gives the rest of
' the class shared drawing and data state. Each Bitmap field is followed by a Graphics created
' from it, so code can draw into an off-screen image through its paired Graphics. The fonts, pens
' and Random are created once and reused. Dispose releases the components container before the
' base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form11
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes MyBase.Dispose run even if disposing the components container throws.
        Try
            ' disposing is False on the finalizer path, so managed objects are left alone there;
            ' components stays Nothing when the designer adds no components.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses on these fields receive their control events; each field is
    ''' Nothing until a control is assigned.
    ''' </summary>
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button12 As Button
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button10 As Button
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents RadioButton39 As RadioButton
    Friend WithEvents RadioButton40 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Label4 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents Label6 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents Button15 As Button
    Friend WithEvents Button16 As Button

    ''' <summary>
    ''' Field initializers run in textual order, so each bitmap must be declared before the Graphics
    ''' built from it; swapping them would pass Nothing to FromImage.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public pic As New Bitmap(600, 610)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 610)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img22 As New Bitmap(600, 610)
    Dim g22 As Graphics = Graphics.FromImage(img22)
    ''' <summary>
    ''' img3 is the only strip-shaped surface, 1090 by 140 pixels.
    ''' </summary>
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    ''' <summary>
    ''' Font sizes here are in points, the Font constructor's default unit.
    ''' </summary>
    Dim fntcm As Font = New Font("Times New Roman", 23)
    Dim fnts As Font = New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As Font = New Font("ＭＳ 明朝", 20)
    Dim fntn As Font = New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As Font = New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As Font = New Font("Times New Roman", 26)
    Dim fntcc As Font = New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As Font = New Font("ＭＳ 明朝", 16)
    Dim fntgi As Font = New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As Font = New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As Font = New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As Font = New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As Font = New Font("Times New Roman", 32, FontStyle.Italic)

    Dim pen1b As Pen = New Pen(Color.Black, 1)
    Dim pen2b As Pen = New Pen(Color.Black, 2)
    Dim pen3b As Pen = New Pen(Color.Black, 3)
    Dim pen4b As Pen = New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen begin identical, black and 1 pixel wide.
    ''' </summary>
    Dim hpen As Pen = New Pen(Color.Black, 1)
    Dim npen As Pen = New Pen(Color.Black, 1)
    Dim pen1r As Pen = New Pen(Color.Red, 1)
    ''' <summary>
    ''' One shared Random avoids the repeated sequences that fresh instances created in quick
    ''' succession can give.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' A VB bound of 100 gives 101 elements, indices 0 to 100; the (20) arrays hold 21.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    Public monnum As Integer
    Public mkota(20) As String
    Public monst(20) As String
    Public stkota(100) As String
    Public itist(20) As Integer
    Public miti(20) As Integer
End Class
