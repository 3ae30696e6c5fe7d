' Builds the ticket-sales report screen on top of a base report form whose members it overrides.
' creaPannelloFiltri registers the filters by display label, and getFiltro later matches the same
' labels to turn each filled-in filter into a condition on an Obretor column. It does this through
' the base helpers getFiltroText and getFiltroData. setReportFiles reads _reportIndex to choose
' the layout files and to switch on the matching panel buttons. The DG_ApriListaRicerca handler
' fills the lookup grid with DISTINCT values read from obretor. The label constants and
' DatabasePath are the state these parts share.
Imports BraraNex.Obretor.DataAccess

''' <summary>
''' Report screen for ticket sales. It fills the filter panel, turns each filter into an SQL
''' condition on the Obretor table and chooses the Crystal layouts for each ticket report.
''' </summary>
Public Class frmReportBiglietti

    ''' <summary>
    ''' getFiltro matches DG_Cmb_Filtro.Text against these labels. Some of them (Gruppo, Cliente,
    ''' Zona, Nominativo, Filiale, Settore) are also passed to getFiltroText as the Obretor column
    ''' name, so renaming a label also changes the column filtered on.
    ''' </summary>
    Private Const CmbCompagnia As String = "Compagnia"
    Private Const CmbDatapratica As String = "Data pratica"
    Private Const CmbConfermapratica As String = "Data Conferma pratica"
    Private Const CmbProgramma As String = "Programma"
    Private Const CmbPartenzaProgramma As String = "Data partenza programma"
    Private Const CmbInizio As String = "Inizio pratica"
    Private Const CmbFine As String = "Fine pratica"
    Private Const CmbDescrizione As String = "Descrizione"
    Private Const CmbStat1 As String = "Statistico 1"
    Private Const CmbStat2 As String = "Statistico 2"
    ''' <summary>
    ''' Used only by the lookup-list handler; getFiltro has no case for this label, so a filter
    ''' carrying it yields an empty condition.
    ''' </summary>
    Private Const CmbDest As String = "Destinazione"
    Private Const CmbFiliale As String = "Filiale"
    Private Const CmbSettore As String = "Settore"
    Private Const CmbUtente As String = "Utente"
    Private Const CmbStato As String = "Stato pratica"
    Private Const CmbCliente As String = "Cliente"
    Private Const CmbCategoria As String = "Categoria"
    Private Const CmbZona As String = "Zona"
    Private Const CmbAttivita As String = "Attività"
    Private Const CmbNominativo As String = "Nominativo"
    Private Const CmbAreaDest As String = "Area Destinazione"
    Private Const CmbNsReferente As String = "Ns Referente"
    Private Const CmbDataEmissione As String = "Data Emissione"
    Private Const CmbDataPartenza As String = "Data Partenza"
    Private Const CmbGruppi As String = "Gruppo"

    Public FlagTasse As Integer = 1

    ''' <summary>
    ''' Inside the DG_ApriListaRicerca handler, a ByRef parameter with this same name shadows this
    ''' field, so Lista.Parent there is the form supplied by the event and not this field.
    ''' </summary>
    Public WithEvents FormRicerca As Form

    ''' <summary>
    ''' InitializeComponent has to run before anything touches DG_PannelloFiltri, because that call
    ''' creates the panel and its buttons.
    ''' </summary>
    Public Sub New()
        MyBase.New()

        'Chiamata richiesta da Progettazione Windows Form.
        InitializeComponent()

        'Aggiungere il codice di inizializzazione dopo la chiamata a InitializeComponent

    End Sub

    ''' <summary>
    ''' DatabasePath is set here and again in setReportFiles to the same file in the startup folder,
    ''' so neither method relies on the other having run first.
    ''' </summary>
    Protected Overrides Sub creaPannelloFiltri()
        DatabasePath = System.Windows.Forms.Application.StartupPath & "\" & Globals.DB_BIG_NAME
        With DG_PannelloFiltri
            ' Every label registered here must match a Case in getFiltro, which dispatches on the
            ' combo's Text. Compagnia is filtered on column Cmp, not on its label.
            .AddFiltroCombo(CmbCompagnia, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False, "DG_ControlloFiltro1")
            .AddFiltroCombo(CmbGruppi, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False)
            .AddFiltroCombo(CmbDataEmissione, DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "Obretor", , , , False, "DG_ControlloFiltro2")
            ' Unlike Data Emissione, this date filter gets no table argument; getFiltro maps it to
            ' column Inizio.
            .AddFiltroCombo(CmbDataPartenza, DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00")
            .AddFiltroCombo(CmbCliente, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False, "DG_ControlloFiltro3")
            .AddFiltroCombo(CmbCategoria, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False, "DG_ControlloFiltro4")
            .AddFiltroCombo(CmbZona, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False, "DG_ControlloFiltro5")
            .AddFiltroCombo(CmbAttivita, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", , , False, "DG_ControlloFiltro6")
            .AddFiltroCombo(CmbNominativo, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor")
            .AddFiltroCombo(CmbAreaDest, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor")
            ' These two filters take fixed item lists. The leading empty item lets the user leave
            ' a bound unset, and the translators below also turn it into "".
            .AddFiltroCombo("Tipo Biglietto", New String() {"", "Internazionale", "Intercontinentale", "Nazionali"})
            .AddFiltroCombo("Tipo Biglietteria", New String() {"", "Aerea", "Ferroviaria", "Marittima"})
            .AddFiltroCombo(CmbFiliale, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor")
            .AddFiltroCombo(CmbSettore, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor")
            .AddFiltroCombo(CmbNsReferente, DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor")


            ' Called only after every filter has been added.
            .DG_ComponiPannelloFiltri(New String() {})
        End With
    End Sub
    ''' <summary>
    ''' Turns a display text into the stored ticket-type code, ignoring case: "Internazionale"
    ''' lowercases to "internazionale" and returns "Int". Any other text, empty included, returns
    ''' "". Callers must pass "" rather than Nothing, since ToLower on Nothing throws.
    ''' </summary>
    Private Function getTipoBigliettoSQL(ByVal descrizione As String) As String
        Select Case descrizione.ToLower
            Case "nazionali" : Return "Naz"
            Case "internazionale" : Return "Int"
            Case "intercontinentale" : Return "itC"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Same mapping for the ticketing kind: "Ferroviaria" lowercases to "ferroviaria" and returns
    ''' "Fer"; unknown or empty text returns "".
    ''' </summary>
    Private Function getTipoBiglietteriaSQL(ByVal descrizione As String) As String
        Select Case descrizione.ToLower
            Case "aerea" : Return "Aer"
            Case "ferroviaria" : Return "Fer"
            Case "marittima" : Return "Mar"
            Case Else : Return ""
        End Select
    End Function
    ''' <summary>
    ''' Each case takes the two text boxes as the from/to bounds and passes them, with table and
    ''' column, to a base helper. Only the getFiltroText cases pass Utilizzato on; the date cases
    ''' leave it as the caller set it. An unknown label returns "".
    ''' </summary>
    Protected Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean) As String
        Select Case ctrlFiltro.DG_Cmb_Filtro.Text
            ' The label and the column differ for dates: Data Emissione filters Emesso, and Data
            ' Partenza filters Inizio.
            Case CmbDataEmissione : Return getFiltroData("Obretor", "Emesso", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case CmbGruppi : Return getFiltroText("Obretor", CmbGruppi, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbDataPartenza : Return getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case CmbCliente : Return getFiltroText("Obretor", CmbCliente, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            ' Labels whose column name differs are mapped here: Categoria to Cat, Attività to Att,
            ' Compagnia to Cmp, Area Destinazione to Area, and Ns Referente to "ns ref".
            Case CmbCategoria : Return getFiltroText("Obretor", "Cat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbZona : Return getFiltroText("Obretor", CmbZona, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbAttivita : Return getFiltroText("Obretor", "Att", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbNominativo : Return getFiltroText("Obretor", CmbNominativo, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbCompagnia : Return getFiltroText("Obretor", "Cmp", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbAreaDest : Return getFiltroText("Obretor", "Area", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            ' The bounds come from the selected combo items, not from typed text, and each one is
            ' translated to its code. Example: from "Internazionale" to nothing selected gives
            ' bounds "Int" and "" on column N/I.
            Case "Tipo Biglietto"
                Dim s1 As String = "", s2 As String = ""
                ' With no item selected, SelectedItem is Nothing. Calling ToString on it would
                ' throw, so the bound falls back to "".
                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    s1 = ""
                Else
                    s1 = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString()
                End If
                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    s2 = ""
                Else
                    s2 = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString()

                End If
                Return getFiltroText("Obretor", "N/I", getTipoBigliettoSQL(s1), getTipoBigliettoSQL(s2), Utilizzato)
            ' Works like Tipo Biglietto, but uses the ticketing-kind codes on column "Tipo Big".
            ' For example, "Aerea" becomes "Aer".
            Case "Tipo Biglietteria"
                Dim s1 As String = "", s2 As String = ""
                If ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem Is Nothing Then
                    s1 = ""
                Else
                    s1 = ctrlFiltro.DG_TextFiltro1.DG_Combo.SelectedItem.ToString()
                End If
                If ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem Is Nothing Then
                    s2 = ""
                Else
                    s2 = ctrlFiltro.DG_TextFiltro2.DG_Combo.SelectedItem.ToString()

                End If
                Return getFiltroText("Obretor", "Tipo Big", getTipoBiglietteriaSQL(s1), getTipoBiglietteriaSQL(s2), Utilizzato)
            Case CmbFiliale : Return getFiltroText("Obretor", CmbFiliale, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbSettore : Return getFiltroText("Obretor", CmbSettore, ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case CmbNsReferente : Return getFiltroText("Obretor", "ns ref", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case Else
                Return ""
        End Select
    End Function

    ''' <summary>
    ''' Runs off _reportIndex. The first Select only relabels two buttons, and the second Select
    ''' picks the layouts and turns on their buttons.
    ''' </summary>
    Protected Overrides Sub setReportFiles()
        DatabasePath = System.Windows.Forms.Application.StartupPath & "\" & Globals.DB_BIG_NAME
        Select Case _reportIndex
            ' This range depends on the enum order in Globals: the five period reports must stay
            ' contiguous. A value inserted between the two bounds would also get the relabelled
            ' buttons.
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoMese To Globals.EnumReportBiglietti.erbPeriodoVendutoCliente

                ' For the period reports, the Grafico button shows the internal layout and the
                ' Dettaglio button shows the "Ext" layout.
                DG_PannelloFiltri.btnGrafico.Text = "Uso Interno"
                DG_PannelloFiltri.btnDettaglio.Text = "Uso Esterno"
        End Select


        ' Each case only assigns file names and sets flags to True. Nothing is reset here, so
        ' fields a case doesn't assign keep their earlier values. An index with no case changes
        ' nothing.
        Select Case _reportIndex

            ' _reportFileDettaglio takes the "Ext" file, opened through the button relabelled "Uso
            ' Esterno" above.
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoMese
                _reportFileDettaglio = "big_periodo_fatExt.rpt"
                _reportFileGrafico = "big_periodo_fat.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoClasse
                _reportFileDettaglio = "big_periodo_classeExt.rpt"
                _reportFileGrafico = "big_periodo_classe.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoCompagnia
                _reportFileDettaglio = "big_periodo_compagniaExt.rpt"
                _reportFileGrafico = "big_periodo_compagnia.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoCittà
                _reportFileDettaglio = "big_periodo_cittaExt.rpt"
                _reportFileGrafico = "big_periodo_citta.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportBiglietti.erbPeriodoVendutoCliente
                _reportFileDettaglio = "big_periodo_clientiExt.rpt"
                _reportFileGrafico = "big_periodo_clienti.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportGrafico = True
            ' From here on, most reports pair a detail layout with a "_riep" summary layout and
            ' enable Dettaglio and Riepilogo together.
            Case Globals.EnumReportBiglietti.erbVendutoClienteCmpAreaClasse
                _reportFileDettaglio = "BIG_Cli_Cmp_Area_cla.rpt"
                _reportFileRiepilogo = "BIG_Cli_Cmp_Area_cla_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbVendutoClienteNominativo
                _reportFileDettaglio = "big_cli_nome.rpt"
                _reportFileRiepilogo = "big_cli_nome_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbVendutoCliente
                _reportFileDettaglio = "big_cli_cmp.rpt"
                _reportFileRiepilogo = "big_cli_cmp_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbVendutoClienteAreaCmpClasse
                _reportFileDettaglio = "big_cli_area_cmp_cla.rpt"
                _reportFileRiepilogo = "big_cli_area_cmp_cla_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbVendutoDestinazioneCmp
                _reportFileDettaglio = "big_Dest_Cmp.rpt"
                _reportFileRiepilogo = "big_Dest_Cmp_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            ' Only a graph layout is defined for this report, so only the Grafico button is
            ' enabled.
            Case Globals.EnumReportBiglietti.erbVendutoArea
                _reportFileGrafico = "BIG_gra_Area.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportBiglietti.erbVendutoClienteCentroCosto
                _reportFileDettaglio = "big_cli_CDC.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportBiglietti.erbVendutoClienteCmpCS
                _reportFileDettaglio = "big_cli_cmp_con_CS.rpt"
                _reportFileRiepilogo = "big_cli_cmp_con_CS_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbTrattaCmpClasse
                ' The Tratte table is created in the report database only when it is missing, so
                ' repeated calls for this index do nothing after the first.
                If Not AccessManager.IsTablePresent(DatabasePath, "Tratte") Then
                    AccessManager.CreaTableTratte(DatabasePath)
                End If

                _reportFileDettaglio = "big_tr_cmp_cla.rpt"
                _reportFileRiepilogo = "big_tr_cmp_cla_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportBiglietti.erbCompagniaTratta
                ' The same on-demand Tratte check as the route/company/class report, done before
                ' its files are set.
                If Not AccessManager.IsTablePresent(DatabasePath, "Tratte") Then
                    AccessManager.CreaTableTratte(DatabasePath)
                End If

                _reportFileDettaglio = "big_Cmp_Tr.rpt"
                _reportFileRiepilogo = "big_Cmp_Tr_riep.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
                DG_PannelloFiltri.ReportRiepilogo = True
            ' The full-fare, commesse and motivazioni reports each have a single detail layout and
            ' no summary.
            Case Globals.EnumReportBiglietti.erbFullFare
                _reportFileDettaglio = "big_cli_fullfare.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportBiglietti.erbCommesse
                _reportFileDettaglio = "big_cli_commesse.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportBiglietti.erbMotivazioni
                _reportFileDettaglio = "big_cli_motivazione.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
        End Select
    End Sub

    ''' <summary>
    ''' Shows the tax-exclusion checkbox and ticks it from the Check key of the Tasse section in
    ''' titoli.ini in the startup folder.
    ''' </summary>
    Private Sub frmReportBiglietti_Load(ByVal sender As Object, ByVal e As System.EventArgs) Handles MyBase.Load
        DG_PannelloFiltri.CkbEscTasse.Visible = True
        ' VB's And evaluates both sides. Visible was set just above, so in effect only an ini
        ' value equal to "si" ticks the box.
        If (ObretorIniFile.Leggi("Tasse", "Check", System.Windows.Forms.Application.StartupPath & "/titoli.ini")) = "si" _
        And DG_PannelloFiltri.CkbEscTasse.Visible Then
            DG_PannelloFiltri.CkbEscTasse.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Fills the lookup grid for the filter named by NomeFiltro. Each case chooses the grid columns
    ''' and a DISTINCT query on obretor, then the shared tail below reads the data and fills the
    ''' grid.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca
        Dim Tabella As DataTable
        Dim Lista As GrigliaReport
        Dim EsitoInterrogazione As Integer
        ' Single quotes are doubled before being placed inside SQL literals, so a prefix typed as
        ' D'A becomes D''A inside the quotes.
        Dim RicercaSql As String = Replace(RicercaConPuntino, "'", "''")

        Lista = New GrigliaReport
        Lista.TipoMdb = "BIG1.MDB"
        Tabella = New DataTable
        EsitoInterrogazione = 0
        ' FormRicerca here is the ByRef event parameter, which shadows the class field of the same
        ' name.
        Lista.Parent = FormRicerca
        Select Case NomeFiltro
            Case CmbCompagnia
                Lista.DG_AggiungiColonna(CmbCompagnia, CmbCompagnia, "String", True, 0, False, False, False, True, "BOTTONE")
                Lista.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione)
                ' Only the Compagnia case also treats "." as "no prefix" and lists everything; the
                ' other cases check only for "".
                If RicercaConPuntino = "" Or RicercaConPuntino = "." Then
                    Lista.SetSqlString = "SELECT DISTINCT(cmp) AS Compagnia, [descr cmp] AS Descrizione " & _
                                            "FROM obretor " & _
                                            "ORDER BY cmp"
                Else
                    ' The prefix search is a BETWEEN range from the prefix to the prefix followed
                    ' by ten Z's. Example: typing "AZ" gives between 'AZ' and 'AZZZZZZZZZZZ',
                    ' which takes in codes such as "AZ1" or "AZA".
                    Lista.SetSqlString = "SELECT DISTINCT(cmp) AS Compagnia, [descr cmp] AS Descrizione " & _
                                            "FROM obretor where cmp  between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ'" & _
                                            " ORDER BY cmp"
                End If
            Case CmbGruppi
                Lista.DG_AggiungiColonna("Gruppi", "Gruppi", , , , , , , , "BOTTONE")
                Lista.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione)
                If RicercaConPuntino = "" Then
                    ' The unfiltered query for groups does not alias [descr gruppo], while the
                    ' filtered one aliases it as Descrizione.
                    Lista.SetSqlString = "SELECT DISTINCT Gruppo, [descr gruppo] " & _
                                            "FROM obretor " & _
                                            "ORDER BY gruppo"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Gruppo, [descr gruppo] as Descrizione " & _
                                            "FROM obretor where gruppo between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ'" & _
                                            " ORDER BY gruppo"
                End If

            ' Customers, categories, zones, activities, names and sectors show a single code
            ' column and no description.
            Case CmbCliente
                Lista.DG_AggiungiColonna(CmbCliente, CmbCliente, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR WHERE cliente between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                                         "ORDER BY Cliente"
                End If
            Case CmbCategoria
                Lista.DG_AggiungiColonna(CmbCategoria, CmbCategoria, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT cat FROM OBRETOR ORDER BY cat"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT cat FROM OBRETOR WHERE cat between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY cat"
                End If
            Case CmbZona
                Lista.DG_AggiungiColonna(CmbZona, CmbZona, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT zona FROM OBRETOR ORDER BY zona"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT zona FROM OBRETOR WHERE zona between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY zona"
                End If
            Case CmbAttivita
                Lista.DG_AggiungiColonna(CmbAttivita, CmbAttivita, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT att FROM OBRETOR ORDER BY att"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT att FROM OBRETOR WHERE att between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY att"
                End If

            Case CmbNominativo
                Lista.DG_AggiungiColonna(CmbNominativo, CmbNominativo, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT Nominativo FROM OBRETOR ORDER BY Nominativo"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Nominativo FROM OBRETOR WHERE Nominativo between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY Nominativo"
                End If
            ' The grid column is named "Area" rather than after the filter label, and the query
            ' also returns [area descriz].
            Case CmbAreaDest
                Lista.DG_AggiungiColonna("Area", "Area", , , , , , , True, "BOTTONE")
                Lista.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione)
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT Area, [area descriz] FROM OBRETOR ORDER BY Area"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Area, [area descriz] FROM OBRETOR WHERE Area between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY Area"
                End If
            ' Branches come with a description column taken from [descr filiale].
            Case CmbFiliale
                Lista.DG_AggiungiColonna(CmbFiliale, CmbFiliale, , , , , , , True, "BOTTONE")
                Lista.DG_AggiungiColonna(CmbDescrizione, CmbDescrizione)
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT Filiale, [descr filiale] FROM OBRETOR ORDER BY Filiale"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Filiale, [descr filiale] FROM OBRETOR WHERE filiale between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY Filiale"
                End If
            Case CmbSettore
                Lista.DG_AggiungiColonna(CmbSettore, CmbSettore, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR ORDER BY Settore"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR WHERE settore between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY Settore"
                End If

            ' The column name contains a space, so it is bracketed in SELECT, WHERE and ORDER BY.
            Case CmbNsReferente
                Lista.DG_AggiungiColonna(CmbNsReferente, CmbNsReferente, , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT [ns ref] FROM OBRETOR ORDER BY [ns ref]"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT [ns ref] FROM OBRETOR WHERE [ns ref] between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY [ns ref]"
                End If
            ' Reads the dest column; the grid column's key is the Destinazione label.
            Case CmbDest
                Lista.DG_AggiungiColonna(CmbDest, "Destinaione", , , , , , , True, "BOTTONE")
                If RicercaConPuntino = "" Then
                    Lista.SetSqlString = "SELECT DISTINCT [dest] FROM OBRETOR ORDER BY [dest]"
                Else
                    Lista.SetSqlString = "SELECT DISTINCT [dest] FROM OBRETOR WHERE [dest] between '" & RicercaSql & "' and '" & RicercaSql & "ZZZZZZZZZZ' " & _
                        "ORDER BY [dest]"
                End If
        End Select
        ' LeggiDati's return value picks the outcome: -1 means a database error, 0 means no rows,
        ' and any other value fills the grid from Tabella.
        EsitoInterrogazione = Lista.LeggiDati(Tabella)
        If EsitoInterrogazione = -1 Then
            MessageBox.Show("Si è verificato un errore durante l'accesso al database")
        ElseIf EsitoInterrogazione = 0 Then
            MessageBox.Show("Il database non contiene record")
        Else
            Lista.PopolaGriglia(Tabella)
        End If
    End Sub


End Class
