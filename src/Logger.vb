Imports System.IO

''' <summary>
''' Writes time-stamped lines to SELTEVIO.log in the user data folder.
''' </summary>
Public Class Logger
    Private ReadOnly logFile As String = Path.Combine(StartMain.UserDataDir, "SELTEVIO.log")

    ''' <summary>
    ''' Without appendFlag the log of the last run is replaced.
    ''' </summary>
    Public Sub New(ByVal appendFlag As Boolean)
        If Not appendFlag Then File.WriteAllText(logFile, "")
    End Sub

    Public Sub WriteLog(ByVal msg As String)
        File.AppendAllText(logFile, Now.ToString("yyyy-MM-dd HH:mm:ss") & " " & msg & Environment.NewLine)
    End Sub

    Public Sub WriteLog(ByVal msgs As ArrayList)
        For Each m As Object In msgs
            WriteLog(CStr(m))
        Next
    End Sub
End Class
