Imports System.IO
Imports Mono.Data.Sqlite
Imports Xunit

' expoacc.exe run as 002's import window runs it; the archives land beside expoacc.exe.
Public Class ExpoAccTests

    ''' <summary>
    ''' This is the folder of the test assembly, where expoacc.exe lies and where its archives are
    ''' written.
    ''' </summary>
    Private Shared ReadOnly Cartella As String = Path.GetDirectoryName(GetType(ExpoAccTests).Assembly.Location)

    ''' <summary>
    ''' The arguments are joined with single spaces onto the mono command line, so each one must
    ''' hold no spaces. Standard error is read to its end before WaitForExit so a full pipe cannot
    ''' hold the child process.
    ''' </summary>
    Friend Shared Function Esegui(ByVal ParamArray args() As String) As Integer
        Dim psi As New ProcessStartInfo("mono", """" & Path.Combine(Cartella, "expoacc.exe") & """ " & String.Join(" ", args))
        psi.UseShellExecute = False
        psi.RedirectStandardError = True
        Using p As Process = Process.Start(psi)
            p.StandardError.ReadToEnd()
            p.WaitForExit()
            Return p.ExitCode
        End Using
    End Function

    ''' <summary>
    ''' Writes one line per row: line one holds the column types, line two the headers, and the
    ''' following lines the records.
    ''' </summary>
    Private Shared Function FileDati(ByVal ParamArray righe() As String) As String
        Dim percorso As String = Path.Combine(Path.GetTempPath(), Guid.NewGuid().ToString("N") & ".txt")
        File.WriteAllLines(percorso, righe)
        Return percorso
    End Function

    ''' <summary>
    ''' Reads an archive beside expoacc.exe with the SQLite provider and returns the result of the
    ''' query.
    ''' </summary>
    Private Shared Function Leggi(ByVal archivio As String, ByVal sql As String) As DataTable
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(Cartella, archivio))
            conn.Open()
            Dim dt As New DataTable()
            Using da As New SqliteDataAdapter(sql, conn)
                da.Fill(dt)
            End Using
            Return dt
        End Using
    End Function

    <Fact>
    Public Sub CaricamentoDaReteCreaAccodaERiparte()
        Dim dati As String = FileDati("A" & vbTab & "0" & vbTab & "2" & vbTab & "D" & vbTab & "9",
                                      "Cliente" & vbTab & "Num" & vbTab & "Importo" & vbTab & "Data" & vbTab & "Valore",
                                      "Rossi" & vbTab & "2,5" & vbTab & "10,456" & vbTab & "15/01/2026" & vbTab & "1,23456",
                                      "Bianchi" & vbTab & "x" & vbTab & "3" & vbTab & "nessuna" & vbTab & "7")
        Assert.Equal(0, Esegui("PRA", dati, "s", "cfg.txt"))
        ' Type PRA with mode "s" creates PRA1.mdb from scratch with the two records.
        Dim dt As DataTable = Leggi("PRA1.mdb", "SELECT * FROM OBRETOR ORDER BY ID")
        Assert.Equal(2, dt.Rows.Count)
        ' Rossi's row is traced field by field: "2,5" in the type 0 column is stored as 2.0,
        ' "10,456" in the type 2 column as 10.46, the date as 15 Jan 2026, and "1,23456" in the
        ' type 9 column stays 1.23456.
        Assert.Equal(New Object() {1L, "Rossi", 2.0, 10.46, New Date(2026, 1, 15), 1.23456}, dt.Rows(0).ItemArray)
        ' Unreadable input falls back: "x" becomes 0.0 and "nessuna" becomes DBNull.
        Assert.Equal(New Object() {2L, "Bianchi", 0.0, 3.0, DBNull.Value, 7.0}, dt.Rows(1).ItemArray)

        ' A periodo table is added so the next run can be checked to remove it.
        Using conn As New SqliteConnection("Data Source=" & Path.Combine(Cartella, "PRA1.mdb"))
            conn.Open()
            Call New SqliteCommand("CREATE TABLE periodo (ID INTEGER, Periodo INTEGER)", conn).ExecuteNonQuery()
        End Using
        ' Mode "i" appends the two records again (4 rows) and drops periodo. Mode "s" then
        ' recreates the archive with 2 rows.
        Assert.Equal(0, Esegui("PRA", dati, "i", "cfg.txt"))
        Assert.Equal(4, Leggi("PRA1.mdb", "SELECT * FROM OBRETOR").Rows.Count)
        Assert.Equal(0, Leggi("PRA1.mdb", "SELECT name FROM sqlite_master WHERE name = 'periodo'").Rows.Count)

        Assert.Equal(0, Esegui("PRA", dati, "s", "cfg.txt"))
        Assert.Equal(2, Leggi("PRA1.mdb", "SELECT * FROM OBRETOR").Rows.Count)
    End Sub

    <Fact>
    Public Sub ArchivioDaFileHaLIndiceEdECompattato()
        Dim dati As String = FileDati("A" & vbTab & "A" & vbTab & "A" & vbTab & "A",
                                      "Codice Cliente" & vbTab & "Voucher" & vbTab & "Cat VO" & vbTab & "Zona VO",
                                      "c1" & vbTab & New String("v"c, 300) & vbTab & "x" & vbTab & "y",
                                      vbTab & "v2" & vbTab & "x2" & vbTab & "y2")
        ' For ESP, Voucher is cut to 255 characters, 'c1' is stored as 'C1', and an empty Codice
        ' Cliente is stored as a single space.
        Assert.Equal(0, Esegui("ESP", dati))
        Assert.Equal(255, CStr(Leggi("ESP1.mdb", "SELECT Voucher FROM OBRETOR").Rows(0)(0)).Length)
        Assert.Equal(1, Leggi("ESP1.mdb", "SELECT 1 FROM OBRETOR WHERE [Codice Cliente] = 'C1'").Rows.Count)
        Assert.Equal(1, Leggi("ESP1.mdb", "SELECT 1 FROM OBRETOR WHERE [Codice Cliente] = ' ' AND Voucher = 'v2'").Rows.Count)
        Assert.Equal("CREATE INDEX [OBRETOR.ind_stat_web] ON [OBRETOR] ([Codice Cliente], [Voucher], [Cat VO], [Zona VO])",
                     Leggi("ESP1.mdb", "SELECT sql FROM sqlite_master WHERE type = 'index'").Rows(0)(0))
        ' The TMP1.mdb file is gone once the run has ended.
        Assert.False(File.Exists(Path.Combine(Cartella, "TMP1.mdb")))
    End Sub

    <Fact>
    Public Sub ArgomentiErratiTerminanoConErrore()
        ' A missing data file, an unknown type and an unknown mode letter each make the process
        ' exit with a non-zero code.
        Assert.NotEqual(0, Esegui("ESP"))
        Assert.NotEqual(0, Esegui("XXX", "a.txt"))
        Assert.NotEqual(0, Esegui("PRA", "a.txt", "q", "cfg.txt"))
    End Sub

End Class
