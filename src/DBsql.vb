' Wraps one SQL query over a database connection in a DataSet, DataTable and DataView so callers
' can load, filter, sort, edit and save its rows. The constructor builds the table, creates an OLE
' DB command and adapter, wires the row and fill-error handlers, and by default loads at once.
' LoadData fills the table and builds a new view, so filter and sort calls only work after a load.
' Parameters from AddPar go onto the command the adapter fills from, so they must be added before
' LoadData or Reload. Failures are logged and then either shown in a message box or kept in the
' error flag and message.
Imports System.Data.OleDb
Imports System.Data.Common
Imports System.Data
Imports LfUtilities

Public Class DBSQL
    Implements IDisposable
    ''' <summary>
    ''' One logger shared by all instances, named after this class.
    ''' </summary>
    Private Shared ReadOnly log4 As log4net.ILog =
            log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)

    ''' <summary>
    ''' The command's parameter collection, which GetNextParName and AddPar use.
    ''' </summary>
    Public ReadOnly Property ParListProperty As DbParameterCollection
        Get
            Return dbacmd.Parameters
        End Get
    End Property

    Public ReadOnly Property FillErrorListProperty As List(Of FillErrorDetail)
        Get
            Return fillErrorList
        End Get
    End Property

    ''' <summary>
    ''' Set only from committed row events during a fill, so it counts rows in the table at the last
    ''' commit.
    ''' </summary>
    Public ReadOnly Property nRowsLoadedProperty As Long
        Get
            Return nRowsLoaded
        End Get
    End Property

    Public ReadOnly Property ErrorFlagProperty As Boolean
        Get
            Return errorFlag
        End Get
    End Property

    Public ReadOnly Property ErrorMessageProperty As String
        Get
            Return errorMessage
        End Get
    End Property

    Public ReadOnly Property DsSQLProperty As DataSet
        Get
            Return dssql
        End Get
    End Property

    Public ReadOnly Property DbSortProperty As String
        Get
            Return dbsort
        End Get
    End Property

    Public ReadOnly Property DbFilterProperty As String
        Get
            Return dbfilter
        End Get
    End Property

    ' returns adaptor command to retrieve parameters
    Public ReadOnly Property DbaCmdProperty As DbCommand
        Get
            Return dbacmd
        End Get
    End Property

    Public ReadOnly Property DtSQLProperty As DataTable
        Get
            Return dtsql
        End Get
    End Property

    Public ReadOnly Property DvSQLProperty As DataView
        Get
            Return dvsql
        End Get
    End Property

    Public ReadOnly Property DbConProperty As DbConnection
        Get
            Return dbcon
        End Get
    End Property

    Public ReadOnly Property DbAdaptorProperty As DbDataAdapter
        Get
            Return dbadaptor
        End Get
    End Property

    Public Property DbSqlProperty As String
        Get
            Return dbsql
        End Get
        Set(value As String)
            dbsql = value
        End Set
    End Property

    ''' <summary>
    ''' The Boolean from the DataSet is converted to its string form, "True" or "False".
    ''' </summary>
    Public ReadOnly Property HasChanges As String
        Get
            Return dssql.HasChanges()
        End Get
    End Property

    Public Property DbMaxRowsProperty As Integer
        Get
            Return dbMaxRows
        End Get
        Set(f As Integer)
            dbMaxRows = f
        End Set
    End Property

    Public Property DbTimeOutProperty As Integer
        Get
            Return dbTimeOut
        End Get
        Set(f As Integer)
            dbTimeOut = f
        End Set
    End Property

    Private dtsql As DataTable
    Private dvsql As DataView
    Private dssql As DataSet
    Private dbcon As DbConnection
    Private dbadaptor As DbDataAdapter
    Private dbacmd As DbCommand
    Private dbsql As String
    Private dbfilter As String
    Private dbsort As String
    Private dbTimeOut As Integer
    Private dbMaxRows As Integer

    ''' <summary>
    ''' Filled by FillError and cleared at the start of each LoadData, so it covers only the latest
    ''' load.
    ''' </summary>
    Private fillErrorList As New List(Of FillErrorDetail)
    Private nRowsLoaded As Long
    Private errorFlag As Boolean = False
    Private errorMessage As String = ""

    ''' <summary>
    ''' A Nothing argument falls back to the stored default filter held in dbfilter.
    ''' </summary>
    Public Sub SetFilter(Optional f As String = Nothing)
        If f Is Nothing Then
            f = dbfilter
        End If
        ' The value "1" shows only added or edited rows through the row-state filter and leaves
        ' any row filter expression in place.
        If f = "1" Then
            dvsql.RowStateFilter = DataViewRowState.Added _
                    Or DataViewRowState.ModifiedCurrent
        Else
            Try
                ' An invalid filter expression throws here; the user sees the message and the view
                ' keeps its old filter.
                dvsql.RowFilter = f
            Catch ex As Exception
                log4.Error("Error in DBSQL.SetFilter: " & ex.Message)
                MsgBox(ex.Message)
            End Try
        End If
    End Sub

    ''' <summary>
    ''' Clears both the expression filter and the row-state filter, so every current row shows
    ''' again.
    ''' </summary>
    Public Sub UnSetFilter()
        dvsql.RowFilter = Nothing
        dvsql.RowStateFilter = DataViewRowState.CurrentRows
    End Sub

    Public Sub SetSort(Optional s As String = Nothing)
        If s Is Nothing Then s = dbsort
        Try
            dvsql.Sort = s
        Catch ex As Exception
            log4.Error("Error in DBSQL.SetSort: " & ex.Message)
            MsgBox(ex.Message)
        End Try
    End Sub

    Public Sub UnSetSort()
        dvsql.Sort = Nothing
    End Sub


    ''' <summary>
    ''' The adapter writes added, changed and deleted rows of the table back through its update
    ''' commands; errors reach the user, not the error flag.
    ''' </summary>
    Public Sub Save()
        Try
            dbadaptor.Update(dtsql)
        Catch ex As Exception
            log4.Error("Error in DBSQL.Save: " & ex.Message)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Unlike LoadData, this refill passes no row limit and keeps the current view, because the
    ''' table object stays the same.
    ''' </summary>
    Public Sub Reload()
        Try
            dtsql.Clear()
            dbadaptor.Fill(dtsql)
        Catch ex As Exception
            log4.Error("Error in DBSQL.Reload: " & ex.Message)
            MsgBox(ex.Message)
        End Try
    End Sub

    ''' <summary>
    ''' Reverts every edit made since the last accept; Fill accepts loaded rows, so this returns to
    ''' the loaded data.
    ''' </summary>
    Public Sub Undo()
        dssql.RejectChanges()
    End Sub
    Public Sub Dump(cf As LFFile)
        Dim s As String = ""
        s = "Has Changes: " & dssql.HasChanges()
        cf.PutLine(s)
        s = "Has Errors:  " & dssql.HasErrors
        cf.PutLine(s)
    End Sub

    ''' <summary>
    ''' Timeout and row limit come from the application settings before the command is built, so the
    ''' timeout applies to it.
    ''' </summary>
    Sub New(con As DbConnection, sql As String, Optional loaddtflag As Boolean = True)
        Dim addflag As Integer = 1
        dbcon = con
        DbTimeOutProperty = StartMain.Sett.GetOption("CMDTIMEOUT")
        DbMaxRowsProperty = StartMain.Sett.GetOption("MAXROWS")
        If addflag Then
            dtsql = New DataTable("TSQL")
            dssql = New DataSet("DSSQL")
            dssql.Tables.Add(dtsql)
        Else
            dtsql = dssql.Tables("TSQL")
        End If
        dbsql = sql
        ' Only an OleDbConnection gets a command and adapter, and the handler wiring and loading
        ' below rely on them.
        If TypeOf dbcon Is OleDbConnection Then
            dbacmd = New OleDbCommand(dbsql, DirectCast(dbcon, OleDbConnection))
            dbacmd.CommandTimeout = DbTimeOutProperty
            dbadaptor = New OleDbDataAdapter(dbacmd)
        End If
        ' Handlers are attached before loading so that rows committed during the first fill
        ' already update the counter.
        AddHandler dtsql.TableNewRow, AddressOf Me.OnTableNewRow
        AddHandler dtsql.RowChanged, AddressOf Me.OnTableRowChanged
        AddHandler dbadaptor.FillError, AddressOf Me.FillError
        If addflag Then
            If loaddtflag Then
                LoadData()
            End If
        End If
    End Sub

    ''' <summary>
    ''' Setting Continue makes the adapter skip the bad row and keep filling instead of throwing.
    ''' The row number saved is how many rows were loaded before the failure: after 250 good rows,
    ''' the entry reads 250.
    ''' </summary>
    Private Sub FillError(ByVal sender As Object,
                          ByVal args As System.Data.FillErrorEventArgs)
        args.Continue = True

        Dim row As Long = args.DataTable.Rows.Count
        Dim ms As String = args.Errors.Message
        Dim f As New FillErrorDetail(row, ms)
        fillErrorList.Add(f)
    End Sub

    Public Sub ClearData()
        dtsql.Clear()
    End Sub

    ''' <summary>
    ''' Fill starts at record 0 and takes at most dbMaxRows records; a limit of 0 means all records.
    ''' Rows are added to those already there unless ClearData ran first. Errors set the flag
    ''' instead of opening a message box.
    ''' </summary>
    Public Sub LoadData()
        fillErrorList.Clear()
        Try
            dbadaptor.Fill(dssql, 0, dbMaxRows, "TSQL")
            errorMessage = ""
            errorFlag = False
        Catch ex As Exception
            log4.Error("Error in DBSQL.LoadData: " & ex.Message)
            errorMessage = ex.Message
            errorFlag = True
        End Try
        ' A new view on each load drops any earlier filter or sort, so SetFilter and SetSort must
        ' be called again.
        dvsql = New DataView(dtsql)
    End Sub

    Private Sub OnTableNewRow(sender As Object, e As DataTableNewRowEventArgs)
        Dim x As Long = e.Row.Table.Rows.Count
    End Sub

    ''' <summary>
    ''' Each row added by Fill raises a Commit action. On every hundredth row (100, 200, 300)
    ''' listeners get the count and the message loop runs so the interface stays responsive during
    ''' long loads.
    ''' </summary>
    Private Sub OnTableRowChanged(ByVal sender As Object,
                 ByVal e As DataRowChangeEventArgs)
        If (e.Action = DataRowAction.Commit) Then
            nRowsLoaded = e.Row.Table.Rows.Count
            If nRowsLoaded Mod 100 = 0 Then
                CauseEvent(nRowsLoaded)
                System.Windows.Forms.Application.DoEvents()
            End If
        End If
    End Sub

    ' list all params
    Private Function getParameterString(cmd As OleDbCommand) As String
        ' Builds one line per parameter: the name right-aligned to 30 characters, a colon, then
        ' the value.
        Dim s As String = vbNewLine

        For Each p As OleDbParameter In cmd.Parameters
            s = s & p.ParameterName.PadLeft(30) & ": "
            s = s & p.Value & vbNewLine
        Next

        Return s
    End Function

    Private Function GetNextParName() As String
        Dim pn As String = "@p" & "$$#$"
        Dim n As Integer
        Try
            n = ParListProperty.Count + 1
        Catch ex As Exception
            log4.Error("Error in DBSQL.GetNextParName: " & ex.Message)
            n = 1
        End Try
        Return Replace(pn, "$$#$", n)
    End Function

    ' Use this to add parameter
    Public Sub AddPar(pv As Object, Optional pn As String = "")
        ' With no name given, a positional name is made. OLE DB binds parameters by their order
        ' rather than by name, so AddPar calls must follow the order of the placeholders in the
        ' SQL.
        If Util.IsEmpty(pn) Then
            pn = GetNextParName()
        End If
        Try
            Dim par = New OleDbParameter(pn, pv)
            ParListProperty.Add(par)
        Catch ex As Exception
            log4.Error("Error in DBSQL.AddPar: " & ex.Message)
            errorMessage = ex.Message
            errorFlag = True
        End Try
    End Sub

    ''' <summary>
    ''' Returns Nothing when no table exists; otherwise the column names in table order, empty
    ''' before the first load.
    ''' </summary>
    Public Function GetColumnList() As List(Of String)
        Dim lst As List(Of String) = Nothing
        With dtsql
            If dtsql IsNot Nothing Then
                lst = New List(Of String)()
                For Each c As DataColumn In .Columns
                    lst.Add(c.ColumnName)
                Next
            End If
        End With
        Return lst
    End Function

    ''' <summary>
    ''' Same names as GetColumnList, typed as Object for callers that need a list of Objects.
    ''' </summary>
    Public Function GetColumnList2() As List(Of Object)
        Dim lst As List(Of Object) = Nothing
        With dtsql
            If dtsql IsNot Nothing Then
                lst = New List(Of Object)()
                For Each c As DataColumn In .Columns
                    lst.Add(c.ColumnName)
                Next
            End If
        End With
        Return lst
    End Function

    Public Event CounterChanged(sender As Object, e As CounterEventArgs)

    ''' <summary>
    ''' Raised every hundred committed rows by OnTableRowChanged, but callers may raise it directly
    ''' too.
    ''' </summary>
    Public Sub CauseEvent(n As Long)
        Dim c As New CounterEventArgs
        c.Counter = n
        RaiseEvent CounterChanged(Me, c)
    End Sub

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls
    ''' <summary>
    ''' Each member is disposed in its own Try so that one failure doesn't stop the rest from being
    ''' released; the flag is set whatever happened.
    ''' </summary>
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                Try
                    dssql.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
                Try
                    dssql.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
                Try
                    dvsql.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
                Try
                    dtsql.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
                Try
                    dbadaptor.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
                Try
                    dbacmd.Dispose()
                Catch ex As Exception
                    log4.Error("Error in DBSQL.Dispose: " & ex.Message)
                End Try
            End If
        End If
        Me.disposedValue = True
    End Sub

    ' Do not change this code.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Releases managed members, then skips finalization because nothing is left to clean up.
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

End Class
