' Stand-in for the Morse key interface on the serial line. It reads lines of dots, dashes, spaces
' (letter gap) and / (word gap) from standard input and keys them in real time at --cpm N 字/分
' (default 50; one unit is 6000/N ms): a dot and the gap inside a letter 1 unit, a dash and a letter
' gap 3, a word gap 7. As the key goes down it writes the gap that just ended as 5000 + n, as it
' goes up the signal as n, n in 2-ms ticks, each in decimal ending in CR, into the line given.
' Usage: MorseKey [--cpm N] LINE
Imports System.IO
Imports System.Threading

Module MorseKey
    Private ReadOnly Clock As Stopwatch = Stopwatch.StartNew()

    Sub Main(args As String())
        Dim cpm As Integer = 50
        Dim line As String = args(args.Length - 1)
        If args.Length = 3 AndAlso args(0) = "--cpm" Then
            cpm = CInt(args(1))
        End If
        Dim unit As Integer = 6000 \ cpm
        Using port As New FileStream(line, FileMode.Open, FileAccess.Write)
            Dim up As Long = 0 '最後に離した時刻
            Dim text As String = Console.ReadLine()
            Do While text IsNot Nothing
                Dim gap As Integer = 0
                For Each c As Char In text
                    If c = "."c OrElse c = "-"c Then
                        WaitUntil(up + gap)
                        Dim down As Long = Clock.ElapsedMilliseconds
                        Report(port, 5000 + CInt((down - up) \ 2))
                        WaitUntil(down + If(c = "."c, unit, 3 * unit))
                        up = Clock.ElapsedMilliseconds
                        Report(port, CInt((up - down) \ 2))
                        gap = unit
                    ElseIf c = " "c Then
                        gap = Math.Max(gap, 3 * unit)
                    ElseIf c = "/"c Then
                        gap = 7 * unit
                    End If
                Next
                text = Console.ReadLine()
            Loop
        End Using
    End Sub

    Private Sub WaitUntil(ms As Long)
        Dim wait As Long = ms - Clock.ElapsedMilliseconds
        If wait > 0 Then
            Thread.Sleep(CInt(wait))
        End If
    End Sub

    Private Sub Report(port As Stream, n As Integer)
        Dim bytes As Byte() = Text.Encoding.ASCII.GetBytes(n & vbCr)
        port.Write(bytes, 0, bytes.Length)
        port.Flush()
    End Sub
End Module
