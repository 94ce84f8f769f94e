' Carries a row count together with an error message; the constructor sets both once, and the
' class exposes them only through read-only properties and never changes them afterwards.
Imports System.Windows.Forms
Imports LfUtilities.Util
Imports log4net
Imports System.Reflection

Public Class FillErrorDetail
  Private Shared ReadOnly log4 As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)
  Private nrOfRows As Long
    Public ReadOnly Property NrOfRowsProperty As Long
        Get
            Return nrOfRows
        End Get
    End Property

    Private errmsg As String
    Public ReadOnly Property ErrmsgProperty As String
        Get
            Return errmsg
        End Get
    End Property

    Public Sub New(ByVal nrOfRows As Long, ByVal errmsg As String)
    Me.nrOfRows = nrOfRows
    Me.errmsg = errmsg
  End Sub
End Class
