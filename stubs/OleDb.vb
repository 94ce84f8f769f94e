' Stand-in for the Jet OLE DB provider (System.Data.OleDb), which Mono does not implement. The
' file that the connection string's Data Source names is opened as a SQLite database through
' Mono.Data.Sqlite, and the commands run there. Parameters bind by position, as with OLE DB.
Imports System.Data.Common
Imports System.IO
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public Enum OleDbType
        BigInt = 20
        [Char] = 129
    End Enum

    Public Class OleDbConnection
        Inherits DbConnection
        Friend Inner As New SqliteConnection()
        Private connString As String
        Private fileName As String

        Public Sub New(ByVal connectionString As String)
            Me.ConnectionString = connectionString
        End Sub

        Public Overrides Property ConnectionString As String
            Get
                Return connString
            End Get
            Set(value As String)
                ' Only Data Source is read from the connection string and Provider is never
                ' checked, whereas the real OleDbConnection throws when the connection string
                ' names no provider.
                connString = value
                Dim b As New DbConnectionStringBuilder() With {.ConnectionString = value}
                fileName = CStr(b("Data Source"))
            End Set
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return ""
            End Get
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Return fileName
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                Return Inner.ServerVersion
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return Inner.State
            End Get
        End Property

        ''' <summary>
        ''' Like Jet, a missing database file throws.
        ''' </summary>
        Public Overrides Sub Open()
            ' A missing file throws FileNotFoundException in this stub, while the Jet provider
            ' reports a missing database file as an OleDbException.
            If Not File.Exists(fileName) Then Throw New FileNotFoundException("Could not find file '" & fileName & "'.", fileName)
            Inner.ConnectionString = "Data Source=" & fileName & ";Version=3"
            Inner.Open()
        End Sub

        Public Overrides Sub Close()
            Inner.Close()
        End Sub

        Public Overrides Sub ChangeDatabase(databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(isolationLevel As IsolationLevel) As DbTransaction
            Return Inner.BeginTransaction(isolationLevel)
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        Protected Overrides Sub Dispose(disposing As Boolean)
            If disposing Then Inner.Close()
            MyBase.Dispose(disposing)
        End Sub
    End Class

    Public Class OleDbCommand
        Inherits DbCommand
        Private con As OleDbConnection
        Private pars As New OleDbParameterCollection()

        Public Sub New(ByVal sql As String, ByVal connection As OleDbConnection)
            CommandText = sql
            con = connection
        End Sub

        Public Overrides Property CommandText As String
        ''' <summary>
        ''' CommandTimeout starts at 0 in this stub, unlike OleDbCommand, whose default is 30
        ''' seconds.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource
        Protected Overrides Property DbTransaction As DbTransaction

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return con
            End Get
            Set(value As DbConnection)
                con = CType(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return pars
            End Get
        End Property

        ''' <summary>
        ''' The SQLite command, with the parameters unnamed in their order, so that they bind to
        ''' the placeholders by position.
        ''' </summary>
        Private Function toSqlite() As SqliteCommand
            Dim cmd As New SqliteCommand(CommandText, con.Inner)
            cmd.CommandTimeout = CommandTimeout
            For Each p As DbParameter In pars
                cmd.Parameters.Add(New SqliteParameter() With {.Value = If(p.Value, DBNull.Value)})
            Next
            Return cmd
        End Function

        Protected Overrides Function ExecuteDbDataReader(behavior As CommandBehavior) As DbDataReader
            Return toSqlite().ExecuteReader(behavior)
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return toSqlite().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return toSqlite().ExecuteScalar()
        End Function

        ''' <summary>
        ''' Cancel does nothing in this stub, while OleDbCommand.Cancel tries to cancel the running
        ''' command.
        ''' </summary>
        Public Overrides Sub Cancel()
        End Sub

        ''' <summary>
        ''' Prepare does nothing here, whereas OleDbCommand.Prepare prepares the command on the data
        ''' source and throws when the connection is not open.
        ''' </summary>
        Public Overrides Sub Prepare()
        End Sub

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return New OleDbParameter("", Nothing)
        End Function
    End Class

    Public Class OleDbParameter
        Inherits DbParameter

        Public Sub New(ByVal name As String, ByVal value As Object)
            ParameterName = name
            Me.Value = value
        End Sub

        ''' <summary>
        ''' The dataType argument is dropped and DbType keeps its default, whereas OleDbParameter
        ''' records the given type as its OleDbType.
        ''' </summary>
        Public Sub New(ByVal name As String, ByVal dataType As OleDbType, ByVal size As Integer)
            ParameterName = name
            Me.Size = size
        End Sub

        Public Overrides Property DbType As DbType
        Public Overrides Property Direction As ParameterDirection = ParameterDirection.Input
        Public Overrides Property IsNullable As Boolean
        Public Overrides Property ParameterName As String
        Public Overrides Property Size As Integer
        Public Overrides Property SourceColumn As String
        Public Overrides Property SourceColumnNullMapping As Boolean
        Public Overrides Property SourceVersion As DataRowVersion
        Public Overrides Property Value As Object

        Public Overrides Sub ResetDbType()
        End Sub
    End Class

    Public Class OleDbParameterCollection
        Inherits DbParameterCollection
        Private items As New List(Of DbParameter)

        Public Overrides ReadOnly Property Count As Integer
            Get
                Return items.Count
            End Get
        End Property
        Public Overrides ReadOnly Property IsFixedSize As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property IsReadOnly As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property IsSynchronized As Boolean
            Get
                Return False
            End Get
        End Property
        Public Overrides ReadOnly Property SyncRoot As Object
            Get
                Return items
            End Get
        End Property

        Public Overrides Function Add(value As Object) As Integer
            items.Add(CType(value, DbParameter))
            Return items.Count - 1
        End Function
        Public Overrides Sub AddRange(values As Array)
            For Each v As Object In values
                Add(v)
            Next
        End Sub
        Public Overrides Sub Clear()
            items.Clear()
        End Sub
        Public Overrides Function Contains(value As Object) As Boolean
            Return items.Contains(TryCast(value, DbParameter))
        End Function
        Public Overrides Function Contains(value As String) As Boolean
            Return IndexOf(value) >= 0
        End Function
        Public Overrides Sub CopyTo(array As Array, index As Integer)
            CType(items, ICollection).CopyTo(array, index)
        End Sub
        Public Overrides Function GetEnumerator() As IEnumerator
            Return items.GetEnumerator()
        End Function
        Public Overrides Function IndexOf(value As Object) As Integer
            Return items.IndexOf(TryCast(value, DbParameter))
        End Function
        Public Overrides Function IndexOf(parameterName As String) As Integer
            Return items.FindIndex(Function(p) p.ParameterName = parameterName)
        End Function
        Public Overrides Sub Insert(index As Integer, value As Object)
            items.Insert(index, CType(value, DbParameter))
        End Sub
        Public Overrides Sub Remove(value As Object)
            items.Remove(TryCast(value, DbParameter))
        End Sub
        Public Overrides Sub RemoveAt(index As Integer)
            items.RemoveAt(index)
        End Sub
        Public Overrides Sub RemoveAt(parameterName As String)
            items.RemoveAt(IndexOf(parameterName))
        End Sub
        Protected Overrides Function GetParameter(index As Integer) As DbParameter
            Return items(index)
        End Function
        Protected Overrides Function GetParameter(parameterName As String) As DbParameter
            Return items(IndexOf(parameterName))
        End Function
        Protected Overrides Sub SetParameter(index As Integer, value As DbParameter)
            items(index) = value
        End Sub
        Protected Overrides Sub SetParameter(parameterName As String, value As DbParameter)
            items(IndexOf(parameterName)) = value
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Sub New(ByVal command As DbCommand)
            SelectCommand = command
        End Sub
    End Class

End Namespace
