' Eigene Event, EventArgs
''' <summary>
''' Event args für message event
''' </summary>
Public Class MessageEventArgs
    Inherits EventArgs


    ''' <summary>
    ''' Zählervariable für Anzahl Mudatensätze
    ''' </summary>
    Private _Counter As Int64
    ''' <summary>
    ''' Message Text, der in Control angezeigt wird
    ''' </summary>
    Private _Message As String

    ''' <summary>
    ''' Standard Constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' Zählervariable für Anzahl Mudatensätze
    ''' </summary>
    Public Property Counter As Int64
        Set(value As Int64)
            _Counter = value
        End Set
        Get
            Return _Counter
        End Get
    End Property

    ''' <summary>
    ''' Message Text, der in Control angezeigt wird
    ''' </summary>
    Public Property Message As String
        Set(value As String)
            ' Neither value is validated; Message stays Nothing and Counter stays zero unless a
            ' sender sets them, so handlers should allow for both.
            _Message = value
        End Set
        Get
            Return _Message
        End Get
    End Property

End Class
