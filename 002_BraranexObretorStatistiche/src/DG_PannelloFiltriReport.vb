' Gives a report screen six identical filter selectors, a checklist of quick filters and three
' report buttons. Callers first register filter descriptors with AddFiltro or an AddFiltroCombo
' overload. Each descriptor is appended to the list of every one of the six filter controls. Then
' DG_ComponiPannelloFiltri fills each control's combo from that list and loads the quick filters.
' A lookup request from any control opens a modal form that the host fills through
' DG_ApriListaRicerca, and the chosen value comes back through the shared
' DG_VariabiliComuni.ValoreDelCampoDiRicerca.
Imports BraraNex.Obretor.DataAccess
Imports Braranex.Obretor.Common

Public Class DG_PannelloFiltriReport
    ''' <summary>
    ''' Caption of the lookup form; it is applied after DG_ApriListaRicerca is raised, so it
    ''' overrides any caption the event handler sets.
    ''' </summary>
    Public DG_TitoloFormRicerca As String = ""

#Region "Dichiarazione Eventi e Tipi Evento"

    'Delegato Evento Aggiungi Filtri
    Public Delegate Sub DG_AggiungiFiltriEventHandler()
    'Evento che si verifica nel momento in cui l'utente intende aggiungere i filtri
    Public Event DG_AggiungiFiltri As DG_AggiungiFiltriEventHandler

    'Delegato Evento Modifica Filtro Combo
    Public Delegate Sub DG_ModificaFiltroComboEventHandler(ByVal NomeFiltro As String, ByVal LimiteInf As String, ByVal LimiteSup As String)
    'Evento che si verifica nel momento in cui l'utente richiede la modifica del valore di un filtro combo
    Public Event DG_ModificaFiltroCombo As DG_ModificaFiltroComboEventHandler

    'Delegato Evento DG_ApriListaRicercaEventHandler
    Public Delegate Sub DG_ApriListaRicercaEventHandler(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, _
                                                        ByVal RicercaConPuntino As String, ByVal NomeFiltro As String, _
                                                        ByRef FormRicerca As System.Windows.Forms.Form)
    'Evento che si verifica nel  momento in cui viene richiesto di aprire la lista di ricerca
    Public Event DG_ApriListaRicerca As DG_ApriListaRicercaEventHandler

    'Delegato Evento Chiudi
    Public Delegate Sub DG_ChiudiEventHandler()
    'Evento che si verifica nel momento in cui l'utente richiede di chiudere la stampe
    Public Event DG_Chiudi As DG_ChiudiEventHandler


#End Region

