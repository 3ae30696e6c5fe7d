' Builds a report form over the OBRETOR table. It registers six filters in the filter panel and
' turns each filled filter control into an SQL condition string. It chooses the detail and summary
' report files from the current report index. It also fills the lookup lists behind the code
' filters with the distinct code/description pairs found in OBRETOR. creaPannelloFiltri must
' declare a filter under the same caption that getFiltro and the lookup handler match on, or that
' filter produces no condition or list.
Option Strict Off
Option Explicit On 

Public Class frmReportVoli

    Protected Overrides Sub creaPannelloFiltri()

        ' The database file is looked for in the application's startup folder, joined with a
        ' backslash to Globals.DB_TOP_NAME.
        DatabasePath = Application.StartupPath & "\" & Globals.DB_TOP_NAME

        Dim strNomeFiltri() As String

        With DG_PannelloFiltri

            ' The date filter uses the mask "00/00/00", so each bound is typed as three two-digit
            ' groups.
            .AddFiltro("Data Partenza", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro1")
            .AddFiltroCombo("Codice Servizio", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro2")
            .AddFiltroCombo("Destinazione", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro4")
            .AddFiltroCombo("Partenza", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro5")
            .AddFiltroCombo("Arrivo", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro6")

            ' Unlike the lookup-backed combos above, this one offers only the fixed choices YES
            ' and NO.
            .AddFiltroCombo("Vuoto per pieno", New String() {"YES", "NO"}, "DG_ControlloFiltro3", False, False, True)

            ' ReDim to -1 gives a zero-length array, so the composer receives an empty array
            ' rather than Nothing.
            ReDim strNomeFiltri(-1)

            .DG_ComponiPannelloFiltri(strNomeFiltri)
        End With


    End Sub

    ''' <summary>
    ''' Picks the builder by the caption shown in the filter's combo. Only the two getFiltroText
    ''' cases receive Utilizzato, so every other case leaves it as the caller passed it.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean) As String
        Dim strFiltroSql As String

        Dim strFiltro As String = ctrlFiltro.DG_Cmb_Filtro.Text

        Select Case strFiltro

            Case "Data Partenza"
                ' The caption says departure date, but the range is applied to the Inizio column,
                ' with both text boxes passed as the two bounds.
                strFiltroSql = getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Codice Servizio"
                strFiltroSql = getFiltroText("Obretor", "Servizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Destinazione"
                strFiltroSql = getFiltroText("Obretor", "Dest", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)

            Case "Partenza"
                ' Partenza and Arrivo compare only the first text box against the code column, not
                ' the descriptive one.
                strFiltroSql = getFiltroSingoloText("Obretor", "Cod Partenza", ctrlFiltro.DG_TextFiltro1.DG_Text.Text)

            Case "Arrivo"
                strFiltroSql = getFiltroSingoloText("Obretor", "Cod Arrivo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text)

            Case "Vuoto per pieno"
                ' Upper-casing makes the choice case-insensitive: "yes" becomes "YES" and yields
                ' VP = "Y".
                Dim str As String = ctrlFiltro.DG_TextFiltro1.DG_Combo.Text.ToUpper

                Select Case str
                    Case "YES"
                        strFiltroSql = getFiltroSingoloText("Obretor", "VP", "Y")

                    Case "NO"
                        strFiltroSql = getFiltroSingoloText("Obretor", "VP", "N")

                    ' Any other text, including an empty combo, returns an empty condition.
                    Case Else
                        strFiltroSql = ""

                End Select

            ' An unrecognised caption also returns an empty string.
            Case Else
                strFiltroSql = ""
        End Select

        Return strFiltroSql

    End Function

    Protected Overrides Sub setReportFiles()

        ' Index values other than these two set no file names and no report flags.
        Select Case _reportIndex

            Case Globals.EnumReportTop.ertOrdinamentoData
                ' Date ordering has only a detail report, so the summary flag stays as it was.
                _reportFileDettaglio = "top_voli_data.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True

            Case Globals.EnumReportTop.ertOrdinamentoOperatoreServizio
                _reportFileDettaglio = "top_voli_ope_servizio.rpt"
                _reportFileRiepilogo = "top_voli_ope_servizio_riep.rpt"
                Me.DG_PannelloFiltri.ReportDettaglio = True
                Me.DG_PannelloFiltri.ReportRiepilogo = True

        End Select

    End Sub

    Private Sub frmReportVoli_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' The tax-exclusion checkbox is hidden because no filter here uses it.
        Me.DG_PannelloFiltri.CkbEscTasse.Visible = False

    End Sub

    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        Dim DTRecuperoDati As DataTable
        Dim NRighe As Integer
        Dim GrigliaReport As GrigliaReport

        GrigliaReport = New GrigliaReport
        ' The lookup grid reads TOP1.MDB, named directly here rather than through DatabasePath.
        GrigliaReport.TipoMdb = "TOP1.MDB"

        DTRecuperoDati = New DataTable
        NRighe = 0

        ' The grid is hosted inside the search form supplied by the panel's event.
        GrigliaReport.Parent = FormRicerca

        Select Case NomeFiltro

            Case "Codice Servizio"
                GrigliaReport.DG_AggiungiColonna("Servizio", "Servizio", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, True, "BOTTONE")
                ' DISTINCT lists each code once however many OBRETOR rows carry it.
                GrigliaReport.SetSqlString = "SELECT DISTINCT Servizio, descrizione " _
                                           & " FROM OBRETOR ORDER BY servizio"

            Case "Destinazione"
                GrigliaReport.DG_AggiungiColonna("Dest", "Dest", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.DG_AggiungiColonna("Descrizione dest", "Descrizione dest", "String", True, 0, False, False, False, True, "BOTTONE")
                ' Brackets are needed because the column name contains a space.
                GrigliaReport.SetSqlString = "SELECT DISTINCT dest, [descrizione dest] " _
                                           & " FROM OBRETOR ORDER BY dest"

            Case "Partenza"
                GrigliaReport.DG_AggiungiColonna("Cod Partenza", "Cod Partenza", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.DG_AggiungiColonna("Partenza", "Partenza", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.SetSqlString = "SELECT DISTINCT [Cod Partenza], Partenza FROM OBRETOR " _
                                           & "ORDER BY [Cod Partenza]"

            Case "Arrivo"
                GrigliaReport.DG_AggiungiColonna("Cod Arrivo", "Cod Arrivo", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.DG_AggiungiColonna("Arrivo", "Arrivo", "String", True, 0, False, False, False, True, "BOTTONE")
                GrigliaReport.SetSqlString = "SELECT DISTINCT [Cod Arrivo], Arrivo FROM OBRETOR " _
                                           & "ORDER BY [Cod Arrivo]"

        End Select

        ' LeggiDati fills DTRecuperoDati and returns a row count, with -1 signalling a database
        ' error.
        NRighe = GrigliaReport.LeggiDati(DTRecuperoDati)

        ' Both the error case and the empty case show a message and return before PopolaGriglia,
        ' so the grid is never filled with an empty table.
        If NRighe = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
            Exit Sub

        ElseIf NRighe = 0 Then
            MessageBox.Show("Il database non contiene record")
            Exit Sub
        End If

        GrigliaReport.PopolaGriglia(DTRecuperoDati)

    End Sub

End Class
