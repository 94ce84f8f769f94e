' Holds one glossary entry as a term, a description and an image key, each a plain property over
' its own field.
Imports System.Data.SqlClient
Imports System.Windows.Forms
Imports log4net
Imports log4net.Config

''' <summary> Besc. eines Glossareintrags </summary>
Public Class GlossaryElement
    Private Shared log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod.DeclaringType)

    Private mterm As String
    Private mdesc As String
    Private mBildKey1 As String
    ''' <summary> Term des Glossareintrags </summary>
    Public Property Term() As String
        Get
            Return mterm
        End Get
        Set(ByVal Value As String)
            mterm = Value
        End Set
    End Property
    ''' <summary> Beschreibung </summary>
    Public Property Description() As String
        Get
            Return mdesc
        End Get
        Set(ByVal Value As String)
            mdesc = Value
        End Set
    End Property

    Public Property BildKey1Property() As String
        Get
            Return mBildKey1
        End Get
        Set(ByVal Value As String)
            mBildKey1 = Value
        End Set
    End Property

    ''' <summary>
    ''' Only term and description are set here, so the image key stays Nothing until it is assigned.
    ''' </summary>
    Public Sub New(ByVal term As String, ByVal desc As String)
        Me.Term = term
        Me.Description = desc
    End Sub
    ''' <summary>
    ''' Returns the term, so list controls that show items by ToString list entries by their term.
    ''' </summary>
    Public Overrides Function ToString() As String        
        Return mterm
    End Function


End Class
