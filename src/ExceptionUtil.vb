' Shows an exception in a modal FEShowException dialog, or plain text in a standard message box.
Imports System.Windows.Forms

Public Class ExceptionUtil
    Public Shared Sub ShowException(ByVal exc As System.Exception, Optional ByVal remarks As String = "")
        Dim f As FEShowException
        f = New FEShowException(exc, "Message", remarks)
        f.ShowDialog()
        ' Releases the dialog once ShowDialog has returned.
        f.Dispose()
    End Sub
    Public Shared Sub ShowMessage(ByVal txt As String)
        MessageBox.Show(txt)
    End Sub
End Class
