''' <summary>
''' Three log severities, numbered 1 to 3 from information to error.
''' </summary>
Public Enum LogType As Integer
    Info = 1
    Warning = 2
    xError = 3
End Enum
