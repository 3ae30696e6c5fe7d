Imports BraraNex.Obretor.DataAccess

''' <summary>
''' Inputs of the period of an archive (Elabora su, Periodo, N° periodi, Da). On confirm it builds
''' table Periodo: one row (ID, Periodo) for each OBRETOR row and each period k = 1..N its date
''' falls in, period k running from Da plus k-1 lengths to Da plus k lengths. When the archive
''' already holds the table, frmPeriodoPrecedente asks whether to keep it.
''' </summary>
Public Class frmPeriodo
    Inherits System.Windows.Forms.Form

    ''' <summary>
    ''' These texts are both the items of cmbPeriodo and the cases matched in LimitiPeriodi. Any
    ''' text that matches none of them is taken as a month there.
    ''' </summary>
    Public Const GIORNO As String = "Giorno"
    Public Const SETTIMANA As String = "Settimana"
    Public Const MESE As String = "Mese"
    Public Const ANNO As String = "Anno"

    Private ReadOnly _archivio As String
    Private ReadOnly _tipo As Globals.EnumTipoPeriodo
    Friend ReadOnly cmbElaboraSu As New ComboBox With {.Name = "cmbElaboraSu", .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
    Friend ReadOnly cmbPeriodo As New ComboBox With {.Name = "cmbPeriodo", .DropDownStyle = ComboBoxStyle.DropDownList, .Width = 160}
    Friend ReadOnly numPeriodi As New NumericUpDown With {.Name = "numPeriodi", .Minimum = 1, .Maximum = 1000, .Width = 160}
    Friend ReadOnly dtpDa As New DateTimePicker With {.Name = "dtpDa", .Format = DateTimePickerFormat.Short, .Width = 160}

    Public Sub New(ByVal archivio As String, ByVal tipo As Globals.EnumTipoPeriodo)
        _archivio = archivio
        _tipo = tipo
        Me.Text = "Periodo"
        Me.FormBorderStyle = FormBorderStyle.FixedDialog
        Select Case tipo
            Case Globals.EnumTipoPeriodo.etpTuttiPRA, Globals.EnumTipoPeriodo.etpPratiche
                cmbElaboraSu.Items.AddRange(New String() {Globals.PRENOTAZIONE_PRA, Globals.INIZIO_PRA, Globals.INIZIO_FINE_PRA})
            Case Globals.EnumTipoPeriodo.etpTuttiESP, Globals.EnumTipoPeriodo.etpEspletamenti
                cmbElaboraSu.Items.AddRange(New String() {Globals.PRENOTAZIONE_ESP, Globals.INIZIO_ESP, Globals.INIZIO_FINE_ESP})
            Case Else
                cmbElaboraSu.Items.AddRange(New String() {Globals.EMISSIONE, Globals.INIZIO})
        End Select
        cmbPeriodo.Items.AddRange(New String() {GIORNO, SETTIMANA, MESE, ANNO})
        ' Both combos get a selection up front, so Conferma always reads a non-empty Elabora su
        ' and Periodo.
        cmbElaboraSu.SelectedIndex = 0
        cmbPeriodo.SelectedItem = MESE
        Dim griglia As New TableLayoutPanel With {.ColumnCount = 2, .Dock = DockStyle.Fill, .AutoSize = True}
        Dim conferma As New Button With {.Name = "btnConferma", .Text = "Conferma", .Width = 160}
        AddHandler conferma.Click, AddressOf Conferma_Click
        For Each riga As Object() In New Object()() {New Object() {"Elabora su", cmbElaboraSu}, New Object() {"Periodo", cmbPeriodo},
                                                    New Object() {"N° periodi", numPeriodi}, New Object() {"Da", dtpDa}, New Object() {"", conferma}}
            griglia.Controls.Add(New Label With {.Text = CStr(riga(0)), .AutoSize = True})
            griglia.Controls.Add(DirectCast(riga(1), Control))
        Next
        Me.Controls.Add(griglia)
        Me.ClientSize = New Size(300, 160)
    End Sub

    Private Sub Conferma_Click(ByVal sender As Object, ByVal e As EventArgs)
        ' A table left by an earlier run is offered first. Yes closes and keeps that table without
        ' saving the settings. Cancel keeps the window open. Any other result, such as No, goes on
        ' to rebuild the table.
        If AccessManager.IsTablePresent(_archivio, Globals.TBL_PERIODO) Then
            Using domanda As New frmPeriodoPrecedente With {.TipoElaborazionePeriodo = _tipo}
                Select Case domanda.ShowDialog(Me)
                    Case DialogResult.Yes
                        Me.Close()
                        Return
                    Case DialogResult.Cancel
                        Return
                End Select
            End Using
        End If
        ' ToShortDateString drops the picker's time of day, so period 1 starts at midnight. The
        ' text is read back with CDate under the same culture.
        Dim valori As New AppSettings.PeriodoStruct With {.ElaboraSu = cmbElaboraSu.Text, .Periodo = cmbPeriodo.Text,
                                                          .NumeroPeriodi = CInt(numPeriodi.Value), .DataInizio = dtpDa.Value.ToShortDateString()}
        ' The table is rebuilt before the settings are saved, so an exception while building it
        ' leaves AppSettings unsaved.
        CreaTabellaPeriodo(_archivio, valori)
        ' The same grouping of tipo as in the constructor, so the values go back to the archive
        ' whose choices were shown.
        Select Case _tipo
            Case Globals.EnumTipoPeriodo.etpTuttiPRA, Globals.EnumTipoPeriodo.etpPratiche : AppSettings.Values.PeriodoPra = valori
            Case Globals.EnumTipoPeriodo.etpTuttiESP, Globals.EnumTipoPeriodo.etpEspletamenti : AppSettings.Values.PeriodoEsp = valori
            Case Else : AppSettings.Values.PeriodoBig = valori
        End Select
        AppSettings.SaveXML()
        Me.Close()
    End Sub

    ''' <summary>The starts of periods 1..N+1: period k runs from limiti(k - 1) to limiti(k).</summary>
    Private Shared Function LimitiPeriodi(ByVal valori As AppSettings.PeriodoStruct) As Date()
        Dim da As Date = CDate(valori.DataInizio)
        ' The array's upper bound is NumeroPeriodi, so it holds N+1 limits. For example, Da 1 Jan,
        ' Mese, N = 3 gives 1 Jan, 1 Feb, 1 Mar, 1 Apr.
        Dim limiti(valori.NumeroPeriodi) As Date
        For k As Integer = 0 To valori.NumeroPeriodi
            Select Case valori.Periodo
                Case GIORNO : limiti(k) = da.AddDays(k)
                Case SETTIMANA : limiti(k) = da.AddDays(7 * k)
                Case ANNO : limiti(k) = da.AddYears(k)
                ' Each limit is computed from Da, not from the previous limit, so month ends don't
                ' drift. Da 31 Jan gives 28 or 29 Feb, then 31 Mar. Mese and any unknown text land
                ' here.
                Case Else : limiti(k) = da.AddMonths(k)
            End Select
        Next
        Return limiti
    End Function

    ''' <summary>(Re)builds table Periodo of the archive from the period's values.</summary>
    Public Shared Sub CreaTabellaPeriodo(ByVal archivio As String, ByVal valori As AppSettings.PeriodoStruct)
        ' Start-end choices keep "Inizio" as the start field and add "Fine". Every other choice
        ' has no end field.
        Dim campoInizio As String = "Inizio"
        Dim campoFine As String = ""
        Select Case valori.ElaboraSu
            Case Globals.PRENOTAZIONE_PRA : campoInizio = "Data"
            Case Globals.PRENOTAZIONE_ESP : campoInizio = "Data prat"
            Case Globals.EMISSIONE : campoInizio = "Emesso"
            Case Globals.INIZIO_FINE_PRA, Globals.INIZIO_FINE_ESP : campoFine = "Fine"
        End Select
        Dim dbm As New DatabaseManager("Provider=Microsoft.Jet.OLEDB.4.0;Data Source=" & archivio & ";Persist Security Info=False", DBProviderEnum.Oledb)
        dbm.Open()
        Try
            ' The old table is dropped first so CREATE TABLE can't fail on a name already in use.
            ' These two statements run outside the transaction.
            If AccessManager.IsTablePresent(archivio, Globals.TBL_PERIODO) Then dbm.ExecNonQuery("DROP TABLE " & Globals.TBL_PERIODO)
            dbm.ExecNonQuery("CREATE TABLE " & Globals.TBL_PERIODO & " (ID LONG, Periodo LONG)")
            Dim righe As DataTable = Nothing
            ' The columns come back in a fixed order: 0 is ID, 1 is the start date, and 2 is the
            ' end date only when there is an end field.
            dbm.ExecQueryTable("SELECT ID, [" & campoInizio & "]" & If(campoFine = "", "", ", [" & campoFine & "]") & " FROM OBRETOR", righe)
            Dim limiti() As Date = LimitiPeriodi(valori)
            Dim trans As System.Data.Common.DbTransaction = dbm.CreateTransaction()
            For Each riga As DataRow In righe.Rows
                ' A row with no start date is left out of every period.
                If IsDBNull(riga(1)) Then Continue For
                Dim inizio As Date = CDate(riga(1))
                ' Without an end field, or with a null end, the row is a single date. It then
                ' falls in at most one period.
                Dim fine As Date = If(campoFine = "" OrElse IsDBNull(riga(2)), inizio, CDate(riga(2)))
                For k As Integer = 1 To valori.NumeroPeriodi
                    ' Period k covers dates from limiti(k-1) up to but not including limiti(k),
                    ' and a row counts wherever its span overlaps one. For example, with monthly
                    ' periods from 1 Jan, a row from 15 Jan to 10 Mar goes in periods 1, 2 and 3.
                    ' A row ending before Da, or starting on or after limiti(N), gets no row.
                    If inizio < limiti(k) AndAlso fine >= limiti(k - 1) Then
                        ' The "?" placeholders are positional, so the parameters must stay in the
                        ' order ID, then Periodo.
                        dbm.ExecNonQuery("INSERT INTO " & Globals.TBL_PERIODO & " (ID, Periodo) VALUES (?, ?)",
                                         New System.Data.Common.DbParameter() {dbm.CreateParameter("ID", riga(0).ToString()), dbm.CreateParameter("Periodo", k.ToString())}, trans)
                    End If
                Next
            Next
            ' The inserts are committed only after every row has been handled. An exception skips
            ' the commit, and the Finally block still closes the connection.
            trans.Commit()
        Finally
            dbm.Close()
        End Try
    End Sub

End Class
