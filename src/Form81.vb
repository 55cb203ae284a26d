' Declares a Windows Forms window's controls, along with off-screen bitmaps, fonts and pens for
' drawing, and public arrays that other code can fill and read. Each bitmap field is paired with a
' Graphics object created from it, so drawing through that object changes the bitmap. The
' constructor builds the controls, and Dispose releases the component container before the base
' form.
Option Strict Off
Option Explicit On

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form81
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' WithEvents lets Handles clauses bind to these controls' events. Friend opens them to the
    ''' rest of the assembly.
    ''' </summary>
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

    '描画ウィンドウ用オブジェクト
    Public canvas As New Bitmap(1300, 1935)
    '描画用オブジェクト
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' Each Graphics below is created from the bitmap above it when the field is initialized, so
    ''' the bitmaps exist before the constructor body runs.
    ''' </summary>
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
    ''' <summary>
    ''' img4 is Public while g4 is private, so outside code can read the image but drawing through
    ''' g4 stays inside this class.
    ''' </summary>
    Public img4 As New Bitmap(600, 610)

    Dim g4 As Graphics = Graphics.FromImage(img4)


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

    '太さ1ピクセルの黒い実線
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)
    ''' <summary>
    ''' hpen and npen start out the same as pen1b. Because they are separate objects, changing one
    ''' pen's width or style leaves the others as they were.
    ''' </summary>
    Dim hpen As New Pen(Color.Black, 1)
    Dim npen As New Pen(Color.Black, 1)

    Dim pen1r As New Pen(Color.Red, 1)

    ''' <summary>
    ''' A single Random instance is shared by this form.
    ''' </summary>
    Dim rnd As New Random()

    ''' <summary>
    ''' In Visual Basic, (100) gives 101 elements, indexed 0 to 100. Likewise, (20) gives 21
    ''' elements.
    ''' </summary>
    Public moniti(100) As Integer

    Public monkotas(100) As String
    Public mondai(100) As String

    Public monstkota(100) As String

    ''' <summary>
    ''' monnum starts at 0 until it is assigned.
    ''' </summary>
    Public monnum As Integer

    Public mkota(20) As String
    Public monst(20) As String

    Public stkota(100) As String

    Public itist(20) As Integer
    Public miti(20) As Integer

    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base Dispose still runs if components.Dispose throws. The Nothing
        ' check skips the container when no components were created.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

End Class
