''' <summary>
''' Keys Morse at 50 字/分 through Probe.Key, whose reports go straight to SigTreat while Timer1_Tick
''' passes the time, then reads the decoded RichTextBox2. The closing pause in Key ends every run
''' with a space.
''' </summary>
Public Class DecodeTests
    <Fact>
    Public Sub OneLetterWordAfterAPauseIsDecoded()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            Key(f, "-.-. --.- / -.. . / .--- .- .---- -..- -.-- --.. / -.-")
            Assert.Equal("CQ DE JA1XYZ K ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub RunTogetherLettersAreSplit()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            ' Even with no letter gap keyed, the run is still split into C and Q.
            Key(f, "-.-.--.-")
            Assert.Equal("CQ ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub CorrectionSignRemovesTheLastCharacterInJapanese()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            CType(Ctl(f, "RadioButton2"), RadioButton).PerformClick()
            ' In RadioButton2 mode, -.-. twice gives にに. The correction sign ...-. deletes the
            ' second one, and -.- then adds わ.
            Key(f, "-.-. -.-. ...-. -.-")
            Assert.Equal("にわ　", Decoded(f))
            ' 語間の後でも、消すのは全角の空白ではなくその前の文字
            Key(f, "...-. -.-")
            Assert.Equal("に　わ　", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub ModeDecidesTheTable()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            For Each mode As String In {"RadioButton2", "RadioButton3", "RadioButton1"}
                CType(Ctl(f, mode), RadioButton).PerformClick()
                Key(f, ".- -...")
            Next
            Assert.Equal("いは　イハ　AB ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub ParenthesesSwitchBetweenEnglishAndJapanese()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            Key(f, "-.- .-..-. / -.-. -.--.- / -.-")
            Assert.Equal("K) 　ニ（ K ", Decoded(f))
        End Using
    End Sub

    <Fact>
    Public Sub SpeedIsMeasuredFromTheKeying()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            ' Keyed at 80 字/分, the measured speed in TextBox1 must land within 75 to 85. Only the
            ' tail of the decoded text is compared.
            Key(f, "-.-. --.- / -.-. --.- / -.. . / .--- .- .---- -..- -.-- --.. / .--- .- .---- -..- -.-- --.. / -.-", 80)
            Assert.EndsWith("JA1XYZ JA1XYZ K ", Decoded(f))
            Assert.InRange(CInt(Ctl(f, "TextBox1").Text), 75, 85)
        End Using
    End Sub
End Class
