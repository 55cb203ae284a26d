<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form21
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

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
    ''' Field initializers run top to bottom, so each bitmap must be declared before the Graphics
    ''' made from it. Reversing a pair passes Nothing to FromImage and fails when the form is
    ''' constructed.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' gc stays bound to this bitmap, so assigning a new Bitmap to canvas later does not redirect
    ''' drawing done through gc.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public pic As New Bitmap(600, 610)
    Dim pg As Graphics = Graphics.FromImage(pic)
    Dim img As New Bitmap(1300, 610)
    Dim g As Graphics = Graphics.FromImage(img)
    Dim img2 As New Bitmap(600, 610)
    Dim g2 As Graphics = Graphics.FromImage(img2)
    Dim img22 As New Bitmap(600, 610)
    Dim g22 As Graphics = Graphics.FromImage(img22)
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    ''' <summary>
    ''' Font sizes are in points, so at 96 dpi a 20-point font is about 20 × 96 / 72 ≈ 26.7 pixels
    ''' high. A family that is not installed is replaced by a default font.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)
    Dim fnt As New Font("ＭＳ 明朝", 20)
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Dim fntc As New Font("Times New Roman", 26)
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    Dim pen1b As New System.Drawing.Pen(Color.Black, 1)
    Dim pen2b As New System.Drawing.Pen(Color.Black, 2)
    Dim pen3b As New System.Drawing.Pen(Color.Black, 3)
    Dim pen4b As New System.Drawing.Pen(Color.Black, 4)
    ''' <summary>
    ''' These are separate Pen objects, so changing a property on one leaves pen1b and the others
    ''' unchanged.
    ''' </summary>
    Dim hpen As New System.Drawing.Pen(Color.Black, 1)
    Dim npen As New System.Drawing.Pen(Color.Black, 1)
    Dim pen1r As New System.Drawing.Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random serves the whole form, so successive draws come from a single sequence rather
    ''' than from repeated seeds.
    ''' </summary>
    Dim rnd As New Random()
    ''' <summary>
    ''' An upper bound of 100 gives 101 elements, indexes 0 to 100. The (20) arrays hold 21.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String, mondai(100) As String
    Public monstkota(100) As String
    Public monnum As Integer
    Public mkota(20) As String
    Public monst(20) As String
    Public stkota(100) As String
    Public itist(20), miti(20) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes the base Dispose run even if disposing components throws.
        Try
            ' disposing is False on the finalizer path, where other managed objects must not be
            ' touched.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
