Imports System.IO.Ports
Imports System.Threading

''' <summary>
''' Uses Pty pseudo-terminals as serial lines and calls SerialPort1_DataReceived by hand after each
''' write.
''' </summary>
Public Class LineTests
    <Fact>
    Public Sub ChoosingAPortClosesTheOldOneAndOpensTheNew()
        Using d As New Dialogs, f As Form1 = ShowForm1(), a As New Pty, b As New Pty
            Dim ports As ComboBox = CType(Ctl(f, "ComboBox1"), ComboBox)
            Dim port As SerialPort = CType(GetMember(f, "SerialPort1"), SerialPort)
            ports.Items.AddRange({a.Name, b.Name, "/dev/no-such-port"})
            d.Said.Clear()
            ' Switching from a to b leaves the port open on b, with no message shown.
            ports.SelectedItem = a.Name
            Assert.True(port.IsOpen)
            ports.SelectedItem = b.Name
            Assert.True(port.IsOpen)
            Assert.Equal(b.Name, port.PortName)
            Assert.Empty(d.Said)
            ' Opening the nonexistent name fails, which leaves SerialPort1 closed with exactly one
            ' error message.
            ports.SelectedItem = "/dev/no-such-port"
            Assert.False(port.IsOpen)
            Assert.StartsWith("シリアルポートを開けませんでした。", Assert.Single(d.Said))
        End Using
    End Sub

    <Fact>
    Public Sub ReportsOnTheLineAreDecodedOnlyDuringAnAttempt()
        Using d As New Dialogs, f As Form1 = ShowForm1(), keyer As New Pty
            Dim ports As ComboBox = CType(Ctl(f, "ComboBox1"), ComboBox)
            Dim port As SerialPort = CType(GetMember(f, "SerialPort1"), SerialPort)
            ports.Items.Add(keyer.Name)
            ports.SelectedItem = keyer.Name
            Ctl(f, "TextBox2").Text = "JA1ABC"
            ' send returns as soon as bytes are readable, or after 200 waits of 10 ms.
            Dim send As Action(Of String) =
                Sub(text)
                    keyer.Send(text)
                    For i As Integer = 1 To 200
                        If port.BytesToRead > 0 Then Exit For
                        Thread.Sleep(10)
                    Next
                End Sub
            Dim line As Action(Of Integer) =
                Sub(n)
                    send(n & vbCr)
                    f.SerialPort1_DataReceived(port, Nothing)
                    Application.DoEvents()
                End Sub
            CType(Ctl(f, "Button1"), Button).PerformClick()
            ' Each Key report goes over the line as decimal digits ending in CR.
            Key(f, "-.-", report:=line)
            Assert.Equal(" K ", Decoded(f))

            ' 一度に届いた二つの値も、二回に分かれて届いた値も読む。受信スレッドで読んだ値は
            ' フォームのスレッドが Timer1_Tick の合間に処理する
            send("5420" & vbCr & "60" & vbCr & "50")
            ' The values read here are 5420 (an 840 ms gap), 60 (a 120 ms signal), 5060 arriving
            ' as 50 and 60 across two writes (a 120 ms gap), and 180 (a 360 ms signal). Together
            ' they decode as A.
            Dim reader As New Thread(Sub() f.SerialPort1_DataReceived(port, Nothing))
            reader.Start()
            reader.Join()
            Assert.False(CBool(GetMember(f, "SigStart")))
            send("60" & vbCr & "180" & vbCr)
            f.SerialPort1_DataReceived(port, Nothing)
            Application.DoEvents()
            ' A second of ticks lets the pause end the word.
            Pass(f, 1000)
            Assert.Equal(" K A ", Decoded(f))

            ' After Button2, the keyed A still reaches the form over the line but adds nothing to
            ' the decoded text.
            CType(Ctl(f, "Button2"), Button).PerformClick()
            Key(f, ".-", report:=line)
            Assert.Equal(" K A ", Decoded(f))
        End Using
    End Sub
End Class
