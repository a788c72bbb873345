''' <summary>
''' Drives Form1 through its buttons, F-keys and judge while Dialogs records every message box and
''' Form2, and reads private state through the Probe reflection helpers. Most tests start from
''' Ready, which picks a nonexistent port, enters JA1ABC and clears Said. Anything later found in
''' Said therefore comes from the click under test. Start (Button1) turns on Timer1 and startflag,
''' and F2 turns both off.
''' </summary>
Public Class ButtonTests
    <Fact>
    Public Sub StartNormalisesThePracticeTextAndClearsTheDecodedBox()
        Using d As New Dialogs, f As Form1 = Ready(d)
            ' Start trims the surrounding spaces and the line feed and upper-cases the rest, so
            ' the box ends up holding exactly CQ DE JA1XYZ K.
            Ctl(f, "RichTextBox1").Text = "  cq de ja1xyz k " & vbLf
            Ctl(f, "RichTextBox2").Text = "old"
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.Equal("CQ DE JA1XYZ K", Ctl(f, "RichTextBox1").Text)
            Assert.Equal("", Ctl(f, "RichTextBox2").Text)
            Assert.True(CType(GetMember(f, "Timer1"), Timer).Enabled)
            Assert.True(CBool(GetMember(f, "startflag")))

            CType(Ctl(f, "RadioButton3"), RadioButton).PerformClick()
            ' In the RadioButton3 mode, the voiced ガ is split into カ plus ゛, the small ッ and ァ
            ' become full-size ツ and ア, and the full-width space stays.
            Ctl(f, "RichTextBox1").Text = "ガッコウ　ァ"
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.Equal("カ゛ツコウ　ア", Ctl(f, "RichTextBox1").Text)
            ' 同じ練習文でもう一度始めても濁点は残る
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.Equal("カ゛ツコウ　ア", Ctl(f, "RichTextBox1").Text)
            Assert.Empty(d.Said)
        End Using
    End Sub

    <Fact>
    Public Sub StartRefusesWithoutPortOrName()
        Using d As New Dialogs, f As Form1 = Ready(d)
            ' An empty name is refused first. The second click has a name but hComSet False, so
            ' the port message follows, and Timer1 never starts.
            Ctl(f, "TextBox2").Text = ""
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Ctl(f, "TextBox2").Text = "JA1ABC"
            SetField(f, "hComSet", False)
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.Equal({"お名前/コールサイン未設定です。", "COMポートがまだ選択されていません。"}, d.Said)
            Assert.False(CType(GetMember(f, "Timer1"), Timer).Enabled)
        End Using
    End Sub

    <Fact>
    Public Sub F2EndsTheAttemptAndTakesTheMeasuredSpeed()
        Using d As New Dialogs, f As Form1 = Ready(d)
            CType(Ctl(f, "Button1"), Button).PerformClick()
            ' F2 copies InfValue into NumericUpDown1. The 150 here, and 120 at speed 100 in
            ' FormTests, both equal 12000 divided by the speed.
            SetField(f, "InfValue", 80)
            CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.F2))
            Assert.False(CType(GetMember(f, "Timer1"), Timer).Enabled)
            Assert.False(CBool(GetMember(f, "startflag")))
            Assert.Equal(80D, CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value)
            Assert.Equal(150, CInt(GetMember(f, "PreviousSigAve")))
            ' 測定されていなければ速度はそのまま
            SetField(f, "InfValue", 0)
            CType(Ctl(f, "Button2"), Button).PerformClick()
            Assert.Equal(80D, CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value)
        End Using
    End Sub

    <Fact>
    Public Sub F3Quits()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            CallPrivate(f, "Form1_KeyDown", f, New KeyEventArgs(Keys.F3))
            Assert.True(f.IsDisposed)
        End Using
    End Sub

    <Fact>
    Public Sub JudgeShowsForm2AtThePassMarkAndAMessageBelowIt()
        Using d As New Dialogs, f As Form1 = Ready(d)
            ' TextBox1 supplies the speed quoted in each result. Against ABCDE FGHIJ, one wrong
            ' letter scores 90 and opens Form2. Two wrong letters with the space left out score 80
            ' and give a message box, and an empty practice text against a lone space scores 0.
            Ctl(f, "TextBox1").Text = "50"
            Ctl(f, "RichTextBox1").Text = "ABCDE FGHIJ"
            Ctl(f, "RichTextBox2").Text = "ABCDE FGHIX "
            CType(Ctl(f, "Button4"), Button).PerformClick()
            Ctl(f, "RichTextBox2").Text = "ABCDEFGHXX"
            CType(Ctl(f, "Button4"), Button).PerformClick()
            Ctl(f, "RichTextBox1").Text = ""
            Ctl(f, "RichTextBox2").Text = " "
            CType(Ctl(f, "Button4"), Button).PerformClick()
            Assert.Equal({"JA1ABCさん　優秀合格です。|得点　90点　速度　50字/分",
                          "得点　80点　速度　50字/分" & vbCrLf & "合格点に達しませんでした。",
                          "得点　0点　速度　50字/分" & vbCrLf & "合格点に達しませんでした。"}, d.Said)
        End Using
    End Sub

    <Fact>
    Public Sub ResultOkClosesForm2()
        Using f As New Form2()
            f.Show()
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.True(f.IsDisposed)
        End Using
    End Sub
End Class
