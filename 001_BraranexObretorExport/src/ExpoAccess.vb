' Loads a tab-separated text file into the OBRETOR table of a Jet database through DAO. The file's
' first line holds one type code per column, the second the column names, and every later line one
' data row. The Export overloads set the properties and then run esportaDati, which always builds
' a new database, or esportaDatiDaRete, where the load type picks between rebuilding the database
' and appending to the existing one. Both paths share the workspace, database and reader fields
' and call DefinizioneCampi, creaTabellaGetInto and insertRows in that order; insertRows closes
' the database and the Finally block closes the workspace and the reader.
Imports DAO
Imports System.IO


Public Class ExpoAccess

    Private _basePath As String
    ''' <summary>
    ''' Path of the tab-separated source file, opened as a StreamReader by esportaDati and
    ''' esportaDatiDaRete.
    ''' </summary>
    Private _fileProcessPath As String
    Private _exportType As Globals.exportType
    Private _isAutomatic As Boolean
    Private _loadType As Globals.loadType
    Private _configPath As String
    ''' <summary>
    ''' Full path of the target database: set by createDestDBPath from BasePath plus a fixed name,
    ''' or passed in for etyI by the two-argument Export.
    ''' </summary>
    Private _dbExportPath As String
    ''' <summary>
    ''' Bare file name of the target database; insertRows prefixes it with "temp" to name the copy
    ''' made during compaction.
    ''' </summary>
    Private _dbName As String
    ''' <summary>
    ''' One reader is shared across the calls: the first two lines are consumed by the export
    ''' routines and insertRows reads the rest, so reading must stay in that order.
    ''' </summary>
    Private _streamFileToProcess As StreamReader

    ''' <summary>
    ''' The workspace outlives each database reopen in insertRows and is closed only in the Finally
    ''' blocks.
    ''' </summary>
    Private _wrkBase As Workspace = Nothing
    Private _dbsbase As Database = Nothing

    ''' <summary>
    ''' Type codes from the file's first line, indexed by column position; only the first character
    ''' of each code is used (see getFieldType).
    ''' </summary>
    Private _fieldsType() As String

    ''' <summary>
    ''' Column names from the file's second line, indexed by the same column position as
    ''' _fieldsType.
    ''' </summary>
    Private _fieldsName() As String

    Public Property FileProcessPath() As String
        Get
            Return _fileProcessPath
        End Get
        Set(ByVal value As String)
            _fileProcessPath = value
        End Set
    End Property

    Public Property LoadType() As Globals.loadType
        Get
            Return _loadType
        End Get
        Set(ByVal value As Globals.loadType)
            _loadType = value
        End Set
    End Property

    Public Property ExportType() As Globals.exportType
        Get
            Return _exportType
        End Get
        Set(ByVal value As Globals.exportType)
            _exportType = value
        End Set
    End Property

    Public Property IsAutomatic() As Boolean
        Get
            Return _isAutomatic
        End Get
        Set(ByVal value As Boolean)
            _isAutomatic = value
        End Set
    End Property

    Public Property ConfigPath() As String
        Get
            Return _configPath
        End Get
        Set(ByVal value As String)
            _configPath = value
        End Set
    End Property

    Public Property BasePath() As String
        Get
            Return _basePath
        End Get
        Set(ByVal value As String)
            _basePath = value
            ' Guarantees a trailing backslash so file names can be appended directly, e.g. "data"
            ' becomes "data\".
            If Not _basePath.EndsWith("\") Then
                _basePath += "\"
            End If
        End Set
    End Property

    ''' <summary>
    ''' Raised once per data row with the rows read so far, the file length in bytes and the
    ''' characters read so far.
    ''' </summary>
    Public Event ProgressStatus(ByVal numRecord As Integer, ByVal totalDimension As Integer, _
                                ByVal currentDimension As Integer)

    ''' <summary>
    ''' Default constructor
    ''' </summary>
    Public Sub New()

    End Sub

    ''' <summary>
    ''' constructor
    ''' </summary>
    ''' <param name="path">Cartella dei database</param>
    Public Sub New(ByVal path As String)
        ' Goes through the property so the trailing backslash is added.
        BasePath = path
    End Sub

    ''' <summary>
    ''' Impostazione dei parametri di importazione da file a db
    ''' </summary>
    ''' <param name="filePath">Percorso file di origine</param>
    ''' <param name="dbExportPath">Percorso del database di destinazione</param>
    Public Sub Export(ByVal filePath As String, ByVal dbExportPath As String)
        ' Only stores the parameters and starts nothing; esportaDati uses the stored _dbExportPath
        ' when ExportType is etyI.
        FileProcessPath = filePath
        ExportType = Globals.exportType.etyI
        _dbExportPath = dbExportPath
    End Sub


    ''' <summary>
    ''' Esportazione Dati
    ''' </summary>
    ''' <param name="filePath">Percorso file di origine</param>
    ''' <param name="type">Tipo di esportazione</param>
    Public Sub Export(ByVal filePath As String, ByVal type As Globals.exportType, _
                      ByVal Automatic As Boolean)
        FileProcessPath = filePath
        ExportType = type
        IsAutomatic = Automatic
        ' Runs the whole export at once; errors propagate to the caller after the Finally cleanup.
        esportaDati()
    End Sub

    ''' <summary>
    ''' Esportazione Dati
    ''' </summary>
    ''' <param name="filePath">Percorso file di origine</param>
    ''' <param name="type">Tipo di esportazione</param>
    Public Sub Export(ByVal filePath As String, ByVal type As Globals.exportType, _
                      ByVal caricamento As Globals.loadType, ByVal configFilePath As String)
        FileProcessPath = filePath
        ExportType = type
        LoadType = caricamento
        ConfigPath = configFilePath
        ' LoadType decides, inside esportaDatiDaRete, whether the database is recreated or
        ' appended to.
        esportaDatiDaRete()
    End Sub

    Private Sub createDestDBPath(ByVal deleteFile As Boolean)
        ' Export types not listed here, such as etyI, leave _dbExportPath and _dbName unchanged.
        Select Case ExportType
            Case Globals.exportType.etyBIG
                _dbExportPath = BasePath & Globals.BIG_DB_NAME
                _dbName = Globals.BIG_DB_NAME
            Case Globals.exportType.etyESP
                _dbExportPath = BasePath & Globals.ESP_DB_NAME
                _dbName = Globals.ESP_DB_NAME
            Case Globals.exportType.etyPRA
                _dbExportPath = BasePath & Globals.PRA_DB_NAME
                _dbName = Globals.PRA_DB_NAME
            Case Globals.exportType.etyTOP
                _dbExportPath = BasePath & Globals.TOP_DB_NAME
                _dbName = Globals.TOP_DB_NAME
        End Select
        If deleteFile Then
            ' Deleting an existing file gives CreateDatabase a free path, so each run starts from
            ' an empty database.
            If System.IO.File.Exists(_dbExportPath) Then
                System.IO.File.Delete(_dbExportPath)
            End If
        End If
    End Sub

    Public Sub DefinizioneCampi(ByVal RIGA As String)
        ' Splits on the tab character; must run before creaTabellaGetInto and insertRows, which
        ' index _fieldsType by column.
        _fieldsType = RIGA.Split(Chr(9))
    End Sub

    Private Function getFieldType(ByVal type As String) As String
        ' An empty code yields "", which creaTabellaGetInto treats as text and insertRows leaves
        ' unset.
        If type = "" Then
            Return ""
        Else
            ' Only the first character matters, e.g. a code "2X" gives "2", a double rounded to
            ' two decimals in insertRows.
            Return type.Substring(0, 1)
        End If
    End Function

    ''' <summary>
    ''' Builds the OBRETOR TableDef from the names line, matching each name with its type code, and
    ''' returns an INSERT column list such as "insert INTO OBRETOR([a], [b])".
    ''' </summary>
    Public Function creaTabellaGetInto(ByVal riga As String, ByVal creaTabella As Boolean) As String
        Dim fieldAtt As String
        Dim newTable As TableDef
        newTable = _dbsbase.CreateTableDef("OBRETOR")

        Dim i As Integer
        With newTable
            'Inserimento del nuovo campo chiave
            .Fields.Append(.CreateField("ID", DataTypeEnum.dbLong)) 'Create Long collected Fields
            ' The ID counter field is also the primary key index below, so every row gets its own
            ' key without a value from the file.
            .Fields(0).Attributes = DAO.FieldAttributeEnum.dbAutoIncrField
            Dim indicePrimario As Index
            indicePrimario = .CreateIndex("Indice")
            indicePrimario.Fields.Append(indicePrimario.CreateField("ID"))
            indicePrimario.Primary = True
            .Indexes.Append(indicePrimario)
        End With

        _fieldsName = riga.Split(Chr(9))

        fieldAtt = "insert INTO OBRETOR("

        For i = 0 To _fieldsName.Length - 1
            ' Columns with an empty name get no field and no entry in the column list; insertRows
            ' later skips them because the field lookup fails.
            If _fieldsName(i) = "" Then Continue For
            Dim fieldType As String = getFieldType(_fieldsType(i))
            ' Type mapping: "A" and unknown codes become text, digits 0-6 and 9 become double, and
            ' "D" becomes date.
            If fieldType = "A" Then
                newTable.Fields.Append(newTable.CreateField(_fieldsName(i).Trim, DataTypeEnum.dbText))
            ElseIf fieldType = "0" _
                OrElse fieldType = "1" _
                OrElse fieldType = "2" _
                OrElse fieldType = "3" _
                OrElse fieldType = "4" _
                OrElse fieldType = "5" _
                OrElse fieldType = "6" _
                OrElse fieldType = "9" _
                Then
                newTable.Fields.Append(newTable.CreateField(_fieldsName(i).Trim, DataTypeEnum.dbDouble))
            ElseIf fieldType = "D" Then
                newTable.Fields.Append(newTable.CreateField(_fieldsName(i).Trim, DataTypeEnum.dbDate))
            Else
                newTable.Fields.Append(newTable.CreateField(_fieldsName(i).Trim, DataTypeEnum.dbText))
            End If

            If i > 0 Then
                fieldAtt += ", "
            End If
            fieldAtt += "[" & _fieldsName(i) & "]"
        Next


        fieldAtt += ")"

        ' With creaTabella False the TableDef is never appended. The call then only fills
        ' _fieldsName, and insertRows writes into the OBRETOR table that already exists in
        ' the database.
        If creaTabella Then
            'AGGIUNGE INDICI 
            With newTable
                'INDICI
                If _exportType = Globals.exportType.etyESP Then
                    ' These indexes refer to columns by name, so the header line must supply those
                    ' exact names for the table to be appended.
                    Dim indice1 As Index
                    indice1 = .CreateIndex("ind_stat_web")
                    indice1.Fields.Append(indice1.CreateField("Codice Cliente"))
                    indice1.Fields.Append(indice1.CreateField("Voucher"))
                    indice1.Fields.Append(indice1.CreateField("Cat VO"))
                    indice1.Fields.Append(indice1.CreateField("Zona VO"))
                    .Indexes.Append(indice1)
                ElseIf _exportType = Globals.exportType.etyBIG Then
                    Dim indice1 As Index
                    indice1 = .CreateIndex("ind_stat_web")
                    indice1.Fields.Append(indice1.CreateField("cod cli"))
                    indice1.Fields.Append(indice1.CreateField("NOMINATIVO"))
                    indice1.Fields.Append(indice1.CreateField("CMP"))
                    indice1.Fields.Append(indice1.CreateField("AREA"))
                    .Indexes.Append(indice1)
                End If
            End With
            ' Appending the TableDef is what actually creates the table in the database.
            _dbsbase.TableDefs.Append(newTable)
        End If

        Return fieldAtt
    End Function

    Public Sub EliminaTabellaSeEsiste(ByVal nomeTabella As String, ByVal database As Database)
        Dim i As Integer
        ' The comparison ignores case; the loop stops after one deletion because removing a
        ' TableDef shrinks the collection it is counting.
        For i = 0 To database.TableDefs.Count - 1
            If UCase(database.TableDefs(i).Name) = UCase(nomeTabella) Then
                database.TableDefs.Delete(nomeTabella)
                Exit For
            End If
        Next
    End Sub

    Public Sub cancellaDati(ByVal nomeTabella As String)
        Dim sqlWhere As String
        Dim i As Integer
        sqlWhere = "delete * from "
        For i = 0 To _dbsbase.TableDefs.Count - 1
            ' Exact, case-sensitive match; on a freshly created database no table matches yet, so
            ' nothing is deleted.
            If _dbsbase.TableDefs(i).Name = nomeTabella Then
                sqlWhere = sqlWhere & _dbsbase.TableDefs(i).Name
                ' dbFailOnError makes the delete raise an error instead of partly succeeding.
                _dbsbase.Execute(sqlWhere, RecordsetOptionEnum.dbFailOnError)
            End If
        Next
    End Sub

    ''' <summary>
    ''' Reads every remaining line of the shared reader as a data row and adds it to OBRETOR,
    ''' converting each value according to its column's type code; it closes the recordset and the
    ''' database when done.
    ''' </summary>
    Public Sub insertRows()

        Dim campo As DAO.Field = Nothing
        ' Length in bytes, while currentDimension counts characters without line breaks or the two
        ' header lines, so progress ends a little below this total.
        Dim dimensioneTotaleFile As Integer = CInt(_streamFileToProcess.BaseStream.Length)

        Dim i As Integer

        Dim currentDimension As Integer = 0
        Dim numRecord As Integer = 0

        Dim asValues() As String
        Dim riga As String
        Dim rsObretor As Recordset = _dbsbase.OpenRecordset("OBRETOR", RecordsetTypeEnum.dbOpenTable)

        Do Until _streamFileToProcess.EndOfStream

            ' Counts data rows only, since the two header lines were already read by the caller.
            numRecord += 1
            riga = _streamFileToProcess.ReadLine()

            currentDimension = currentDimension + riga.Length

            'Separiamo tutti gli elementi della riga
            asValues = riga.TrimEnd().Split(Chr(9))

            rsObretor.AddNew()
            For i = 0 To asValues.Length - 1
                Try
                    ' A lookup that fails, because the name is empty, not in the table, or past
                    ' the end of _fieldsName, skips that value.
                    campo = rsObretor.Fields(_fieldsName(i))
                Catch ex As Exception
                    Continue For
                End Try

                Dim fieldType As String = getFieldType(_fieldsType(i))

                If fieldType = "D" Then
                    ' Values that are not dates leave the field unset for this row.
                    If (IsDate(asValues(i))) Then
                        campo.Value = CDate(asValues(i))
                    End If
                ElseIf fieldType = "A" Then
                    ' An empty text value is stored as a single space; a value longer than the
                    ' field is cut to the field size, e.g. 15 characters into a 10-character field
                    ' keeps the first 10.
                    If asValues(i) = "" Then
                        campo.Value = " "
                    ElseIf (campo.Size < asValues(i).Length) Then
                        campo.Value = asValues(i).Substring(0, campo.Size)
                    Else
                        campo.Value = asValues(i)
                    End If
                ElseIf fieldType = "0" Then
                    If (IsNumeric(asValues(i))) Then
                        ' CInt rounds to an integer, e.g. "2.6" stores 3; non-numeric input stores
                        ' 0 for every numeric code.
                        campo.Value = CInt(asValues(i))
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "1" Then
                    If (IsNumeric(asValues(i))) Then
                        ' Codes 1 to 6 round through Format to that many decimals, e.g. "3.14159"
                        ' with code "2" becomes "3.14" before it is stored in the double field.
                        campo.Value = Format(CDbl(asValues(i)), "##0.0")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "2" Then
                    If (IsNumeric(asValues(i))) Then
                        campo.Value = Format(CDbl(asValues(i)), "##0.00")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "3" Then
                    If (IsNumeric(asValues(i))) Then
                        campo.Value = Format(CDbl(asValues(i)), "##0.000")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "4" Then
                    If (IsNumeric(asValues(i))) Then
                        campo.Value = Format(CDbl(asValues(i)), "##0.0000")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "5" Then

                    If (IsNumeric(asValues(i))) Then
                        campo.Value = Format(CDbl(asValues(i)), "##0.00000")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "6" Then

                    If (IsNumeric(asValues(i))) Then
                        campo.Value = Format(CDbl(asValues(i)), "##0.000000")
                    Else
                        campo.Value = 0
                    End If
                ElseIf fieldType = "9" Then
                    If (IsNumeric(asValues(i))) Then
                        ' Code "9" stores the full double without rounding.
                        campo.Value = CDbl(asValues(i))
                    Else
                        campo.Value = 0
                    End If
                End If
            Next

            ' Types with no branch here leave the field empty, but the row is still written.
            rsObretor.Update()

            ' Every 500,000 rows the recordset and database are closed, the export database is
            ' compacted into a temporary copy, and both are reopened, so later
            ' rows keep being added to the same OBRETOR table.
            If (numRecord Mod 500000) = 0 Then
                rsObretor.Close()
                _dbsbase.Close()
                Dim dbOrigine As String = _dbExportPath
                ' The temporary copy sits beside the source in BasePath; an old copy is deleted
                ' first so the compaction has a free target.
                Dim dbTemp As String = _basePath & "temp" & _dbName
                If File.Exists(dbTemp) Then
                    File.Delete(dbTemp)
                End If
                AccessInterface.CompactDatabase(dbOrigine, dbTemp)
                ' Reopens through the same workspace, so the database and the recordset are
                ' replaced in the fields the rest of the loop uses.
                _dbsbase = _wrkBase.OpenDatabase(dbOrigine)
                rsObretor = _dbsbase.OpenRecordset("OBRETOR", RecordsetTypeEnum.dbOpenTable)
            End If
            RaiseEvent ProgressStatus(numRecord, dimensioneTotaleFile, currentDimension)
        Loop
        rsObretor.Close()
        ' Closing here means callers must not use _dbsbase after insertRows; the Finally blocks
        ' close only the workspace and the reader.
        _dbsbase.Close()
    End Sub

    Private Sub esportaDati()
        ' A new DBEngine per export; the workspace made from it is stored in _wrkBase so
        ' insertRows can reopen the database.
        Dim dbEng As DAO.DBEngine = New DBEngine

        Try

            _wrkBase = dbEng.CreateWorkspace("AreaLavoroJet", "admin", "", WorkspaceTypeEnum.dbUseJet)

            ' For etyI the path set by the two-argument Export is used as is and no file is
            ' deleted.
            If _exportType <> Globals.exportType.etyI Then
                createDestDBPath(True)
            End If

            '* Create a new database.
            If (_dbExportPath <> "") Then
                ' The database is created encrypted with the given locale string; both create
                ' calls in this file use the same arguments.
                _dbsbase = _wrkBase.CreateDatabase(_dbExportPath, ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                DatabaseTypeEnum.dbEncrypt)
            End If

            _streamFileToProcess = New StreamReader(FileProcessPath)

            Dim rigaCampi As String

            ' The first line gives the type codes and the second the names; the order matters
            ' because creaTabellaGetInto reads _fieldsType.
            rigaCampi = _streamFileToProcess.ReadLine()
            DefinizioneCampi(rigaCampi) 'definizione Tipo Campo
            rigaCampi = _streamFileToProcess.ReadLine()
            creaTabellaGetInto(rigaCampi, True)
            insertRows()

            ' Runs after insertRows has closed the database, so the file is not open when it is
            ' compacted.
            AccessInterface.CompactDatabase(_dbExportPath)

        Finally
            ' cleanup
            If _wrkBase IsNot Nothing Then
                ' Closing the workspace here happens on success and on failure alike; the reader
                ' is then closed even if an earlier step threw.
                _wrkBase.Close()
            End If

            If Not _streamFileToProcess Is Nothing Then
                _streamFileToProcess.Close()
                _streamFileToProcess.Dispose()
            End If
        End Try

    End Sub


    Private Sub esportaDatiDaRete()
        Dim dbEng As DAO.DBEngine = New DBEngine

        Try

            _wrkBase = dbEng.CreateWorkspace("AreaLavoroJet", "admin", "", WorkspaceTypeEnum.dbUseJet)

            ' Every load type except ltyI recreates the database file. ltyI opens the existing
            ' file and appends rows to its OBRETOR table.
            If LoadType <> Globals.loadType.ltyI Then
                createDestDBPath(True)
                '* Create a new database.
                If (_dbExportPath <> "") Then
                    _dbsbase = _wrkBase.CreateDatabase(_dbExportPath, ";LANGID=0x0409;CP=1252;COUNTRY=0", _
                                                        DatabaseTypeEnum.dbEncrypt)
                End If
            Else
                ' False keeps the existing file so rows are appended to its data.
                createDestDBPath(False)
                'apertura database
                _dbsbase = _wrkBase.OpenDatabase(_dbExportPath)
            End If

            _streamFileToProcess = New StreamReader(FileProcessPath)

            Dim rigaCampi As String

            If LoadType = Globals.loadType.ltyI Then


                EliminaTabellaSeEsiste("periodo", _dbsbase)
                rigaCampi = _streamFileToProcess.ReadLine()
                DefinizioneCampi(rigaCampi) 'definizione Tipo Campo
                rigaCampi = _streamFileToProcess.ReadLine()
                ' False reads the names without adding the TableDef, so OBRETOR must already exist
                ' with matching fields.
                creaTabellaGetInto(rigaCampi, False)
                insertRows()
            Else

                ' The target file was just recreated, so OBRETOR is rebuilt from the header lines
                ' right after this.
                cancellaDati("OBRETOR")
                EliminaTabellaSeEsiste("periodo", _dbsbase)
                rigaCampi = _streamFileToProcess.ReadLine()
                DefinizioneCampi(rigaCampi) 'definizione Tipo Campo
                rigaCampi = _streamFileToProcess.ReadLine()
                creaTabellaGetInto(rigaCampi, True)
                insertRows()
                ' Only the rebuild path compacts at the end; the append path leaves the file as
                ' insertRows left it.
                AccessInterface.CompactDatabase(_dbExportPath)
            End If

        Finally
            ' cleanup
            If _wrkBase IsNot Nothing Then
                _wrkBase.Close()
            End If

            If Not _streamFileToProcess Is Nothing Then
                _streamFileToProcess.Close()
                _streamFileToProcess.Dispose()
            End If
        End Try

    End Sub
End Class
