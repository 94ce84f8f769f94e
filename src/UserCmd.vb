''' <summary>
''' A user command: a LINK opens its template's address, with xxPx replaced by the URL-encoded
''' parameter, in the desktop's browser.
''' </summary>
Public Class UserCmd
    Private name As String
    Private key As String
    Private cmdType As String
    Private template As String

    Public Property ParProperty As String

    Public Sub New(ByVal name As String, ByVal key As String, ByVal cmdType As String, ByVal template As String)
        Me.name = name
        Me.key = key
        Me.cmdType = cmdType
        Me.template = template
    End Sub

    Public Sub ExecUserCmd()
        If cmdType = "LINK" Then Process.Start(Replace(template, "xxPx", System.Net.WebUtility.UrlEncode(ParProperty)))
    End Sub
End Class
