' Windows Forms designer half of Form91: it declares the form's buttons, radio buttons, group
' boxes, text boxes, labels and picture box, and the constructor builds them through
' InitializeComponent. It also holds shared drawing state: off-screen bitmaps, each paired with a
' Graphics object that draws onto it, plus fonts, pens, one random generator and fixed-size
' arrays.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form91
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Try/Finally makes sure the base form releases its window and controls even if disposing
        ' the component container throws.
        Try
            ' Managed components are disposed only on an explicit Dispose call, not from the
            ' finalizer path, and only if a container was ever created.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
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

    ''' <summary>
    ''' Field initializers run in declaration order, so each bitmap must stay declared before the
    ''' Graphics built from it; swapping them would pass Nothing to Graphics.FromImage and fail
    ''' during construction.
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
    Dim img3 As New Bitmap(1090, 140)
    Dim g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)
    ''' <summary>
    ''' Fonts are built once per form and shared by all drawing.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23), fnts As New Font("ＭＳ Ｐ明朝", 16), fnt As New Font("ＭＳ 明朝", 20), fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold),
        fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic), fntc As New Font("Times New Roman", 26), fntcc As New Font("Times New Roman", 22, FontStyle.Italic),
        fntg As New Font("ＭＳ 明朝", 16), fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic), fntge As New Font("Times New Roman", 16, FontStyle.Italic), fnt1 As New Font("ＭＳ Ｐゴシック", 20), fntt As New Font("ＭＳ Ｐゴシック", 12),
        fnte As New Font("Times New Roman", 32, FontStyle.Italic)
    ''' <summary>
    ''' Pens of width 1 to 4 are reused by all drawing code rather than created per stroke.
    ''' </summary>
    Dim pen1b As New Pen(Color.Black, 1), pen2b As New Pen(Color.Black, 2), pen3b As New Pen(Color.Black, 3), pen4b As New Pen(Color.Black, 4), hpen As New Pen(Color.Black, 1), npen As New Pen(Color.Black, 1),
        pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random instance per form, so successive draws continue a single sequence.
    ''' </summary>
    Dim rnd As New Random
    ''' <summary>
    ''' A VB bound of 100 gives 101 slots, indices 0 to 100; the three names before As String are
    ''' all String arrays.
    ''' </summary>
    Public moniti(100) As Integer, monkotas(100), mondai(100), monstkota(100) As String, monnum As Integer
    ''' <summary>
    ''' A bound of 20 gives 21 slots, indices 0 to 20.
    ''' </summary>
    Public mkota(20), monst(20), stkota(100) As String
    Public itist(20), miti(20) As Integer

    ''' <summary>
    ''' InitializeComponent must run before any handler touches the WithEvents controls, which are
    ''' Nothing until it creates them.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub
End Class
