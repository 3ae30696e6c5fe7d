' Builds the espletamenti statistics window on top of a base form that supplies DG_PannelloFiltri,
' getFiltroData, getFiltroText and the _reportFile fields. creaPannelloFiltri registers the filter
' labels. getFiltro turns each filled filter row back into a column of OBRETOR. setReportFiles
' picks the .rpt files and report kinds for _reportIndex. The label text is the shared key between
' these parts: the same strings are matched in getFiltro and in the search-list handler, so a
' label must be spelled the same way in all three places. Tipo servizio is the one fixed-list
' filter, and getTipoServizioSQL turns its captions into one-letter codes before they reach
' getFiltroText.
Imports BraraNex.Obretor.Common.DG_FunzioniComuni
Imports CrystalDecisions.CrystalReports.Engine

''' <summary>
''' Statistics window for espletamenti. It builds the filter panel, turns each filter into a
''' condition on table OBRETOR, and picks the Crystal Reports files for the selected statistic.
''' </summary>
Public Class frmReportEspletamenti

    ''' <summary>
    ''' Overrides the base hook that fills the filter panel. Every label added here is matched
    ''' later, word for word, by getFiltro and by the search-list handler.
    ''' </summary>
    Protected Overrides Sub creaPannelloFiltri()
        ' Builds the database path from the executable's folder plus Globals.DB_ESP_NAME, so
        ' changing the file name is done in Globals, not here.
        DatabasePath = Application.StartupPath & "\" & Globals.DB_ESP_NAME
        With DG_PannelloFiltri
            ' Date filters pass the "00/00/00" mask and no list source. Only the first three date
            ' rows also get an explicit control name (DG_ControlloFiltro1 to 3); the two pratica
            ' dates leave that argument empty.
            .AddFiltro("Data pratica", _
                  DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", , , , , , _
                  "DG_ControlloFiltro1", False)
            .AddFiltro("Inizio espletamento", _
                    DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", , , , , , _
                    "DG_ControlloFiltro2", False)
            .AddFiltro("Fine espletamento", _
                    DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", , , , , , _
                    "DG_ControlloFiltro3", False)
            .AddFiltro("Inizio pratica", _
                    DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", , , , , , _
                     , False)
            .AddFiltro("Fine pratica", _
                     DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", , , , , , _
                    , False)
            ' List filters pass ValTipoFiltro.Lista, an empty default and the source name
            ' "Obretor". Agenzia, Promotore and Gruppo/Network are the rows that also get an
            ' explicit control name (DG_ControlloFiltro4 to 6).
            .AddFiltroCombo("Agenzia", _
                     DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                     "DG_ControlloFiltro4", False)
            .AddFiltroCombo("Promotore", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       "DG_ControlloFiltro5", False)
            .AddFiltroCombo("Gruppo/Network", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       "DG_ControlloFiltro6", False)
            .AddFiltroCombo("Cliente", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Categoria cliente", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Zona cliente", _
                   DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                    , False)
            .AddFiltroCombo("Attività cliente", _
                     DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                      , False)
            .AddFiltroCombo("Cod.Statistico espletamento", _
                     DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                      , False)
            .AddFiltroCombo("Cod.Statistico 1 pratica", _
                    DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                     , False)
            .AddFiltroCombo("Cod.Statistico 2 pratica", _
                    DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                     , False)
            .AddFiltroCombo("Cod.Descrittivo 2 espletamento", _
                         DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                          , False)
            .AddFiltroCombo("Operatore", _
                          DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                           , False)
            .AddFiltroCombo("Categoria operatore", _
                         DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                          , False)
            .AddFiltroCombo("Zona operatore", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Attività operatore", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Voucher", _
                  DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                   , False)
            .AddFiltroCombo("Categoria voucher", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Zona voucher", _
                       DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                        , False)
            .AddFiltroCombo("Attività voucher", _
                      DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                       , False)
            .AddFiltroCombo("Programma", _
                    DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                     , False)
            ' Unlike the other list filters, this row uses the overload that takes a fixed array
            ' of captions. Each caption must match a Case in getTipoServizioSQL exactly, or it is
            ' translated to the same value as "Tutti".
            .AddFiltroCombo("Tipo servizio", _
                     New String() {"Escludi Big", "Tutti", "ADV", "BIG", "GRP", "TOP"}, _
                      , False)
            .AddFiltroCombo("Filiale", _
                    DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", , , , , _
                     , False)

            ' An empty array is handed to DG_ComponiPannelloFiltri, so no filiale names are
            ' supplied when the panel is composed.
            Dim filiali() As String = {}
            .DG_ComponiPannelloFiltri(filiali)
        End With

    End Sub


    ''' <summary>
    ''' Called once per filter row. It returns the condition text built by getFiltroData or
    ''' getFiltroText for the OBRETOR column that belongs to the row's label. Utilizzato is passed
    ''' by reference and is forwarded only to getFiltroText, so date rows and unmatched labels leave
    ''' it as the caller set it.
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean) As String
        Dim fltTipoServizioDa As String
        Dim fltTipoServizioA As String
        ' The label chosen in the row's combo selects the branch. The two text boxes of the row
        ' hold the lower and upper values handed on as the range.
        Select Case ctrlFiltro.DG_Cmb_Filtro.Text
            Case "Data pratica"
                ' Date labels map to columns whose names differ from the label: "Data pratica"
                ' uses "Data prat", and "Inizio espletamento" uses plain "Inizio".
                Return getFiltroData("Obretor", "Data prat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Inizio pratica"
                Return getFiltroData("Obretor", "Inizio pr", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Fine pratica"
                Return getFiltroData("Obretor", "Fine pr", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Inizio espletamento"
                Return getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Fine espletamento"
                Return getFiltroData("Obretor", "Fine", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Agenzia"
                ' Text labels also map to their own column names, for example "Promotore" to
                ' "Promotore CL pratica", "Gruppo/Network" to "Gruppo OP" and "Cod.Descrittivo 2
                ' espletamento" to "dest2". A renamed column in OBRETOR must be changed here and
                ' in the search handler's SQL.
                Return getFiltroText("Obretor", "Agenzia", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Promotore"
                Return getFiltroText("Obretor", "Promotore CL pratica", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Gruppo/Network"
                Return getFiltroText("Obretor", "Gruppo OP", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cliente"
                Return getFiltroText("Obretor", "Cliente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria cliente"
                Return getFiltroText("Obretor", "cat cl", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona cliente"
                Return getFiltroText("Obretor", "zona cl", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività cliente"
                Return getFiltroText("Obretor", "att cl", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico espletamento"
                Return getFiltroText("Obretor", "stat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 1 pratica"
                Return getFiltroText("Obretor", "stat pr", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 2 pratica"
                Return getFiltroText("Obretor", "stat 2 pr", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Descrittivo 2 espletamento"
                Return getFiltroText("Obretor", "dest2", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Operatore"
                Return getFiltroText("Obretor", "operatore", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria operatore"
                Return getFiltroText("Obretor", "cat op", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona operatore"
                Return getFiltroText("Obretor", "zona op", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività operatore"
                Return getFiltroText("Obretor", "att op", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Voucher"
                Return getFiltroText("Obretor", "voucher", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria voucher"
                Return getFiltroText("Obretor", "cat vo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona voucher"
                Return getFiltroText("Obretor", "zona vo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività voucher"
                Return getFiltroText("Obretor", "att vo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Filiale"
                Return getFiltroText("Obretor", "filiale", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Programma"
                Return getFiltroText("Obretor", "programma", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            ' This branch reads the two combos' SelectedItem instead of the text boxes, because
            ' this row was built from a fixed caption list.
            Case "Tipo servizio"
                fltTipoServizioDa = ""
                fltTipoServizioA = ""
                ' SelectedItem is Nothing when the user picked nothing. Testing it first avoids
                ' calling ToString on Nothing and leaves that bound empty.
                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    fltTipoServizioDa = ""
                Else
                    fltTipoServizioDa = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString()

                End If
                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    fltTipoServizioA = ""
                Else
                    fltTipoServizioA = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString()

                End If

                ' Both bounds are translated before use against column "T". For example, "ADV" to
                ' "TOP" becomes "A" to "T", "BIG" to "BIG" becomes "B" to "B", and "Escludi Big"
                ' passes the text "<>B".
                Return getFiltroText("Obretor", "T", getTipoServizioSQL(fltTipoServizioDa), getTipoServizioSQL(fltTipoServizioA), Utilizzato)
        End Select
        ' Reached only for a label with no Case above. It returns an empty string and does not
        ' assign Utilizzato.
        Return ""
    End Function

    ''' <summary>
    ''' Maps a Tipo servizio caption to the code stored in column T. The match is exact and
    ''' case-sensitive, so a caption edited in creaPannelloFiltri but not here falls into Case Else.
    ''' </summary>
    Private Function getTipoServizioSQL(ByVal descrizione As String) As String
        Select Case descrizione
            Case "Escludi Big"
                ' The returned value carries its own "<>" operator, so this choice reaches
                ' getFiltroText as the text "<>B" and not as a plain code.
                Return "<>B"


            ' "Tutti" returns the same value as an empty or unselected combo, so choosing it is
            ' treated like choosing nothing.
            Case "Tutti"
                Return ""


            Case "ADV"
                Return "A"


            Case "BIG"
                Return "B"


            Case "GRP"
                Return "G"


            Case "TOP"
                Return "T"


            ' Any other caption, including the empty string from an unselected combo, also returns
            ' the empty string.
            Case Else
                Return ""

        End Select

    End Function

    ''' <summary>
    ''' Sets the report file names and tells DG_PannelloFiltri which report kinds (dettaglio,
    ''' riepilogo, grafico) the selected statistic offers.
    ''' </summary>
    Protected Overrides Sub setReportFiles()
        ' Each Case assigns only the file fields for the kinds it enables, and sets flags only to
        ' True. Fields and flags it does not touch keep whatever they held before, and an index
        ' with no Case changes nothing.
        Select Case _reportIndex
            Case Globals.EnumReportEspletamenti.ereCentroCosto

                _reportFileDettaglio = "esp_cli_cdc.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.erePeriodo
                _reportFileDettaglio = "esp_periodo_periodi.rpt"

                DG_PannelloFiltri.ReportDettaglio = True
            ' This statistic and ereAgenziaCatOperatore are the cases that enable all three kinds,
            ' so they set all three file fields.
            Case Globals.EnumReportEspletamenti.ereZonaProvVoucher
                _reportFileDettaglio = "esp_zon_prv_dov.rpt"
                _reportFileRiepilogo = "esp_zon_prv_dov_riep.rpt"
                _reportFileGrafico = "esp_zon_prv_dov_graf.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
                DG_PannelloFiltri.ReportGrafico = True

            Case Globals.EnumReportEspletamenti.ereCommessa
                _reportFileDettaglio = "esp_cli_commessa.rpt"
                DG_PannelloFiltri.ReportDettaglio = True

            Case Globals.EnumReportEspletamenti.ereCategoriaOperatore
                _reportFileDettaglio = "esp_cat_ope.rpt"
                DG_PannelloFiltri.ReportDettaglio = True

            ' Only dettaglio and riepilogo are enabled here, so _reportFileGrafico is not
            ' assigned.
            Case Globals.EnumReportEspletamenti.ereZonaProvVoucherCli
                _reportFileDettaglio = "esp_zon_prv_dov2.rpt"
                _reportFileRiepilogo = "esp_zon_prv_dov2_riep.rpt"


                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True


            Case Globals.EnumReportEspletamenti.ereProgrammaOperatore

                _reportFileDettaglio = "esp_prg_ope.rpt"
                DG_PannelloFiltri.ReportDettaglio = True


            ' A chart-only statistic: it sets _reportFileGrafico and the grafico flag and nothing
            ' else.
            Case Globals.EnumReportEspletamenti.ereGraficoFiliali

                _reportFileGrafico = "esp_gra_filiali.rpt"
                DG_PannelloFiltri.ReportGrafico = True

            ' The detail view uses the file with the "_dett" suffix, and the chart view uses the
            ' file without it.
            Case Globals.EnumReportEspletamenti.erePeriodoCodStatistico

                _reportFileDettaglio = "esp_periodi_stat_dett.rpt"
                _reportFileGrafico = "esp_periodi_stat.rpt"

                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportEspletamenti.ereZonaProvCliVoucher
                _reportFileDettaglio = "esp_periodo_z_prov_cli_vo.rpt"

                DG_PannelloFiltri.ReportDettaglio = True

            ' Only a riepilogo file is set here. ereZonaProvCli below follows the same pattern.
            Case Globals.EnumReportEspletamenti.erePeriodoDestClienti
                _reportFileRiepilogo = "esp_dest_cli_periodi.rpt"
                DG_PannelloFiltri.ReportRiepilogo = True

            Case Globals.EnumReportEspletamenti.ereZonaProvCli
                _reportFileRiepilogo = "esp_zon_prv_cli.rpt"
                DG_PannelloFiltri.ReportRiepilogo = True

            Case Globals.EnumReportEspletamenti.ereAgenziaCatOperatore
                _reportFileDettaglio = "esp_agz_cat_ope_dett.rpt"
                _reportFileRiepilogo = "esp_agz_cat_ope.rpt"
                _reportFileGrafico = "esp_agz_cat_ope_sint.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportEspletamenti.erePeriodoOperatore
                _reportFileDettaglio = "esp_periodi_operatore.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereCatOperatoreAgenzia
                _reportFileDettaglio = "esp_cat_ope_agz_dett.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereVendutoDest2
                _reportFileDettaglio = "esp_dest2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereVendutoStat1
                _reportFileDettaglio = "esp_codstat1.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereVendutoStat2
                _reportFileDettaglio = "esp_codstat2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereVendutoSta1Stat2
                _reportFileDettaglio = "esp_codstat1stat2.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.erePeriodoOpNetwork
                _reportFileDettaglio = "esp_periodi_op_Net.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.erePresenzeMese
                _reportFileDettaglio = "esp_mese.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportEspletamenti.ereTipoBt
                _reportFileDettaglio = "esp_tipoBT.rpt"
                DG_PannelloFiltri.ReportDettaglio = True


        End Select

    End Sub
    ''' <summary>
    ''' Runs when the form loads and sets up the tax-exclusion checkbox of the filter panel.
    ''' </summary>
    Private Sub frmReportEspletamenti_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' Hides the tax-exclusion checkbox for this window.
        DG_PannelloFiltri.CkbEscTasse.Visible = False


        ' The checkbox is pre-checked only when the "tasse" key in section "Filtri" of titoli.ini
        ' reads "si" and the checkbox is visible. Because And (not AndAlso) is used, both sides
        ' are always evaluated, so the ini file is read on every load.
        If Leggi("Filtri", "tasse", "titoli.ini") = "si" And DG_PannelloFiltri.CkbEscTasse.Visible Then DG_PannelloFiltri.CkbEscTasse.Checked = True


    End Sub
    ''' <summary>
    ''' Fills the search grid for the filter named by NomeFiltro from table OBRETOR in ESP1.MDB.
    ''' NomeFiltro is compared against the same labels used in creaPannelloFiltri, so renaming a
    ''' label requires changing it here as well.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        ' A new grid is built on each call, so columns and the query from an earlier search never
        ' carry over.
        Dim objGrid As New GrigliaReport()
        ' TipoMdb names the database the grid reads, which is ESP1.MDB rather than the
        ' DatabasePath set in creaPannelloFiltri.
        objGrid.TipoMdb = "ESP1.MDB"

        Dim dt As New DataTable
        Dim righe As Integer = 0
        ' The grid is placed on the search form supplied by the panel through FormRicerca.
        objGrid.Parent = FormRicerca
        ' Labels with no Case here add no columns and set no query before LeggiDati runs.
        Select Case NomeFiltro
            Case "Agenzia"
                ' In every Case, the code column is added with the True and "BOTTONE" arguments,
                ' and any description column uses False and "NO" in the same positions.
                objGrid.DG_AggiungiColonna("Agenzia", "Agenzia", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                ' SELECT DISTINCT lists each code once, sorted by code, even when it appears on
                ' many rows of OBRETOR.
                objGrid.SetSqlString = "SELECT DISTINCT Agenzia  FROM OBRETOR ORDER BY Agenzia"
            Case "Promotore"
                objGrid.DG_AggiungiColonna("Promotore Pratica", "Promotore Pratica", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                ' Column names that contain spaces are written in square brackets so that the
                ' database reads them as one identifier.
                objGrid.SetSqlString = "SELECT DISTINCT [Promotore Cl Pratica]  FROM OBRETOR ORDER BY [Promotore Cl Pratica]"
            Case "Gruppo/Network"
                objGrid.DG_AggiungiColonna("Gruppo", "Gruppo", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                ' DISTINCT applies to the pair of columns. A group code stored with two different
                ' descriptions therefore appears on two rows, both sorted under the same code.
                objGrid.SetSqlString = "SELECT DISTINCT [Gruppo OP], [Descr gruppo OP]  FROM OBRETOR ORDER BY [Gruppo OP]"

            Case "Filiale"
                objGrid.DG_AggiungiColonna("Filiale", "Filiale", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Filiale", "Filiale", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [filiale], [Des filiale]  FROM OBRETOR ORDER BY [filiale]"

            Case "Cliente"
                objGrid.DG_AggiungiColonna("Cliente", "Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
            Case "Categoria cliente"
                objGrid.DG_AggiungiColonna("Cat cl", "Categoria Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [Cat Cl], [descr cat cl] FROM OBRETOR ORDER BY [Cat Cl]"
            Case "Zona cliente"
                objGrid.DG_AggiungiColonna("Zona Cl", "Zona Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [Zona Cl], [descr zona Cl] FROM OBRETOR ORDER BY [Zona Cl]"
            Case "Attività cliente"
                objGrid.DG_AggiungiColonna("Att Cl", "Attività Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [Att Cl], [descr att cl] FROM OBRETOR ORDER BY [Att Cl]"
            Case "Cod.Statistico espletamento"
                objGrid.DG_AggiungiColonna("Stat", "Cod Statistico", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT Stat, [desc stat] FROM OBRETOR ORDER BY Stat"
            Case "Cod.Statistico 1 pratica"
                objGrid.DG_AggiungiColonna("stat pr", "Cod Stat1 Pratiche", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [stat pr], [DESC STAT PR]  FROM OBRETOR ORDER BY [stat pr]"
            Case "Cod.Statistico 2 pratica"
                objGrid.DG_AggiungiColonna("Stat 2 PR", "Cod Stat2 Pratiche", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [Stat 2 PR],[DESC STAT2 PR]  FROM OBRETOR ORDER BY [Stat 2 PR]"


            Case "Cod.Descrittivo 2 espletamento"
                objGrid.DG_AggiungiColonna("dest2", "Cod Statistico Rag3", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [dest2], [descrizione dest2] FROM OBRETOR ORDER BY [dest2]"
            Case "Operatore"
                objGrid.DG_AggiungiColonna("operatore", "Cod Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [operatore] FROM OBRETOR ORDER BY [operatore]"
            Case "Categoria operatore"
                objGrid.DG_AggiungiColonna("cat op", "Cat Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr cat op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [cat op], [descr cat op] FROM OBRETOR ORDER BY [cat op]"
            Case "Zona operatore"
                objGrid.DG_AggiungiColonna("zona op", "Zona Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr zona op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [zona op], [descr zona op] FROM OBRETOR ORDER BY [zona op]"
            Case "Attività operatore"
                objGrid.DG_AggiungiColonna("att op", "Att Operatore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr att op", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [att op], [descr att op] FROM OBRETOR ORDER BY [att op]"
            Case "Voucher"
                objGrid.DG_AggiungiColonna("voucher", "Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [voucher] FROM OBRETOR ORDER BY [voucher]"
            Case "Categoria voucher"
                objGrid.DG_AggiungiColonna("cat vo", "Cat Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr cat vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [cat vo], [descr cat vo] FROM OBRETOR ORDER BY [cat vo]"
            Case "Zona voucher"
                objGrid.DG_AggiungiColonna("zona vo", "Zona Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr zona vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [zona vo], [descr zona vo] FROM OBRETOR ORDER BY [zona vo]"
            Case "Attività voucher"
                objGrid.DG_AggiungiColonna("att vo", "Att Voucher", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.DG_AggiungiColonna("descr att vo", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [att vo], [descr att vo] FROM OBRETOR ORDER BY [att vo]"

            Case "Programma"
                objGrid.DG_AggiungiColonna("programma", "Programma", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "")
                objGrid.SetSqlString = "SELECT DISTINCT [programma] FROM OBRETOR ORDER BY [programma]"
        End Select

        ' LeggiDati fills dt and returns a count. -1 reports a database error, 0 reports an empty
        ' result, and only a positive count fills the grid through PopolaGriglia.
        righe = objGrid.LeggiDati(dt)
        If righe = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
        ElseIf righe = 0 Then
            MessageBox.Show("Il database non contiene record")
        Else
            objGrid.PopolaGriglia(dt)
        End If


    End Sub


End Class
