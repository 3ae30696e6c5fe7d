Imports System.IO
Imports Braranex.Obretor.Statistiche

''' <summary>
''' UI tests that open the statistics windows, set filter rows, press a report button and check the
''' report name, formula and title in the text that comes back.
''' </summary>
Public Class StatisticheTests

    <Fact>
    Public Sub AvvioMostraLaFinestraPrincipaleConIMenu()
        ' Filled inside the timer handler with one "menu caption:number of subitems" entry per
        ' top-level menu.
        Dim voci As New List(Of String)
        ' The handler polls every 300 ms and returns until a frmStatistiche appears among the open
        ' forms, so the menu is read only after the main window exists.
        Dim timer As New Timer With {.Interval = 300}
        AddHandler timer.Tick, Sub()
                                   Dim principale As Form = Application.OpenForms.OfType(Of frmStatistiche)().FirstOrDefault()
                                   If principale Is Nothing Then Return
                                   ' Stopped before the menu is read so later ticks don't add the
                                   ' entries a second time.
                                   timer.Stop()
                                   For Each m As ToolStripDropDownItem In principale.MainMenuStrip.Items
                                       voci.Add(m.Text & ":" & m.DropDownItems.Count)
                                   Next
                                   principale.Close()
                               End Sub
        timer.Start()
        Using logo As New Statistiche.Form1()
            logo.Show()
        End Using
        ' Each entry pairs a caption with its subitem count; for example "Database Voli:2" means
        ' two items under that menu, and the last two menus have no subitems.
        Assert.Equal(New String() {"Database Pratiche:22", "Database Espletamenti:23", "Database Biglietti:19", "Database Voli:2", "Confronta con periodo precedente:0", "Importa archivi...:0"}, voci.ToArray())
    End Sub

    <Fact>
    Public Sub PraticheCompongonoLaFormulaDaiFiltri()
        Dim finestra As frmReportBase = ApriReport("Database Pratiche", "ZonaProvCliente")
        ' Dates are typed as six digits, day-month-year, so "011208" appears in the formula as
        ' date(2008,12,1) and "010109" as date(2009,1,1).
        Filtra(finestra, 1, "Data pratica", "011208", "010109")
        Filtra(finestra, 4, "Cliente", "B", "D")
        ' With an empty second value this row gives a single <> "ROSSI" test, and it is joined to
        ' row 4's Cliente range with "or" rather than "and".
        Filtra(finestra, 5, "Cliente", "<>ROSSI", "")
        ' "Valori vuoti" shows up as {Obretor.Zona} >= '', the first clause of the expected
        ' formula.
        Filtra(finestra, 6, "Zona", "Valori vuoti", "")
        ' The apostrophe must come out doubled in the text, as 'Vendite dell''anno'.
        Trova(Of TextBox)(finestra, "txtTitoloReport").Text = "Vendite dell'anno"
        Dim testo As String = Visualizza(finestra, "btnDettaglio")
        Dim formula As String = "( {Obretor.Zona} >= '') and ( ({Obretor.Data}<=date(2009,1,1) AND {Obretor.Data}>=date(2008,12,1))) and (  {Obretor.Cliente} >= ""B"" AND {Obretor.Cliente} <= ""D"" or  {Obretor.Cliente} <> ""ROSSI"")"
        Assert.Contains("Report: " & Cartella, testo)
        Assert.Contains("pra_zon_prv_cli.rpt", testo)
        Assert.Contains("titolo = 'Vendite dell''anno'", testo)
        Assert.Contains("Formula: " & formula, testo)
        ' The log next to the executable must hold the report file name with the formula on the
        ' following line.
        Dim log As String = File.ReadAllText(Path.Combine(My.Application.Info.DirectoryPath, "Statistiche.log"))
        Assert.Contains("Report: pra_zon_prv_cli.rpt" & Environment.NewLine & "Formula: " & formula, log)
        ' The report window's owner is the main window, so closing it ends the test's windows.
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub PeriodoPrecedenteAggiungeLAnnoPrima()
        Dim finestra As frmReportBase = ApriReport("Database Pratiche", "ZonaProvCliente", True)
        Filtra(finestra, 1, "Data pratica", "010308", "")
        ' A lone start date of 010308 gives date(2008,3,1), and the previous-period option adds
        ' the same day one year earlier, date(2007,3,1), joined with OR.
        Assert.Contains("Formula: ((({Obretor.Data}>=date(2008,3,1)) OR ({Obretor.Data}>=date(2007,3,1))))", Visualizza(finestra, "btnRiepilogo"))
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub EspletamentiConTipoServizio()
        Dim finestra As frmReportBase = ApriReport("Database Espletamenti", "ZonaProvVoucher")
        Filtra(finestra, 1, "Data pratica", "150126", "")
        FiltraLista(finestra, 2, "Tipo servizio", "BIG")
        Filtra(finestra, 3, "Voucher", "V1", "V1")
        ' after a list filter a text filter is typed again
        FiltraLista(finestra, 6, "Tipo servizio", "BIG")
        Dim selettore As DG_ControlloFiltro = Trova(Of DG_ControlloFiltro)(finestra, "DG_ControlloFiltro6")
        selettore.DG_Cmb_Filtro.SelectedItem = "Voucher"
        ' After row 6 switches from a list field to Voucher, the text box must be visible again
        ' and the combo hidden.
        Assert.True(selettore.DG_TextFiltro1.DG_Text.Visible)
        Assert.False(Trova(Of ComboBox)(selettore.DG_TextFiltro1, "DG_Combo").Visible)
        Dim testo As String = Visualizza(finestra, "btnGrafico")
        Assert.Contains("esp_zon_prv_dov_graf.rpt", testo)
        ' The clauses come out as the voucher row first, then the type choice BIG as {Obretor.T}
        ' >= "B", then the date 150126 as date(2026,1,15).
        Assert.Contains("Formula: ( {Obretor.voucher} >= ""V1"" AND {Obretor.voucher} <= ""V1"") and (  {Obretor.T} >= ""B"") and ( ({Obretor.Data prat}>=date(2026,1,15)))", testo)
        finestra.Owner.Close()
    End Sub

    <Fact>
    Public Sub BigliettiConTasseEsclusePerTitoliIni()
        Dim ini As String = Path.Combine(Application.StartupPath, "titoli.ini")
        ' The ini is written before the form opens so the tax-exclusion box starts checked;
        ' Finally removes it so other tests don't see it.
        File.WriteAllText(ini, "[Tasse]" & vbLf & "Check=si" & vbLf)
        Try
            Dim finestra As frmReportBase = ApriReport("Database Biglietti", "VendutoCliente")
            Assert.True(Trova(Of CheckBox)(finestra, "CkbEscTasse").Checked)
            FiltraLista(finestra, 6, "Tipo Biglietto", "Nazionali")
            Dim testo As String = Visualizza(finestra, "btnDettaglio")
            Assert.Contains("FlagTasse = 1", testo)
            Assert.Contains("""Naz""", testo)
            finestra.Owner.Close()
        Finally
            File.Delete(ini)
        End Try
    End Sub

    <Fact>
    Public Sub VoliConVuotoPerPieno()
        Dim finestra As frmReportBase = ApriReport("Database Voli", "OrdinamentoOperatoreServizio")
        ' An empty start with end 310126 gives only the upper bound, date(2026,1,31).
        Filtra(finestra, 1, "Data Partenza", "", "310126")
        FiltraLista(finestra, 3, "Vuoto per pieno", "YES")
        Dim testo As String = Visualizza(finestra, "btnRiepilogo")
        Assert.Contains("top_voli_ope_servizio_riep.rpt", testo)
        Assert.Contains("date(2026,1,31)", testo)
        ' The list choice "YES" must reach the formula as "Y".
        Assert.Contains("{Obretor.VP} = ""Y""", testo)
        finestra.Owner.Close()
    End Sub

End Class
