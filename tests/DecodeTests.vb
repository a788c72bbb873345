Public Class DecodeTests
    ''' <summary>
    ''' Keys Morse into SigTreat as the key interface reports it (the gap that ended at each
    ''' key-down as 5000 + n, the signal at each key-up as n, n in 2-ms ticks) and passes the time
    ''' with Timer1_Tick, 10 ms a tick. A space is a letter gap, a / a word gap; the text ends with
    ''' a pause long enough to flush the last word.
    ''' </summary>
    Private Sub Key(f As Form1, morse As String, Optional cpm As Integer = 50)
        Dim unit As Integer = 6000 \ cpm
        Dim gap As Integer = 7 * unit
        For Each c As Char In morse & "/"
            If c = "."c OrElse c = "-"c Then
                Dim len As Integer = If(c = "."c, unit, 3 * unit)
                Pass(f, gap)
                f.SigTreat(5000 + gap \ 2)
                Pass(f, len)
                f.SigTreat(len \ 2)
                gap = unit
            ElseIf c = " "c Then
                gap = Math.Max(gap, 3 * unit)
            Else
                gap = 7 * unit
            End If
        Next
        Pass(f, gap)
    End Sub

    Private Sub Pass(f As Form1, ms As Integer)
        For i As Integer = 1 To ms \ 10
            CallPrivate(f, "Timer1_Tick", f, EventArgs.Empty)
        Next
    End Sub

    Private Function Decoded(f As Form1) As String
        Application.DoEvents()
        Return Ctl(f, "RichTextBox2").Text
    End Function

    <Fact>
    Public Sub OneLetterWordAfterAPauseIsDecoded()
        Using f As Form1 = ShowForm1()
            Key(f, "-.-. --.- / -.. . / .--- .- .---- -..- -.-- --.. / -.-")
            Assert.Equal("CQ DE JA1XYZ K ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub RunTogetherLettersAreSplit()
        Using f As Form1 = ShowForm1()
            Key(f, "-.-.--.-")
            Assert.Equal("CQ ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectionSignRemovesTheLastCharacterInJapanese()
        Using f As Form1 = ShowForm1()
            CType(Ctl(f, "RadioButton2"), RadioButton).PerformClick()
            Key(f, "-.-. -.-. ...-. -.-")
            Assert.Equal("にわ　", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub ModeDecidesTheTable()
        Using f As Form1 = ShowForm1()
            For Each mode As String In {"RadioButton2", "RadioButton3", "RadioButton1"}
                CType(Ctl(f, mode), RadioButton).PerformClick()
                Key(f, ".- -...")
            Next
            Assert.Equal("いは　イハ　AB ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub ParenthesesSwitchBetweenEnglishAndJapanese()
        Using f As Form1 = ShowForm1()
            Key(f, "-.- .-..-. / -.-. -.--.- / -.-")
            Assert.Equal("K) 　ニ（ K ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub SpeedIsMeasuredFromTheKeying()
        Using f As Form1 = ShowForm1()
            Key(f, "-.-. --.- / -.-. --.- / -.. . / .--- .- .---- -..- -.-- --.. / .--- .- .---- -..- -.-- --.. / -.-", 80)
            Assert.EndsWith("JA1XYZ JA1XYZ K ", Decoded(f))
            Assert.InRange(CInt(Ctl(f, "TextBox1").Text), 75, 85)
        End Using
    End Sub
End Class
