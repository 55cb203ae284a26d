' Holds the state of a Windows Forms window whose designer-declared buttons, radio buttons, group
' boxes, text boxes, labels and picture box are created by InitializeComponent in the constructor.
' Alongside them it keeps several off-screen bitmaps, each paired with a Graphics object created
' from it in a field initializer, so drawing through that Graphics lands in its bitmap. Fonts and
' pens are built once per form for reuse. Public arrays and a counter hold integer and string data
' that other code can read or fill. Dispose releases the component container first and then the
' base form.
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Public Class Form41
    Inherits System.Windows.Forms.Form

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    ''' <summary>
    ''' These are declared WithEvents so that methods can handle their events through Handles
    ''' clauses; InitializeComponent assigns the instances.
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
    ''' This is the largest drawing surface, 1300 by 1935 pixels, and it is public so other code can
    ''' draw on it or read it; gc is built from it on the next line.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    Public gc As Graphics = Graphics.FromImage(canvas)

    '**************************************************************************************ここから変更なし
    Public pic As New Bitmap(600, 610)                  '表示用
    Dim pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' img has the same 1300-pixel width as canvas. Each Graphics below must be declared after its
    ''' bitmap, because VB runs field initializers in declaration order.
    ''' </summary>
    Dim img As New Bitmap(1300, 610)                    '最下段用
    Dim g As Graphics = Graphics.FromImage(img)         '最下段描画用

    Dim img2 As New Bitmap(600, 610)                    '右上段
    Dim g2 As Graphics = Graphics.FromImage(img2)       '右上段描画用

    Dim img22 As New Bitmap(600, 610)                   '左上段
    Dim g22 As Graphics = Graphics.FromImage(img22)     '左上段描画用

    Dim img3 As New Bitmap(1090, 140)                   '左下段に表示するタイトル
    Dim g3 As Graphics = Graphics.FromImage(img3)       '左下段描画用

    Public img4 As New Bitmap(600, 610)                 '右下段
    Dim g4 As Graphics = Graphics.FromImage(img4)       '右下段描画用

    '文字用
    Dim fntcm As New Font("Times New Roman", 23)        '新版左上段時計等用
    Dim fnts As New Font("ＭＳ Ｐ明朝", 16)                 '新版右上段見出し等用
    Dim fnt As New Font("ＭＳ 明朝", 20)                    '中段一般文字用
    Dim fntn As New Font("ＭＳ 明朝", 20, FontStyle.Bold)      '中段一般強調文字用
    Dim fnti As New Font("ＭＳ 明朝", 20, FontStyle.Italic)    'イタリック
    Dim fntc As New Font("Times New Roman", 26)         'アルファベット用
    Dim fntcc As New Font("Times New Roman", 22, FontStyle.Italic)
    Dim fntg As New Font("ＭＳ 明朝", 16)                        '最下段一般文字用
    Dim fntgi As New Font("ＭＳ 明朝", 16, FontStyle.Italic)      '最下段一般文字用
    Dim fntge As New Font("Times New Roman", 16, FontStyle.Italic) '時計用
    Dim fnt1 As New Font("ＭＳ Ｐゴシック", 20)                      '時点等用
    Dim fntt As New Font("ＭＳ Ｐゴシック", 12)
    Dim fnte As New Font("Times New Roman", 32, FontStyle.Italic)

    'Pen
    Dim pen1b As New Pen(Color.Black, 1)
    Dim pen2b As New Pen(Color.Black, 2)
    Dim pen3b As New Pen(Color.Black, 3)
    Dim pen4b As New Pen(Color.Black, 4)

    Dim hpen As New Pen(Color.Black, 1)                   '左上の図の上側に用いたペン
    Dim npen As New Pen(Color.Black, 1)                   '左上の図の左、右上の図の上側に用いたペン

    '**************************************************************************************ここまで変更なし

    Dim pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' A single Random per form keeps successive values in one sequence instead of reseeding on
    ''' every use.
    ''' </summary>
    Dim rnd As New Random

    ''' <summary>
    ''' An upper bound of 100 gives 101 slots, indices 0 to 100. monnum is a plain Integer that
    ''' starts at zero.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    Public monnum As Integer

    ''' <summary>
    ''' A bound of 20 gives 21 slots, indices 0 to 20, while stkota uses a bound of 100.
    ''' </summary>
    Public mkota(20) As String
    Public monst(20) As String
    Public stkota(100) As String
    Public itist(20) As Integer
    Public miti(20) As Integer

    ''' <summary>
    ''' All the field initializers above have already run when InitializeComponent creates and lays
    ''' out the designer controls.
    ''' </summary>
    Public Sub New()
        InitializeComponent()
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' Finally makes sure the base form is disposed even if disposing the container throws, and
        ' the null check covers a container that was never assigned.
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub
End Class
