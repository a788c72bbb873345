''' <summary>
''' Checks the plain-text paste menu and the timing thresholds that Start derives from the speed.
''' </summary>
Public Class FormTests
    <Fact>
    Public Sub PasteMenuInsertsPlainTextAtTheCaret()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            Dim box As RichTextBox = CType(Ctl(f, "RichTextBox1"), RichTextBox)
            Dim data As New DataObject()
            ' The clipboard holds bold RTF as well as plain text. The first context-menu item
            ' inserts only the plain text at caret 3, so no \b appears in the box's RTF.
            data.SetData(DataFormats.Rtf, "{\rtf1 {\b bold}}")
            data.SetData(DataFormats.UnicodeText, "de ")
            Clipboard.SetDataObject(data, True)
            box.Text = "CQ JA1XYZ"
            box.SelectionStart = 3
            box.ContextMenuStrip.Items(0).PerformClick()
            Assert.Equal("CQ de JA1XYZ", box.Text)
            Assert.DoesNotContain("\b", box.Rtf)
        End Using
    End Sub

    <Fact>
    Public Sub SpeedSetsTheThresholdsThatEachStartRestores()
        Using d As New Dialogs, f As Form1 = Ready(d)
            CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value = 100
            ' SignalAverage is spoiled first, so the assertion proves that Start rewrites it from
            ' speed 100.
            SetField(f, "SignalAverage", 1)
            CType(Ctl(f, "Button1"), Button).PerformClick()
            Assert.Equal({120, 120, 330}, {GetMember(f, "SignalAverage"), GetMember(f, "SpaceAve"), GetMember(f, "stann5")})
        End Using
    End Sub
End Class
