' Holds the designer-generated half of a Windows Forms form: the control fields, and a disposal
' override that releases the designer's component container before the base form. It also holds
' off-screen drawing state. Each bitmap is paired with a Graphics object built from it. Fonts,
' pens and fixed-size public arrays are set up as field initializers, so all of them exist before
' the constructor body runs. The drawing objects are never disposed here.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form71
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' The Finally block means the base form is disposed even if disposing the component
        ' container throws.
        Try
            ' When disposing is False, the call comes from finalization, so managed components are
            ' left alone.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Required by the Windows Form Designer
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
    ''' Field initializers run in declaration order. Each bitmap must be declared before the
    ''' Graphics made from it, or FromImage would receive Nothing and throw.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)

    ''' <summary>
    ''' pic, img2, img22 and img4 are all 600x610. img is 1300x610, so it has canvas's width, and
    ''' img3 is 1090x140.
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
    Public img4 As New Bitmap(600, 610)
    Dim g4 As Graphics = Graphics.FromImage(img4)

    ''' <summary>
    ''' If a named family is not installed, GDI+ substitutes a default family rather than failing.
    ''' </summary>
    Dim fntcm As New Font("Times New Roman", 23)

    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)

    Private fnt As New Font("ＭＳ 明朝", 20)
    Private fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)
    Private fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)
    Private fntc As New Font("Times New Roman", 26)
    Private fntcc As New Font("Times New Roman", 22, FontStyle.Italic)

    Private fntg As New Font("ＭＳ 明朝", 16)
    Private fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)
    Private fntge As New Font("Times New Roman", 16, FontStyle.Italic)

    Private fnt1 As New Font("ＭＳ Ｐゴシック", 20)

    Private fntt As New Font("ＭＳ Ｐゴシック", 12)

    Private fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    ''' <summary>
    ''' pen1b to pen4b differ only in width. hpen and npen start out identical to pen1b.
    ''' </summary>
    Private pen1b As New Pen(System.Drawing.Color.Black, 1)
    Private pen2b As New Pen(System.Drawing.Color.Black, 2)
    Private pen3b As New Pen(System.Drawing.Color.Black, 3)
    Private pen4b As New Pen(System.Drawing.Color.Black, 4)
    Private hpen As New Pen(System.Drawing.Color.Black, 1)
    Private npen As New Pen(System.Drawing.Color.Black, 1)
    Private pen1r As New Pen(System.Drawing.Color.Red, 1)
    ''' <summary>
    ''' Visual Basic array bounds are upper indices, so these arrays hold 101 elements, indexed 0 to
    ''' 100.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String, mondai(100) As String, monstkota(100) As String
    Public monnum As Integer
    ''' <summary>
    ''' A single Random instance serves the form for its whole lifetime.
    ''' </summary>
    Dim rnd As New Random()

    ''' <summary>
    ''' mkota, monst, itist and miti have bound 20, which gives 21 elements. stkota has bound 100,
    ''' which gives 101 elements.
    ''' </summary>
    Public mkota(20) As String, monst(20) As String, stkota(100) As String
    Public itist(20) As Integer, miti(20) As Integer

End Class
