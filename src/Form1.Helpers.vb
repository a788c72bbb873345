' Helpers for the form: plain-text paste into RichTextBox1, appends to RichTextBox2 that work from
' any thread, and opening SerialPort1 with messages shown to the user.
Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Replaces the selection with clipboard text only, so formatting is dropped; nothing happens
    ''' when the clipboard holds no text.
    ''' </summary>
    Private Sub PasteTextOnly(sender As Object, e As EventArgs)
        ' Clipboardからテキストのみを取得して貼り付け
        If Clipboard.ContainsText() Then
            RichTextBox1.SelectedText = Clipboard.GetText()
        End If
    End Sub

    Private Delegate Sub AppendTextDelegate(text As String)

    Private Sub AppendTextToRichTextBox(ByVal text As String)
        ' Off the UI thread, this calls itself again on the control's thread, which then takes the
        ' direct append branch.
        If RichTextBox2.InvokeRequired Then
            Dim d As New AppendTextDelegate(AddressOf AppendTextToRichTextBox)
            RichTextBox2.Invoke(d, New Object() {text})
        Else
            RichTextBox2.AppendText(text)
        End If
    End Sub

    Private Sub OpenSerialPort()
        If SerialPort1.IsOpen Then
            MessageBox.Show("このCOMポートは既に開いています。", "注意")
        Else
            Try
                ' Open failures are shown in a message box, not rethrown.
                SerialPort1.Open()
            Catch ex As Exception
                MessageBox.Show("シリアルポートを開けませんでした。エラー: " & ex.Message, "エラー")
            End Try
        End If
    End Sub

End Class
