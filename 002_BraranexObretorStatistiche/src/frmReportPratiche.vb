''' <summary>
''' Report form for booking statistics. It declares the filters on the Obretor table, fills their
''' search lists, turns each filter into a query condition and picks the report files for the chosen
''' report.
''' </summary>
Public Class frmReportPratiche
    Inherits BraraNex.Obretor.Statistiche.frmReportBase
    Public FlagTasse As Integer = 1


    ''' <summary>
    ''' On load the taxes checkbox is hidden first, and only then is the saved ini setting
    ''' consulted. The order decides what the Visible test on the next lines sees.
    ''' </summary>
    Private Sub frmReportPratiche_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        DG_PannelloFiltri.CkbEscTasse.Visible = False

        ' Reads the "tasse" key of the "Filtri" section in titoli.ini. The box is ticked only when
        ' that value is "si" and the checkbox is visible at this moment. VB's And evaluates both
        ' sides, so the ini file is read either way.
        If Leggi("Filtri", "tasse", "titoli.ini") = "si" And DG_PannelloFiltri.CkbEscTasse.Visible = True Then
            DG_PannelloFiltri.CkbEscTasse.Checked = True
        End If
    End Sub

    ''' <summary>
    ''' Inside DG_ApriListaRicerca the ByRef parameter with the same name shadows this field. The
    ''' search grid is therefore parented to the form the panel passes in, not to this field.
    ''' </summary>
    Public WithEvents FormRicerca As System.Windows.Forms.Form

    ''' <summary>
    ''' Handles the panel's request to open the search list for one filter. It escapes the typed
    ''' text, then picks grid columns and a SELECT DISTINCT on OBRETOR from the filter's label. It
    ''' then loads the rows into a new DataTable and fills the grid only when at least one row came
    ''' back. The labels in the Case branches must match those registered in creaPannelloFiltri
    ''' exactly, or the request falls through with no columns and no query set.
    ''' </summary>
    Private Sub DG_PannelloFiltri_DG_ApriListaRicerca(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, ByRef FormRicerca As System.Windows.Forms.Form) Handles DG_PannelloFiltri.DG_ApriListaRicerca

        Dim rec As Integer
        Dim DTgriglia As DataTable
        Dim Schema As New GrigliaReport

        ' Every search list in this handler reads from the same database, named here for the grid
        ' helper.
        Schema.TipoMdb = "PRA1.MDB"
        DTgriglia = New DataTable

        rec = 0
        ' Uses the ByRef parameter, not the class field, as the grid's parent.
        Schema.Parent = FormRicerca
        ' Doubles single quotes so the typed text stays one SQL string literal. For example,
        ' D'ANGELO becomes D''ANGELO inside '...'. The parameter is ByVal, so the caller's text is
        ' unchanged.
        RicercaConPuntino = Replace(RicercaConPuntino, "'", "''")
        ' Each branch below follows one pattern. Empty text lists every distinct value. Otherwise
        ' a BETWEEN range from the text to the text plus eleven Z's keeps the values that begin
        ' with it. For example, "RO" gives BETWEEN 'RO' AND 'ROZZZZZZZZZZZ', which takes in ROMA
        ' and ROVIGO but not RUBANO.
        Select Case NomeFiltro
            Case "Agenzia"
                ' The first argument is the same name the SELECT returns. Key columns like this
                ' one get True and "BOTTONE" in the ninth and tenth arguments, while description
                ' columns get False and "NO".
                Schema.DG_AggiungiColonna("Agenzia", "Agenzia", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Agenzia  FROM OBRETOR ORDER BY Agenzia"
                Else
                    ' The prefix range and the ORDER BY apply only to the code column. Values sort
                    ' alphabetically, so the grid shows matches in ascending order.
                    Schema.SetSqlString = "SELECT DISTINCT Agenzia  FROM OBRETOR WHERE Agenzia between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Agenzia"
                End If
            Case "Promotore Pratica"
                Schema.DG_AggiungiColonna("Promotore Pratica", "Promotore Pratica", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT [Promotore Pratica]  FROM OBRETOR ORDER BY [Promotore Pratica]"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT [Promotore Pratica]  FROM OBRETOR WHERE [Promotore Pratica] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY [Promotore Pratica]"
                End If
            Case "Gruppo/Network"
                Schema.DG_AggiungiColonna("Gruppo", "Gruppo", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                ' Two-column lists pair a code with its description. DISTINCT runs on the pair, so
                ' one code with two different descriptions appears twice.
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT gruppo, [Descr gruppo]  FROM OBRETOR ORDER BY gruppo"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT gruppo, [Descr gruppo]  FROM OBRETOR WHERE gruppo between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY gruppo"
                End If
            Case "Cliente"
                Schema.DG_AggiungiColonna("Cliente", "Cliente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR ORDER BY Cliente"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Cliente FROM OBRETOR WHERE Cliente between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Cliente"
                End If
            Case "Categoria"
                Schema.DG_AggiungiColonna("Cat", "Categoria", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Cat, [descr cat] FROM OBRETOR ORDER BY Cat"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Cat, [descr cat] FROM OBRETOR WHERE Cat between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Cat"
                End If
            Case "Zona"
                Schema.DG_AggiungiColonna("Zona", "Zona", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Zona, [descr zona] FROM OBRETOR ORDER BY Zona"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Zona, [descr zona] FROM OBRETOR WHERE Zona between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Zona"
                End If
            Case "Attività"
                Schema.DG_AggiungiColonna("Att", "Attività", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Att, [descr att] FROM OBRETOR ORDER BY Att"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Att, [descr att] FROM OBRETOR WHERE att between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Att"
                End If
            Case "Cod.Statistico 1"
                Schema.DG_AggiungiColonna("Stat", "Cod Statistico 1", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Stat, [descr stat] FROM OBRETOR ORDER BY Stat"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Stat, [descr stat] FROM OBRETOR WHERE stat between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Stat"
                End If
            Case "Cod.Stat. 1 - Rag.1"
                ' The header text is passed as written here. It becomes the grid column label, not
                ' a column in the query.
                Schema.DG_AggiungiColonna("Rag1", "Cod Sattistico Rag1", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Rag1, [des raggruppamento1] FROM OBRETOR ORDER BY Rag1"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Rag1, [des raggruppamento1] FROM OBRETOR WHERE rag1 between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Rag1"
                End If
            Case "Cod.Stat. 1 - Rag.2"
                Schema.DG_AggiungiColonna("rag2", "Cod Statistico Rag2", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Rag2, [des raggruppamento2] FROM OBRETOR ORDER BY Rag2"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Rag2, [des raggruppamento2] FROM OBRETOR WHERE rag2 between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Rag2"
                End If
            Case "Cod.Stat. 1 - Rag.3"
                Schema.DG_AggiungiColonna("Rag3", "Cod Statistico Rag3", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Rag3, [des raggruppamento3] FROM OBRETOR ORDER BY Rag3"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Rag3, [des raggruppamento3] FROM OBRETOR WHERE rag3 between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Rag3"
                End If
            Case "Cod.Stat. 1 - Rag.4"
                Schema.DG_AggiungiColonna("Rag4", "Cod Statistico Rag4", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Rag4, [des raggruppamento4] FROM OBRETOR ORDER BY Rag4"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Rag4, [des raggruppamento4] FROM OBRETOR WHERE rag4 between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Rag4"
                End If
            Case "Cod.Statistico 2"
                Schema.DG_AggiungiColonna("Stat2", "Cod Statistico 2", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Stat2, [descr stat2] FROM OBRETOR ORDER BY Stat2"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Stat2, [descr stat2] FROM OBRETOR WHERE stat2 between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Stat2"
                End If
            Case "Filiale"
                Schema.DG_AggiungiColonna("Filiale", "Filiale", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Filiale FROM OBRETOR ORDER BY Filiale"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Filiale FROM OBRETOR WHERE Filiale between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Filiale"
                End If
            Case "Settore"
                Schema.DG_AggiungiColonna("Settore", "Settore", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR ORDER BY Settore"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Settore FROM OBRETOR WHERE settore between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Settore"
                End If


            Case "Utente"
                Schema.DG_AggiungiColonna("Utente", "Utente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT Utente FROM OBRETOR ORDER BY Utente"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT Utente FROM OBRETOR WHERE utente between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Utente"
                End If


            Case "Programma"
                Schema.DG_AggiungiColonna("programma", "programma", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT programma FROM OBRETOR ORDER BY programma"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT programma FROM OBRETOR WHERE programma between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY programma"
                End If

            Case "Destinazione"
                Schema.DG_AggiungiColonna("dest", "destinazione", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Descrizione", "Descrizione", "String", True, 0, False, False, False, False, "NO", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT dest, [descr dest] FROM OBRETOR ORDER BY dest"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT dest, [descr dest] FROM OBRETOR WHERE dest between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY dest"
                End If
            Case "1° Beneficiario"
                Schema.DG_AggiungiColonna("benef", "Beneficiario", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT benef FROM OBRETOR ORDER BY benef"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT benef FROM OBRETOR WHERE benef between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY benef"
                End If
            ' This list reads the Utente column aliased as Referente, so it offers the same values
            ' as the "Utente" filter. getFiltro also maps this label to utente.
            Case "Ns Referente"
                Schema.DG_AggiungiColonna("referente", "Referente", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT(Utente) as Referente FROM OBRETOR ORDER BY Utente"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT(Utente) as Referente FROM OBRETOR WHERE Utente between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY Utente"
                End If
            Case "Citta'"
                ' The column name on OBRETOR contains an apostrophe. The queries below therefore
                ' bracket it as [citta'] and alias the result as citta.
                Schema.DG_AggiungiColonna("citta'", "Citta'", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    ' Inside the brackets the apostrophe is part of the identifier, not a string
                    ' delimiter, so no escaping is needed there.
                    Schema.SetSqlString = "SELECT DISTINCT([citta']) as citta FROM OBRETOR ORDER BY [citta']"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT([citta']) as citta FROM OBRETOR WHERE [citta'] between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY [citta']"
                End If
            Case "Provincia"

                ' Unlike the other two-column lists, both Provincia columns are added as key
                ' columns with "BOTTONE". The text range still filters only on prv.
                Schema.DG_AggiungiColonna("prv", "Prv", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)
                Schema.DG_AggiungiColonna("Provincia", "Provincia", "String", True, 0, False, False, False, True, "BOTTONE", False, "", "", "", "", "", "", -1, False)

                If RicercaConPuntino = "" Then
                    Schema.SetSqlString = "SELECT DISTINCT prv, provincia FROM OBRETOR ORDER BY prv"
                Else
                    Schema.SetSqlString = "SELECT DISTINCT prv, provincia FROM OBRETOR WHERE prv between '" & RicercaConPuntino & "' and '" & RicercaConPuntino & "ZZZZZZZZZZZ' ORDER BY prv"
                End If
        End Select

        ' LeggiDati fills DTgriglia and returns a row count. -1 signals a database error and 0 an
        ' empty result, as the two messages below report.
        rec = Schema.LeggiDati(DTgriglia)

        ' Both checks exit before PopolaGriglia, so on error or on no rows the grid is left
        ' unfilled and the user only sees the message.
        If rec = -1 Then System.Windows.Forms.MessageBox.Show("Si è verificato un errore durante l'accesso al database") : Exit Sub
        If rec = 0 Then System.Windows.Forms.MessageBox.Show("Il database non contiene record") : Exit Sub

        ' Reached only when rec is 1 or more. A failed read never reaches the grid.
        Schema.PopolaGriglia(DTgriglia)

    End Sub

    ''' <summary>
    ''' Builds the filter panel for this report. It sets the database path first, then registers
    ''' three date filters and twenty list filters on Obretor, then composes the panel. Each label
    ''' registered here is the key that getFiltro and DG_ApriListaRicerca match by exact text.
    ''' Renaming one means renaming it in all three places.
    ''' </summary>
    Protected Overloads Overrides Sub creaPannelloFiltri()

        ' The database path is rebuilt from the executable's folder on every call, so the .mdb
        ' file is expected next to the program.
        DatabasePath = Application.StartupPath & "\" & Globals.DB_PRA_NAME
        With DG_PannelloFiltri
            ' Date filters take a from/to pair through the "00/00/00" pattern. In a .NET
            ' MaskedTextBox mask, that means three pairs of required digits. Only the first six
            ' filters receive a control name; the rest pass an empty string.
            .AddFiltro("Data pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro1", False, "")
            .AddFiltro("Inizio pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro2", False, "")
            .AddFiltro("Fine pratica", DG_ControlloFiltro.ValTipoFiltro.Data, "00/00/00", "", "", "", "", False, "DG_ControlloFiltro3", False, "")

            ' List filters pass "Obretor" as their table. Their search button raises
            ' DG_ApriListaRicerca with this same label as NomeFiltro.
            .AddFiltroCombo("Agenzia", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro4", False, "")
            .AddFiltroCombo("Promotore Pratica", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro5", False, "")
            .AddFiltroCombo("Gruppo/Network", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "DG_ControlloFiltro6", False, "")
            .AddFiltroCombo("Cliente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Categoria", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Zona", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Attività", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 1", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.1", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.2", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.3", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Stat. 1 - Rag.4", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Cod.Statistico 2", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Filiale", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Settore", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Utente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Programma", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Destinazione", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("1° Beneficiario", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Ns Referente", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Citta'", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")
            .AddFiltroCombo("Provincia", DG_ControlloFiltro.ValTipoFiltro.Lista, "", "Obretor", "", "", "", False, "", False, "")

            ' Must run after every AddFiltro/AddFiltroCombo call, since it composes the panel from
            ' the filters added so far.
            .DG_ComponiPannelloFiltri()
        End With
    End Sub

    ''' <summary>
    ''' Turns one filter row into its condition on the Obretor table. It maps the label shown in the
    ''' combo to the column name, which often differs: Categoria to Cat, Destinazione to dest,
    ''' Provincia to prv. A label not listed returns an empty string. Only the text filters receive
    ''' Utilizzato; the date branches leave it as the caller passed it.
    ''' </summary>
    Protected Overloads Overrides Function getFiltro(ByVal ctrlFiltro As DG_ControlloFiltro, ByRef Utilizzato As Boolean) As String

        ' The combo's displayed text is the key, so the labels here must match the ones added in
        ' creaPannelloFiltri character for character, including "Citta'" and "1° Beneficiario".
        Select Case ctrlFiltro.DG_Cmb_Filtro.Text
            Case "Data pratica"
                ' The two text boxes are the lower and upper bounds of the range. Data, Inizio and
                ' Fine are the three date columns, and only text filters report through
                ' Utilizzato.
                Return getFiltroData("Obretor", "Data", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Inizio pratica"
                Return getFiltroData("Obretor", "Inizio", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Fine pratica"
                Return getFiltroData("Obretor", "Fine", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text)
            Case "Agenzia"
                ' Both bounds are passed, and getFiltroText can set Utilizzato through the ByRef
                ' parameter. This lets the caller learn whether this row contributed a condition.
                Return getFiltroText("Obretor", "Agenzia", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Promotore Pratica"
                Return getFiltroText("Obretor", "Promotore Pratica", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Gruppo/Network"
                Return getFiltroText("Obretor", "Gruppo", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cliente"
                Return getFiltroText("Obretor", "Cliente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Categoria"
                Return getFiltroText("Obretor", "Cat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Zona"
                Return getFiltroText("Obretor", "Zona", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Attività"
                Return getFiltroText("Obretor", "Att", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 1"
                Return getFiltroText("Obretor", "Stat", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.1"
                Return getFiltroText("Obretor", "Rag1", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.2"
                Return getFiltroText("Obretor", "Rag2", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.3"
                Return getFiltroText("Obretor", "Rag3", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Stat. 1 - Rag.4"
                Return getFiltroText("Obretor", "Rag4", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Cod.Statistico 2"
                Return getFiltroText("Obretor", "Stat2", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Filiale"
                Return getFiltroText("Obretor", "Filiale", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Settore"
                Return getFiltroText("Obretor", "Settore", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Utente"
                Return getFiltroText("Obretor", "Utente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Programma"
                Return getFiltroText("Obretor", "programma", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Destinazione"
                Return getFiltroText("Obretor", "dest", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "1° Beneficiario"
                Return getFiltroText("Obretor", "benef", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Ns Referente"
                ' Filters on the same utente column as the "Utente" case, which matches the search
                ' list built for this label.
                Return getFiltroText("Obretor", "utente", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Citta'"
                ' The column name is passed with its apostrophe. Quoting it for SQL is left to
                ' getFiltroText.
                Return getFiltroText("Obretor", "citta'", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case "Provincia"
                Return getFiltroText("Obretor", "prv", ctrlFiltro.DG_TextFiltro1.DG_Text.Text, ctrlFiltro.DG_TextFiltro2.DG_Text.Text, Utilizzato)
            Case Else
                Return ""
        End Select

    End Function

    ''' <summary>
    ''' Picks the Crystal-style .rpt files and enables the report buttons for the report chosen
    ''' through _reportIndex. Two passes run on the same index. The first renames the chart and
    ''' detail buttons for two reports; the second fills the detail, summary and chart file slots
    ''' and turns on the matching Report flags. Slots a case does not assign keep whatever value
    ''' they already held.
    ''' </summary>
    Protected Overloads Overrides Sub setReportFiles()
        Select Case _reportIndex
            Case Globals.EnumReportPratiche.erpPeriodoPromotori, Globals.EnumReportPratiche.erpElencoPraDestProcap
                With DG_PannelloFiltri
                    ' For these two reports the chart button runs the internal layout and the
                    ' detail button the external one. For example, erpPeriodoPromotori maps chart
                    ' to pra_periodo_promotori_interno.rpt, and erpElencoPraDestProcap maps it to
                    ' pra_dest_procap_int.rpt.
                    .btnGrafico.Text = "Uso Interno"
                    .btnDettaglio.Text = "Uso Esterno"
                End With
        End Select

        ' Each case sets only the file names whose Report flag it enables, so a button is shown
        ' only when it has a file to open.
        Select Case _reportIndex
            Case Globals.EnumReportPratiche.erpZonaProvClienteExt
                _reportFileDettaglio = "pra_zon_prv_cli_riep_ext.rpt"
                DG_PannelloFiltri.ReportDettaglio = True

            ' The only report that fills all three slots: detail, summary and chart.
            Case Globals.EnumReportPratiche.erpZonaProvCliente
                _reportFileDettaglio = "pra_zon_prv_cli.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_riep.rpt"
                _reportFileGrafico = "pra_gra_zona.rpt"
                With DG_PannelloFiltri
                    .ReportDettaglio = True
                    .ReportRiepilogo = True
                    .ReportGrafico = True
                End With
            Case Globals.EnumReportPratiche.erpZonaProvClientePromotori
                _reportFileDettaglio = "pra_zon_prv_cli_promotori.rpt"
                _reportFileRiepilogo = "pra_zon_prv_cli_promotori_riep.rpt"
                With DG_PannelloFiltri
                    .ReportDettaglio = True
                    .ReportRiepilogo = True
                End With
            Case Globals.EnumReportPratiche.erpGraficoDestinazioni
                _reportFileGrafico = "pra_periodo_destinazione.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            ' Shows the statistical-code combo and preselects index 4. Setting SelectedIndex to 4
            ' needs at least five items in the combo, or the ComboBox throws
            ' ArgumentOutOfRangeException.
            Case Globals.EnumReportPratiche.erpGraficoCodStatistici
                DG_PannelloFiltri.CmbCodStat.Visible = True
                DG_PannelloFiltri.CmbCodStat.SelectedIndex = 4
                _reportFileGrafico = "pra_periodo_stat_riep.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            ' Unlike erpGraficoCodStatistici, this chart leaves the statistical-code combo as it
            ' is.
            Case Globals.EnumReportPratiche.erpGraficoCodStatistici2
                _reportFileGrafico = "pra_periodo_stat_riep2.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportPratiche.erpProgrammaZonaProvCliente
                _reportFileDettaglio = "pra_prg_zon_prv_cli.rpt"
                _reportFileRiepilogo = "pra_prg_zon_prv_cli_riep.rpt"
                With DG_PannelloFiltri
                    .ReportDettaglio = True
                    .ReportRiepilogo = True
                End With
            Case Globals.EnumReportPratiche.erpGraficoCliente
                _reportFileGrafico = "pra_periodo_clienti.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportPratiche.erpElencoPratiche
                _reportFileDettaglio = "pra_pratiche.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpElencoPraticheTipologiaCliente
                _reportFileDettaglio = "pra_cat_grp_clienti.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpElencoPraticheDestinazione
                _reportFileDettaglio = "pra_destinazione.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpPeriodo
                _reportFileDettaglio = "pra_periodo_periodi.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpGestPraticheUtenti
                _reportFileGrafico = "pra_periodo_utenti.rpt"
                DG_PannelloFiltri.ReportGrafico = True
            Case Globals.EnumReportPratiche.erpGestPraticheFiliali
                _reportFileRiepilogo = "pra_periodo_filiali_riep.rpt"
                DG_PannelloFiltri.ReportRiepilogo = True
            Case Globals.EnumReportPratiche.erpPeriodoNonProvv
                _reportFileDettaglio = "pra_period_np.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            ' Pairs with the button relabelling in the first Select: the chart slot holds the
            ' internal file and the detail slot the external one.
            Case Globals.EnumReportPratiche.erpPeriodoPromotori
                _reportFileGrafico = "pra_periodo_promotori_interno.rpt"
                _reportFileDettaglio = "pra_periodo_promotori.rpt"
                With DG_PannelloFiltri
                    .ReportDettaglio = True
                    .ReportGrafico = True
                End With
            Case Globals.EnumReportPratiche.erpProfitLoss
                _reportFileDettaglio = "pra_profit_loss.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            ' The three erpPraStat* reports all show the statistical-code combo preselected at
            ' index 0 and differ only in their detail file.
            Case Globals.EnumReportPratiche.erpPraStatServizio
                DG_PannelloFiltri.CmbCodStat.Visible = True
                DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_servizio.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpPraStatCliente
                DG_PannelloFiltri.CmbCodStat.Visible = True
                DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_cliente.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            Case Globals.EnumReportPratiche.erpPraStatOperatore
                DG_PannelloFiltri.CmbCodStat.Visible = True
                DG_PannelloFiltri.CmbCodStat.SelectedIndex = 0
                _reportFileDettaglio = "pra_stat_esp_operatore.rpt"
                DG_PannelloFiltri.ReportDettaglio = True
            ' The external file goes to the detail slot and the internal one to the chart slot,
            ' matching the "Uso Esterno" and "Uso Interno" labels set above.
            Case Globals.EnumReportPratiche.erpElencoPraDestProcap
                _reportFileDettaglio = "pra_dest_procap_ext.rpt"
                _reportFileGrafico = "pra_dest_procap_int.rpt"

                With DG_PannelloFiltri
                    .ReportDettaglio = True
                    .ReportGrafico = True
                End With
        End Select

    End Sub


End Class
