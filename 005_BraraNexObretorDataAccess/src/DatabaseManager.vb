Imports System.Data.Common
Imports System.Data.SqlClient
Imports System.Data.OleDb
Imports System.Resources
Imports BraraNex.Obretor.DataAccess.My.Resources

Public Enum DBProviderEnum
    Oledb = 1
    Odbc = 2
    Oracle = 3
    SqlServer = 4
    MySql = 5
End Enum

''' <summary>
''' Wraps one provider factory and at most one connection. Every Exec method runs on that
''' connection, so Open must have succeeded before any of them is called.
''' </summary>
Public Class DatabaseManager
    Implements IDisposable
    Private _connectionString As String
    Private _providerName As String
    Private dbFactory As DbProviderFactory
    Private _conn As DbConnection
    Private disposedValue As Boolean = False        ' Per rilevare chiamate ridondanti

    Public Property ConnectionString() As String
        Get
            Return _connectionString
        End Get
        Set(ByVal Value As String)
            ' Nothing is not accepted here: Trim on it throws NullReferenceException.
            _connectionString = Value.Trim()
        End Set
    End Property

    Public Property ProviderName() As String
        Get
            Return _providerName
        End Get
        Set(ByVal Value As String)
            ' Nothing throws here as well. A blank name skips createFactory and leaves any
            ' earlier factory in place.
            _providerName = Value.Trim()
            If (_providerName <> "") Then
                createFactory()
            End If
        End Set
    End Property

    ''' <summary>
    ''' Nothing until Open, and Nothing again after Close.
    ''' </summary>
    Public ReadOnly Property GetDBConnection() As DbConnection
        Get
            Return _conn
        End Get
    End Property

    Public Sub New()
        MyBase.New()
    End Sub

    Public Sub New(ByVal connStr As String)
        ConnectionString = connStr
    End Sub

    Public Sub New(ByVal connStr As String, ByVal provider As String)
        ConnectionString = connStr
        ProviderName = provider

        ' For a blank provider the setter skips the factory; this call then throws
        ' FactoryNotCreatedException, so a blank provider fails construction.
        createFactory()
    End Sub

    Public Sub New(ByVal connStr As String, ByVal provider As DBProviderEnum)
        ConnectionString = connStr
        ' An enum value outside the list maps to "", which makes the createFactory call below
        ' throw.
        ProviderName = getProviderNameFromEnum(provider)

        createFactory()
    End Sub

    ' IDisposable
    Protected Overridable Sub Dispose(ByVal disposing As Boolean)
        ' Later calls do nothing. The connection is closed before it is disposed.
        If Not Me.disposedValue Then
            If disposing Then
                dbFactory = Nothing
                If Not _conn Is Nothing Then
                    If _conn.State = ConnectionState.Open Then
                        _conn.Close()
                    End If
                    _conn.Dispose()
                End If
            End If
        End If
        ' Set whatever the value of disposing, so any later call finds it True and returns at
        ' once.
        Me.disposedValue = True
    End Sub

#Region " IDisposable Support "
    ' Questo Codice è aggiunto da Visual Basic per implementare in modo corretto il modello Disposable.
    Public Sub Dispose() Implements IDisposable.Dispose
        ' Non modificare questo codice. Inserire il codice di pulitura in Dispose(ByVal disposing As Boolean).
        Dispose(True)
        GC.SuppressFinalize(Me)
    End Sub
#End Region

    ''' <summary>
    ''' Returns 1 when a factory was obtained and -1 when GetFactory gave Nothing.
    ''' </summary>
    Private Function createFactory() As Integer
        Try
            ' Thrown inside the Try, so it is caught below and rewrapped; the blank-provider
            ' message ends up inside the outer message text.
            If ProviderName = "" Then Throw New FactoryNotCreatedException(msgProviderNameEmpty)

            dbFactory = DbProviderFactories.GetFactory(ProviderName)

            If (dbFactory Is Nothing) Then
                Return -1
            Else
                Return 1
            End If

        Catch ex As Exception
            ' Any failure, including an unregistered invariant name, becomes
            ' FactoryNotCreatedException with the full ex.ToString() as its message.
            Throw New FactoryNotCreatedException(ex.ToString())
        End Try
    End Function

    ''' <summary>
    ''' Maps to DbProviderFactories invariant names. A name only resolves if that provider is
    ''' registered on the machine.
    ''' </summary>
    Private Function getProviderNameFromEnum(ByVal type As DBProviderEnum) As String
        Select Case type
            Case DBProviderEnum.MySql
                Return "MySql.Data.MySqlClient"
            Case DBProviderEnum.SqlServer
                Return "System.Data.SqlClient"
            Case DBProviderEnum.Oracle
                Return "System.Data.OracleClient"
            Case DBProviderEnum.Odbc
                Return "System.Data.Odbc"
            Case DBProviderEnum.Oledb
                Return "System.Data.OleDb"
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Lists the registered providers; the InvariantName column holds names that ProviderName
    ''' accepts.
    ''' </summary>
    Public Shared Function GetProviders() As DataTable
        Return DbProviderFactories.GetFactoryClasses()
    End Function

    ''' <summary>
    ''' Apre la connessione in base alla connection string impostata.
    ''' </summary>
    ''' <remarks>Se non esiste una connection string lancia eccezione.</remarks>
    Public Sub Open()
        Try
            ' The connection is built once. A ConnectionString changed later is only used
            ' after Close discards this connection.
            If _conn Is Nothing Then
                If (ConnectionString = "") Then Throw (New DatabaseOpenException(msgConnectionStringEmpty))

                ' With no provider set, dbFactory is Nothing, and the resulting error also
                ' comes out as DatabaseOpenException.
                _conn = dbFactory.CreateConnection()
                _conn.ConnectionString = ConnectionString
            End If

            ' Calling Open on a connection that is already open does nothing here.
            If Not _conn.State = ConnectionState.Open Then _conn.Open()

        Catch ex As Exception
            ' Wraps everything, including the empty connection string case, so callers see
            ' that message only inside the text.
            Throw (New DatabaseOpenException(ex.ToString()))
        End Try
    End Sub

    ''' <summary>
    ''' Chiude la connessione aperta e corrente
    ''' </summary>
    Public Sub Close()
        Try
            If (Not _conn Is Nothing) Then
                ' Closes, disposes and clears the connection, so the next Open creates a fresh
                ' one from the current ConnectionString.
                _conn.Close()
                _conn.Dispose()
                _conn = Nothing
            End If

        Catch ex As Exception
            Throw (New DatabaseCloseException(ex.ToString()))
        End Try
    End Sub

    ''' <summary>
    ''' Crea un oggetto parametro vuoto e non inizializzato
    ''' </summary>
    ''' <returns>oggetto DbParameter </returns>
    Public Function CreateParameter() As DbParameter
        ' Parameters come from the same factory as the commands, so their provider type
        ' matches.
        If (dbFactory Is Nothing) Then Throw New FactoryNotCreatedException()

        Return dbFactory.CreateParameter()
    End Function

    ''' <summary>
    ''' Crea un oggetto parametro inizializzato sulla base dei parametri forniti
    ''' </summary>
    ''' <param name="nome">Nome del parametro</param>
    ''' <param name="valore">Valore del parametro</param>
    ''' <returns>oggetto DbParameter </returns>
    ''' <remarks>Solo parametri di tipo stringa!!!</remarks>
    Public Function CreateParameter(ByVal nome As String, ByVal valore As String) As DbParameter
        Dim param As DbParameter = Nothing

        If (dbFactory Is Nothing) Then Throw New FactoryNotCreatedException()

        param = dbFactory.CreateParameter()
        ' Value is always a String; every other property keeps the factory default.
        param.ParameterName = nome
        param.Value = valore
        Return param
    End Function

    ''' <summary>
    ''' Crea un oggetto trasazione per gestire le transazioni a database
    ''' </summary>
    ''' <returns>oggetto DbTransaction</returns>
    ''' <remarks>Se non è già stato creato e aperto un oggetto connessione, lancia un'eccezione</remarks>
    Public Function CreateTransaction() As DbTransaction
        If (dbFactory Is Nothing) Then Throw New FactoryNotCreatedException()

        ' A transaction needs an open connection. It is begun on the shared connection and
        ' must be passed to the overloads that take trans.
        If (_conn Is Nothing OrElse _conn.State <> ConnectionState.Open) Then Throw New DatabaseAccessException()

        Return _conn.BeginTransaction()
    End Function

    ''' <summary>
    ''' Esegue una query di SELECT con lettura dei risultati tramite oggetto
    ''' DataReader
    ''' </summary>
    ''' <param name="query">Query di SELECT da eseguire</param>
    ''' <returns>DataReader</returns>
    Public Function ExecQueryReader(ByVal query As String) As DbDataReader
        Dim command As DbCommand = Nothing

        ' Precondition for every Exec method: Open must have run. The check sits outside the
        ' Try, so a missing connection raises NullReferenceException unwrapped, and a closed
        ' one raises DatabaseAccessException.
        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn

            ' The caller owns the returned reader and must close it. While it is open, the
            ' shared connection cannot run another command on providers without multiple
            ' active result sets.
            Return command.ExecuteReader()

        Catch ex As Exception
            Throw (New DatabaseExecQueryException(query, ex.ToString()))
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try

    End Function

    ' esegue una query di UPDATE/DELETE/INSERT eccetto SELECT
    Public Function ExecNonQuery(ByVal query As String) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn

            ' Returns the affected-row count reported by the provider.
            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try

    End Function

    ' esegue una query di UPDATE/DELETE/INSERT eccetto SELECT
    ' accettando un elenco di parametri
    Public Function ExecNonQuery(ByVal query As String, ByVal paramList As DbParameter()) As Integer
        Dim command As DbCommand = Nothing
        Dim param As DbParameter
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn

            ' With SqlClient, a parameter added here cannot be added to another command, so
            ' build fresh parameters for each call. A paramList of Nothing fails and is
            ' wrapped as DatabaseExecQueryException.
            For Each param In paramList
                command.Parameters.Add(param)
            Next

            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try
    End Function

    ' esegue una query di UPDATE/DELETE/INSERT eccetto SELECT
    ' utilizzando una transazione. 
    ' In questo caso NON esegue automaticamente la commit della transazione
    Public Function ExecNonQuery(ByVal query As String, ByVal trans As DbTransaction) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn
            ' Commit and rollback stay with the caller. trans must belong to this same
            ' connection.
            command.Transaction = trans

            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try
    End Function

    ' esegue una query di UPDATE/DELETE/INSERT eccetto SELECT
    ' utilizzando una transazione.
    ' Accetta parametri
    ' In questo caso NON esegue automaticamente la commit della transazione
    Public Function ExecNonQuery(ByVal query As String, ByVal paramList As DbParameter(), ByVal trans As DbTransaction) As Integer
        Dim command As DbCommand = Nothing
        Dim param As DbParameter
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn
            command.Transaction = trans

            For Each param In paramList
                command.Parameters.Add(param)
            Next

            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try
    End Function

    ' esegue una serie di query di UPDATE/DELETE/INSERT eccetto SELECT
    ' Utilizza sempre le transazioni. In caso di rollback riporta lo stato
    ' precedente l'esecuzione. Una query vuota nell'array NON determina un 
    ' rollback
    Public Function ExecNonQueries(ByVal query As String()) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer
        Dim trans As DbTransaction = Nothing

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            ' Begun and ended here: committed after the last query and rolled back on the
            ' first failure, so either all non-blank queries apply or none do.
            trans = _conn.BeginTransaction()

            For Each q As String In query
                ' Blank or whitespace-only entries are skipped. A Nothing entry throws on Trim
                ' and rolls back the whole batch.
                If Not q.Trim() = "" Then
                    command = dbFactory.CreateCommand()
                    command.CommandText = q
                    command.Connection = _conn
                    command.Transaction = trans

                    cnt = command.ExecuteNonQuery()
                    command.Dispose()
                End If
            Next

            trans.Commit()
            ' Returns 1 on commit, not a row count; three updates touching 10 rows each still
            ' return 1.
            Return 1

        Catch ex As Exception
            ' trans is Nothing when BeginTransaction itself failed; that error is the one thrown.
            If Not trans Is Nothing Then trans.Rollback()
            ' The message holds only ex.ToString(); the failing query text is not included.
            Throw New DatabaseExecQueryException(ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not trans Is Nothing Then trans.Dispose()
        End Try

    End Function

    ' esegue una serie di query di UPDATE/DELETE/INSERT eccetto SELECT
    ' utilizzando una transazione.
    ' In questo caso NON esegue automaticamente la commit della transazione
    Public Function ExecNonQueries(ByVal query As String(), ByVal trans As DbTransaction) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            ' Runs until the first failure. Earlier queries stay in trans uncommitted, and the
            ' caller decides whether to roll back.
            For Each q As String In query
                If Not q.Trim() = "" Then
                    command = dbFactory.CreateCommand()
                    command.CommandText = q
                    command.Connection = _conn
                    command.Transaction = trans

                    cnt = command.ExecuteNonQuery()
                    command.Dispose()
                End If
            Next

            ' 1 means every non-blank query ran; it is not a row count.
            Return 1

        Catch ex As Exception
            Throw New DatabaseExecQueryException(ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try

    End Function

    ' esegue una query di SELECT caricando i risultati in un apposito DataTable
    Public Function ExecQueryTable(ByVal query As String, ByRef dbTable As DataTable) As Integer
        Dim command As DbCommand = Nothing
        Dim adapter As DbDataAdapter = Nothing
        Dim cnt As Integer


        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn

            adapter = dbFactory.CreateDataAdapter()
            ' dbTable is replaced by a new table before Fill, so any columns or rows the
            ' caller passed in are discarded.
            dbTable = New DataTable()
            adapter.SelectCommand = command

            ' Fill uses the already open connection and leaves it open. The return is the
            ' number of rows loaded.
            cnt = adapter.Fill(dbTable)
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not adapter Is Nothing Then adapter.Dispose()
        End Try

    End Function

    ' esegue una query di SELECT caricando il risultato in una variabile di tipo semplice
    ' queste query DEVONO restituire un solo campo di una sola riga; se la query dovesse 
    ' restituire più righe o più campi verrà considerato solo il primo campo della prima riga
    ' ATTENZIONE: array non gestiti da questo metodo e riservati a ExecQueryTable(...)
    Public Function ExecQueryValue(ByVal query As String, ByRef dbValue As Object) As Integer
        Dim command As DbCommand = Nothing
        Dim reader As DbDataReader = Nothing
        Dim ris As Integer


        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn

            reader = command.ExecuteReader()
            ' The Read result is not used; HasRows decides between no row and a value.
            reader.Read()

            If Not reader.HasRows Then
                ' la select NON ha restituito NESSUNA riga
                dbValue = Nothing
                ris = 0
            Else
                ' A NULL first field still returns 1, with dbValue set to DBNull.Value rather
                ' than Nothing. Extra rows and columns are ignored.
                dbValue = reader.GetValue(0)
                ris = 1
            End If

            reader.Close()
            Return ris

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not reader Is Nothing Then reader.Dispose()
        End Try

    End Function

    ' esegue una query di SELECT caricando il risultato in una variabile di tipo semplice
    ' queste query DEVONO restituire un solo campo di una sola riga; se la query dovesse 
    ' restituire più righe o più campi verrà considerato solo il primo campo della prima riga
    ' ATTENZIONE: array non gestiti da questo metodo e riservati a ExecQueryTable(...)
    Public Function ExecQueryValue(ByVal query As String, ByRef dbValue As Object, ByVal trans As DbTransaction) As Integer
        Dim command As DbCommand = Nothing
        Dim reader As DbDataReader = Nothing
        Dim ris As Integer


        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandText = query
            command.Connection = _conn
            ' Runs inside trans, so the read sees that transaction's uncommitted changes.
            command.Transaction = trans

            reader = command.ExecuteReader()
            reader.Read()

            If Not reader.HasRows Then
                ' la select NON ha restituito NESSUNA riga
                dbValue = Nothing
                ris = 0
            Else
                dbValue = reader.GetValue(0)
                ris = 1
            End If

            reader.Close()
            Return ris

        Catch ex As Exception
            Throw New DatabaseExecQueryException(query, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not reader Is Nothing Then reader.Dispose()
        End Try

    End Function

    ' esegue la SP indicata dalla stored procedure senza parametri
    Public Function ExecStored(ByVal storedName As String) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            ' storedName is the bare procedure name. Parameters go through paramList, not
            ' through the text.
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try
    End Function

    ' esegue la SP indicata dalla stored procedure con parametri
    Public Function ExecStored(ByVal storedName As String, ByVal paramList As DbParameter()) As Integer
        Dim command As DbCommand = Nothing
        Dim cnt As Integer
        Dim param As DbParameter

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            ' The same rule as ExecNonQuery applies: each parameter object belongs to one
            ' command.
            For Each param In paramList
                command.Parameters.Add(param)
            Next

            cnt = command.ExecuteNonQuery()
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
        End Try
    End Function

    ' esegue la SP indicata dalla stored procedure senza parametri
    ' restituendo un DataTable con i risultati
    Public Function ExecStoredTable(ByVal storedName As String, ByRef dbTable As DataTable) As Integer
        Dim command As DbCommand = Nothing
        Dim adapter As DbDataAdapter = Nothing
        Dim cnt As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            adapter = dbFactory.CreateDataAdapter()
            dbTable = New DataTable()
            adapter.SelectCommand = command

            cnt = adapter.Fill(dbTable)
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not adapter Is Nothing Then adapter.Dispose()
        End Try
    End Function

    ' esegue la SP indicata dalla stored procedure con parametri
    ' restituendo un DataTable con i risultati
    Public Function ExecStoredTable(ByVal storedName As String, _
            ByVal paramList As DbParameter(), ByRef dbTable As DataTable) As Integer
        Dim command As DbCommand = Nothing
        Dim adapter As DbDataAdapter = Nothing
        Dim cnt As Integer
        Dim param As DbParameter

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            For Each param In paramList
                command.Parameters.Add(param)
            Next

            adapter = dbFactory.CreateDataAdapter()
            dbTable = New DataTable()
            adapter.SelectCommand = command

            cnt = adapter.Fill(dbTable)
            Return cnt

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not adapter Is Nothing Then adapter.Dispose()
        End Try
    End Function

    ' esegue la SP indicata dalla stored procedure senza parametri
    ' restituendo un valore 
    Public Function ExecStoredValue(ByVal storedName As String, ByRef dbValue As Object) As Integer
        Dim command As DbCommand = Nothing
        Dim reader As DbDataReader = Nothing
        Dim ris As Integer


        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            reader = command.ExecuteReader()
            reader.Read()

            If Not reader.HasRows Then
                ' la select NON ha restituito NESSUNA riga
                dbValue = Nothing
                ris = 0
            Else
                ' Same no-row and NULL rules as ExecQueryValue: 0 with Nothing, otherwise 1
                ' with the first field.
                dbValue = reader.GetValue(0)
                ris = 1
            End If

            reader.Close()
            Return ris

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not reader Is Nothing Then reader.Dispose()
        End Try

    End Function

    ' esegue la SP indicata dalla stored procedure con parametri
    ' restituendo un valore
    Public Function ExecStoredValue(ByVal storedName As String, ByVal paramList As DbParameter(), ByRef dbValue As Object) As Integer
        Dim command As DbCommand = Nothing
        Dim reader As DbDataReader = Nothing
        Dim param As DbParameter
        Dim ris As Integer

        If _conn.State <> ConnectionState.Open Then Throw New DatabaseAccessException

        Try
            command = dbFactory.CreateCommand()
            command.CommandType = CommandType.StoredProcedure
            command.CommandText = storedName
            command.Connection = _conn

            For Each param In paramList
                command.Parameters.Add(param)
            Next

            reader = command.ExecuteReader()
            reader.Read()

            If Not reader.HasRows Then
                ' la select NON ha restituito NESSUNA riga
                dbValue = Nothing
                ris = 0
            Else
                dbValue = reader.GetValue(0)
                ris = 1
            End If

            reader.Close()
            Return ris

        Catch ex As Exception
            Throw New DatabaseExecStoredException(storedName, ex.ToString)
        Finally
            If Not command Is Nothing Then command.Dispose()
            If Not reader Is Nothing Then reader.Dispose()
        End Try

    End Function

    ' Funzioni per la gestione di query dinamiche
#Region "Query Dinamiche"

    ' classe interna per memorizzare i dati sulla query dinamica
    Friend Class DynamicQueryField
        Public Campo As String
        ''' <summary>
        ''' Holds SQL-ready text, already quoted when the field is a string.
        ''' </summary>
        Public Valore As String
        Public Tipo As FieldType
    End Class

    Public Enum FieldType
        Numerico = 1
        Stringa = 2
    End Enum

    ' variabili per la generazione delle query dinamiche
    Private _dynamicQueryFieldsList As List(Of DynamicQueryField)

    ''' <summary>
    ''' Numerico values enter the SQL text as the number they hold, written with a decimal point;
    ''' text that is not a number throws FormatException here. Every other type is quoted with
    ''' single quotes doubled, so O'Neil becomes 'O''Neil'. A Nothing string value throws on
    ''' Replace.
    ''' </summary>
    Public Sub AddDynamicQueryField(ByVal Campo As String, ByVal Valore As String, ByVal Tipo As FieldType)
        Dim field As New DynamicQueryField()

        field.Campo = Campo
        field.Tipo = Tipo
        Select Case Tipo
            Case FieldType.Numerico
                field.Valore = Decimal.Parse(Valore, Globalization.NumberStyles.Float, Globalization.CultureInfo.InvariantCulture).ToString(Globalization.CultureInfo.InvariantCulture)
            Case Else
                field.Valore = "'" + Valore.Replace("'", "''") + "'"
        End Select

        ' Created on first use. The list lives across calls until CreaDynamicInsertQuery
        ' consumes it.
        If _dynamicQueryFieldsList Is Nothing Then _dynamicQueryFieldsList = New List(Of DynamicQueryField)
        _dynamicQueryFieldsList.Add(field)
    End Sub

    ''' <summary>
    ''' Builds the INSERT from the fields in the order they were added. For example,
    ''' ("ID","5",Numerico) and ("NOME","x",Stringa) on table t give INSERT INTO t (ID,NOME)
    ''' VALUES (5,'x').
    ''' </summary>
    Public Function CreaDynamicInsertQuery(ByVal tableName As String) As String
        Dim ris As String = ""
        Dim Fields As String = ""
        Dim Values As String = ""

        For Each field As DynamicQueryField In _dynamicQueryFieldsList
            Fields += field.Campo + ","
            Values += field.Valore + ","
        Next
        ' Drops the trailing comma left by the loop.
        If Fields.EndsWith(",") Then Fields = Fields.Remove(Fields.Length - 1, 1)
        If Values.EndsWith(",") Then Values = Values.Remove(Values.Length - 1, 1)

        ris = "INSERT INTO " + tableName + " " _
            + "(" + Fields + ") VALUES (" + Values + ")"

        ' Fields are consumed, so the next query needs new AddDynamicQueryField calls. Calling
        ' with none added finds the list Nothing and throws.
        _dynamicQueryFieldsList.Clear()
        _dynamicQueryFieldsList = Nothing

        Return ris
    End Function

#End Region
End Class