#Region "Metodi Pubblici"

    ''' <summary>
    ''' Builds one filter descriptor from the arguments and appends it to the lists of all six
    ''' filter controls, so each control offers the same choices. It must be called before
    ''' DG_ComponiPannelloFiltri, because the combos are only filled from these lists there.
    ''' </summary>
    Public Sub AddFiltro(ByVal NomeFiltro As String, ByVal TipoFiltro As DG_ControlloFiltro.ValTipoFiltro, _
                         ByVal Formato As String, Optional ByVal TabellaFrom As String = "", Optional ByVal OrderBy As String = "", _
                         Optional ByVal CampoRicerca As String = "", Optional ByVal CampoValoreRitorno As String = "", _
                         Optional ByVal ChiaveSecondaria As Boolean = False, Optional ByVal NomeComboDefault As String = "", _
                         Optional ByVal GeneraEvento As Boolean = False, Optional ByVal ChiaveRegistro As String = "")
        'Aggiunge un filtro alla lista 

        Dim objStrutturaFiltro As New DG_ControlloFiltro.StrutturaFiltro


        objStrutturaFiltro.NomeFiltro = NomeFiltro
        objStrutturaFiltro.TipoFiltro = TipoFiltro
        objStrutturaFiltro.Formato = Formato
        objStrutturaFiltro.TabellaFrom = TabellaFrom
        objStrutturaFiltro.OrderBy = OrderBy
        objStrutturaFiltro.CampoRicerca = CampoRicerca
        objStrutturaFiltro.CampoValoreRitorno = CampoValoreRitorno
        objStrutturaFiltro.ChiaveSecondaria = ChiaveSecondaria
        objStrutturaFiltro.NomeComboDefault = NomeComboDefault
        objStrutturaFiltro.GeneraEvento = GeneraEvento
        objStrutturaFiltro.ChiaveRegistro = ChiaveRegistro

        ' The order of the add calls sets the order of the items in each combo.
        Me.DG_ControlloFiltro1.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro2.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro3.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro4.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro5.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro6.DG_Array_Filtri.Add(objStrutturaFiltro)

    End Sub

    ''' <summary>
    ''' Table overload that passes False for valoreSingolo.
    ''' </summary>
    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal tableDati As DataTable, ByVal NomeComboDefault As String, _
                              ByVal GeneraEvento As Boolean, ByVal flagEmptyFields As Boolean)
        AddFiltroCombo(NomeFiltro, tableDati, NomeComboDefault, GeneraEvento, flagEmptyFields, False)
    End Sub

    ''' <summary>
    ''' Builds a combo filter from a table. Column 0 is the text shown, and column 1, when the table
    ''' has one, is the filter value; otherwise column 0 serves as both. Example: rows
    ''' ("Rome","RM"), ("  ","X"), ("Milan","MI") with flagEmptyFields True give shown values
    ''' [FILTRO_VALUE_EMPTY, Rome, Milan] and filter values [FILTRO_VALUE_EMPTY, RM, MI].
    ''' </summary>
    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal tableDati As DataTable, ByVal NomeComboDefault As String, _
                              ByVal GeneraEvento As Boolean, ByVal flagEmptyFields As Boolean, ByVal valoreSingolo As Boolean)
        'Aggiunge un filtro alla lista combinando un datasource costituito da una Table
        'non può essere in lista filtri veloci
        Dim numValori As Integer
        Dim R As DataRow
        Dim objStrutturaFiltro As New DG_ControlloFiltro.StrutturaFiltro


        objStrutturaFiltro.NomeFiltro = NomeFiltro
        objStrutturaFiltro.TipoFiltro = DG_ControlloFiltro.ValTipoFiltro.Combo

        objStrutturaFiltro.NomeComboDefault = NomeComboDefault
        objStrutturaFiltro.GeneraEvento = GeneraEvento
        objStrutturaFiltro.ValoreSingolo = valoreSingolo

        ' The empty choice takes index 0 in both arrays, so the table values are appended after
        ' it.
        If flagEmptyFields Then
            ReDim objStrutturaFiltro.ArrayValoriVisualizzatiCombo(0)
            ReDim objStrutturaFiltro.ArrayValoriFiltriCombo(0)
            objStrutturaFiltro.ArrayValoriVisualizzatiCombo(objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length - 1) = Globals.FILTRO_VALUE_EMPTY
            objStrutturaFiltro.ArrayValoriFiltriCombo(objStrutturaFiltro.ArrayValoriFiltriCombo.Length - 1) = Globals.FILTRO_VALUE_EMPTY
        End If

        If Not tableDati Is Nothing AndAlso tableDati.Rows.Count > 0 Then

            numValori = 0
            ' The arrays stay Nothing until the first ReDim, so counting starts at 0, or at 1 when
            ' the empty choice was added.
            If Not objStrutturaFiltro.ArrayValoriVisualizzatiCombo Is Nothing Then
                numValori = objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length
            End If
            For Each R In tableDati.Rows
                ' Values that are blank after trimming are skipped; a DBNull in column 0 gives ""
                ' from ToString and is skipped too.
                If R(0).ToString.Trim <> "" Then
                    ' Both arrays grow together by one slot, so index numValori always refers to
                    ' the same entry in each.
                    ReDim Preserve objStrutturaFiltro.ArrayValoriVisualizzatiCombo(numValori)
                    ReDim Preserve objStrutturaFiltro.ArrayValoriFiltriCombo(numValori)
                    objStrutturaFiltro.ArrayValoriVisualizzatiCombo(numValori) = R(0)
                    If tableDati.Columns.Count > 1 Then
                        objStrutturaFiltro.ArrayValoriFiltriCombo(numValori) = R(1)
                    Else
                        objStrutturaFiltro.ArrayValoriFiltriCombo(numValori) = R(0)
                    End If
                    numValori += 1
                End If
            Next

        End If

        ' The filter is registered only when it has at least one choice. A null or empty table
        ' with flagEmptyFields False leaves it out of every combo.
        If Not objStrutturaFiltro.ArrayValoriVisualizzatiCombo Is Nothing AndAlso objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length > 0 Then
            Me.DG_ControlloFiltro1.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro2.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro3.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro4.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro5.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro6.DG_Array_Filtri.Add(objStrutturaFiltro)
        End If
    End Sub

    ''' <summary>
    ''' Array overload that passes False for valoreSingolo.
    ''' </summary>
    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal values() As String, Optional ByVal NomeComboDefault As String = "", _
                              Optional ByVal GeneraEvento As Boolean = False, Optional ByVal flagEmptyFields As Boolean = False)
        AddFiltroCombo(NomeFiltro, values, NomeComboDefault, GeneraEvento, flagEmptyFields, False)
    End Sub

    ''' <summary>
    ''' Same as the table version, except each string is both the shown text and the filter value.
    ''' Only strings equal to "" are skipped; in VB that includes Nothing, but whitespace is not
    ''' trimmed here, so "  " becomes a choice.
    ''' </summary>
    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal values() As String, ByVal NomeComboDefault As String, _
                            ByVal GeneraEvento As Boolean, ByVal flagEmptyFields As Boolean, ByVal valoreSingolo As Boolean)
        'Aggiunge un filtro alla lista combinando un datasource costituito da un array generico
        'non può essere in lista filtri veloci
        Dim numValori As Integer
        Dim val As String
        Dim objStrutturaFiltro As New DG_ControlloFiltro.StrutturaFiltro

        objStrutturaFiltro.NomeFiltro = NomeFiltro
        objStrutturaFiltro.TipoFiltro = DG_ControlloFiltro.ValTipoFiltro.Combo
        objStrutturaFiltro.NomeComboDefault = NomeComboDefault
        objStrutturaFiltro.GeneraEvento = GeneraEvento
        objStrutturaFiltro.ValoreSingolo = valoreSingolo

        If flagEmptyFields Then
            ReDim objStrutturaFiltro.ArrayValoriVisualizzatiCombo(0)
            ReDim objStrutturaFiltro.ArrayValoriFiltriCombo(0)
            objStrutturaFiltro.ArrayValoriVisualizzatiCombo(objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length - 1) = Globals.FILTRO_VALUE_EMPTY
            objStrutturaFiltro.ArrayValoriFiltriCombo(objStrutturaFiltro.ArrayValoriFiltriCombo.Length - 1) = Globals.FILTRO_VALUE_EMPTY
        End If

        If Not values Is Nothing AndAlso values.Length > 0 Then
            numValori = 0
            If Not objStrutturaFiltro.ArrayValoriVisualizzatiCombo Is Nothing Then
                numValori = objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length
            End If
            For Each val In values
                If val <> "" Then
                    ReDim Preserve objStrutturaFiltro.ArrayValoriVisualizzatiCombo(numValori)
                    ReDim Preserve objStrutturaFiltro.ArrayValoriFiltriCombo(numValori)
                    objStrutturaFiltro.ArrayValoriVisualizzatiCombo(numValori) = val
                    objStrutturaFiltro.ArrayValoriFiltriCombo(numValori) = val
                    numValori += 1
                End If
            Next

        End If

        If Not objStrutturaFiltro.ArrayValoriVisualizzatiCombo Is Nothing AndAlso objStrutturaFiltro.ArrayValoriVisualizzatiCombo.Length > 0 Then
            Me.DG_ControlloFiltro1.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro2.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro3.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro4.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro5.DG_Array_Filtri.Add(objStrutturaFiltro)
            Me.DG_ControlloFiltro6.DG_Array_Filtri.Add(objStrutturaFiltro)
        End If
    End Sub

    ''' <summary>
    ''' Sets the same fields as AddFiltro and registers the descriptor with the same six controls.
    ''' The filter type comes from the caller and is not forced to Combo.
    ''' </summary>
    Public Sub AddFiltroCombo(ByVal NomeFiltro As String, ByVal TipoFiltro As DG_ControlloFiltro.ValTipoFiltro, _
                              ByVal Formato As String, Optional ByVal TabellaFrom As String = "", Optional ByVal OrderBy As String = "", _
                              Optional ByVal CampoRicerca As String = "", Optional ByVal CampoValoreRitorno As String = "", _
                              Optional ByVal ChiaveSecondaria As Boolean = False, Optional ByVal NomeComboDefault As String = "", _
                              Optional ByVal GeneraEvento As Boolean = False, Optional ByVal ChiaveRegistro As String = "")

        'Aggiunge un filtro combo alla lista filtri tramite la lettura di tabella di un DB

        Dim objStrutturaFiltro As New DG_ControlloFiltro.StrutturaFiltro

        objStrutturaFiltro.NomeFiltro = NomeFiltro
        objStrutturaFiltro.TipoFiltro = TipoFiltro
        objStrutturaFiltro.Formato = Formato
        objStrutturaFiltro.TabellaFrom = TabellaFrom
        objStrutturaFiltro.OrderBy = OrderBy
        objStrutturaFiltro.CampoRicerca = CampoRicerca
        objStrutturaFiltro.CampoValoreRitorno = CampoValoreRitorno
        objStrutturaFiltro.ChiaveSecondaria = ChiaveSecondaria
        objStrutturaFiltro.NomeComboDefault = NomeComboDefault
        objStrutturaFiltro.GeneraEvento = GeneraEvento
        objStrutturaFiltro.ChiaveRegistro = ChiaveRegistro
        Me.DG_ControlloFiltro1.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro2.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro3.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro4.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro5.DG_Array_Filtri.Add(objStrutturaFiltro)
        Me.DG_ControlloFiltro6.DG_Array_Filtri.Add(objStrutturaFiltro)

    End Sub

    ''' <summary>
    ''' Call this after every filter has been added. Each call clears and rebuilds the six combos
    ''' and the quick-filter list, so it can be repeated after more filters are added.
    ''' </summary>
    Public Sub DG_ComponiPannelloFiltri(ByVal ParamArray ArrayFiltriVeloci() As String)

        ComponiComboFiltri(DG_ControlloFiltro1.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro2.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro3.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro4.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro5.DG_Cmb_Filtro)
        ComponiComboFiltri(DG_ControlloFiltro6.DG_Cmb_Filtro)

        ComponiFiltriVeloci(ArrayFiltriVeloci)

    End Sub

    ''' <summary>
    ''' Clears the quick-filter checklist and adds each string in the given order, with no check for
    ''' duplicates. When the ParamArray is called with no arguments it is empty, so the list is just
    ''' cleared.
    ''' </summary>
    Private Sub ComponiFiltriVeloci(ByVal ArrayFiltriVeloci() As String)
        'Inserisce nella CheckBox l'elenco dei filtri veloci configurati
        'Aggiungo i valori alla Lista
        Dim Riga As String

        clb_FiltriVeloci.Items.Clear()

        For Each Riga In ArrayFiltriVeloci
            'aggiungo la stringa alla lista valori della combo
            clb_FiltriVeloci.Items.Add(Riga)
        Next

    End Sub

    ''' <summary>
    ''' The combo's Parent must be a DG_ControlloFiltro, or DirectCast throws. The filters listed
    ''' come from that parent's own DG_Array_Filtri.
    ''' </summary>
    Private Sub ComponiComboFiltri(ByVal Combo As ComboBox)
        'Inserisce nella combo riga per riga l'elenco dei filtri configurati
        Dim Filtro As DG_ControlloFiltro.StrutturaFiltro
        Dim FiltroCorrente As DG_ControlloFiltro
        With Combo
            .Items.Clear()
            'ricavo in base al Parent della combo il DG_ControlloFiltro corrente
            FiltroCorrente = DirectCast(Combo.Parent, DG_ControlloFiltro)
            For Each Filtro In FiltroCorrente.DG_Array_Filtri
                .Items.Add(Filtro.NomeFiltro)
                ' A filter is preselected in the control whose Name equals its NomeComboDefault
                ' (for example "DG_ControlloFiltro3"). If several filters match, the last one
                ' wins; if none match, the combo has no selection after the Clear.
                If Filtro.NomeComboDefault = DirectCast(Combo.Parent, DG_ControlloFiltro).Name Then
                    .SelectedItem = Filtro.NomeFiltro
                End If
            Next
            ' Makes the drop-down tall enough to show every filter without scrolling.
            .MaxDropDownItems = .Items.Count
        End With
    End Sub

    ''' <summary>
    ''' Resets each of the six filter controls through its own Azzera and unchecks every quick
    ''' filter. The registered filters and the list items stay in place, so the panel does not need
    ''' to be composed again.
    ''' </summary>
    Public Sub DG_Azzera()
        'Azzera tutto
        Dim i As Integer

        Me.DG_ControlloFiltro1.Azzera()
        Me.DG_ControlloFiltro2.Azzera()
        Me.DG_ControlloFiltro3.Azzera()
        Me.DG_ControlloFiltro4.Azzera()
        Me.DG_ControlloFiltro5.Azzera()
        Me.DG_ControlloFiltro6.Azzera()

        'deseleziono tutto
        For i = 0 To clb_FiltriVeloci.Items.Count - 1
            clb_FiltriVeloci.SetItemCheckState(i, CheckState.Unchecked)
        Next


    End Sub

