' Stand-in for what Windows gives this program and Mono on Linux doesn't: Mono never raises
' SerialPort.DataReceived. This launcher creates the real Form1, raises DataReceived on its
' SerialPort1 on a background thread whenever bytes wait, as Windows does, and runs the form as the
' program's own Sub Main does.
Imports System.IO.Ports
Imports System.Reflection
Imports System.Threading

Module Launcher
    Private Const Flags As BindingFlags = BindingFlags.Instance Or BindingFlags.NonPublic

    Sub Main()
        Dim form As New CW_Ginou.Form1()
        Dim port As SerialPort = CType(GetType(CW_Ginou.Form1).GetProperty("SerialPort1", Flags).GetValue(form), SerialPort)
        Dim raise As MethodInfo = GetType(SerialPort).GetMethod("OnDataReceived", Flags, Nothing, {GetType(SerialDataReceivedEventArgs)}, Nothing)
        Dim chars As Object = Activator.CreateInstance(GetType(SerialDataReceivedEventArgs), Flags, Nothing, {SerialData.Chars}, Nothing)
        Dim watcher As New Thread(
            Sub()
                Do
                    Dim waiting As Boolean
                    Try
                        waiting = port.IsOpen AndAlso port.BytesToRead > 0
                    Catch ex As InvalidOperationException ' ポートが閉じられた直後
                        waiting = False
                    End Try
                    If waiting Then
                        raise.Invoke(port, {chars})
                    Else
                        Thread.Sleep(2)
                    End If
                Loop
            End Sub)
        watcher.IsBackground = True
        watcher.Start()
        Application.Run(form)
    End Sub
End Module
