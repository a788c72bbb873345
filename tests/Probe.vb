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
