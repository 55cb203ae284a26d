<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form131
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        ' InitializeComponent above never assigns components, so this check sees Nothing unless
        ' other code in the class sets it.
        Try
            ' Components are released only on an explicit Dispose call, not from the finalizer,
            ' because other managed objects may already be gone by then.
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            ' The Finally block makes base disposal run even when disposing the components throws.
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.PictureBox1 = New System.Windows.Forms.PictureBox()
        Me.GroupBox4 = New System.Windows.Forms.GroupBox()
        Me.Button12 = New System.Windows.Forms.Button()
        Me.RadioButton6 = New System.Windows.Forms.RadioButton()
        Me.RadioButton5 = New System.Windows.Forms.RadioButton()
        Me.GroupBox2 = New System.Windows.Forms.GroupBox()
        Me.RadioButton4 = New System.Windows.Forms.RadioButton()
        Me.RadioButton3 = New System.Windows.Forms.RadioButton()
        Me.GroupBox3 = New System.Windows.Forms.GroupBox()
        Me.TextBox2 = New System.Windows.Forms.TextBox()
        Me.RadioButton39 = New System.Windows.Forms.RadioButton()
        Me.RadioButton40 = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.TextBox1 = New System.Windows.Forms.TextBox()
        Me.GroupBox1 = New System.Windows.Forms.GroupBox()
        Me.RadioButton2 = New System.Windows.Forms.RadioButton()
        Me.RadioButton1 = New System.Windows.Forms.RadioButton()
        Me.Button16 = New System.Windows.Forms.Button()
        Me.Button15 = New System.Windows.Forms.Button()
        Me.Button11 = New System.Windows.Forms.Button()
        Me.Button9 = New System.Windows.Forms.Button()
        Me.Button8 = New System.Windows.Forms.Button()
        Me.Button7 = New System.Windows.Forms.Button()
        Me.Button6 = New System.Windows.Forms.Button()
        Me.Button5 = New System.Windows.Forms.Button()
        Me.Button4 = New System.Windows.Forms.Button()
        Me.Button3 = New System.Windows.Forms.Button()
        Me.Button2 = New System.Windows.Forms.Button()
        Me.Button1 = New System.Windows.Forms.Button()
        Me.Button10 = New System.Windows.Forms.Button()
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.GroupBox4.SuspendLayout()
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox3.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'PictureBox1
        '
        Me.PictureBox1.BackColor = System.Drawing.Color.White
        Me.PictureBox1.Location = New System.Drawing.Point(12, 12)
        Me.PictureBox1.Name = "PictureBox1"
        Me.PictureBox1.Size = New System.Drawing.Size(600, 609)
        Me.PictureBox1.TabIndex = 307
        Me.PictureBox1.TabStop = False
        '
        'GroupBox4
        '
        Me.GroupBox4.BackColor = System.Drawing.Color.Gainsboro
        Me.GroupBox4.Controls.Add(Me.Button12)
        Me.GroupBox4.Controls.Add(Me.RadioButton6)
        Me.GroupBox4.Controls.Add(Me.RadioButton5)
        Me.GroupBox4.Location = New System.Drawing.Point(624, 265)
        Me.GroupBox4.Name = "GroupBox4"
        Me.GroupBox4.Size = New System.Drawing.Size(205, 78)
        Me.GroupBox4.TabIndex = 615
        Me.GroupBox4.TabStop = False
        Me.GroupBox4.Text = "画面表示"
        '
        'Button12
        '
        Me.Button12.BackColor = System.Drawing.Color.WhiteSmoke
        Me.Button12.Location = New System.Drawing.Point(124, 45)
        Me.Button12.Name = "Button12"
        Me.Button12.Size = New System.Drawing.Size(55, 23)
        Me.Button12.TabIndex = 589
        Me.Button12.Text = "答表示"
        Me.Button12.UseVisualStyleBackColor = False
        '
        'RadioButton6
        '
        Me.RadioButton6.AutoSize = True
        Me.RadioButton6.Location = New System.Drawing.Point(115, 23)
        Me.RadioButton6.Name = "RadioButton6"
        Me.RadioButton6.Size = New System.Drawing.Size(68, 16)
        Me.RadioButton6.TabIndex = 567
        Me.RadioButton6.Text = "問題のみ"
        Me.RadioButton6.UseVisualStyleBackColor = True
        '
        'RadioButton5
        '
        Me.RadioButton5.AutoSize = True
        Me.RadioButton5.Checked = True
        Me.RadioButton5.Location = New System.Drawing.Point(23, 23)
        Me.RadioButton5.Name = "RadioButton5"
        Me.RadioButton5.Size = New System.Drawing.Size(74, 16)
        Me.RadioButton5.TabIndex = 566
        Me.RadioButton5.TabStop = True
        Me.RadioButton5.Text = "問題+答え"
        Me.RadioButton5.UseVisualStyleBackColor = True
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.RadioButton4)
        Me.GroupBox2.Controls.Add(Me.RadioButton3)
        Me.GroupBox2.Location = New System.Drawing.Point(695, 349)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(102, 52)
        Me.GroupBox2.TabIndex = 614
        Me.GroupBox2.TabStop = False
        '
        'RadioButton4
        '
        Me.RadioButton4.AutoSize = True
        Me.RadioButton4.Location = New System.Drawing.Point(10, 32)
        Me.RadioButton4.Name = "RadioButton4"
        Me.RadioButton4.Size = New System.Drawing.Size(55, 16)
        Me.RadioButton4.TabIndex = 1
        Me.RadioButton4.Text = "   　無"
        Me.RadioButton4.UseVisualStyleBackColor = True
        '
        'RadioButton3
        '
        Me.RadioButton3.AutoSize = True
        Me.RadioButton3.Checked = True
        Me.RadioButton3.Location = New System.Drawing.Point(10, 13)
        Me.RadioButton3.Name = "RadioButton3"
        Me.RadioButton3.Size = New System.Drawing.Size(71, 16)
        Me.RadioButton3.TabIndex = 0
        Me.RadioButton3.TabStop = True
        Me.RadioButton3.Text = "氏名欄有"
        Me.RadioButton3.UseVisualStyleBackColor = True
        '
        'GroupBox3
        '
        Me.GroupBox3.Controls.Add(Me.TextBox2)
        Me.GroupBox3.Controls.Add(Me.RadioButton39)
        Me.GroupBox3.Controls.Add(Me.RadioButton40)
        Me.GroupBox3.Controls.Add(Me.Label1)
        Me.GroupBox3.Controls.Add(Me.TextBox1)
        Me.GroupBox3.Location = New System.Drawing.Point(626, 407)
        Me.GroupBox3.Name = "GroupBox3"
        Me.GroupBox3.Size = New System.Drawing.Size(208, 61)
        Me.GroupBox3.TabIndex = 613
        Me.GroupBox3.TabStop = False
        '
        'TextBox2
        '
        Me.TextBox2.Location = New System.Drawing.Point(63, 33)
        Me.TextBox2.Name = "TextBox2"
        Me.TextBox2.Size = New System.Drawing.Size(114, 19)
        Me.TextBox2.TabIndex = 566
        Me.TextBox2.Text = "授業前小テスト"
        '
        'RadioButton39
        '
        Me.RadioButton39.AutoSize = True
        Me.RadioButton39.Location = New System.Drawing.Point(6, 36)
        Me.RadioButton39.Name = "RadioButton39"
        Me.RadioButton39.Size = New System.Drawing.Size(51, 16)
        Me.RadioButton39.TabIndex = 279
        Me.RadioButton39.TabStop = True
        Me.RadioButton39.Text = " 変更"
        Me.RadioButton39.UseVisualStyleBackColor = True
        '
        'RadioButton40
        '
        Me.RadioButton40.AutoSize = True
        Me.RadioButton40.Checked = True
        Me.RadioButton40.Location = New System.Drawing.Point(6, 17)
        Me.RadioButton40.Name = "RadioButton40"
        Me.RadioButton40.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton40.TabIndex = 278
        Me.RadioButton40.TabStop = True
        Me.RadioButton40.Text = "通常"
        Me.RadioButton40.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("MS UI Gothic", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(128, Byte))
        Me.Label1.Location = New System.Drawing.Point(59, 17)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(97, 11)
        Me.Label1.TabIndex = 561
        Me.Label1.Text = "小テスト以下のラベル"
        '
        'TextBox1
        '
        Me.TextBox1.Location = New System.Drawing.Point(156, 13)
        Me.TextBox1.Name = "TextBox1"
        Me.TextBox1.Size = New System.Drawing.Size(49, 19)
        Me.TextBox1.TabIndex = 562
        Me.TextBox1.Text = "No.1"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.RadioButton2)
        Me.GroupBox1.Controls.Add(Me.RadioButton1)
        Me.GroupBox1.Location = New System.Drawing.Point(625, 349)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(64, 51)
        Me.GroupBox1.TabIndex = 612
        Me.GroupBox1.TabStop = False
        '
        'RadioButton2
        '
        Me.RadioButton2.AutoSize = True
        Me.RadioButton2.Location = New System.Drawing.Point(6, 33)
        Me.RadioButton2.Name = "RadioButton2"
        Me.RadioButton2.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton2.TabIndex = 279
        Me.RadioButton2.TabStop = True
        Me.RadioButton2.Text = "細字"
        Me.RadioButton2.UseVisualStyleBackColor = True
        '
        'RadioButton1
        '
        Me.RadioButton1.AutoSize = True
        Me.RadioButton1.Checked = True
        Me.RadioButton1.Location = New System.Drawing.Point(6, 14)
        Me.RadioButton1.Name = "RadioButton1"
        Me.RadioButton1.Size = New System.Drawing.Size(47, 16)
        Me.RadioButton1.TabIndex = 278
        Me.RadioButton1.TabStop = True
        Me.RadioButton1.Text = "太字"
        Me.RadioButton1.UseVisualStyleBackColor = True
        '
        'Button16
        '
        Me.Button16.Location = New System.Drawing.Point(733, 199)
        Me.Button16.Name = "Button16"
        Me.Button16.Size = New System.Drawing.Size(97, 30)
        Me.Button16.TabIndex = 649
        Me.Button16.Text = "2直線の交点5"
        Me.Button16.UseVisualStyleBackColor = True
        '
        'Button15
        '
        Me.Button15.Location = New System.Drawing.Point(733, 163)
        Me.Button15.Name = "Button15"
        Me.Button15.Size = New System.Drawing.Size(97, 30)
        Me.Button15.TabIndex = 648
        Me.Button15.Text = "2直線の交点4"
        Me.Button15.UseVisualStyleBackColor = True
        '
        'Button11
        '
        Me.Button11.Location = New System.Drawing.Point(733, 127)
        Me.Button11.Name = "Button11"
        Me.Button11.Size = New System.Drawing.Size(97, 30)
        Me.Button11.TabIndex = 647
        Me.Button11.Text = "2直線の交点3"
        Me.Button11.UseVisualStyleBackColor = True
        '
        'Button9
        '
        Me.Button9.Location = New System.Drawing.Point(733, 91)
        Me.Button9.Name = "Button9"
        Me.Button9.Size = New System.Drawing.Size(97, 30)
        Me.Button9.TabIndex = 646
        Me.Button9.Text = "2直線の交点2"
        Me.Button9.UseVisualStyleBackColor = True
        '
        'Button8
        '
        Me.Button8.Location = New System.Drawing.Point(733, 55)
        Me.Button8.Name = "Button8"
        Me.Button8.Size = New System.Drawing.Size(97, 30)
        Me.Button8.TabIndex = 645
        Me.Button8.Text = "2直線の交点1"
        Me.Button8.UseVisualStyleBackColor = True
        '
        'Button7
        '
        Me.Button7.Location = New System.Drawing.Point(733, 21)
        Me.Button7.Name = "Button7"
        Me.Button7.Size = New System.Drawing.Size(97, 30)
        Me.Button7.TabIndex = 644
        Me.Button7.Text = "2元1次方程式"
        Me.Button7.UseVisualStyleBackColor = True
        '
        'Button6
        '
        Me.Button6.Location = New System.Drawing.Point(625, 199)
        Me.Button6.Name = "Button6"
        Me.Button6.Size = New System.Drawing.Size(97, 30)
        Me.Button6.TabIndex = 643
        Me.Button6.Text = "1次関数変域"
        Me.Button6.UseVisualStyleBackColor = True
        '
        'Button5
        '
        Me.Button5.Location = New System.Drawing.Point(625, 163)
        Me.Button5.Name = "Button5"
        Me.Button5.Size = New System.Drawing.Size(97, 30)
        Me.Button5.TabIndex = 642
        Me.Button5.Text = "反比例グラフ"
        Me.Button5.UseVisualStyleBackColor = True
        '
        'Button4
        '
        Me.Button4.Location = New System.Drawing.Point(625, 127)
        Me.Button4.Name = "Button4"
        Me.Button4.Size = New System.Drawing.Size(97, 30)
        Me.Button4.TabIndex = 641
        Me.Button4.Text = "座標"
        Me.Button4.UseVisualStyleBackColor = True
        '
        'Button3
        '
        Me.Button3.Location = New System.Drawing.Point(624, 91)
        Me.Button3.Name = "Button3"
        Me.Button3.Size = New System.Drawing.Size(97, 30)
        Me.Button3.TabIndex = 640
        Me.Button3.Text = "比例グラフ"
        Me.Button3.UseVisualStyleBackColor = True
        '
        'Button2
        '
        Me.Button2.Location = New System.Drawing.Point(624, 55)
        Me.Button2.Name = "Button2"
        Me.Button2.Size = New System.Drawing.Size(97, 30)
        Me.Button2.TabIndex = 639
        Me.Button2.Text = "1次関数グラフ2"
        Me.Button2.UseVisualStyleBackColor = True
        '
        'Button1
        '
        Me.Button1.Location = New System.Drawing.Point(624, 19)
        Me.Button1.Name = "Button1"
        Me.Button1.Size = New System.Drawing.Size(97, 30)
        Me.Button1.TabIndex = 638
        Me.Button1.Text = "1次関数グラフ1"
        Me.Button1.UseVisualStyleBackColor = True
        '
        'Button10
        '
        Me.Button10.Location = New System.Drawing.Point(679, 528)
        Me.Button10.Name = "Button10"
        Me.Button10.Size = New System.Drawing.Size(97, 30)
        Me.Button10.TabIndex = 650
        Me.Button10.Text = "印刷"
        Me.Button10.UseVisualStyleBackColor = True
        '
        'Form131
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 12.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(836, 623)
        Me.Controls.Add(Me.Button10)
        Me.Controls.Add(Me.Button16)
        Me.Controls.Add(Me.Button15)
        Me.Controls.Add(Me.Button11)
        Me.Controls.Add(Me.Button9)
        Me.Controls.Add(Me.Button8)
        Me.Controls.Add(Me.Button7)
        Me.Controls.Add(Me.Button6)
        Me.Controls.Add(Me.Button5)
        Me.Controls.Add(Me.Button4)
        Me.Controls.Add(Me.Button3)
        Me.Controls.Add(Me.Button2)
        Me.Controls.Add(Me.Button1)
        Me.Controls.Add(Me.GroupBox4)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox3)
        Me.Controls.Add(Me.GroupBox1)
        Me.Controls.Add(Me.PictureBox1)
        Me.Name = "Form131"
        Me.Text = "Form131"
        CType(Me.PictureBox1, System.ComponentModel.ISupportInitialize).EndInit()
        Me.GroupBox4.ResumeLayout(False)
        Me.GroupBox4.PerformLayout()
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox3.ResumeLayout(False)
        Me.GroupBox3.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.GroupBox1.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    ''' <summary>
    ''' WithEvents lets Handles clauses in the class attach to these controls' events; if a field is
    ''' reassigned, those handlers move to the new control.
    ''' </summary>
    Friend WithEvents PictureBox1 As PictureBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents Button12 As Button
    ''' <summary>
    ''' Radio buttons are mutually exclusive only within their parent GroupBox: 5 and 6 share
    ''' GroupBox4, 3 and 4 share GroupBox2, 39 and 40 share GroupBox3, and 1 and 2 share GroupBox1.
    ''' The first of each pair starts checked.
    ''' </summary>
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents GroupBox3 As GroupBox
    ''' <summary>
    ''' TextBox2 and TextBox1 start with the texts set in InitializeComponent, and the user can edit
    ''' them freely.
    ''' </summary>
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents RadioButton39 As RadioButton
    Friend WithEvents RadioButton40 As RadioButton
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents Button16 As Button
    Friend WithEvents Button15 As Button
    Friend WithEvents Button11 As Button
    Friend WithEvents Button9 As Button
    Friend WithEvents Button8 As Button
    Friend WithEvents Button7 As Button
    Friend WithEvents Button6 As Button
    Friend WithEvents Button5 As Button
    Friend WithEvents Button4 As Button
    Friend WithEvents Button3 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Button1 As Button
    Friend WithEvents Button10 As Button

    ''' <summary>
    ''' Field initializers run in declaration order, so each bitmap must stay declared above the
    ''' Graphics built from it, or FromImage receives Nothing and the form fails to construct.
    ''' </summary>
    Public canvas As New Bitmap(1300, 1935)
    ''' <summary>
    ''' Drawing through gc changes canvas itself, for as long as the form lives.
    ''' </summary>
    Public gc As Graphics = Graphics.FromImage(canvas)
    ''' <summary>
    ''' pic is 600 by 610, one pixel taller than PictureBox1's client area of 600 by 609, so the
    ''' bottom pixel row of pic cannot show in the box.
    ''' </summary>
    Public pic As New Bitmap(600, 610)
    Private pg As Graphics = Graphics.FromImage(pic)

    ''' <summary>
    ''' img is as wide as canvas, 1300 pixels, but only 610 tall against canvas's 1935.
    ''' </summary>
    Private img As New Bitmap(1300, 610)
    Private g As Graphics = Graphics.FromImage(img)
    ''' <summary>
    ''' img2, img22, img3 and img4 have the same 600 by 610 size as pic. Any one of them can
    ''' therefore be drawn onto another at (0, 0) without scaling or cropping. Each one is paired
    ''' with the Graphics declared right after it.
    ''' </summary>
    Public img2 As New Bitmap(600, 610)
    Private g2 As Graphics = Graphics.FromImage(img2)
    Private img22 As New Bitmap(600, 610)
    Private g22 As Graphics = Graphics.FromImage(img22)
    Private img3 As New Bitmap(600, 610)
    Private g3 As Graphics = Graphics.FromImage(img3)
    Public img4 As New Bitmap(600, 610)
    Private g4 As Graphics = Graphics.FromImage(img4)

    ''' <summary>
    ''' Font(family, size) measures the size in points, so the pixel height of drawn text depends on
    ''' the resolution of the Graphics that uses it.
    ''' </summary>
    Private fntcm As New Font("Times New Roman", 23)
    Private fnts As New Font("ＭＳ Ｐ明朝", 16)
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
    ''' Pen widths are in the target Graphics' units, which are pixels by default. hpen and npen are
    ''' built exactly like pen1b, but they are separate objects, so changing one leaves the others
    ''' unchanged.
    ''' </summary>
    Private pen1b As New Pen(Color.Black, 1)
    Private pen2b As New Pen(Color.Black, 2)
    Private pen3b As New Pen(Color.Black, 3)
    Private pen4b As New Pen(Color.Black, 4)
    Private hpen As New Pen(Color.Black, 1)
    Private npen As New Pen(Color.Black, 1)
    Private pen1r As New Pen(Color.Red, 1)
    ''' <summary>
    ''' One Random shared by the form avoids the repeated sequences that separate instances created
    ''' in the same clock tick would give.
    ''' </summary>
    Private rnd As New Random

    ''' <summary>
    ''' VB array bounds are upper indices, so these hold 101 entries, 0 through 100.
    ''' </summary>
    Public moniti(100) As Integer
    Public monkotas(100) As String
    Public mondai(100) As String
    Public monstkota(100) As String
    ''' <summary>
    ''' monnum starts at 0 because Integer fields default to zero.
    ''' </summary>
    Public monnum As Integer

    ''' <summary>
    ''' These hold 21 entries each, 0 through 20, far fewer than the arrays above.
    ''' </summary>
    Public mkota(20) As String
    Public monst(20) As String
    ''' <summary>
    ''' stkota is declared with an upper bound of 100, so it holds 101 entries, the same as
    ''' monstkota.
    ''' </summary>
    Public stkota(100) As String
    Public itist(20) As Integer
    Public miti(20) As Integer

End Class
