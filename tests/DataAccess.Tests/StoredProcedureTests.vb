Imports System.Configuration
Imports System.Data.Common
Imports BraraNex.Obretor.DataAccess

' DatabaseManager's stored procedure calls on the local MariaDB server, through DBProviderEnum.MySql
' (its invariant name registered for MySql.Data in App.config).
Public Class StoredProcedureTests

    <Fact>
    Public Sub ProcedureConESenzaParametri()
        ' The connection string comes from the "mariadb" entry of the configuration file.
        Dim db As New DatabaseManager(ConfigurationManager.ConnectionStrings("mariadb").ConnectionString, DBProviderEnum.MySql)
        db.Open()
        ' The setup is repeatable: IF NOT EXISTS, DELETE and DROP IF EXISTS let the test run again
        ' on a database left by an earlier run.
        db.ExecNonQuery("CREATE TABLE IF NOT EXISTS prova_sp (n INT)")
        db.ExecNonQuery("DELETE FROM prova_sp")
        db.ExecNonQuery("DROP PROCEDURE IF EXISTS aggiungi_sp")
        db.ExecNonQuery("CREATE PROCEDURE aggiungi_sp(IN valore VARCHAR(10)) INSERT INTO prova_sp VALUES (valore)")
        db.ExecNonQuery("DROP PROCEDURE IF EXISTS elenco_sp")
        db.ExecNonQuery("CREATE PROCEDURE elenco_sp() SELECT n FROM prova_sp ORDER BY n")
        db.ExecNonQuery("DROP PROCEDURE IF EXISTS conta_sp")
        db.ExecNonQuery("CREATE PROCEDURE conta_sp(IN minimo VARCHAR(10)) SELECT COUNT(*) FROM prova_sp WHERE n >= minimo")

        ' Parameters are named as the procedure declares them, without a prefix. The VARCHAR
        ' values are stored in the INT column n.
        db.ExecStored("aggiungi_sp", New DbParameter() {db.CreateParameter("valore", "3")})
        db.ExecStored("aggiungi_sp", New DbParameter() {db.CreateParameter("valore", "5")})
        Dim tabella As DataTable = Nothing
        ' elenco_sp returns rows 3 and 5 in order, so Rows(1)(0) is the integer 5.
        Assert.Equal(2, db.ExecStoredTable("elenco_sp", tabella))
        Assert.Equal(5, tabella.Rows(1)(0))
        Assert.Equal(1, db.ExecStoredTable("conta_sp", New DbParameter() {db.CreateParameter("minimo", "4")}, tabella))
        Dim valore As Object = Nothing
        ' ExecStoredValue keeps only the first column of the first row, here 3, and returns 1.
        Assert.Equal(1, db.ExecStoredValue("elenco_sp", valore))
        Assert.Equal(3, valore)
        db.ExecStoredValue("conta_sp", New DbParameter() {db.CreateParameter("minimo", "1")}, valore)
        ' Two rows have n >= 1, and the server returns COUNT(*) as a 64-bit Long.
        Assert.Equal(2L, valore)
        db.ExecStored("elenco_sp")
        ' An unknown procedure name raises DatabaseExecStoredException.
        Assert.Throws(Of DatabaseExecStoredException)(Function() db.ExecStored("nessuna_sp"))
        db.Close()
    End Sub

End Class
