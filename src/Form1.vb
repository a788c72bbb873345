Imports System.IO.Ports
<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Dim at class level makes these Private to Form1. Until assigned they hold False, 0 or
    ''' Nothing.
    ''' </summary>
    Dim hComSet As Boolean
    ''' <summary>
    ''' These arrays are declared without bounds and stay Nothing until allocated by ReDim or
    ''' assignment. Indexing one before that throws NullReferenceException.
    ''' </summary>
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
    ''' <summary>
    ''' Same rule as the tables above: these arrays have no storage until ReDim or assignment.
    ''' </summary>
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

    'Windows フォーム デザイナーで必要です。
    Private components As System.ComponentModel.IContainer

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
