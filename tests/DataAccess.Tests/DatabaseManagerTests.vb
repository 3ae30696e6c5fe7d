Imports System.IO
Imports System.Data.Common
Imports BraraNex.Obretor.DataAccess
Imports Xunit

' DatabaseManager through a provider that runs under Mono: Mono.Data.Sqlite, by its invariant name.
Public Class DatabaseManagerTests

    ''' <summary>
    ''' Each call creates a new database file, named by a fresh GUID in the temp folder, so no two
    ''' tests share rows. Default Timeout=1 goes to the provider in the connection string, so a wait
    ''' on a locked file stays short.
    ''' </summary>
    Private Function Apri() As DatabaseManager
        Dim file As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".db")
        Dim db As New DatabaseManager("Data Source=" & file & ";Default Timeout=1", "Mono.Data.Sqlite")
        db.Open()
        ' Every test starts from this empty two-column table T, created right after Open.
        db.ExecNonQuery("CREATE TABLE T (ID INTEGER, NOME TEXT)")
        Return db
    End Function

    <Fact>
    Public Sub ComandiConParametriTabelleEValori()
        Dim db As DatabaseManager = Apri()
        Assert.Equal(1, db.ExecNonQuery("INSERT INTO T VALUES (1, 'uno')"))
        ' The value reaches SQL only through the @nome parameter made by CreateParameter. The call
        ' returns the affected row count, here 1.
        Assert.Equal(1, db.ExecNonQuery("INSERT INTO T VALUES (2, @nome)", New DbParameter() {db.CreateParameter("@nome", "due")}))
        Dim tabella As DataTable = Nothing
        ' ExecQueryTable fills tabella ByRef and returns the row count. ORDER BY ID puts the ID 2
        ' row at Rows(1).
        Assert.Equal(2, db.ExecQueryTable("SELECT * FROM T ORDER BY ID", tabella))
        Assert.Equal("due", tabella.Rows(1)("NOME"))
        Dim valore As Object = Nothing
        ' ExecQueryValue returns 1 and sets valore to the first column when a row comes back.
        Assert.Equal(1, db.ExecQueryValue("SELECT NOME FROM T WHERE ID = 1", valore))
        Assert.Equal("uno", valore)
        ' valore still holds "uno" from the previous call, so the Null check below shows that a
        ' query with no row returns 0 and also clears the ByRef value.
        Assert.Equal(0, db.ExecQueryValue("SELECT NOME FROM T WHERE ID = 9", valore))
        Assert.Null(valore)
        db.Close()
        ' After Close the manager no longer exposes a connection.
        Assert.Null(db.GetDBConnection)
    End Sub

    <Fact>
    Public Sub TransazioniConfermateOAnnullate()
        Dim db As DatabaseManager = Apri()
        ' Row 1 is written inside this transaction and rolled back, so it never counts in the
        ' totals below.
        Dim trans As DbTransaction = db.CreateTransaction()
        db.ExecNonQuery("INSERT INTO T VALUES (1, 'a')", trans)
        trans.Rollback()
        ' The blank statement between the two inserts does not stop the batch. The call returns 1
        ' for the whole batch, not the number of inserted rows.
        Assert.Equal(1, db.ExecNonQueries(New String() {"INSERT INTO T VALUES (2, 'b')", " ", "INSERT INTO T VALUES (3, 'c')"}))
        ' The second statement fails, and the row 4 insert is undone with it. Only rows 2 and 3
        ' stay, so COUNT is 2 and SUM(ID) is 2+3=5, which gives "2-5".
        Assert.Throws(Of DatabaseExecQueryException)(Function() db.ExecNonQueries(New String() {"INSERT INTO T VALUES (4, 'd')", "INSERT INTO NESSUNA VALUES (1)"}))
        Dim valore As Object = Nothing
        db.ExecQueryValue("SELECT COUNT(*) || '-' || SUM(ID) FROM T", valore)
        Assert.Equal("2-5", valore)
        ' a batch that cannot begin, the file being held by another connection, reports that error
        Dim altra As New DatabaseManager(db.GetDBConnection.ConnectionString, "Mono.Data.Sqlite")
        ' A second manager on the same file opens its own transaction and holds the file while db
        ' tries to start its batch.
        altra.Open()
        Dim blocco As DbTransaction = altra.CreateTransaction()
        Dim errore = Assert.Throws(Of DatabaseExecQueryException)(Function() db.ExecNonQueries(New String() {"INSERT INTO T VALUES (5, 'e')"}))
        Assert.Contains("locked", errore.Message)
        ' Rolling back releases the other connection's hold on the file.
        blocco.Rollback()
    End Sub

    <Fact>
    Public Sub InsertDinamicaRaddoppiaGliApici()
        Dim db As DatabaseManager = Apri()
        ' A numeric field goes into the statement as written, and a string field is quoted with
        ' each apostrophe doubled: O'Neil becomes 'O''Neil'.
        db.AddDynamicQueryField("ID", "5", DatabaseManager.FieldType.Numerico)
        db.AddDynamicQueryField("NOME", "O'Neil", DatabaseManager.FieldType.Stringa)
        Dim query As String = db.CreaDynamicInsertQuery("T")
        Assert.Equal("INSERT INTO T (ID,NOME) VALUES (5,'O''Neil')", query)
        db.ExecNonQuery(query)
        Dim valore As Object = Nothing
        db.ExecQueryValue("SELECT NOME FROM T WHERE ID = 5", valore)
        Assert.Equal("O'Neil", valore)
        ' a numeric field takes only a number, never other SQL text
        Assert.Throws(Of FormatException)(Sub() db.AddDynamicQueryField("ID", "ID + 1", DatabaseManager.FieldType.Numerico))
    End Sub

    <Fact>
    Public Sub ConnessioneOProviderVuotiSonoErrori()
        ' An empty connection string fails only at Open, with DatabaseOpenException. An empty or
        ' unknown provider name fails already in the constructor, with FactoryNotCreatedException.
        Dim e1 = Assert.Throws(Of DatabaseOpenException)(Sub() Call New DatabaseManager("", "Mono.Data.Sqlite").Open())
        Assert.Contains("connection string empty", e1.Message)
        Dim e2 = Assert.Throws(Of FactoryNotCreatedException)(Function() New DatabaseManager("Data Source=x", ""))
        Assert.Contains("il provider non può essere vuoto", e2.Message)
        Assert.Throws(Of FactoryNotCreatedException)(Function() New DatabaseManager("Data Source=x", "Nessun.Provider"))
    End Sub

End Class
