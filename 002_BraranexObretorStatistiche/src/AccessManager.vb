' Opens a Jet OLE DB connection to an Access file on each call and closes it in a Finally block,
' so no connection outlives a call. Each method builds the connection string from the file path
' and works through DatabaseManager. IsTablePresent checks the schema for a table. CreaTableTratte
' rebuilds the Tratte table from the Obretor rows. GetTable returns the result of any query. None
' of the methods catch errors from opening or querying, so those errors reach the caller after
' cleanup.
Imports System.Data.OleDb
Imports System.IO
Imports BraraNex.Obretor.DataAccess

Public Class AccessManager
    ''' <summary>
    ''' Verifica se in un file Access è presente la tabella indicata
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Function IsTablePresent(ByVal filePath As String, ByVal tableName As String) As Boolean
        Dim dbm As DatabaseManager = Nothing
        Dim connString As String
        Dim conn As System.Data.Common.DbConnection
        Dim dt As DataTable = Nothing
        ' Holds the schema filters for catalog, schema and table name in that order. Only the
        ' third is set, so columns of the named table are matched in any catalog or schema.
        Dim restrictions() As Object

        Try
            connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
            dbm = New DatabaseManager(connString, "System.Data.OleDb")
            dbm.Open()

            conn = dbm.GetDBConnection
            'controllo che effettivamente sia una connessione access:
            With DirectCast(conn, OleDbConnection)
                ReDim restrictions(2)
                restrictions(0) = Nothing
                restrictions(1) = Nothing
                restrictions(2) = tableName
                ' Returns one row per column of the matching table. A table that exists therefore
                ' yields at least one row, and a missing table yields none.
                dt = .GetOleDbSchemaTable(OleDbSchemaGuid.Columns, restrictions)

            End With
            If Not dt Is Nothing AndAlso dt.Rows.Count <> 0 Then
                Return True
            End If
            Return False
        Finally
            If Not dbm Is Nothing Then
                dbm.Close()
                dbm.Dispose()
            End If
            If Not dt Is Nothing Then
                dt.Dispose()
            End If
        End Try
    End Function
    ''' <summary>
    '''         TABELLA TRATTE
    ''' </summary>
    ''' <remarks></remarks>
    Public Shared Sub CreaTableTratte(ByVal filePath As String)
        Const MAX_INDICE As Integer = 16
        Dim connString As String
        Dim dbm As DatabaseManager = Nothing
        Dim tratte(MAX_INDICE) As String
        Dim vClasse(MAX_INDICE) As String
        Dim vCmp(MAX_INDICE) As String
        Dim tmp() As String
        Dim DBoleConn As OleDbConnection

        Dim Da As OleDbDataAdapter = Nothing
        Dim Ds As DataSet = Nothing
        Dim cb As OleDbCommandBuilder = Nothing
        Dim dr As DataRow
        Dim dt As DataTable = Nothing
        Dim n As Integer

        Try
            connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
            dbm = New DatabaseManager(connString, "System.Data.OleDb")
            dbm.Open()

            '---------------------carico i dati dal dbase dei biglietti---------------------------
            ReDim tmp(1)
            ' Each drop has its own empty Try. A missing index or table on the first run is
            ' ignored, and the second drop still runs.
            Try
                'elimino l'indice e la tabella tratte se ci sono
                tmp(0) = "DROP INDEX MioIndice ON Obretor"
                dbm.ExecNonQuery(tmp(0))
            Catch
            End Try
            Try
                tmp(1) = "DROP TABLE Tratte"
                dbm.ExecNonQuery(tmp(1))
            Catch ex As Exception
            End Try

            ''------------------crea la tabella relozioni tra NBIG e dati stat.-------------------
            ReDim tmp(2)
            tmp(0) = "CREATE TABLE " & _
                     "Tratte (NBIG TEXT (10), Tratta TEXT (9), Cmp TEXT (3), Classe TEXT (2))"
            tmp(1) = "CREATE INDEX MioIndice ON Tratte (NBIG)"
            ' The Obretor index was dropped above, so recreating it here does not fail on an existing
            ' index.
            tmp(2) = "CREATE INDEX MioIndice ON Obretor ([N Biglietto])"
            dbm.ExecNonQueries(tmp)

            'popola la tabella delle tratte
            DBoleConn = CType(dbm.GetDBConnection, OleDbConnection)
            ' Filling from the newly created, empty Tratte table gives the DataSet its column
            ' schema. The command builder can then derive the INSERT from it.
            Da = New OleDbDataAdapter
            Ds = New DataSet
            Da.SelectCommand = New OleDbCommand("SELECT * FROM Tratte", DBoleConn)
            cb = New OleDbCommandBuilder(Da)
            Da.Fill(Ds)

            n = dbm.ExecQueryTable("SELECT * FROM Obretor ORDER BY Cliente", dt)
            If n >= 0 AndAlso Not dt Is Nothing Then
                For Each dr In dt.Rows
                    ' This reuses n as the loop counter, which is safe because the query result
                    ' was already checked. Positions 1 to 16 match the column suffixes Tr1..Tr16,
                    ' Ta1..Ta16, Cl1..Cl16 and Cmp1..Cmp16, and array slot 0 is never used.
                    For n = 1 To MAX_INDICE
                        tratte(n) = dr("Tr" & n.ToString).ToString & " - " & _
                                    dr("Ta" & n.ToString).ToString & ""
                        vClasse(n) = dr("Cl" & n.ToString).ToString & ""
                        vCmp(n) = dr("Cmp" & n.ToString).ToString & ""
                        ' When both Tr and Ta are empty the text is " - ", which trims to "-" with
                        ' length 1 and is skipped. Tr="MIL" with Ta="ROM" gives "MIL - ROM", nine
                        ' characters, the width of the Tratta column, and is kept.
                        If tratte(n).Trim.Length > 1 Then
                            Dim rr As DataRow = Ds.Tables(0).NewRow
                            rr("NBIG") = dr("N Biglietto")
                            rr("Tratta") = tratte(n)
                            rr("Classe") = vClasse(n)
                            ' DataTable column lookup ignores case when the name is unique, so
                            ' "cmp" finds the Cmp column.
                            rr("cmp") = vCmp(n)
                            Ds.Tables(0).Rows.Add(rr)
                        End If
                    Next
                Next
                cb.GetInsertCommand()
                ' Rows so far exist only in memory. If an exception occurs before this single
                ' Update, nothing is written to Tratte, although the table has already been
                ' recreated empty.
                Da.Update(Ds)
            End If

        Finally
            If Not dbm Is Nothing Then
                dbm.Close()
                dbm.Dispose()
            End If

            If Not dt Is Nothing Then dt.Dispose()
            If Not Da Is Nothing Then Da.Dispose()
            If Not cb Is Nothing Then cb.Dispose()
            If Not Ds Is Nothing Then Ds.Dispose()
        End Try
    End Sub

    Public Shared Function GetTable(ByVal filePath As String, ByVal query As String) As DataTable
        Dim dbm As DatabaseManager = Nothing
        Dim connString As String
        Dim dt As DataTable = Nothing

        Try
            connString = "Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & filePath & ";Persist Security Info=False"
            dbm = New DatabaseManager(connString, "System.Data.OleDb")
            dbm.Open()
            ' The returned DataTable is not disposed here. It stays usable after the connection
            ' closes, and the caller owns it. If the query does not set dt, Nothing is returned.
            dbm.ExecQueryTable(query, dt)
            Return dt
        Finally
            If Not dbm Is Nothing Then
                dbm.Close()
                dbm.Dispose()
            End If
        End Try
    End Function
End Class
