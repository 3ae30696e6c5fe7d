' Stand-in for the Jet engine (the Access database engine), which can't be had here.
' One storage for both sides: an .mdb file is a SQLite database opened through Mono.Data.Sqlite.
' The DAO stand-in (expoacc) and the System.Data.OleDb stand-in (Statistiche) both open the files
' and turn the Jet SQL they are handed into SQLite's here.
Imports System.Text.RegularExpressions
Imports Mono.Data.Sqlite

Public Module JetEngine

    ''' <summary>Declared type of a Jet text column: 255 characters, compared without regard to case.</summary>
    Public Const TEXT_TYPE As String = "VARCHAR(255) COLLATE NOCASE"

    ''' <summary>
    ''' The file path as this machine writes it: backslashes become slashes, and the file name is
    ''' found without regard to case, as on Windows.
    ''' </summary>
    Public Function FilePath(ByVal mdbPath As String) As String
        Dim path As String = mdbPath.Replace("\"c, "/"c)
        Dim folder As String = IO.Path.GetDirectoryName(path)
        If folder = "" OrElse Not IO.Directory.Exists(folder) Then Return path
        Dim files() As String = IO.Directory.GetFiles(folder)
        If Array.IndexOf(files, path) >= 0 Then Return path
        For Each f As String In files
            If String.Equals(IO.Path.GetFileName(f), IO.Path.GetFileName(path), StringComparison.OrdinalIgnoreCase) Then Return f
        Next
        Return path
    End Function

    ''' <summary>Opens an existing .mdb file; a missing file is an error, as in Jet.</summary>
    Public Function Open(ByVal mdbPath As String) As SqliteConnection
        Dim path As String = FilePath(mdbPath)
        If Not IO.File.Exists(path) Then Throw New IO.FileNotFoundException("Impossibile trovare il file '" & mdbPath & "'.", mdbPath)
        Return Connect(path)
    End Function

    ''' <summary>Creates a new .mdb file; an existing one is an error, as in Jet.</summary>
    Public Function Create(ByVal mdbPath As String) As SqliteConnection
        Dim path As String = FilePath(mdbPath)
        If IO.File.Exists(path) Then Throw New InvalidOperationException("Il database '" & mdbPath & "' esiste già.")
        SqliteConnection.CreateFile(path)
        Return Connect(path)
    End Function

    Private Function Connect(ByVal path As String) As SqliteConnection
        Dim conn As New SqliteConnection("Data Source=" & path & ";FailIfMissing=True")
        conn.Open()
        Return conn
    End Function

    ''' <summary>Writes a compacted copy of source into destination, which must not exist.</summary>
    Public Sub Compact(ByVal source As String, ByVal destination As String)
        If IO.File.Exists(FilePath(destination)) Then Throw New InvalidOperationException("Il database '" & destination & "' esiste già.")
        Using conn As SqliteConnection = Open(source)
            Using cmd As New SqliteCommand("VACUUM INTO @dest", conn)
                cmd.Parameters.AddWithValue("@dest", FilePath(destination))
                cmd.ExecuteNonQuery()
            End Using
        End Using
    End Sub

    ''' <summary>The SQLite name of a Jet index: Jet index names belong to their table.</summary>
    Public Function IndexName(ByVal table As String, ByVal index As String) As String
        Return "[" & table.Trim("["c, "]"c) & "." & index.Trim("["c, "]"c) & "]"
    End Function

    ''' <summary>Turns the Jet SQL the code sends into SQLite's.</summary>
    Public Function Translate(ByVal sql As String) As String
        Dim m As Match
        ' DELETE * FROM t
        sql = Regex.Replace(sql, "^\s*delete\s+\*\s+from\b", "DELETE FROM", RegexOptions.IgnoreCase)
        ' DROP INDEX i ON t
        m = Regex.Match(sql, "^\s*drop\s+index\s+(\[[^\]]+\]|\S+)\s+on\s+(\[[^\]]+\]|\S+)\s*$", RegexOptions.IgnoreCase)
        If m.Success Then Return "DROP INDEX " & IndexName(m.Groups(2).Value, m.Groups(1).Value)
        ' CREATE [UNIQUE] INDEX i ON t (...)
        m = Regex.Match(sql, "^\s*create\s+(unique\s+)?index\s+(\[[^\]]+\]|\S+)\s+on\s+(\[[^\]]+\]|[^\s(]+)\s*(\(.*)$", RegexOptions.IgnoreCase Or RegexOptions.Singleline)
        If m.Success Then Return "CREATE " & m.Groups(1).Value & "INDEX " & IndexName(m.Groups(3).Value, m.Groups(2).Value) & " ON " & m.Groups(3).Value & " " & m.Groups(4).Value
        ' Jet column types: TEXT (n) compares without regard to case
        sql = Regex.Replace(sql, "\bTEXT\s*\(\s*(\d+)\s*\)", "VARCHAR($1) COLLATE NOCASE", RegexOptions.IgnoreCase)
        ' Jet date literals #m/d/yyyy#
        sql = Regex.Replace(sql, "#(\d{1,2})/(\d{1,2})/(\d{4})#", Function(d) "'" & New Date(CInt(d.Groups(3).Value), CInt(d.Groups(1).Value), CInt(d.Groups(2).Value)).ToString("yyyy-MM-dd HH:mm:ss") & "'")
        Return sql
    End Function

    ''' <summary>The user tables of the file, in creation order.</summary>
    Public Function TableNames(ByVal conn As SqliteConnection) As List(Of String)
        Dim names As New List(Of String)
        Using cmd As New SqliteCommand("SELECT name FROM sqlite_master WHERE type = 'table' AND name NOT LIKE 'sqlite%' ORDER BY rowid", conn)
            Using r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    names.Add(r.GetString(0))
                End While
            End Using
        End Using
        Return names
    End Function

    ''' <summary>Name and declared type of each column of a table, in order; none when the table is absent.</summary>
    Public Function Columns(ByVal conn As SqliteConnection, ByVal table As String) As List(Of KeyValuePair(Of String, String))
        Dim cols As New List(Of KeyValuePair(Of String, String))
        Using cmd As New SqliteCommand("SELECT name, type FROM pragma_table_info(@t)", conn)
            cmd.Parameters.AddWithValue("@t", table)
            Using r As SqliteDataReader = cmd.ExecuteReader()
                While r.Read()
                    cols.Add(New KeyValuePair(Of String, String)(r.GetString(0), r.GetString(1)))
                End While
            End Using
        End Using
        Return cols
    End Function

    ''' <summary>Character size of a declared text type, 0 for other types.</summary>
    Public Function TextSize(ByVal declaredType As String) As Integer
        Dim m As Match = Regex.Match(declaredType, "^(VAR)?CHAR\((\d+)\)", RegexOptions.IgnoreCase)
        If m.Success Then Return CInt(m.Groups(2).Value)
        Return 0
    End Function

    ''' <summary>A value as the column's declared type stores it, converting text as Jet does.</summary>
    Public Function ToColumnValue(ByVal declaredType As String, ByVal value As Object) As Object
        If value Is Nothing OrElse IsDBNull(value) Then Return DBNull.Value
        Dim t As String = declaredType.ToUpperInvariant()
        If t.StartsWith("DOUBLE") OrElse t.StartsWith("REAL") OrElse t.StartsWith("FLOAT") Then Return CDbl(value)
        If t.StartsWith("DATE") Then Return CDate(value)
        If t.StartsWith("INT") OrElse t.StartsWith("LONG") Then Return CLng(value)
        If TextSize(t) > 0 Then Return CStr(value)
        Return value
    End Function

End Module