#End Region

#Region "Metodi Eventi DG_ControlloFiltro1"

    ''' <summary>
    ''' One handler serves the lookup request of all six controls. It creates an 800x600 centred
    ''' form and lets the host fill it through DG_ApriListaRicerca. It then shows the form modally
    ''' and disposes it. Because FormRicerca is passed ByRef, a handler that assigns a different
    ''' form gets that form shown instead. If no handler is attached, an empty form appears.
    ''' </summary>
    Private Sub DG_ControlloFiltro1_DG_ApriLista(ByRef ObjDestinazione As System.Windows.Forms.MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String) Handles DG_ControlloFiltro6.DG_ApriLista, DG_ControlloFiltro5.DG_ApriLista, DG_ControlloFiltro4.DG_ApriLista, DG_ControlloFiltro3.DG_ApriLista, DG_ControlloFiltro2.DG_ApriLista, DG_ControlloFiltro1.DG_ApriLista
        Dim FormRicerca As New Form
        ' Clears the shared result first, so a value left over from an earlier lookup is not
        ' copied into this destination.
        DG_VariabiliComuni.ValoreDelCampoDiRicerca = ""
        With FormRicerca
            .StartPosition = FormStartPosition.CenterScreen
            .Size = New System.Drawing.Size(800, 600)
        End With

        RaiseEvent DG_ApriListaRicerca(ObjDestinazione, RicercaConPuntino, NomeFiltro, FormRicerca)

        With FormRicerca
            .Text = DG_TitoloFormRicerca
            ' ShowDialog blocks until the form closes, so the lookup content must write the chosen
            ' value into ValoreDelCampoDiRicerca before then.
            .ShowDialog()
            .Dispose()
        End With

        ' An empty result, such as closing the form without choosing, leaves the destination text
        ' unchanged.
        If DG_VariabiliComuni.ValoreDelCampoDiRicerca.ToString.Length > 0 Then
            ObjDestinazione.Text = DG_VariabiliComuni.ValoreDelCampoDiRicerca.ToString
        End If
    End Sub

