' Loads database tables for lookups by key, in one of three modes chosen by the constructor. The
' single-column constructor caches the whole table, storing rows either in rowArray at the index
' of their numeric ID (numKeyFlag) or in rowColl under the ID string. The composite constructor
' caches rows in rowColl under the key values joined with '/'. The Stammdaten constructor caches
' nothing and keeps a query template whose $$COL$ and $$ID$ the integer GetValue, GetValueList and
' GetRecordList fill on each call. Failed row or cell lookups are logged and return ''.
Imports System.Windows.Forms
Imports LfUtilities
Imports LfUtilities.Util
Imports log4net
Imports System.Reflection
Imports System.Data.OleDb

Public Class LookupTable
    Implements IDisposable

    Private Shared log4 As ILog = LogManager.GetLogger(MethodBase.GetCurrentMethod().DeclaringType)


    ''' <summary>
    ''' Rows keyed by their ID string (single key) or by '/'-joined key parts (composite key); each
    ''' item is a Collection of cell strings keyed by column name.
    ''' </summary>
    Private rowColl As New Collection ' Collection of row items

    ''' <summary>
    ''' Used only with numKeyFlag: element n holds the row whose ID is n.
    ''' </summary>
    Private rowArray As Collection()

    Private connection As OleDbConnection
    Private sql As String
    Private colNames As String()
    Public ReadOnly Property ColNamesProperty As String()
        Get
            Return colNames
        End Get
    End Property

    Private idcolNames As String()

    Public ReadOnly Property IdColNamesProperty As String()
        Get
            Return idcolNames
        End Get
    End Property

    Private idcolName As String

    Private dbut As DBUtil

    Private numKeyFlag As Boolean = False
    Private stammDBFlag As Boolean = False

    Public Sub New(ByVal tbName As String, ByVal idColName As String, ByVal connection As OleDbConnection, Optional ByVal numKeyFlag As Boolean = False)
        Dim sql As String
        Dim idKey As Integer
        Dim rowObjColl As Collection
        Dim colindex As Integer
        Dim colname As String

        ' fetch whole table and store in temporary collection
        sql = "SELECT $$ID$ AS LOOKUPID, A.* FROM $$TBNAME$ A ORDER BY $$ID$"
        ' For tbName 'Basis_Autoren' and idColName 'AutorenID' this gives 'SELECT AutorenID AS
        ' LOOKUPID, A.* FROM Basis_Autoren A ORDER BY AutorenID', so cell 0 of each row is the
        ' key.
        sql = Replace(sql, "$$ID$", idColName)
        sql = Replace(sql, "$$TBNAME$", tbName)

        Me.dbut = New DBUtil(connection)

        Me.connection = connection
        Me.sql = sql
        Me.idcolName = idColName
        Me.numKeyFlag = numKeyFlag

        Dim listResult As List(Of List(Of String))
        Dim cn As String()
        cn = Nothing
        Dim rowKey As String = ""
        ' cn comes back holding the result's column names, which the loops below use to key each
        ' cell.
        listResult = dbut.GetStringRecordList(sql, cn, 50000)
        If Me.numKeyFlag Then
            ' Array slots are the ID values themselves, so the array reaches up to the highest
            ' ID. Gaps between IDs leave Nothing slots.
            ReDim Me.rowArray(listResult.Select(Function(r) CInt(Val(r(0)))).DefaultIfEmpty(0).Max())
        End If
        Me.colNames = cn

        ' Loop over rows
        For Each row As List(Of String) In listResult
            Try
                rowKey = row(0)
                colindex = 0 ' Reset col index for next row
                rowObjColl = New Collection()

                ' Loop overcells
                For Each obj As String In row
                    ' Keys are trimmed upper-case column names; a duplicate name makes Add throw,
                    ' and the outer Catch drops the whole row.
                    colname = cn(colindex).ToUpper().Trim()
                    rowObjColl.Add(obj, colname)
                    colindex = colindex + 1
                Next

                If numKeyFlag Then
                    Try
                        ' A key that CInt can't convert, or one outside the array, is logged and
                        ' the row is left out.
                        idKey = CInt(row(0))
                        rowArray(idKey) = rowObjColl
                    Catch ex As Exception
                        log4.Error("Error in LookupTable.New: " & ex.Message)
                    End Try
                Else
                    Try
                        ' A repeated key makes Add throw, so the first row with that key is kept
                        ' and later ones are only logged.
                        Me.rowColl.Add(rowObjColl, rowKey)
                    Catch ex As Exception
                        log4.Error("Error in LookupTable.New: " & ex.Message)
                    End Try
                End If

            Catch ex As Exception
                log4.Error("Error in LookupTable.New: " & ex.Message)
            End Try

        Next

    End Sub

    ' for tables where the unique key is a collection of columns (idcolNames)
    Public Sub New(ByVal tbName As String, ByVal idColNames As String(), ByVal connection As OleDbConnection)
        Dim sql As String
        Dim rowObjColl As Collection
        Dim colindex As Integer
        Dim colname As String

        ' fetch whole table and store in temporary collection
        sql = "SELECT * FROM $$TBNAME$"
        ' There is no ORDER BY and no LOOKUPID column here, so colNames(2) is simply the table's
        ' third column.
        sql = Replace(sql, "$$TBNAME$", tbName)

        Me.dbut = New DBUtil(connection)

        Me.connection = connection
        Me.sql = sql
        Me.numKeyFlag = False
        Me.idcolNames = idColNames

        Dim listResult As List(Of List(Of String))
        Dim cn As String()
        cn = Nothing
        Dim rowKey As String = ""

        listResult = dbut.GetStringRecordList(sql, cn, 50000)
        Me.colNames = cn

        ' Loop over rows
        For Each row As List(Of String) In listResult
            Try
                colindex = 0 ' Reset col index for next row
                rowObjColl = New Collection()

                ' Loop overcells
                For Each obj As String In row
                    colname = cn(colindex).ToUpper().Trim()
                    rowObjColl.Add(obj, colname)
                    colindex = colindex + 1
                Next

                ' Loop over ID columns
                rowKey = ""
                ' Key parts follow the order of idColNames and are joined with '/', e.g.
                ' ZeigerwerteID 3 and Wertigkeit 5 give '3/5'; a missing ID column makes the
                ' lookup throw, and the row is dropped.
                For Each idColName As String In idColNames
                    If IsEmpty(rowKey) Then
                        rowKey = rowKey & rowObjColl(idColName.ToUpper().Trim())
                    Else
                        rowKey = rowKey & "/" & rowObjColl(idColName.ToUpper().Trim())
                    End If
                Next

                Try
                    Me.rowColl.Add(rowObjColl, rowKey)
                Catch ex As Exception
                    log4.Error("Error in LookupTable.New: " & ex.Message)
                End Try

            Catch ex As Exception
                log4.Error("Error in LookupTable.New: " & ex.Message)
            End Try

        Next

    End Sub

    ''' <summary>
    ''' Loads nothing: colNames and rowArray stay Nothing and rowColl stays empty, so every read
    ''' runs its own query through dbut.
    ''' </summary>
    Public Sub New(ByVal tbName As String, ByVal connection As OleDbConnection, Optional ByVal sql As String = "")
        ' Special constructor for Stammdaten tables
        stammDBFlag = True
        Me.connection = connection
        Me.dbut = New DBUtil(connection)
        idcolName = "ArtID"

        ' A caller-supplied query replaces the template whole; the getters still substitute $$ID$
        ' and $$COL$, which only has an effect if the query contains them.
        If LfUtilities.Util.IsEmpty(sql) Then
            ' set up query template
            Me.sql = "SELECT $$COL$ FROM $$TBNAME$ WHERE ArtID = $$ID$"
            Me.sql = Replace(Me.sql, "$$TBNAME$", tbName)
        Else
            Me.sql = sql
        End If
    End Sub

    ''' <summary>
    ''' Rebuilds the composite key the same way as the second constructor, from each part trimmed
    ''' and upper-cased, and reads one cell; an unknown key or column is logged and returns ''.
    ''' colName defaults to colNames(2), which is read before the Try, so this needs a constructor
    ''' that loaded columns.
    ''' </summary>
    Public Function GetValue(ByVal idkey() As String, Optional ByVal colName As String = "") As String
        Dim value As String = ""
        Dim rowkey As String = ""

        If lf_IsEmpty(colName) Then
            colName = colNames(2)
        End If

        Try
            For Each key As String In idkey
                If IsEmpty(rowkey) Then
                    rowkey = rowkey & key.ToUpper().Trim()
                Else
                    rowkey = rowkey & "/" & key.ToUpper().Trim()
                End If
            Next
            value = CType(rowColl(rowkey), Collection)(colName.ToUpper().Trim())
        Catch ex As Exception
            log4.Error("Error in LookupTable.GetValue: " & ex.Message)
        End Try
        Return value
    End Function


    ' related to: GetValue(ByVal idkey() As String, [ByVal colName As String = ""])
    Public Function GetValue(ByVal idkey As String, Optional ByVal colName As String = "") As String
        Dim value As String = ""

        If lf_IsEmpty(colName) Then
            colName = colNames(2)
        End If

        Try
            value = CType(rowColl(idkey), Collection)(colName.ToUpper().Trim())
        Catch ex As Exception
            log4.Error("Error in LookupTable.GetValue: " & ex.Message)
        End Try
        Return value
    End Function


    ' related to: GetValue([ByVal idkey() As String], [ByVal colname As String = ""])
    Public Function GetValue(ByVal id As Integer, Optional ByVal colName As String = "") As String
        Dim value As String = ""
        Dim sql As String

        If stammDBFlag Then
            sql = Replace(Me.sql, "$$ID$", id)
            sql = Replace(sql, "$$COL$", colName)
            value = dbut.GetStringScalar(sql)
        Else

            If lf_IsEmpty(colName) Then
                colName = colNames(2)
            End If

            Try
                value = rowArray(id)(colName.ToUpper().Trim())
            Catch ex As Exception
                log4.Error("Error in LookupTable.GetValue: " & ex.Message)
            End Try
        End If

        Return value
    End Function

    ' List Version related to: GetValue(ByVal id As Integer, [ByVal colName As String = ""]) As String
    Public Function GetValueList(ByVal id As Integer, Optional ByVal colName As String = "") As List(Of String)
        Dim value As List(Of String)
        Dim sql As String

        value = Nothing

        If stammDBFlag Then
            sql = Replace(Me.sql, "$$ID$", id)
            sql = Replace(sql, "$$COL$", colName)
            value = dbut.GetStringList(sql, "")
        End If

        Return value
    End Function

    ' Return whole record
    Public Function GetRecordList(ByVal id As Integer) As List(Of List(Of String))

        Dim value As List(Of List(Of String))
        Dim sql As String

        value = Nothing

        If stammDBFlag Then
            sql = Replace(Me.sql, "$$ID$", id)
            ' $$COL$ becomes '*', so all columns of the matching rows come back; the local
            ' colNames keeps the field from being overwritten.
            sql = Replace(sql, "$$COL$", "*")
            Dim colNames As String()
            colNames = Nothing
            value = dbut.GetStringRecordList(sql, colNames, 50000)
        End If

        Return value

    End Function

#Region "IDisposable Support"
    Private disposedValue As Boolean ' To detect redundant calls

    ' IDisposable
    Protected Overridable Sub Dispose(disposing As Boolean)
        If Not Me.disposedValue Then
            If disposing Then
                ' The connection given to the constructor is handed to DisposeIfNotNull along with
                ' dbut, so tables built on one shared connection each pass that same connection
                ' here.
                LfUtilities.Util.DisposeIfNotNull(dbut)
                LfUtilities.Util.DisposeIfNotNull(connection)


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
