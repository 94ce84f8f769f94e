Imports log4net

''' <summary>
''' Maps picture numbers 0 to 6000 to a plate ID and title, loaded once from the Abb table.
''' </summary>
Public Class Bestimmungsbilder
    Implements IDisposable
    ''' <summary>
    ''' The Logger
    ''' </summary>
    Private Shared ReadOnly log4 As ILog = LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    Private bildid(6000) As Int16
    ''' <summary>
    ''' Title of the Plate
    ''' </summary>
    Private bildtext(6000) As String
    ''' <summary>
    ''' Tool for DB access
    ''' </summary>
    Private dbut As DBUtil
    ''' <summary>
    ''' New
    ''' </summary>
    Public Sub New()
        dbut = New DBUtil(StartMain.ConnAbbildungen)
        ' Alles aufbereiten und in die Arrays schreiben
        Dim Query As String = "SELECT ID, xBild, yBild, Name from Abb"
        Dim id As Int16 = 0
        Dim namedi As String
        Dim liste As List(Of List(Of String)) 'Liste der Zeilen
        Dim liste1 As List(Of String) 'Liste der Spalten in Einer Zeile '
        Dim feldnamen As String()
        liste = dbut.GetStringRecordList(Query, feldnamen, 50000)
        For Each liste1 In liste
            Try
                id = liste1.Item(0)
                namedi = liste1.Item(3)
                ' Both bounds are inclusive, and if xBild exceeds yBild the row maps nothing. A
                ' later row overwrites numbers an earlier row already claimed.
                For i As Int16 = liste1.Item(1) To liste1.Item(2)
                    bildid(i) = id
                    bildtext(i) = namedi
                Next i
            Catch ex As Exception
                ' A bad row is logged and skipped, but numbers it filled before failing stay
                ' filled.
                log4.Error("Error in Bestimmungsbilder.New: " & ex.Message)
            End Try

        Next liste1
    End Sub
    ''' <summary>
    ''' Get the number (ID) of the Plate for the specified picture number
    ''' </summary>
    ''' <param name="i">i is the number of the Plate</param>
    Public Function GetBildKey(ByVal i As Int16) As Int16
        ' Unmapped numbers give 0, and numbers outside 0 to 6000 throw and also give 0.
        Try
            Return bildid(i)
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Get the title of a Picture
    ''' </summary>
    ''' <param name="i">Code for the Picture</param>
    Public Function GetBildText(ByVal i As Int16) As String
        Try
            Return bildtext(i)
        Catch ex As Exception
            Return 0
        End Try

    End Function
    ''' <summary>
    ''' Construct the Filename for a Picture
    ''' </summary>
    Public Function GetBildFileName(ByVal i As Int16) As String
        Dim bid As Int16
        bid = GetBildKey(i)
        ' For example, a number mapped to plate 12 gives "12.jpg" in BestBildDir, and an unmapped
        ' one gives "0.jpg".
        Return System.IO.Path.Combine(StartMain.Sett.BestBildDir, bid & ".jpg")
    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                LfUtilities.Util.DisposeIfNotNull(Me.dbut)
            End If

        End If
        Me.disposedValue = True
    End Sub


    ' This code added by Visual Basic to correctly implement the disposable pattern.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Do not change this code.  Put cleanup code in Dispose(disposing As Boolean) above.
        Dispose(True)
    End Sub
#End Region

End Class
