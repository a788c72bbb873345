Imports System.IO.Ports

Public Class StartTests
    <Fact>
    Public Sub ProgramStartsWithTablesAndDefaults()
        Using d As New Dialogs, f As Form1 = ShowForm1()
            ' The tables are filled by the time ShowForm1 returns. Index 5 holds A in the English
            ' table and い in the Japanese one.
            Assert.Equal("A", CType(GetMember(f, "EnglishTable"), String())(5))
            Assert.Equal("い", CType(GetMember(f, "JapaneseTable"), String())(5))
            Assert.Equal(50D, CType(Ctl(f, "NumericUpDown1"), NumericUpDown).Value)
            Assert.True(CType(Ctl(f, "RadioButton1"), RadioButton).Checked)
            Assert.True(CBool(GetMember(f, "EnglishMode")))
            Assert.Equal("1", Ctl(f, "TextBox1").Text)
            ' The port list is SerialPort.GetPortNames in the same order, with nothing added.
            Assert.Equal(SerialPort.GetPortNames(), CType(Ctl(f, "ComboBox1"), ComboBox).Items.Cast(Of String)().ToArray())
        End Using
    End Sub
End Class
