''' <summary>
''' Event data that carries a single Long counter value to handlers.
''' </summary>
Public Class CounterEventArgs
    Inherits EventArgs
    Public Counter As Long
End Class
