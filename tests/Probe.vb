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

    ''' <summary>Creates Form1 and shows it, which raises Form1_Load as Application.Run does.</summary>
    Function ShowForm1() As Form1
        Dim f As New Form1()
        f.Show()
        Application.DoEvents()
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