#End Region

    ''' <summary>
    ''' Closes the form that hosts the panel; when the panel is not on a form, nothing happens.
    ''' </summary>
    Private Sub Chiudi_Click(ByVal sender As Object, ByVal e As System.EventArgs) Handles Chiudi.Click
        If Not Me.ParentForm Is Nothing Then

            Me.ParentForm.Close()
        End If
    End Sub

#Region "Gestione Tasti Del Pannello"
    ''' <summary>
    ''' Passes the clicked button as sender, so the subscriber can tell which of the three report
    ''' buttons was pressed.
    ''' </summary>
    Public Event BtnReport_Clicked(ByVal sender As Object)

    ''' <summary>
    ''' Each of these properties maps directly to a button's Enabled state; a disabled button raises
    ''' no Click and so no BtnReport_Clicked.
    ''' </summary>
    Public Property ReportGrafico() As Boolean
        Get
            Return Me.btnGrafico.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnGrafico.Enabled = value
        End Set
    End Property
    Public Property ReportDettaglio() As Boolean
        Get
            Return Me.btnDettaglio.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnDettaglio.Enabled = value
        End Set
    End Property
    Public Property ReportRiepilogo() As Boolean
        Get
            Return Me.btnRiepilogo.Enabled
        End Get
        Set(ByVal value As Boolean)
            Me.btnRiepilogo.Enabled = value
        End Set
    End Property

    ''' <summary>
    ''' Shared Click handler for the summary, chart and detail buttons.
    ''' </summary>
    Private Sub btnReport_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnRiepilogo.Click, btnGrafico.Click, btnDettaglio.Click
        RaiseEvent BtnReport_Clicked(sender)
    End Sub
#End Region


End Class
