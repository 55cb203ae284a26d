<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form121
    Inherits System.Windows.Forms.Form

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()>
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label1 As Label
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label2 As Label
    Friend WithEvents TextBox3 As TextBox
    Friend WithEvents Label3 As Label
    Friend WithEvents TextBox4 As TextBox
    Friend WithEvents Label4 As Label
    Friend WithEvents TextBox5 As TextBox
    Friend WithEvents Label5 As Label
    Friend WithEvents TextBox6 As TextBox
    Friend WithEvents Label6 As Label
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents GroupBox2 As GroupBox
    Friend WithEvents GroupBox3 As GroupBox
    Friend WithEvents GroupBox4 As GroupBox
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton4 As RadioButton
    Friend WithEvents RadioButton40 As RadioButton
    Friend WithEvents RadioButton39 As RadioButton
    Friend WithEvents RadioButton5 As RadioButton
    Friend WithEvents RadioButton6 As RadioButton
    Friend WithEvents RadioButton7 As RadioButton
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox7 As TextBox
    Friend WithEvents TextBox8 As TextBox

    ' The sheets Form122 to Form127 copy indices 0 to 120 of these.
    Public mondai(120) As String
    Public monkotas(120) As String
    Public monstkota0(120) As String
    Public monstkota1(120) As String
    Public monstkota2(120) As String
    Public moniti(120) As Integer

    ''' <summary>
    ''' Takes the last problem that Form111.SikiAtai made into slot isu.
    ''' </summary>
    Sub Atai(ByVal isu As Integer, ByVal num As Integer)
        Form111.SikiAtai(num)
        mondai(isu) = Form111.monst0
        moniti(isu) = Form111.miti(1)
        monstkota0(isu) = Form111.stkota0
        monstkota1(isu) = Form111.stkota1
        monstkota2(isu) = Form111.stkota2
        monkotas(isu) = Form111.mkota0
        Form111.miti(1) = 0
    End Sub

    ''' <summary>
    ''' Fills slots 1–81 and opens Form122, then slots 1–19 from 301–319 and 21–28 from 201–208
    ''' and opens Form123.
    ''' </summary>
    Private Sub Button1_Click(sender As Object, e As EventArgs) Handles Button1.Click
        Dim i As Integer
        For i = 1 To 81
            Atai(i, i)
        Next
        Form122.Close()
        Form122.Show()

        For i = 1 To 19
            Atai(i, 300 + i)
        Next
        For i = 1 To 8
            Atai(20 + i, 200 + i)
        Next
        Form123.Close()
        Form123.Show()
    End Sub

    ''' <summary>
    ''' Fills slots 1–6 with the types typed in TextBox1–TextBox6 and opens the quiz sheet Form127.
    ''' </summary>
    Private Sub Button2_Click(sender As Object, e As EventArgs) Handles Button2.Click
        Dim num As Integer
        ' A box left empty or holding text that is not a number gets the message before any slot
        ' is filled, since Atai takes an Integer.
        If Not Integer.TryParse(TextBox1.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox2.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox3.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox4.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox5.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        If Not Integer.TryParse(TextBox6.Text, num) Then MessageBox.Show("1～81，201～208，301～319の数字を入力して下さい。") : Exit Sub
        Atai(1, TextBox1.Text)
        Atai(2, TextBox2.Text)
        Atai(3, TextBox3.Text)
        Atai(4, TextBox4.Text)
        Atai(5, TextBox5.Text)
        Atai(6, TextBox6.Text)
        Form127.Close()
        Form127.Show()
    End Sub
End Class
