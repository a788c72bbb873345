Imports System.IO.Ports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    Dim hComSet As Boolean
    Dim EnglishTable() As String
    Dim JapaneseTable() As String
    Dim KatakanaTable() As String
    Dim SignalAverage As Integer
    Dim SpaceAve As Integer

    Dim stann5 As Integer
    Dim SpaceC As Integer
    Dim SigCount As Integer
    Dim SigAveCount As Integer
    Dim BlankN As Integer
    Dim BlankFlag As Boolean
    Dim SigAveLen() As Integer
    Dim SpaceAveLen() As Integer
    Dim OneSpaceOutFlag As Boolean

    Dim startflag As Boolean

    Dim ReceiveSig As Integer
    Dim ReceiveSigH As Integer
    Dim SigLen() As Integer
    Dim SpaceLen() As Integer
    Dim Space2() As Integer
    Dim Space30 As Boolean
    Dim EnglishMode As Boolean

    Dim NextStr() As String

    Dim NextCount As Integer
    Dim SpaceCount As Integer

    Dim InfValue As Integer
    Dim richFocus As Boolean
    Dim richcol As Integer
    Dim Hira_Kana As Integer

    Dim SigStart As Boolean
    Dim OneWordOutFlag As Boolean

    Dim PreviousSigAve As Integer
    Dim PreviousSpaceAve As Integer
    Dim Previousstann5 As Integer
    Dim teisei As Integer
    Dim hanteiFlag As Boolean

    Dim mondai As String
    Dim gokakuten As Integer
    Dim sigari() As Integer
    Dim spaceari() As Integer
    Dim BlankNvalue() As Integer
    Dim Ncount As Integer
    Dim TimingIndex As Integer
    Dim pa() As Integer

    Public Sub New()
        InitializeComponent()
        ReDim EnglishTable(2991), JapaneseTable(2991), KatakanaTable(2991)
        ReDim SigLen(29), SpaceLen(29), Space2(29)
        ReDim SigAveLen(14), SpaceAveLen(14)
        ReDim sigari(9999), spaceari(9999), BlankNvalue(999)
    End Sub

    'フォームがコンポーネントの一覧をクリーンアップするために dispose をオーバーライドします。
    <System.Diagnostics.DebuggerNonUserCode()> _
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

    'メモ: 以下のプロシージャは Windows フォーム デザイナーで必要です。
    'Windows フォーム デザイナーを使用して変更できます。  
    'コード エディターを使って変更しないでください。
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        components = New ComponentModel.Container()
        SerialPort1 = New SerialPort(components)
        Timer1 = New Timer(components)
        Label1 = New Label()
        Label2 = New Label()
        Label3 = New Label()
        RichTextBox1 = New RichTextBox()
        RichTextBox2 = New RichTextBox()
        GroupBox1 = New GroupBox()
        RadioButton3 = New RadioButton()
        RadioButton2 = New RadioButton()
        RadioButton1 = New RadioButton()
        NumericUpDown1 = New NumericUpDown()
        Label4 = New Label()
        Label5 = New Label()
        ComboBox1 = New ComboBox()
        Button1 = New Button()
        Button2 = New Button()
        Label6 = New Label()
        Label7 = New Label()
        TextBox1 = New TextBox()
        Label8 = New Label()
        Button3 = New Button()
        TextBox2 = New TextBox()
        Label9 = New Label()
        Button4 = New Button()
        GroupBox1.SuspendLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).BeginInit()
        SuspendLayout()
        ' 
        ' Timer1
        ' 
        Timer1.Interval = 10
        ' 
        ' Label1
        ' 
        Label1.AutoSize = True
        Label1.Location = New Point(12, 9)
        Label1.Name = "Label1"
        Label1.Size = New Size(41, 12)
        Label1.TabIndex = 0
        Label1.Text = "練習文"
        ' 
        ' RichTextBox1
        ' 
        RichTextBox1.Location = New Point(12, 27)
        RichTextBox1.Name = "RichTextBox1"
        RichTextBox1.Size = New Size(560, 180)
        RichTextBox1.TabIndex = 1
        RichTextBox1.Text = ""
        ' 
        ' Label2
        ' 
        Label2.AutoSize = True
        Label2.Location = New Point(12, 216)
        Label2.Name = "Label2"
        Label2.Size = New Size(41, 12)
        Label2.TabIndex = 2
        Label2.Text = "解読文"
        ' 
        ' RichTextBox2
        ' 
        RichTextBox2.Location = New Point(12, 234)
        RichTextBox2.Name = "RichTextBox2"
        RichTextBox2.Size = New Size(560, 180)
        RichTextBox2.TabIndex = 3
        RichTextBox2.Text = ""
        ' 
        ' Label3
        ' 
        Label3.AutoSize = True
        Label3.Location = New Point(590, 9)
        Label3.Name = "Label3"
        Label3.Size = New Size(59, 12)
        Label3.TabIndex = 4
        Label3.Text = "COMポート"
        ' 
        ' ComboBox1
        ' 
        ComboBox1.DropDownStyle = ComboBoxStyle.DropDownList
        ComboBox1.Location = New Point(590, 27)
        ComboBox1.Name = "ComboBox1"
        ComboBox1.Size = New Size(190, 20)
        ComboBox1.TabIndex = 5
        ' 
        ' GroupBox1
        ' 
        GroupBox1.Controls.Add(RadioButton3)
        GroupBox1.Controls.Add(RadioButton2)
        GroupBox1.Controls.Add(RadioButton1)
        GroupBox1.Location = New Point(590, 57)
        GroupBox1.Name = "GroupBox1"
        GroupBox1.Size = New Size(190, 100)
        GroupBox1.TabIndex = 6
        GroupBox1.TabStop = False
        GroupBox1.Text = "モード"
        ' 
        ' RadioButton1
        ' 
        RadioButton1.AutoSize = True
        RadioButton1.Location = New Point(15, 20)
        RadioButton1.Name = "RadioButton1"
        RadioButton1.Size = New Size(47, 16)
        RadioButton1.TabIndex = 0
        RadioButton1.Text = "英文"
        RadioButton1.UseVisualStyleBackColor = True
        ' 
        ' RadioButton2
        ' 
        RadioButton2.AutoSize = True
        RadioButton2.Location = New Point(15, 45)
        RadioButton2.Name = "RadioButton2"
        RadioButton2.Size = New Size(107, 16)
        RadioButton2.TabIndex = 1
        RadioButton2.Text = "和文（ひらがな）"
        RadioButton2.UseVisualStyleBackColor = True
        ' 
        ' RadioButton3
        ' 
        RadioButton3.AutoSize = True
        RadioButton3.Location = New Point(15, 70)
        RadioButton3.Name = "RadioButton3"
        RadioButton3.Size = New Size(107, 16)
        RadioButton3.TabIndex = 2
        RadioButton3.Text = "和文（カタカナ）"
        RadioButton3.UseVisualStyleBackColor = True
        ' 
        ' Label4
        ' 
        Label4.AutoSize = True
        Label4.Location = New Point(590, 172)
        Label4.Name = "Label4"
        Label4.Size = New Size(29, 12)
        Label4.TabIndex = 7
        Label4.Text = "速度"
        ' 
        ' NumericUpDown1
        ' 
        NumericUpDown1.Location = New Point(650, 170)
        NumericUpDown1.Maximum = New Decimal(New Integer() {200, 0, 0, 0})
        NumericUpDown1.Minimum = New Decimal(New Integer() {20, 0, 0, 0})
        NumericUpDown1.Name = "NumericUpDown1"
        NumericUpDown1.Size = New Size(60, 19)
        NumericUpDown1.TabIndex = 8
        NumericUpDown1.Value = New Decimal(New Integer() {20, 0, 0, 0})
        ' 
        ' Label5
        ' 
        Label5.AutoSize = True
        Label5.Location = New Point(716, 172)
        Label5.Name = "Label5"
        Label5.Size = New Size(29, 12)
        Label5.TabIndex = 9
        Label5.Text = "字/分"
        ' 
        ' Label6
        ' 
        Label6.AutoSize = True
        Label6.Location = New Point(590, 202)
        Label6.Name = "Label6"
        Label6.Size = New Size(53, 12)
        Label6.TabIndex = 10
        Label6.Text = "測定速度"
        ' 
        ' TextBox1
        ' 
        TextBox1.Location = New Point(650, 199)
        TextBox1.Name = "TextBox1"
        TextBox1.Size = New Size(60, 19)
        TextBox1.TabIndex = 11
        ' 
        ' Label7
        ' 
        Label7.AutoSize = True
        Label7.Location = New Point(716, 202)
        Label7.Name = "Label7"
        Label7.Size = New Size(29, 12)
        Label7.TabIndex = 12
        Label7.Text = "字/分"
        ' 
        ' Label8
        ' 
        Label8.AutoSize = True
        Label8.Location = New Point(590, 232)
        Label8.Name = "Label8"
        Label8.Size = New Size(113, 12)
        Label8.TabIndex = 13
        Label8.Text = "お名前/コールサイン"
        ' 
        ' TextBox2
        ' 
        TextBox2.Location = New Point(590, 250)
        TextBox2.Name = "TextBox2"
        TextBox2.Size = New Size(190, 19)
        TextBox2.TabIndex = 14
        ' 
        ' Button1
        ' 
        Button1.Location = New Point(590, 282)
        Button1.Name = "Button1"
        Button1.Size = New Size(190, 30)
        Button1.TabIndex = 15
        Button1.Text = "発信開始 (F1)"
        Button1.UseVisualStyleBackColor = True
        ' 
        ' Button2
        ' 
        Button2.Location = New Point(590, 318)
        Button2.Name = "Button2"
        Button2.Size = New Size(190, 30)
        Button2.TabIndex = 16
        Button2.Text = "発信解除 (F2)"
        Button2.UseVisualStyleBackColor = True
        ' 
        ' Label9
        ' 
        Label9.AutoSize = True
        Label9.Location = New Point(590, 357)
        Label9.Name = "Label9"
        Label9.Size = New Size(65, 12)
        Label9.TabIndex = 17
        Label9.Text = "練習の判定"
        ' 
        ' Button4
        ' 
        Button4.Location = New Point(590, 375)
        Button4.Name = "Button4"
        Button4.Size = New Size(90, 30)
        Button4.TabIndex = 18
        Button4.Text = "判定"
        Button4.UseVisualStyleBackColor = True
        ' 
        ' Button3
        ' 
        Button3.Location = New Point(690, 375)
        Button3.Name = "Button3"
        Button3.Size = New Size(90, 30)
        Button3.TabIndex = 19
        Button3.Text = "終了 (F3)"
        Button3.UseVisualStyleBackColor = True
        ' 
        ' Form1
        ' 
        AutoScaleDimensions = New SizeF(6F, 12F)
        AutoScaleMode = AutoScaleMode.Font
        ClientSize = New Size(794, 426)
        Controls.Add(Button3)
        Controls.Add(Button4)
        Controls.Add(Label9)
        Controls.Add(Button2)
        Controls.Add(Button1)
        Controls.Add(TextBox2)
        Controls.Add(Label8)
        Controls.Add(Label7)
        Controls.Add(TextBox1)
        Controls.Add(Label6)
        Controls.Add(Label5)
        Controls.Add(NumericUpDown1)
        Controls.Add(Label4)
        Controls.Add(GroupBox1)
        Controls.Add(ComboBox1)
        Controls.Add(Label3)
        Controls.Add(RichTextBox2)
        Controls.Add(Label2)
        Controls.Add(RichTextBox1)
        Controls.Add(Label1)
        Name = "Form1"
        Text = "モールス発信練習"
        GroupBox1.ResumeLayout(False)
        GroupBox1.PerformLayout()
        CType(NumericUpDown1, ComponentModel.ISupportInitialize).EndInit()
        ResumeLayout(False)
        PerformLayout()
    End Sub


    ''' <summary>
    ''' WithEvents lets Handles clauses bind to this port. SerialPort raises DataReceived on a
    ''' thread-pool thread, so a handler must marshal to the UI thread before it touches any control
    ''' here.
    ''' </summary>
    Friend WithEvents SerialPort1 As System.IO.Ports.SerialPort
    Friend WithEvents Timer1 As Timer
    Friend WithEvents Label1 As Label
    Friend WithEvents Label2 As Label
    Friend WithEvents Label3 As Label
    Friend WithEvents RichTextBox1 As RichTextBox
    Friend WithEvents RichTextBox2 As RichTextBox
    Friend WithEvents GroupBox1 As GroupBox
    Friend WithEvents RadioButton3 As RadioButton
    Friend WithEvents RadioButton2 As RadioButton
    Friend WithEvents RadioButton1 As RadioButton
    Friend WithEvents NumericUpDown1 As NumericUpDown
    Friend WithEvents Label4 As Label
    Friend WithEvents Label5 As Label
    Friend WithEvents ComboBox1 As ComboBox
    Friend WithEvents Button1 As Button
    Friend WithEvents Button2 As Button
    Friend WithEvents Label6 As Label
    Friend WithEvents Label7 As Label
    Friend WithEvents TextBox1 As TextBox
    Friend WithEvents Label8 As Label
    Friend WithEvents Button3 As Button
    Friend WithEvents TextBox2 As TextBox
    Friend WithEvents Label9 As Label
    Friend WithEvents Button4 As Button
End Class
