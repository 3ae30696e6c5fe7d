''' <summary>
''' A DataGridView used as a pick-list and report grid. The caller sets TipoMdb and SetSqlString,
''' calls LeggiDati to fill a DataTable from a Jet database file, defines the columns with
''' DG_AggiungiColonna, then calls PopolaGriglia to copy the rows in by position. A click on a
''' first-column cell puts that row's key into DG_VariabiliComuni.ValoreDelCampoDiRicerca and closes
''' the hosting form. The caller reads the chosen value from that shared variable after the form
''' closes.
''' </summary>
Public Class GrigliaReport
    Inherits DataGridView
'Proprieta Pubbliche
    Private _tipoMdb As String
    ''' <summary>
    ''' Written only through SetSqlString and read only by LeggiDati, so it must be set before that
    ''' call.
    ''' </summary>
    Private _sql As String
   ''' <summary>
   ''' A database file name that LeggiDati joins to Application.StartupPath, not a full path.
   ''' </summary>
   Public Property TipoMdb As String
        Get
            Return _tipoMdb
        End Get
        Set(ByVal Value As String)
            _tipoMdb = Value
        End Set

    End Property
    Public WriteOnly Property SetSqlString As String
        Set(ByVal Value As String)
            _sql = Value
        End Set
    End Property
    Public Sub New()
        With Me
            .VirtualMode = False
            .ReadOnly = False
            .AllowUserToAddRows = False
            .AllowUserToOrderColumns = True
            .AllowUserToDeleteRows = False
            .AllowUserToResizeRows = False
            .RowHeadersVisible = False
            .RowTemplate.Height = 24
            .RowTemplate.MinimumHeight = 24
            .SelectionMode = DataGridViewSelectionMode.FullRowSelect
            .Dock = DockStyle.Fill
            'grafica
            .BackgroundColor = Color.FromArgb(234, 237, 243)
            .DefaultCellStyle.BackColor = System.Drawing.Color.White
            ' The grid starts with no columns. They come only from DG_AggiungiColonna, which must
            ' run before PopolaGriglia because Rows.Add needs columns.
            .ColumnCount = 0
            .Visible = True
            .Name = "Griglia"
        End With

    End Sub

    Private Sub GrigliaReport_CellClick(ByVal sender As Object, ByVal e As System.Windows.Forms.DataGridViewCellEventArgs) Handles Me.CellClick

        ' A header click has RowIndex -1, so this test keeps header clicks from selecting
        ' anything.
        If e.ColumnIndex = 0 AndAlso e.RowIndex >= 0 Then
            'L'utente seleziona la chiave primaria
            If Me(0, e.RowIndex).Value.ToString = Globals.FILTRO_VALUE_EMPTY Then
                DG_VariabiliComuni.ValoreDelCampoDiRicerca = " "
            Else
                DG_VariabiliComuni.ValoreDelCampoDiRicerca = Me(0, e.RowIndex).Value.ToString
            End If
            ' The grid must sit directly on a Form. DirectCast throws an InvalidCastException if
            ' Parent is any other container.
            Dim Container As Form = DirectCast(Me.Parent, Form)
            Container.Close()

        End If
    End Sub
    ''' <summary>
    ''' Bottone picks the column kind: "NO" gives a text column, "BOTTONE" a button column and
    ''' "CHECK" a check box column. Any other value adds no column.
    ''' </summary>
    Public Sub DG_AggiungiColonna(ByVal Nome As String,
                                   ByVal Titolo As String,
                                   Optional ByVal Tipo As String = "String",
                                   Optional ByVal SolaLettura As Boolean = False,
                                   Optional ByVal Lunghezza As Int32 = 0,
                                   Optional ByVal PermettiNull As Boolean = False,
                                   Optional ByVal Unico As Boolean = False,
                                   Optional ByVal Invisibile As Boolean = False,
                                   Optional ByVal BloccatoSullaGriglia As Boolean = False,
                                   Optional ByVal Bottone As String = "NO",
                                   Optional ByVal CampoEsterno As Boolean = False,
                                   Optional ByVal TabellaCollegata As String = "",
                                   Optional ByVal NomeChiaveTabellaPrincipale As String = "",
                                   Optional ByVal NomeChiaveTabellaCollegata As String = "",
                                   Optional ByVal ChiaveRicercaComposta As String = "",
                                   Optional ByVal PrimaDellaChiaveTabellaCollegata As String = "",
                                   Optional ByVal DopoLaChiaveTabellaCollegata As String = "",
                                   Optional ByVal Larghezza As Integer = -1,
                                   Optional ByVal Combo As Boolean = False)

        'In base al tipo di controllo aggiunto definisco i 2 dati
        Dim MyColonna As DataColumn
        Dim MyColonnaButton As DataGridViewButtonColumn
        Dim MyColonnaCheckBox As DataGridViewCheckBoxColumn
        Select Case Bottone
            Case "NO"
                ' The grid gets only the name and caption of this DataColumn, through
                ' Columns.Add(name, header), which creates a text box column.
                MyColonna = New DataColumn
                With MyColonna
                    .ColumnName = Nome
                    .Caption = Titolo
                    ' Tipo is appended to "System.", so "Int32" becomes System.Int32. Type.GetType
                    ' returns Nothing for a name it cannot resolve.
                    .DataType = System.Type.GetType("System." & Tipo)
                    .ReadOnly = SolaLettura
                    .AllowDBNull = PermettiNull
                    .Unique = Unico
                    If Lunghezza > 0 Then .MaxLength = Lunghezza
                    Columns.Add(.ColumnName, .Caption)
                End With

            Case "BOTTONE"
                MyColonnaButton = New DataGridViewButtonColumn
                With MyColonnaButton
                    .Name = Nome
                    .HeaderText = Titolo
                    .ValueType = System.Type.GetType("System." & Tipo)
                    .ReadOnly = SolaLettura
                    .FlatStyle = FlatStyle.Standard
                    .DefaultCellStyle.Alignment = DataGridViewContentAlignment.MiddleLeft
                    Select Case Nome
                        ' Only a column named "prakey" gets a green style, and its selection
                        ' colour stays green too.
                        Case "prakey"
                            .DefaultCellStyle.BackColor = Color.Green
                            .DefaultCellStyle.ForeColor = Color.White
                            .DefaultCellStyle.SelectionBackColor = Color.Green
                        Case Else
                    End Select
                    .DefaultCellStyle.Padding = New System.Windows.Forms.Padding(2, 2, 3, 2)
                    Columns.Add(MyColonnaButton)
                End With

            Case "CHECK"
                MyColonnaCheckBox = New DataGridViewCheckBoxColumn
                With MyColonnaCheckBox
                    .Name = Nome
                    .HeaderText = Titolo
                    .ValueType = System.Type.GetType("System." & Tipo)
                    .ReadOnly = SolaLettura
                    ' Check cells hold the strings "S" and "N" rather than Booleans.
                    .TrueValue = "S"
                    .FalseValue = "N"
                    .ThreeState = False
                    Columns.Add(MyColonnaCheckBox)
                End With
        End Select
    End Sub
    ''' <summary>
    ''' Cells are addressed by the table's row index from zero, so the grid is expected to start
    ''' with no rows. The grid columns line up with the table columns by position, and the grid
    ''' needs at least as many columns as the table.
    ''' </summary>
    Public Sub PopolaGriglia(ByVal _mydt As DataTable)
        Dim Riga As Integer
        Dim Colonna As Integer
        For Riga = 0 To _mydt.Rows.Count - 1
            Me.Rows.Add()
            For Colonna = 0 To _mydt.Columns.Count - 1
                If Colonna = 0 Then 'è la chiave primaria dove inserisco il codice esadecimale.
                    ' A blank first-column value, including one that is only spaces, becomes the
                    ' marker so that a click can still return it.
                    If Trim(_mydt.Rows(Riga)(Colonna).ToString) = "" Then
                        Me(Colonna, Riga).Value = Globals.FILTRO_VALUE_EMPTY
                    Else
                        Me(Colonna, Riga).Value = _mydt.Rows(Riga)(Colonna).ToString
                    End If
                Else
                    Me(Colonna, Riga).Value = _mydt.Rows(Riga)(Colonna).ToString
                End If
            Next
        Next
        ' Columns are sized once, after all rows are in, and only the visible cells are measured.
        Me.AutoResizeColumns(DataGridViewAutoSizeColumnsMode.DisplayedCells)
    End Sub

    ''' <summary>
    ''' The result is whatever ExecQueryTable returns, or -1 if the query throws. For example,
    ''' TipoMdb "dati.mdb" opens StartupPath\dati.mdb. Because db.Open is outside the Try, a failure
    ''' to open reaches the caller as an exception rather than as -1.
    ''' </summary>
    Public Function LeggiDati(ByRef _mydt As DataTable) As Int32
        Dim db As BraraNex.Obretor.DataAccess.DatabaseManager = New BraraNex.Obretor.DataAccess.DatabaseManager("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" _
                                                                                       & Application.StartupPath & "\" & _tipoMdb & ";Persist Security Info=False",
                                                                                    BraraNex.Obretor.DataAccess.DBProviderEnum.Oledb)
        db.Open()

        Try
            LeggiDati = db.ExecQueryTable(_sql, _mydt)
        Catch ex As Exception
           LeggiDati = -1
        Finally
            ' Finally closes the connection after both a successful and a failed query.
            db.Close()
        End Try
    End Function

End Class
