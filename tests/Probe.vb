Imports System.Reflection

<Assembly: CollectionBehavior(DisableTestParallelization:=True)>

''' <summary>
''' Reaches Form1's and Form2's private members for the tests, and shows Form1 as Sub Main does.
''' </summary>
Friend Module Probe
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.Public Or BindingFlags.NonPublic

    Function GetMember(o As Object, name As String) As Object
        Dim f As FieldInfo = o.GetType().GetField(name, Flags)
        If f IsNot Nothing Then Return f.GetValue(o)
        Return o.GetType().GetProperty(name, Flags).GetValue(o)
    End Function

    Function Ctl(o As Object, name As String) As Control
        Return CType(GetMember(o, name), Control)
    End Function

    Sub SetField(o As Object, name As String, value As Object)
        o.GetType().GetField(name, Flags).SetValue(o, value)
    End Sub

    Function CallPrivate(o As Object, name As String, ParamArray args() As Object) As Object
        Return o.GetType().GetMethod(name, Flags).Invoke(o, args)
    End Function

    ''' <summary>
    ''' Keys Morse into SigTreat as the key interface reports it (the gap that ended at each
    ''' key-down as 5000 + n, the signal at each key-up as n, n in 2-ms ticks) and passes the time
    ''' with Timer1_Tick, 10 ms a tick. A space is a letter gap, a / a word gap; the text ends with
    ''' a pause long enough to flush the last word. The reports go to SigTreat, or to report.
    ''' </summary>
    Sub Key(f As Form1, morse As String, Optional cpm As Integer = 50, Optional report As Action(Of Integer) = Nothing)
        If report Is Nothing Then report = AddressOf f.SigTreat
        Dim unit As Integer = 6000 \ cpm
        Dim gap As Integer = 7 * unit
        For Each c As Char In morse & "/"
            If c = "."c OrElse c = "-"c Then
                Dim len As Integer = If(c = "."c, unit, 3 * unit)
                Pass(f, gap)
                report(5000 + gap \ 2)
                Pass(f, len)
                report(len \ 2)
                gap = unit
            ElseIf c = " "c Then
                gap = Math.Max(gap, 3 * unit)
            Else
                gap = 7 * unit
            End If
        Next
        Pass(f, gap)
    End Sub

    Sub Pass(f As Form1, ms As Integer)
        For i As Integer = 1 To ms \ 10
            CallPrivate(f, "Timer1_Tick", f, EventArgs.Empty)
        Next
    End Sub

    Function Decoded(f As Form1) As String
        Application.DoEvents()
        Return Ctl(f, "RichTextBox2").Text
    End Function

    ''' <summary>Creates Form1 and shows it, which raises Form1_Load as Application.Run does.</summary>
    Function ShowForm1() As Form1
        Dim f As New Form1()
        f.Show()
        Application.DoEvents()
        Return f
    End Function

    ''' <summary>Shows Form1 with a port chosen (opened or not) and a name entered.</summary>
    Function Ready(d As Dialogs) As Form1
        Dim f As Form1 = ShowForm1()
        Dim ports As ComboBox = CType(Ctl(f, "ComboBox1"), ComboBox)
        ports.Items.Add("/dev/no-such-port")
        ports.SelectedIndex = ports.Items.Count - 1
        Ctl(f, "TextBox2").Text = "JA1ABC"
        d.Said.Clear()
        Return f
    End Function
End Module

''' <summary>
''' Closes from a timer each MessageBox or Form2 that the program opens while a test runs, and keeps
''' what each said: a MessageBox's text, or Form2's Label1 and Label3 (closed by its OK button).
''' </summary>
Friend Class Dialogs
    Implements IDisposable

    Public ReadOnly Said As New List(Of String)
    Private WithEvents Ticker As New Timer With {.Interval = 50}

    Public Sub New()
        Ticker.Start()
    End Sub

    Private Sub Ticker_Tick(sender As Object, e As EventArgs) Handles Ticker.Tick
        For Each f As Form In Application.OpenForms.Cast(Of Form)().ToArray()
            If TypeOf f Is Form2 Then
                Said.Add(Ctl(f, "Label1").Text & "|" & Ctl(f, "Label3").Text)
                CType(Ctl(f, "Button1"), Button).PerformClick()
            ElseIf f.GetType().Name = "MessageBoxForm" Then
                Said.Add(CStr(GetMember(f, "msgbox_text")))
                f.Close()
            End If
        Next
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        Ticker.Dispose()
    End Sub
End Class

''' <summary>
''' A pseudo-terminal: Name is the end a SerialPort opens (Mono opens it when the README's test
''' command preloads stubs/bin/modemlines.so), Send writes into the other end.
''' </summary>
Friend Class Pty
    Implements IDisposable

    Private Declare Function posix_openpt Lib "libc" (flags As Integer) As Integer
    Private Declare Function grantpt Lib "libc" (fd As Integer) As Integer
    Private Declare Function unlockpt Lib "libc" (fd As Integer) As Integer
    Private Declare Function ptsname Lib "libc" (fd As Integer) As IntPtr
    Private Declare Function write Lib "libc" (fd As Integer, buf As Byte(), n As IntPtr) As IntPtr
    Private Declare Function close Lib "libc" (fd As Integer) As Integer

    Private ReadOnly Master As Integer = posix_openpt(&H102) ' O_RDWR | O_NOCTTY
    Public ReadOnly Name As String

    Public Sub New()
        grantpt(Master)
        unlockpt(Master)
        Name = Runtime.InteropServices.Marshal.PtrToStringAnsi(ptsname(Master))
    End Sub

    Public Sub Send(data As String)
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(data)
        write(Master, bytes, New IntPtr(bytes.Length))
    End Sub

    Public Sub Dispose() Implements IDisposable.Dispose
        close(Master)
    End Sub
End Class
