Imports System.IO.Ports

Partial Public Class Form1
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' Matches only Subs that take a single String argument.
    ''' </summary>
    Private Delegate Sub AppendTextDelegate(text As String)
End Class
