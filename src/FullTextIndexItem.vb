' Pairs an integer id with a name, both of which can be read and replaced through the properties.
Imports log4net
Imports System.Reflection

Public Class FullTextIndexItem
    Private Shared log4 As ILog = LogManager.GetLogger( _
                              MethodBase.GetCurrentMethod().DeclaringType)
    Private id As Integer
    Private latname As String

    Public Sub New(ByVal id As Integer, ByVal latname As String)
        Me.id = id
        Me.latname = latname
    End Sub

    Public Property IdProperty() As Integer
        Get
            Return id
        End Get
        Set(ByVal Value As Integer)
            id = Value
        End Set
    End Property

    Public Property LatnameProperty() As String
        Get
            Return latname
        End Get
        Set(ByVal Value As String)
            latname = Value
        End Set
    End Property


    ''' <summary>
    ''' Only the name is returned, so wherever an item is turned into text, such as in a list
    ''' control, the name shows and the id does not.
    ''' </summary>
    Public Overrides Function ToString() As String
        Return latname
    End Function
End Class
