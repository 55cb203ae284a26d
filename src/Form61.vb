' Declares a Windows Forms window whose controls are event-enabled fields, plus off-screen
' bitmaps, each paired with a Graphics object created from it, so drawing through that Graphics
' changes the bitmap rather than the screen. The constructor only runs InitializeComponent, and
' Dispose releases the components container before the base form. Fonts, pens, a Random and public
' Integer and String arrays are also created here as state shared across the class.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form61
    Inherits System.Windows.Forms.Form

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes MyBase.Dispose run even if disposing the container throws.
        Try
            ' Managed components are released only on explicit disposal; on the finalizer path
            ' they are skipped, and the Nothing check covers a form that never created a
            ' container.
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
    ''' WithEvents lets Handles clauses attach to these controls' events.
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

    '描画先とするImageオブジェクトを作成する
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Field initializers run in declaration order before InitializeComponent, so canvas already
    ''' exists when this Graphics is made from it.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    Public pic As New Bitmap(600, 610)

    ''' <summary>
    ''' The same pairing repeats below: pg draws into pic, g into img, g2 into img2, g22 into img22,
    ''' g3 into img3 and g4 into img4.
    ''' </summary>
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
    ''' Each font is built once and reused; if a named face is not installed, GDI+ substitutes
    ''' another.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)    'フォント作成
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)    'フォント作成
    Dim fnt As New Font("ＭＳ 明朝", 20)    'フォント作成
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)    'フォント作成
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)    'フォント作成
    Dim fntc As New Font("Times New Roman", 26)    'フォント作成
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)    'フォント作成
    Dim fntg As New Font("ＭＳ 明朝", 16)    'フォント作成
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)    'フォント作成
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic)    'フォント作成
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)    'フォント作成
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)    'フォント作成
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)    'フォント作成

    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen start identical but are separate objects, so changing one leaves the other
    ''' unchanged.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)
    Dim pen1r As New Pen(Color.Red, 1)

    ''' <summary>
    ''' One shared Random continues a single sequence instead of reseeding on every use.
    ''' </summary>
    Dim rnd As New Random
    ''' <summary>
    ''' An upper bound of 100 gives 101 elements (0 to 100); the As String clause makes monkotas,
    ''' mondai and monstkota all String arrays.
    ''' </summary>
    Public moniti(100) As Integer, monkotas(100), mondai(100), monstkota(100) As String, monnum As Integer
    ''' <summary>
    ''' A bound of 20 gives 21 elements, indices 0 to 20.
    ''' </summary>
    Public mkota(20), monst(20) As String, stkota(100) As String
    Public itist(20), miti(20) As Integer

End Class
