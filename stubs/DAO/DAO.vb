' Stand-in for DAO (Data Access Objects), the COM library of the Access (Jet) engine, which
' can't be had here. It gives the members expoacc calls, doing the work on the Jet stand-in's
' storage (stubs/Jet): an .mdb file is a SQLite database.
Imports Mono.Data.Sqlite

Namespace DAO

    Public Enum WorkspaceTypeEnum
        dbUseODBC = 1
        dbUseJet = 2
    End Enum

    Public Enum DatabaseTypeEnum
        dbVersion10 = 1
        dbEncrypt = 2
        dbDecrypt = 4
        dbVersion40 = 64
    End Enum

    Public Enum DataTypeEnum
        dbBoolean = 1
        dbByte = 2
        dbInteger = 3
        dbLong = 4
        dbCurrency = 5
        dbSingle = 6
        dbDouble = 7
        dbDate = 8
        dbText = 10
        dbMemo = 12
    End Enum

    Public Enum FieldAttributeEnum
        dbFixedField = 1
        dbVariableField = 2
        dbAutoIncrField = 16
        dbUpdatableField = 32
    End Enum

    Public Enum RecordsetTypeEnum
        dbOpenTable = 1
        dbOpenDynaset = 2
        dbOpenSnapshot = 4
    End Enum

    Public Enum RecordsetOptionEnum
        dbFailOnError = 128
    End Enum

    Public Class DBEngine

        Public Function CreateWorkspace(ByVal name As String, ByVal userName As String, ByVal password As String,
                                        Optional ByVal useType As WorkspaceTypeEnum = WorkspaceTypeEnum.dbUseJet) As Workspace
            ' The name, user, password and type are ignored, and each call gives a new workspace.
            ' DAO uses them for the workspace it creates.
            Return New Workspace()
        End Function

        ''' <summary>Writes a compacted copy of source into destination; an existing destination is an error.</summary>
        Public Sub CompactDatabase(ByVal srcName As String, ByVal dstName As String, Optional ByVal dstLocale As Object = Nothing,
                                   Optional ByVal options As Object = Nothing, Optional ByVal srcLocale As Object = Nothing)
            ' The locales and options are ignored, so dbEncrypt, dbDecrypt or a version option
            ' change nothing here, unlike DAO.
            Jet.JetEngine.Compact(srcName, dstName)
        End Sub
    End Class

    Public Class DBEngineClass
        Inherits DBEngine
    End Class

    Public Class Workspace
        Private ReadOnly _databases As New List(Of Database)

        ''' <summary>The locale and the options (dbEncrypt) have no effect on this storage.</summary>
        Public Function CreateDatabase(ByVal name As String, ByVal locale As String, Optional ByVal options As Object = Nothing) As Database
            Return Aggiungi(New Database(Jet.JetEngine.Create(name)))
        End Function

        Public Function OpenDatabase(ByVal name As String, Optional ByVal options As Object = Nothing,
                                     Optional ByVal [readOnly] As Object = Nothing, Optional ByVal connect As Object = Nothing) As Database
            ' The options, read-only flag and connect string are ignored, so a database opened
            ' read-only still accepts writes here, unlike DAO.
            Return Aggiungi(New Database(Jet.JetEngine.Open(name)))
        End Function

        Private Function Aggiungi(ByVal db As Database) As Database
            _databases.Add(db)
            Return db
        End Function

        Public Sub Close()
            For Each db As Database In _databases
                db.Close()
            Next
            _databases.Clear()
        End Sub
    End Class

    Public Class Database
        Private _conn As SqliteConnection

        Friend Sub New(ByVal conn As SqliteConnection)
            _conn = conn
        End Sub

        Friend ReadOnly Property Connection As SqliteConnection
            Get
                Return _conn
            End Get
        End Property

        Public ReadOnly Property TableDefs As TableDefs
            Get
                Return New TableDefs(Me)
            End Get
        End Property

        Public Function CreateTableDef(Optional ByVal name As String = "") As TableDef
            Return New TableDef(name)
        End Function

        Public Sub Execute(ByVal query As String, Optional ByVal options As Object = Nothing)
            ' The options are ignored, so dbFailOnError makes no difference. Any statement SQLite
            ' rejects throws, once Jet.JetEngine.Translate has rewritten the query.
            Using cmd As New SqliteCommand(Jet.JetEngine.Translate(query), _conn)
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Function OpenRecordset(ByVal name As String, Optional ByVal type As Object = Nothing) As Recordset
            ' The type is ignored. The recordset can only append rows, while a DAO recordset opens
            ' on the table's records for reading and moving.
            Return New Recordset(Me, name)
        End Function

        Public Sub Close()
            If _conn IsNot Nothing Then
                _conn.Dispose()
                _conn = Nothing
            End If
        End Sub
    End Class

    Public Class TableDefs
        Private ReadOnly _db As Database

        Friend Sub New(ByVal db As Database)
            _db = db
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return Jet.JetEngine.TableNames(_db.Connection).Count
            End Get
        End Property

        Default Public ReadOnly Property Item(ByVal index As Object) As TableDef
            Get
                Dim names As List(Of String) = Jet.JetEngine.TableNames(_db.Connection)
                ' An unknown name gives a TableDef with no name instead of DAO's item-not-found
                ' error. The TableDef returned always has empty Fields and Indexes, unlike DAO's.
                If TypeOf index Is String Then Return New TableDef(names.Find(Function(n) String.Equals(n, CStr(index), StringComparison.OrdinalIgnoreCase)))
                Return New TableDef(names(CInt(index)))
            End Get
        End Property

        ''' <summary>Creates the table with its fields, auto-increment key and indexes.</summary>
        Public Sub Append(ByVal table As TableDef)
            Dim cols As New List(Of String)
            For Each f As Field In table.Fields
                cols.Add("[" & f.Name & "] " & f.DeclaredType())
            Next
            Dim sql As New List(Of String)
            sql.Add("CREATE TABLE [" & table.Name & "] (" & String.Join(", ", cols) & ")")
            For Each idx As Index In table.Indexes
                Dim names As New List(Of String)
                For Each f As Field In idx.Fields
                    names.Add("[" & f.Name & "]")
                Next
                Dim key As Field = table.Fields.Find(idx.Fields(0).Name)
                ' The auto-increment key is SQLite's row id and needs no index of its own.
                If idx.Primary AndAlso idx.Fields.Count = 1 AndAlso key IsNot Nothing AndAlso key.IsAutoIncrement Then Continue For
                sql.Add("CREATE " & If(idx.Primary OrElse idx.Unique, "UNIQUE ", "") & "INDEX " & Jet.JetEngine.IndexName(table.Name, idx.Name) &
                        " ON [" & table.Name & "] (" & String.Join(", ", names) & ")")
            Next
            For Each q As String In sql
                Using cmd As New SqliteCommand(q, _db.Connection)
                    cmd.ExecuteNonQuery()
                End Using
            Next
        End Sub

        Public Sub Delete(ByVal name As String)
            Using cmd As New SqliteCommand("DROP TABLE [" & name & "]", _db.Connection)
                cmd.ExecuteNonQuery()
            End Using
        End Sub
    End Class

    Public Class TableDef
        Public Property Name As String
        Public ReadOnly Property Fields As New Fields
        Public ReadOnly Property Indexes As New Indexes

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Function CreateField(ByVal name As String, Optional ByVal type As DataTypeEnum = DataTypeEnum.dbText, Optional ByVal size As Object = Nothing) As Field
            ' The size is ignored, unlike DAO, which sets the text field's size. Size is then
            ' derived from the declared type.
            Return New Field(name, type)
        End Function

        Public Function CreateIndex(ByVal name As String) As Index
            Return New Index(name)
        End Function
    End Class

    Public Class Field
        Private _value As Object = DBNull.Value
        Private ReadOnly _declaredType As String

        Public Property Name As String
        Public Property Type As DataTypeEnum
        Public Property Attributes As Integer

        Friend Sub New(ByVal name As String, ByVal type As DataTypeEnum)
            Me.Name = name
            Me.Type = type
        End Sub

        ''' <summary>A field of an open recordset: its type comes from the stored column.</summary>
        Friend Sub New(ByVal name As String, ByVal declaredType As String)
            Me.Name = name
            _declaredType = declaredType
        End Sub

        Friend ReadOnly Property IsAutoIncrement As Boolean
            Get
                Return (Attributes And FieldAttributeEnum.dbAutoIncrField) <> 0
            End Get
        End Property

        Friend Function DeclaredType() As String
            If _declaredType IsNot Nothing Then Return _declaredType
            If IsAutoIncrement Then Return "INTEGER PRIMARY KEY AUTOINCREMENT"
            Select Case Type
                Case DataTypeEnum.dbText : Return Jet.JetEngine.TEXT_TYPE
                Case DataTypeEnum.dbDouble, DataTypeEnum.dbSingle, DataTypeEnum.dbCurrency : Return "DOUBLE"
                Case DataTypeEnum.dbDate : Return "DATETIME"
                Case DataTypeEnum.dbMemo : Return "TEXT COLLATE NOCASE"
                Case Else : Return "INTEGER"
            End Select
        End Function

        Public ReadOnly Property Size As Integer
            Get
                Return Jet.JetEngine.TextSize(DeclaredType())
            End Get
        End Property

        Public Property Value As Object
            Get
                Return _value
            End Get
            Set(ByVal v As Object)
                _value = Jet.JetEngine.ToColumnValue(DeclaredType(), v)
            End Set
        End Property
    End Class

    Public Class Fields
        Implements IEnumerable

        Private ReadOnly _items As New List(Of Field)

        Public Sub Append(ByVal field As Object)
            _items.Add(DirectCast(field, Field))
        End Sub

        Public ReadOnly Property Count As Integer
            Get
                Return _items.Count
            End Get
        End Property

        Friend Function Find(ByVal name As String) As Field
            Return _items.Find(Function(f) String.Equals(f.Name, name, StringComparison.OrdinalIgnoreCase))
        End Function

        ''' <summary>By position or by name (without regard to case); an unknown name is an error.</summary>
        Default Public ReadOnly Property Item(ByVal index As Object) As Field
            Get
                If TypeOf index Is String Then
                    Dim f As Field = Find(CStr(index))
                    If f Is Nothing Then Throw New IndexOutOfRangeException("Elemento non trovato in questo insieme: '" & CStr(index) & "'.")
                    Return f
                End If
                Return _items(CInt(index))
            End Get
        End Property

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    Public Class Index
        Public Property Name As String
        Public Property Primary As Boolean
        Public Property Unique As Boolean
        Public ReadOnly Property Fields As New Fields

        Friend Sub New(ByVal name As String)
            Me.Name = name
        End Sub

        Public Function CreateField(ByVal name As String, Optional ByVal type As Object = Nothing, Optional ByVal size As Object = Nothing) As Field
            Return New Field(name, DataTypeEnum.dbText)
        End Function
    End Class

    Public Class Indexes
        Implements IEnumerable

        Private ReadOnly _items As New List(Of Index)

        Public Sub Append(ByVal index As Object)
            _items.Add(DirectCast(index, Index))
        End Sub

        Public Function GetEnumerator() As IEnumerator Implements IEnumerable.GetEnumerator
            Return _items.GetEnumerator()
        End Function
    End Class

    ''' <summary>A table-type recordset: AddNew, set the fields, Update inserts the row.
    ''' The rows go in one transaction, committed when the recordset closes.</summary>
    Public Class Recordset
        Private ReadOnly _db As Database
        Private ReadOnly _table As String
        Private ReadOnly _columns As List(Of KeyValuePair(Of String, String))
        Private _fields As Fields
        Private _trans As SqliteTransaction

        Friend Sub New(ByVal db As Database, ByVal table As String)
            _db = db
            _table = table
            _columns = Jet.JetEngine.Columns(db.Connection, table)
            If _columns.Count = 0 Then Throw New InvalidOperationException("Impossibile trovare la tabella '" & table & "'.")
            ' Rows are committed only when Close is called, unlike DAO, where Update saves each
            ' record at once. A recordset that is never closed leaves its rows uncommitted.
            _trans = db.Connection.BeginTransaction()
        End Sub

        Public ReadOnly Property Fields As Fields
            Get
                Return _fields
            End Get
        End Property

        Public Sub AddNew()
            _fields = New Fields()
            For Each c As KeyValuePair(Of String, String) In _columns
                _fields.Append(New Field(c.Key, c.Value))
            Next
        End Sub

        Public Sub Update(Optional ByVal type As Object = Nothing, Optional ByVal force As Object = Nothing)
            Dim names As New List(Of String), values As New List(Of String)
            Using cmd As New SqliteCommand("", _db.Connection, _trans)
                For Each f As Field In _fields
                    ' Fields still null are left out of the INSERT, so SQLite gives those columns
                    ' their defaults. With every field null, the row is inserted with DEFAULT
                    ' VALUES.
                    If IsDBNull(f.Value) Then Continue For
                    names.Add("[" & f.Name & "]")
                    values.Add("@p" & values.Count)
                    cmd.Parameters.AddWithValue(values(values.Count - 1), f.Value)
                Next
                cmd.CommandText = "INSERT INTO [" & _table & "] (" & String.Join(", ", names) & ") VALUES (" & String.Join(", ", values) & ")"
                If names.Count = 0 Then cmd.CommandText = "INSERT INTO [" & _table & "] DEFAULT VALUES"
                cmd.ExecuteNonQuery()
            End Using
        End Sub

        Public Sub Close()
            If _trans IsNot Nothing Then
                _trans.Commit()
                _trans = Nothing
            End If
        End Sub
    End Class

End Namespace
