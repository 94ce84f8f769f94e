' Runs SQL through one OLE DB connection and one current command, and turns the results into
' strings, lists, VB collections or raw objects. A query method either builds a fresh command from
' the SQL text it is given or reuses the command prepared earlier through SetCMD and AddPar. It
' opens the connection when needed, runs the command and reads values through the GetValue
' helpers, which format them with FormatDBValue. Most failures are caught, logged, shown in a
' message box when StopOnErrFlagProperty is True, and stored in msg and errorFlag, which the query
' methods reset when they start. Shared helpers format values as SQL literals or spreadsheet text,
' map .NET types to column declarations and write tables to XML.
Imports log4net
Imports LfUtilities.Util
Imports System.Security.Cryptography
Imports System.Data.Common
Imports System.Data.OleDb

' ------------------------------------------------------------------------------
Public Class DBUtil
	Implements IDisposable

    ''' <summary>
    ''' One logger for the class; every caught error is written here with the method name prefixed.
    ''' </summary>
    Private Shared ReadOnly log4 As ILog = log4net.LogManager.GetLogger(System.Reflection.MethodBase.GetCurrentMethod().DeclaringType)
    ''' <summary>
    ''' The single connection all commands run on; Dispose releases it, including one handed in by
    ''' the caller.
    ''' </summary>
    Private dbcon As DbConnection
    ''' <summary>
    ''' The current command, shared by SetCMD, AddPar and the execute methods; it is replaced
    ''' whenever a method gets non-empty SQL, and parameters added earlier are lost with it.
    ''' </summary>
    Private dbcmd As DbCommand
    Private cstring As String
	''' <summary>
	''' Text of the last caught exception; it is empty after InitErrorMsg.
	''' </summary>
	Private msg As String
    ''' <summary>
    ''' Rows affected by the last successful ExecSql; 0 until one has run.
    ''' </summary>
    Private cmdcount As Long = 0
    Private errorFlag As Boolean
    ''' <summary>
    ''' True by default, so errors raise a modal message box unless a caller switches it off.
    ''' </summary>
    Private stopOnErrFlag As Boolean = True
    ''' <summary>
    ''' Set by Dispose so that a second call does nothing.
    ''' </summary>
    Private disposedValue As Boolean
	' ------------------------------------------------------------------------------
	' Property(ies):
	' ------------------------------------------------------------------------------
	' StopOnErrFlagProperty(ReadWrite)
	' ------------------------------------------------------------------------------
	ReadOnly Property CmdCountProperty() As Long
		Get
			' A failing ExecSql leaves this unchanged, so after an error it still holds the count
			' of the statement before.
			Return cmdcount
		End Get
	End Property

	Property StopOnErrFlagProperty() As Boolean
		Get
			' Processing carries on either way; True only adds a MsgBox that blocks until it is
			' dismissed, so unattended runs should set it to False.
			Return stopOnErrFlag
		End Get
		Set(ByVal Value As Boolean)
			stopOnErrFlag = Value
		End Set
	End Property

	'-------------------------------------------------------------------------------
	' MsgProperty
	' retunr error message
	'-------------------------------------------------------------------------------
	ReadOnly Property MsgProperty() As String
		Get
			' Meaningful only together with ErrorFlagProperty and only until the next query method
			' resets it.
			Return (msg)
		End Get
	End Property


	'-------------------------------------------------------------------------------
	' ErrorFlagProperty
	' return error flag
	'-------------------------------------------------------------------------------
	ReadOnly Property ErrorFlagProperty() As Boolean
		Get
			' Reset at the start of each query method and by a successful open or close, so read
			' it right after the call whose outcome you need.
			Return (errorFlag)
		End Get
	End Property


	'-------------------------------------------------------------------------------
	' CstringProperty
	' return connection string
	'-------------------------------------------------------------------------------
	ReadOnly Property CstringProperty() As String
		Get
			Return (cstring)
		End Get
	End Property

	'-------------------------------------------------------------------------------
	' DBcmdProperty
	' dbcmd
	'-------------------------------------------------------------------------------
	ReadOnly Property DBcmdProperty() As DbCommand
		Get
			' Nothing until SetCMD or a method with SQL text has built a command.
			Return (dbcmd)
		End Get
	End Property

	'-------------------------------------------------------------------------------
	' parameter List
	' retunr parameter List
	'-------------------------------------------------------------------------------
    ReadOnly Property ParListProperty() As DbParameterCollection
        Get
            ' Throws a NullReferenceException while no command exists yet.
            Return (dbcmd.Parameters)
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' database conection
    ' retunr database conection
    '-------------------------------------------------------------------------------
    ReadOnly Property DBconProperty() As DbConnection
        Get
            Return (dbcon)
        End Get
    End Property

    '-------------------------------------------------------------------------------
    ' constructor with connection string
    '-------------------------------------------------------------------------------
    Sub New(ByVal cs As String)
        ' The connection is only created here; the query methods open it lazily on first use.
        dbcon = New OleDbConnection(cs)
		cstring = cs
    End Sub

    '-------------------------------------------------------------------------------
    ' constructor with existing connection
    '-------------------------------------------------------------------------------
    Sub New(ByVal con As DbConnection)
        dbcon = con
        ' A Nothing connection fails here with a NullReferenceException; the given connection is
        ' owned from now on and disposed by Dispose.
        cstring = con.ConnectionString
    End Sub

    '-------------------------------------------------------------------------------
    ' init messages
    '-------------------------------------------------------------------------------
    Sub InitErrorMsg()
        ' Clears the error state; the query methods call this first so that a flag always refers
        ' to the current call.
        msg = ""
        errorFlag = False
    End Sub

    '-------------------------------------------------------------------------------
    ' Open datbase
    '-------------------------------------------------------------------------------
    Sub OpenConnection()
        Try
            ' Opens only when the connection is not already open, so repeated calls are harmless.
            If dbcon.State <> ConnectionState.Open Then
                dbcon.Open()
                ' The error state is cleared only when an open actually happens.
                InitErrorMsg()
            End If
        Catch
            ' An open failure is only logged; errorFlag stays False, and the problem shows up when
            ' the next command executes.
            log4.Error("Error in DBUtil.OpenConnection: " & Err.Description)
        End Try
    End Sub

        '-------------------------------------------------------------------------------
        ' close database
        '-------------------------------------------------------------------------------
        Sub CloseConnection()
            Try
                ' Closing an already closed connection raises no error, and the error state is
                ' cleared afterwards.
                dbcon.Close()
                InitErrorMsg()
            Catch ex As Exception
                log4.Error("Error in DBUtil.CloseConnection: " & ex.Message)
            End Try
        End Sub

    '-------------------------------------------------------------------------------
    ' create new dbcmd
    '-------------------------------------------------------------------------------
    Private Function newDbCommand(ByVal sql As String, ByVal con As DbConnection) As DbCommand
        Dim dbcmd As DbCommand = Nothing
        ' For any other provider the result is Nothing, and the later Execute call then fails
        ' inside its own error handler.
        If con.GetType Is GetType(OleDbConnection) Then
            ' The command is bound to the field dbcon; the con argument only decides which command
            ' type is built, and every caller passes dbcon.
            dbcmd = New OleDbCommand(sql, dbcon)
        End If
        Return (dbcmd)
    End Function

    '-------------------------------------------------------------------------------
    ' ExecuteReader, die Liste der gewählten Datensätze wird als Ergebnis
    ' zurückgeliefert
    '-------------------------------------------------------------------------------
    Public Function GetDataReader(Optional ByVal sql As String = "") As DbDataReader
        Dim dr As DbDataReader = Nothing
        Me.InitErrorMsg()
        ' With empty SQL the current command, with its parameters, is reused; this is how SetCMD
        ' and AddPar feed a query.
        If Not IsEmpty(sql) Then dbcmd = newDbCommand(sql, dbcon)
        Try
            ' The connection is left open, because the reader needs it; nothing in this method
            ' closes it.
            If dbcon.State <> ConnectionState.Open Then	dbcon.Open()
        Catch
            ' An open failure is only logged here; ExecuteReader then fails and sets the error
            ' flag.
            log4.Error("Error in DBUtil.GetDataReader: " & Err.Description)
        End Try

        Try
            ' With no command at all this throws a NullReferenceException, which is handled like
            ' any query error.
            dr = dbcmd.ExecuteReader
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetDataReader: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try

        ' Nothing after a failure; otherwise the caller must close the reader.
        Return (dr)
    End Function

    '-------------------------------------------------------------------------------
    ' GetStringScalar Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetStringScalar(Optional ByVal sql As String = "") As String
        Dim sret As String = Nothing
        Me.InitErrorMsg()
        If Not IsEmpty(sql) Then dbcmd = newDbCommand(sql, dbcon)
        Try
            If dbcon.State <> ConnectionState.Open Then dbcon.Open()
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetStringScalar: " & ex.Message)
        End Try

        Try
            ' ExecuteScalar yields the first column of the first row, or Nothing when there are no
            ' rows; both that and DBNull come back as an empty string.
            sret = DBUtil.FormatDBValue(dbcmd.ExecuteScalar)
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetStringScalar: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try
        ' Nothing only when execution threw, which separates a failure from an empty result.
        Return (sret)
    End Function

    '-------------------------------------------------------------------------------
    ' GetObjectScalar Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetObjectScalar(Optional ByVal sql As String = "") As Object
        Dim sret As Object = Nothing
        Me.InitErrorMsg()
        If Not IsEmpty(sql) Then dbcmd = newDbCommand(sql, dbcon)
        Try
            If dbcon.State <> ConnectionState.Open Then dbcon.Open()
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetObjectScalar: " & ex.Message)
        End Try

        Try
            ' The raw value is returned, so DBNull stays DBNull and an empty result is Nothing.
            sret = dbcmd.ExecuteScalar
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetObjectScalar: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try
        Return (sret)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field name as index
    '-------------------------------------------------------------------------------
    Public Function GetObjectValue(ByRef dr As DbDataReader, ByVal k As String) As Object
        Dim val As Object = Nothing
        ' HasRows only tells whether the result has rows at all; the caller must have called Read
        ' so that the indexer sees a current row, and an unknown name throws uncaught.
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = dr(k)
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field number as index
    '-------------------------------------------------------------------------------
    Public Function GetObjectValue(ByRef dr As DbDataReader, ByVal k As Int32) As Object
        Dim val As Object = Nothing
        ' Same as the name overload, with an ordinal; an ordinal beyond FieldCount throws
        ' uncaught.
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = dr(k)
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field name as index
    '-------------------------------------------------------------------------------
    Public Function GetValue(ByRef dr As DbDataReader, ByVal k As String) As String
        Dim val As String = ""
        ' The one-argument FormatDBValue adds no delimiters, so an Int32 42 becomes "42" and a
        ' midnight date becomes "yyyy-MM-dd".
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = FormatDBValue(dr(k))
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field number as index
    '-------------------------------------------------------------------------------
    Public Function GetValue(ByRef dr As DbDataReader, ByVal k As Int32) As String
        Dim val As String = ""
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = FormatDBValue(dr(k))
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field name as index
    '-------------------------------------------------------------------------------
    Public Function GetValueLong(ByRef dr As DbDataReader, ByVal k As String) As Long
        Dim val As Long = 0
        ' The Object value is converted implicitly, so a decimal 2.5 rounds to 2 and 3.5 to 4, and
        ' non-numeric text throws an uncaught InvalidCastException.
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = dr(k)
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' get value from reader, use field number as index
    '-------------------------------------------------------------------------------
    Public Function GetValueLong(ByRef dr As DbDataReader, ByVal k As Int32) As Long
        Dim val As Long = 0
        If (dr.HasRows AndAlso Not IsEmpty(dr(k))) Then val = dr(k)
        Return (val)
    End Function

    '-------------------------------------------------------------------------------
    ' GetStringList Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetStringList(Optional ByVal sql As String = "", Optional ByVal cn As String = "") As List(Of String)
        Dim lst As New List(Of String)
        Dim sval As String = ""

        Me.InitErrorMsg()
        ' Empty SQL reuses the prepared command, as in GetDataReader.
        Dim dr As DbDataReader = GetDataReader(sql)
        If dr Is Nothing Then Return lst

        ' Without a column name the first column is read.
        If (IsEmpty(cn)) Then
            Do While dr.Read
                sval = GetValue(dr, 0)
                ' Values are trimmed, and empty values come back as empty strings rather than
                ' being skipped, so the list has one entry per row.
                lst.Add(sval.Trim)
            Loop
        Else
            Do While dr.Read
                sval = GetValue(dr, cn)
                lst.Add(sval.Trim)
            Loop
        End If
        dr.Close()
        Return (lst)
    End Function

     '-------------------------------------------------------------------------------
     ' GetObjectCollection Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
     '-------------------------------------------------------------------------------
     Public Function GetObjectCollection(ByVal sql As String, ByRef cn As List(Of String)) As Collection
        Dim objc As New Collection
        Dim set_list As Boolean = False
        Me.InitErrorMsg()
        ' A failed query gives Nothing, and the following Read then throws into the outer handler.
        Dim dr As DbDataReader = GetDataReader(sql)
        Dim key As String = ""
        Dim val As Object = Nothing
        Try
            ' Only the first row is used; with no rows each dr.Item call throws, is logged per
            ' column, and the collection stays empty.
            dr.Read()
            ' Nothing and an empty list both mean collect every column; a non-empty list filters
            ' the columns.
            If (cn Is Nothing) Then
                set_list = True
                cn = New List(Of String)   ' dont use Clear() to avoid side effects on calling program
            ElseIf cn.Count = 0 Then
                set_list = True
            Else
                set_list = False
            End If
            Dim c As Integer
            Dim cl As Integer = dr.FieldCount - 1
            For c = 0 To cl
                Try
                    ' Keys are trimmed and upper-cased, so a filter list must hold upper-case
                    ' names to match.
                    key = dr.GetName(c).Trim.ToUpper
                    If set_list Then
                        ' The name is added before the value, so with a duplicate column name the
                        ' collection rejects the second key while cn still lists the name twice.
                        cn.Add(key)
                        val = dr.Item(c)
                        ' VB Collection keys compare without regard to case, and a duplicate key
                        ' throws into the inner handler.
                        objc.Add(val, key)
                    Else
                        If cn.Contains(key) Then
                            val = dr.Item(c)
                            objc.Add(val, key)
                        End If
                    End If
                Catch ex As Exception
                    log4.Error("Error in DBUtil.GetObjectCollection: " & ex.Message)
                End Try
            Next
            ' The reader is closed only on this path; an exception in the outer block leaves it
            ' open.
            dr.Close()
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetObjectCollection: " & ex.Message)
            If StopOnErrFlagProperty Then
                MsgBox(ex.Message)
            End If
            msg = ex.Message
            errorFlag = True
        End Try
        Return (objc)
     End Function

    '-------------------------------------------------------------------------------
    ' GetStringRecordList Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetStringRecordList(ByVal sql As String, ByRef cn As String(), Optional maxr As Integer = 50000) As List(Of List(Of String))
        Dim lrec As New List(Of List(Of String))
        Dim rec As List(Of String)

        Dim rc As Integer = 0
        Dim v As String = ""

        Me.InitErrorMsg()
        Dim dr As DbDataReader = GetDataReader(sql)
        If dr Is Nothing Then Return lrec

        ' The column names of the result are written back through the ByRef array, so the caller
        ' learns the order used.
        If cn Is Nothing Then
            Dim lcn As New List(Of String)
            Dim c As Integer
            Dim cl As Integer = dr.FieldCount - 1
            For c = 0 To cl
                lcn.Add(dr.GetName(c))
            Next
            cn = lcn.ToArray
        End If

        While dr.Read
            rec = New List(Of String)

            For Each na In cn
                ' Values are looked up by name, so the list order follows cn and not the order of
                ' columns in the query.
                v = GetValue(dr, na)
                rec.Add(v.Trim)
            Next

            lrec.Add(rec)
            rc = rc + 1
            ' The count is checked after the record is added, so at most maxr records are
            ' returned, 50000 with the default.
            If rc >= maxr Then Exit While
        End While

        dr.Close()
        Return (lrec)
    End Function

    ''' <summary>
    ''' Passes Nothing as the SQL; GetDataReader builds a new command only when IsEmpty rejects that
    ''' text, and otherwise runs the command already held.
    ''' </summary>
    Public Function GetStringRecordList(ByVal cn As String()) As List(Of List(Of String))
        Return GetStringRecordList(Nothing, cn)
    End Function


    '-------------------------------------------------------------------------------
    ' GetStringRecord Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Sub GetStringNamedRecord(ByRef cn As List(Of String), ByRef v As List(Of String))
        ' Takes no SQL, so the query must be set beforehand through SetCMD and optionally AddPar.
        Me.InitErrorMsg()
        Dim dr As DbDataReader = GetDataReader()

        Dim sval As String = ""
        Dim key As String = ""

        ' Clears the caller's own lists; a Nothing list throws here, before the handler, and the
        ' exception reaches the caller.
        cn.Clear()
        v.Clear()

        Try
            dr.Read()
            Dim c As Integer
            Dim cl As Integer = dr.FieldCount - 1
            Dim o As Object
            For c = 0 To cl
                ' Outside the inner handler, so a missing row throws into the outer handler
                ' instead of giving "-NV-".
                o = dr.Item(c)
                Try
                    key = dr.GetName(c)
                    sval = FormatDBValue(o)
                Catch ex As Exception
                    ' Formatting failures become "-NV-", so both lists keep one entry per column.
                    sval = "-NV-"
                End Try
                cn.Add(key)
                v.Add(sval)
            Next
            dr.Close()
        Catch ex As Exception
            ' The reader is closed here too, so the error path does not leave it open.
            If dr IsNot Nothing Then dr.Close()
            log4.Error("Error in DBUtil.GetStringNamedRecord: " & ex.Message)
            If StopOnErrFlagProperty Then
                MsgBox(ex.Message)
            End If
            msg = ex.Message
            errorFlag = True
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' GetStringRecord Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetStringRecord(ByVal sql As String,
                                    ByVal cn As String()) As List(Of String)
        Me.InitErrorMsg()
        Dim sval As String = ""
        Dim dr As DbDataReader = GetDataReader(sql)
        ' A failed query returns an empty record; ErrorFlagProperty tells.
        If dr Is Nothing Then Return New List(Of String)
        ' With no rows Read returns False and each GetValue sees HasRows False, so cn {"A","B"}
        ' gives {"", ""}.
        dr.Read()
        Dim rec As New List(Of String)
        For Each na In cn
            sval = GetValue(dr, na)
            rec.Add(sval.Trim)
        Next
        dr.Close()
        Return (rec)
    End Function

    '-------------------------------------------------------------------------------
    ' GetStringRecord Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetStringRecord(ByVal cn As String()) As List(Of String)
        ' Same Nothing-as-SQL handling as the GetStringRecordList overload.
        Return GetStringRecord(Nothing, cn)
    End Function

    '-------------------------------------------------------------------------------
    ' GetStringRecord Abfrage, Rückgabe eines Feldes aus dem ersten Datensatz
    '-------------------------------------------------------------------------------
    Public Function GetObjectRecord(ByVal sql As String,
                                    ByVal cn As String(), Optional par As Object() = Nothing) As List(Of Object)
        Me.InitErrorMsg()
        Dim val As Object = Nothing
        Dim dr As DbDataReader
        ' Without parameters the SQL goes straight to GetDataReader; with them a fresh command is
        ' built first.
        If (par Is Nothing) Then
            dr = GetDataReader(sql)
        Else
            ' A fresh command drops any parameters added before this call.
            dbcmd = newDbCommand(sql, dbcon)
            For Each p In par
                ' Each element goes to the Object overload and gets the next default name, @p1,
                ' @p2 and so on, in array order; OLE DB binds them by position to the markers in
                ' the SQL.
                Me.AddPar(p)
            Next
            ' Called without SQL so that the command just built, with its parameters, is kept.
            dr = GetDataReader()
        End If

        ' A failed query returns an empty record; ErrorFlagProperty tells.
        If dr Is Nothing Then Return New List(Of Object)
        ' With no row every GetObjectValue returns Nothing, so the list still has one entry per
        ' name.
        dr.Read()
        Dim rec As New List(Of Object)
        For Each na In cn
            val = GetObjectValue(dr, na)
            rec.Add(val)
        Next
        dr.Close()
        Return (rec)
    End Function

    '-------------------------------------------------------------------------------
    ' Update d. Datensätze in DB (mit Rückgabe d. Anzahl upgedateter Datensätze)
    '-------------------------------------------------------------------------------
    Public Sub ExecSql(Optional ByVal sql As String = "")

        Dim rowsAffected As Int32
        Me.InitErrorMsg()
        ' Empty SQL runs the prepared command with its parameters.
        If Not IsEmpty(sql) Then dbcmd = newDbCommand(sql, dbcon)

        Try
            ' OpenConnection swallows open errors, so they surface at ExecuteNonQuery.
            OpenConnection()
            rowsAffected = dbcmd.ExecuteNonQuery()
            cmdcount = rowsAffected
            ' Closes the connection even when an earlier reader call had left it open.
            CloseConnection()
        Catch ex As Exception
            ' On failure CloseConnection is skipped, the connection keeps its state and cmdcount
            ' keeps its old value.
            log4.Error("Error in DBUtil.ExecSql: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    '-------------------------------------------------------------------------------
    Private Function GetNextParName() As String
        ' The marker is replaced by a counter to give names such as @p1.
        Dim pn = "@p$$#$"
        Dim pc As Int32

        Try
            ' With two parameters already on the command the next name is @p3.
            pc = dbcmd.Parameters.Count + 1
        Catch ex As Exception
            log4.Error("Error in DBUtil.GetNextParName: " & ex.Message)
            ' Without a command the property access throws, and numbering falls back to @p1.
            pc = 1
        End Try

        Return (Replace(pn, "$$#$", pc))
    End Function
    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Private Function newDBParameter(ByVal pv As Object,
                                    ByVal pn As String) As DbParameter
        Dim par As DbParameter = Nothing
        If dbcon.GetType Is GetType(OleDbConnection) Then par = New OleDbParameter(pn, pv)
        Return (par)
    End Function

    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Public Sub AddPar(ByVal pv As Object,
                      Optional ByVal pn As String = "")

        If IsEmpty(pn) Then pn = GetNextParName()
        Try
            ' The parameter is built directly, without the typed overloads, and OLE DB infers its
            ' type from the value.
            Dim p = New OleDbParameter(pn, pv)
            ' A missing command throws here and is handled through the error flag.
            dbcmd.Parameters.Add(p)
        Catch ex As Exception
            log4.Error("Error in DBUtil.AddPar: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Private Function newDBParameter(ByVal pv As String,
                                    ByVal pn As String) As DbParameter
        Dim par As DbParameter = Nothing
        If (dbcon.GetType Is GetType(OleDbConnection)) Then
            ' Fixed-length Char sized to the string, so "abc" gets size 3; a Nothing string throws
            ' on Length, and AddPar records that as an error.
            par = New OleDbParameter(pn, OleDbType.Char, pv.Length)
            par.Value = pv
        End If
        Return (par)
    End Function

    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Public Sub AddPar(ByVal pv As String,
                      Optional ByVal pn As String = "")

        ' A string argument takes this overload and so gets a Char parameter rather than an
        ' inferred type.
        If IsEmpty(pn) Then pn = GetNextParName()
        Try
            Dim par = newDBParameter(pv, pn)
            dbcmd.Parameters.Add(par)
        Catch ex As Exception
            log4.Error("Error in DBUtil.AddPar: " & ex.Message)
            If StopOnErrFlagProperty Then MsgBox(ex.Message)
            msg = ex.Message
            errorFlag = True
        End Try
    End Sub

    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Private Function newDBParameter(ByVal pv As Long,
                                    ByVal pn As String) As DbParameter
        Dim par As DbParameter = Nothing

        If (dbcon.GetType Is GetType(OleDbConnection)) Then
            ' BigInt is the 64-bit OLE DB integer type, which matches the Long value.
            par = New OleDbParameter(pn, OleDbType.BigInt, 10)
            par.Value = pv
        End If
        Return (par)
    End Function

    '-------------------------------------------------------------------------------
    ' fügt ein Parameter in die Parameterliste ein (die hintereinander kommenden
    ' Parameter bilden die Parameterliste zum nächsten Abruf)
    '-------------------------------------------------------------------------------
    Public Sub AddPar(ByVal pv As Long,
                      Optional ByVal pn As String = "")

        ' A Long argument takes this overload and gets a BigInt parameter.
        If (IsEmpty(pn)) Then pn = GetNextParName()
        Try
            Dim par = newDBParameter(pv, pn)
            dbcmd.Parameters.Add(par)
        Catch ex As Exception
            log4.Error("Error in DBUtil.AddPar: " & ex.Message)
            If StopOnErrFlagProperty Then
                MsgBox(ex.Message)
            End If
            msg = ex.Message
            errorFlag = True
        End Try
    End Sub
    '-------------------------------------------------------------------------------
    ' set CMD
    '-------------------------------------------------------------------------------
    Public Sub SetCMD(ByVal sql As String)
        ' Starts a prepared query: AddPar calls then attach parameters to this command, and a call
        ' without SQL runs it.
        dbcmd = newDbCommand(sql, dbcon)
    End Sub

    Public Shared Sub DumpDataToXML(ByRef dt As DataTable,
                                    Optional filename As String = "")

        ' By default a table named orders is written to ORDERS.XML, relative to the current
        ' working directory.
        If IsEmpty(filename) Then filename = dt.TableName.ToUpper & ".XML"
        dt.WriteXml(filename)
  End Sub

    Public Shared Sub DumpDataToXML(ByRef dv As DataView,
                                    Optional filename As String = "")

        If IsEmpty(filename) Then filename = "dv" & dv.Table.TableName.ToUpper & ".XML"
        ' ToTable takes a copy of the rows the view shows, so its filter and sort apply; a view of
        ' orders defaults to dvORDERS.XML.
        dv.ToTable.WriteXml(filename)
    End Sub

    Public Shared Function GetDBFormat(ByVal nettype As Type) As String
        Dim dbt As String = ""
        ' Maps a .NET type name to a column type declaration. Any name not listed, BOOLEAN
        ' included, becomes VARCHAR(100).
        Dim netname As String = nettype.Name.ToUpper.Trim
        Select Case netname
            Case "STRING", "CHAR", "BYTE", "CHARACTER"
                dbt = "VARCHAR(100)"
            Case "INT16", "INT32", "INT64", "SHORT", "LONG", "INTEGER"
                ' Every integer width shares DECIMAL(20), so Int16 and Int64 columns get the same
                ' declaration, while Byte goes with the text types.
                dbt = "DECIMAL(20)"
            Case "DOUBLE", "SINGLE", "DECIMAL"
                dbt = "DOUBLE"
            Case "DATETIME"
                dbt = "TIMESTAMP"
            Case Else
                dbt = "VARCHAR(100)"
        End Select
        Return (dbt)
    End Function

    '-------------------------------------------------------------------------------
    ' format db value to string, if .NET and DB2 type are not of same class,
    '   use type
    '-------------------------------------------------------------------------------
    Public Shared Function FormatDBValue(ByVal value As Object) As String
        Dim sret As String = ""
        ' Nothing gives an empty string, because no type can be read from it.
        If Not value Is Nothing Then
            Dim nettype As Type = value.GetType
            ' A database type of "-" matches no database case, and the empty delimiters and empty
            ' null text mean the result is plain text, with DBNull giving "".
            sret = FormatDBValue(value, "-", nettype, "", "")
        End If
        Return (sret)	'14245
    End Function

    Public Shared Function FormatDBValue(ByVal value As Object,
                                  ByVal db2type As String,
                                  ByVal nettype As Type,
                                  Optional ByVal nullString As String = "",
                                  Optional ByVal sdelim As String = "'") As String

        ' The "0" start value is replaced on every branch below.
        Dim sret As String = 0
        Dim netname As String
        Dim dbtyp As String = db2type
        Dim dt As Date

        Try
            ' Without a type no case can be chosen, so the result is empty.
            If nettype Is Nothing Then Return ("")  '13759
            netname = nettype.Name.ToUpper.Trim
        Catch ex As Exception
            log4.Error("Error in DBUtil.FormatDBValue: " & ex.Message)
            Return ("")	 '13759
        End Try


        ' A Nothing database type is treated like "-", so the .NET type decides.
        If dbtyp Is Nothing Then dbtyp = "-"

        ' The null text is returned as given, without delimiters.
        If value Is System.DBNull.Value Then   '14245
            sret = nullString   ' (NULL) etc used in case of debug output

        ElseIf netname = "BYTE[]" Then ' fields of these types contain binary - no string possible
            sret = "--bin--"

        Else
            ' The database type is checked first and matches only exact upper-case names; an Int32
            ' 42 with "VARCHAR" becomes "'42'", and with "-" it becomes "42".
            Select Case dbtyp
                Case "SMALLINT", "INTEGER", "DECIMAL", "FLOAT", "DOUBLE", "DEC"
                    ' CStr follows the current culture, so the decimal separator of a Double
                    ' depends on the machine settings.
                    sret = CStr(value)
                Case "STRING", "CHAR", "CHARACTER", "VARCHAR"
                    sret = sdelim & value.ToString.Trim & sdelim
                Case "DATE"
                    dt = CDate(value)
                    sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                Case "TIMESTAMP", "TIMESTMP"
                    dt = CDate(value)
                    ' Date parts are joined with "-" and time parts with ".", followed by six
                    ' fractional digits.
                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim	' 14245
                Case "TIME"
                    dt = CDate(value)
                    sret = sdelim & dt.ToString("HH:mm:ss") & sdelim
                Case Else
                    ' .NET type names not listed here, such as BOOLEAN, reach Case Else and are
                    ' quoted like text.
                    Select Case netname
                        Case "STRING", "CHAR", "BYTE", "CHARACTER"
                            sret = sdelim & value.ToString.Trim & sdelim
                        Case "INT16", "INT32", "INT64", "SHORT", "LONG", "INTEGER"
                            sret = CStr(value)
                        Case "DOUBLE", "SINGLE", "DECIMAL"
                            sret = CStr(value)
                        Case "DATETIME"
                            dt = CDate(value)
                            Select Case dbtyp
                                Case "DATE"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                                Case "TIMESTAMP"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim
                                Case "TIMESTMP"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim
                                Case "TIME"
                                    sret = sdelim & dt.ToString("HH:mm:ss") & sdelim
                                Case Else
                                    ' Milliseconds are ignored in this check, so a value at
                                    ' midnight plus a few milliseconds is still printed as a date
                                    ' only.
                                    If (dt.Hour = 0 And dt.Minute = 0 And dt.Second = 0) Then
                                        sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                                    Else
                                        sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim	' 14245
                                    End If
                            End Select
                        Case Else
                            sret = sdelim & value.ToString.Trim & sdelim
                    End Select
            End Select
        End If
        ' NUL characters are replaced by spaces everywhere, inside the delimiters too.
        sret = sret.Replace(Chr(0), Space(1))
        Return (sret)
    End Function
    '-------------------------------------------------------------------------------
    ' format db value to string
    '-------------------------------------------------------------------------------
    Public Shared Function FormatExcelValue(ByVal value As Object,
                                            ByVal db2type As String,
                                            ByVal nettype As Type,
                                            Optional ByVal nullString As String = "",
                                            Optional ByVal sdelim As String = "'") As String

        ' Works like FormatDBValue, except that text is returned trimmed and without delimiters;
        ' dates and unknown types are still wrapped.
        Dim sret As String = 0
        Dim netname As String
        Dim dbtyp As String = db2type
        Dim dt As Date

        Try
            If nettype Is Nothing Then Return ("")  '13759
            netname = nettype.Name.ToUpper.Trim
        Catch ex As Exception
            log4.Error("Error in DBUtil.FormatExcelValue: " & ex.Message)
            Return ("")	 '13759
        End Try


        If dbtyp Is Nothing Then dbtyp = "-"

        If value Is System.DBNull.Value Then   '14245
            sret = nullString   ' (NULL) etc used in case of debug output

        ElseIf netname = "BYTE[]" Then ' fields of these types contain binary - no string possible
            sret = "--bin--"

        Else
            Select Case dbtyp
                Case "SMALLINT", "INTEGER", "DECIMAL", "FLOAT", "DOUBLE", "DEC"
                    sret = CStr(value)
                Case "STRING", "CHAR", "CHARACTER", "VARCHAR"
                    ' " abc " with "VARCHAR" gives "abc" here, where FormatDBValue gives "'abc'".
                    sret = value.ToString.Trim
                Case "DATE"
                    dt = CDate(value)
                    sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                Case "TIMESTAMP", "TIMESTMP"
                    dt = CDate(value)
                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim	' 14245
                Case "TIME"
                    dt = CDate(value)
                    sret = sdelim & dt.ToString("HH:mm:ss") & sdelim
                Case Else
                    Select Case netname
                        Case "STRING", "CHAR", "BYTE", "CHARACTER"
                            sret = value.ToString.Trim
                        Case "INT16", "INT32", "INT64", "SHORT", "LONG", "INTEGER"
                            sret = CStr(value)
                        Case "DOUBLE", "SINGLE", "DECIMAL"
                            sret = CStr(value)
                        Case "DATETIME"
                            dt = CDate(value)
                            Select Case dbtyp
                                Case "DATE"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                                Case "TIMESTAMP"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim
                                Case "TIMESTMP"
                                    sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim
                                Case "TIME"
                                    sret = sdelim & dt.ToString("HH:mm:ss") & sdelim
                                Case Else
                                    If (dt.Hour = 0 And dt.Minute = 0 And dt.Second = 0) Then
                                        sret = sdelim & dt.ToString("yyyy-MM-dd") & sdelim
                                    Else
                                        sret = sdelim & dt.ToString("yyyy-MM-dd-HH.mm.ss.ffffff") & sdelim	' 14245
                                    End If
                            End Select
                        Case Else
                            ' Unknown .NET types, Boolean among them, are still wrapped in the
                            ' delimiter.
                            sret = sdelim & value.ToString.Trim & sdelim
                    End Select
            End Select
        End If
        sret = sret.Replace(Chr(0), Space(1))
        Return (sret)
    End Function

    '-------------------------------------------------------------------------------
    ' dispose objects
    '-------------------------------------------------------------------------------
    Protected Overridable Sub Dispose(disposing As Boolean)
        ' After the first call nothing happens, so Dispose can be called more than once.
        If Not disposedValue Then
            If disposing Then
                If dbcmd IsNot Nothing Then dbcmd.Dispose()
                ' The connection is disposed even when the caller supplied it, so it must not be
                ' used afterwards.
                dbcon.Dispose()
            End If
        End If
        disposedValue = True
    End Sub

    '-------------------------------------------------------------------------------
    ' dispose Handler
    '-------------------------------------------------------------------------------
    Public Sub Dispose() _
                  Implements IDisposable.Dispose
        ' Only this method calls the protected overload in the class, always with True.
        Me.Dispose(True)
    End Sub
End Class
