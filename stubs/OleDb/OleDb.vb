' Stand-in for System.Data.OleDb with the Jet OLE DB provider, which Mono does not implement.
' Compiled into 002 as source, so that its Imports System.Data.OleDb reach it. The members 002
' uses, over the Jet stand-in's storage (stubs/Jet): the Data Source of the connection string is
' the .mdb file, a SQLite database, and the Jet SQL is turned into SQLite's there.
' OleDbFactory.Registra points the invariant name System.Data.OleDb at this factory.
Imports System.Data.Common
Imports System.Reflection
Imports Mono.Data.Sqlite

Namespace Global.System.Data.OleDb

    Public NotInheritable Class OleDbSchemaGuid
        Public Shared ReadOnly Columns As Guid = New Guid("c8b52214-5cf3-11ce-ade5-00aa0044773d")
    End Class

    Public NotInheritable Class OleDbFactory
        Inherits DbProviderFactory

        Public Shared ReadOnly Instance As New OleDbFactory()

        ''' <summary>Registers this factory for the invariant name System.Data.OleDb.</summary>
        Public Shared Sub Registra()
            Dim tabella As DataTable = DbProviderFactories.GetFactoryClasses()
            Dim campo As FieldInfo = GetType(DbProviderFactories).GetField("_providerTable", BindingFlags.NonPublic Or BindingFlags.Static)
            tabella = DirectCast(campo.GetValue(Nothing), DataTable)
            tabella.Columns("AssemblyQualifiedName").ReadOnly = False
            For Each riga As DataRow In tabella.Rows
                If CStr(riga("InvariantName")) = "System.Data.OleDb" Then riga("AssemblyQualifiedName") = GetType(OleDbFactory).AssemblyQualifiedName
            Next
        End Sub

        Public Overrides Function CreateConnection() As DbConnection
            Return New OleDbConnection()
        End Function

        Public Overrides Function CreateCommand() As DbCommand
            Return New OleDbCommand()
        End Function

        Public Overrides Function CreateDataAdapter() As DbDataAdapter
            Return New OleDbDataAdapter()
        End Function

        Public Overrides Function CreateParameter() As DbParameter
            ' Gives a SqliteParameter, where OleDb's factory gives an OleDbParameter.
            Return New SqliteParameter()
        End Function

        Public Overrides Function CreateCommandBuilder() As DbCommandBuilder
            Return New OleDbCommandBuilder()
        End Function
    End Class

    Public Class OleDbConnection
        Inherits DbConnection

        Private _connectionString As String = ""
        Private _inner As SqliteConnection

        Public Sub New()
        End Sub

        Public Sub New(ByVal connectionString As String)
            _connectionString = connectionString
        End Sub

        Friend ReadOnly Property Inner As SqliteConnection
            Get
                Return _inner
            End Get
        End Property

        Public Overrides Property ConnectionString As String
            Get
                Return _connectionString
            End Get
            Set(ByVal value As String)
                _connectionString = value
            End Set
        End Property

        Public Overrides ReadOnly Property DataSource As String
            Get
                Dim builder As New DbConnectionStringBuilder()
                builder.ConnectionString = _connectionString
                Return CStr(builder("Data Source"))
            End Get
        End Property

        Public Overrides ReadOnly Property Database As String
            Get
                Return DataSource
            End Get
        End Property

        Public Overrides ReadOnly Property ServerVersion As String
            Get
                ' A fixed version string, where OleDb's asks the provider of the open connection.
                Return "04.00.0000"
            End Get
        End Property

        Public Overrides ReadOnly Property State As ConnectionState
            Get
                Return If(_inner Is Nothing, ConnectionState.Closed, ConnectionState.Open)
            End Get
        End Property

        Public Overrides Sub Open()
            ' Opening an open connection does nothing here, where OleDb's throws
            ' InvalidOperationException; only Data Source is read from the string, and the
            ' Provider is not read at all.
            If _inner Is Nothing Then _inner = Jet.JetEngine.Open(DataSource)
        End Sub

        Public Overrides Sub Close()
            If _inner IsNot Nothing Then
                _inner.Dispose()
                _inner = Nothing
            End If
        End Sub

        Public Overrides Sub ChangeDatabase(ByVal databaseName As String)
            Throw New NotSupportedException()
        End Sub

        Protected Overrides Function BeginDbTransaction(ByVal isolationLevel As IsolationLevel) As DbTransaction
            ' The isolation level is ignored here, where OleDb's passes it to the provider.
            Return _inner.BeginTransaction()
        End Function

        Protected Overrides Function CreateDbCommand() As DbCommand
            Return New OleDbCommand("", Me)
        End Function

        ''' <summary>Columns schema: one row for each column of the tables the restrictions name.</summary>
        Public Function GetOleDbSchemaTable(ByVal schema As Guid, ByVal restrictions As Object()) As DataTable
            ' The schema Guid is ignored, and only three of the Columns rowset's columns are
            ' filled; restriction 2 is the table name, as in OleDb.
            Dim dt As New DataTable("Columns")
            dt.Columns.Add("TABLE_NAME", GetType(String))
            dt.Columns.Add("COLUMN_NAME", GetType(String))
            dt.Columns.Add("ORDINAL_POSITION", GetType(Long))
            For Each tabella As String In Jet.JetEngine.TableNames(_inner)
                If restrictions IsNot Nothing AndAlso restrictions.Length > 2 AndAlso restrictions(2) IsNot Nothing _
                    AndAlso Not String.Equals(tabella, CStr(restrictions(2)), StringComparison.OrdinalIgnoreCase) Then Continue For
                Dim posizione As Long = 0
                For Each c As KeyValuePair(Of String, String) In Jet.JetEngine.Columns(_inner, tabella)
                    posizione += 1
                    dt.Rows.Add(tabella, c.Key, posizione)
                Next
            Next
            Return dt
        End Function
    End Class

    Public Class OleDbCommand
        Inherits DbCommand

        Private ReadOnly _inner As New SqliteCommand()
        Private _connection As OleDbConnection
        Private _transaction As DbTransaction

        Public Sub New()
        End Sub

        Public Sub New(ByVal commandText As String, ByVal connection As OleDbConnection)
            Me.CommandText = commandText
            _connection = connection
        End Sub

        Public Overrides Property CommandText As String
        ''' <summary>
        ''' Stored and never used here, and it defaults to 0 where OleDbCommand's defaults to 30;
        ''' CommandType is not read either, so every text runs as SQL.
        ''' </summary>
        Public Overrides Property CommandTimeout As Integer
        Public Overrides Property CommandType As CommandType = CommandType.Text
        Public Overrides Property DesignTimeVisible As Boolean
        Public Overrides Property UpdatedRowSource As UpdateRowSource

        Protected Overrides Property DbConnection As DbConnection
            Get
                Return _connection
            End Get
            Set(ByVal value As DbConnection)
                _connection = DirectCast(value, OleDbConnection)
            End Set
        End Property

        Protected Overrides Property DbTransaction As DbTransaction
            Get
                Return _transaction
            End Get
            Set(ByVal value As DbTransaction)
                _transaction = value
            End Set
        End Property

        Protected Overrides ReadOnly Property DbParameterCollection As DbParameterCollection
            Get
                Return _inner.Parameters
            End Get
        End Property

        Protected Overrides Function CreateDbParameter() As DbParameter
            Return _inner.CreateParameter()
        End Function

        Private Function Prepara() As SqliteCommand
            _inner.Connection = _connection.Inner
            _inner.Transaction = DirectCast(_transaction, SqliteTransaction)
            _inner.CommandText = Jet.JetEngine.Translate(CommandText)
            Return _inner
        End Function

        Public Overrides Function ExecuteNonQuery() As Integer
            Return Prepara().ExecuteNonQuery()
        End Function

        Public Overrides Function ExecuteScalar() As Object
            Return Prepara().ExecuteScalar()
        End Function

        Protected Overrides Function ExecuteDbDataReader(ByVal behavior As CommandBehavior) As DbDataReader
            Return Prepara().ExecuteReader(behavior)
        End Function

        Public Overrides Sub Cancel()
        End Sub

        Public Overrides Sub Prepare()
        End Sub
    End Class

    Public Class OleDbDataAdapter
        Inherits DbDataAdapter

        Public Event RowUpdating As EventHandler(Of RowUpdatingEventArgs)

        Protected Overrides Sub OnRowUpdating(ByVal value As RowUpdatingEventArgs)
            RaiseEvent RowUpdating(Me, value)
        End Sub
    End Class

    ''' <summary>Builds the INSERT, UPDATE and DELETE of an adapter from its SELECT; names in brackets.</summary>
    Public Class OleDbCommandBuilder
        Inherits DbCommandBuilder

        Public Sub New()
            QuotePrefix = "["
            QuoteSuffix = "]"
        End Sub

        Public Sub New(ByVal adapter As OleDbDataAdapter)
            Me.New()
            DataAdapter = adapter
        End Sub

        Protected Overrides Sub ApplyParameterInfo(ByVal parameter As DbParameter, ByVal datarow As DataRow, ByVal statementType As StatementType, ByVal whereClause As Boolean)
        End Sub

        Protected Overrides Function GetParameterName(ByVal parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        Protected Overrides Function GetParameterName(ByVal parameterName As String) As String
            Return "@" & parameterName
        End Function

        Protected Overrides Function GetParameterPlaceholder(ByVal parameterOrdinal As Integer) As String
            Return "@p" & parameterOrdinal
        End Function

        Protected Overrides Sub SetRowUpdatingHandler(ByVal adapter As DbDataAdapter)
            Dim oleAdapter As OleDbDataAdapter = DirectCast(adapter, OleDbDataAdapter)
            If adapter Is DataAdapter Then
                RemoveHandler oleAdapter.RowUpdating, AddressOf AlAggiornamento
            Else
                AddHandler oleAdapter.RowUpdating, AddressOf AlAggiornamento
            End If
        End Sub

        Private Sub AlAggiornamento(ByVal sender As Object, ByVal e As RowUpdatingEventArgs)
            RowUpdatingHandler(e)
        End Sub
    End Class

End Namespace
