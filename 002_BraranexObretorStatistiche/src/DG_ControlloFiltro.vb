Public Class DG_ControlloFiltro
    ''' <summary>
    ''' Describes one entry of DG_Array_Filtri. NomeFiltro must equal the text of an item in
    ''' DG_Cmb_Filtro, because both handlers find the entry by comparing it with the selected item.
    ''' </summary>
    Public Class StrutturaFiltro
        Public NomeFiltro As String
        Public TipoFiltro As ValTipoFiltro
        Public Formato As String
        Public TabellaFrom As String
        Public OrderBy As String
        Public CampoRicerca As String
        Public CampoValoreRitorno As String
        Public ChiaveSecondaria As Boolean ' qui indico se nell'eventuale ritorno dopo il doppio click
        'io sto pigiando sulla chiave principale, o secondaria (quando la ricerca è su una tabella collegata)
        Public ArrayValoriVisualizzatiCombo As String()
        Public ArrayValoriFiltriCombo As String()
        Public NomeComboDefault As String
        Public GeneraEvento As Boolean
        Public ChiaveRegistro As String
        Public ValoreSingolo As Boolean
    End Class
    Public Enum ValTipoFiltro
        Stringa
        Data
        Numerico
        Lista
        Combo
        ComboMultipla
    End Enum
    '******************************************************************************
    Public DG_Array_Filtri As New ArrayList
    '+Dichiaro altri eventi scatenati da variazioni di stato nel controllo
    Public Event DG_Cmb_Filtro_Changed(ByRef Sender As Object, ByVal e As EventArgs)
    Public Event DG_TextFiltro_Leave(ByRef Sender As Object, ByVal e As EventArgs)
    Public Event DG_TextFiltro_Enter(ByRef Sender As Object, ByVal e As EventArgs)
    Public Event DG_ApriLista(ByRef TextDiDestinazione As MaskedTextBox, ByVal RicercaConPuntino As String, ByVal NomeFiltro As String)
    '*******************************************************************************************
    '   Subroutine: DG_Cmb_Filtro_SelectedValueChanged
    '   Evento che si scatena al cambiamento del valore del Combo
    '
    '   Vers: 1.00
    '   Data modif: 02/05/2006
    '   Nome Modifica: Aggiunta Enter e Leave ai TextFiltro
    '*******************************************************************************************
    Private Sub DG_Cmb_Filtro_SelectedValueChanged(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_Cmb_Filtro.SelectedValueChanged
        ' Both fields are emptied before the mask changes, so a value typed for the previous
        ' filter does not stay under the new mask.
        DG_TextFiltro1.DG_Text.Text = ""
        DG_TextFiltro2.DG_Text.Text = ""
        DG_TextFiltro1.DG_Button.Visible = True
        DG_TextFiltro2.DG_Button.Visible = True
        ' A previous Combo filter left the drop-downs in place of the text boxes.
        DG_TextFiltro1.DG_Text.Visible = True
        DG_TextFiltro2.DG_Text.Visible = True
        DG_TextFiltro1.DG_Combo.Visible = False
        DG_TextFiltro2.DG_Combo.Visible = False
        Dim MioString As String
        Dim MioElemento As StrutturaFiltro
        ' ricavo il tipo di ricerca selezionato
        MioString = sender.selecteditem.ToString()
        If MioString Is Nothing Then Exit Sub

        ' Mask and combo items are set on every pass, but the loop exits on the matching entry, so
        ' that entry's settings are the ones that stay. If no name matches, the last entry's
        ' Formato remains.
        For Each MioElemento In DG_Array_Filtri
            DG_TextFiltro1.DG_Text.Mask = MioElemento.Formato
            DG_TextFiltro2.DG_Text.Mask = MioElemento.Formato
            ' azzero la combo
            DG_TextFiltro1.DG_Combo.Items.Clear()
            DG_TextFiltro2.DG_Combo.Items.Clear()
            If MioString = MioElemento.NomeFiltro Then
                Select Case MioElemento.TipoFiltro
                    Case ValTipoFiltro.Data
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Calendar16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Calendar16
                        ' A date filter ignores Formato and takes three pairs of digits split by
                        ' the date separator.
                        DG_TextFiltro1.DG_Text.Mask = "00/00/00"
                        DG_TextFiltro2.DG_Text.Mask = "00/00/00"
                    Case ValTipoFiltro.Lista
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Search16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Search16
                    Case ValTipoFiltro.Numerico, ValTipoFiltro.Stringa
                        DG_TextFiltro1.DG_Button.Visible = False
                        DG_TextFiltro2.DG_Button.Visible = False
                    Case ValTipoFiltro.Combo
                        ' A Combo filter swaps the text box and button for the drop-down on both
                        ' fields.
                        DG_TextFiltro1.DG_Text.Visible = False
                        DG_TextFiltro2.DG_Text.Visible = False
                        DG_TextFiltro1.DG_Button.Visible = False
                        DG_TextFiltro2.DG_Button.Visible = False
                        CompilaComboValori(DG_TextFiltro1.DG_Combo, MioElemento.ArrayValoriVisualizzatiCombo, MioElemento.ArrayValoriFiltriCombo)
                        CompilaComboValori(DG_TextFiltro2.DG_Combo, MioElemento.ArrayValoriVisualizzatiCombo, MioElemento.ArrayValoriFiltriCombo)
                        DG_TextFiltro1.DG_Combo.Visible = True
                        DG_TextFiltro2.DG_Combo.Visible = True
                    Case Else
                        DG_TextFiltro1.DG_Button.Image = My.Resources.Search16
                        DG_TextFiltro2.DG_Button.Image = My.Resources.Search16
                End Select
                Exit For ' quando lo trovo, esco dal ciclo FOR
            End If
        Next
        ' Mono shows the previous mask's prompt characters as text after a mask change.
        DG_TextFiltro1.DG_Text.Text = "" : DG_TextFiltro2.DG_Text.Text = ""
        ' dallo via con l'evento sse è mappato
        RaiseEvent DG_Cmb_Filtro_Changed(sender, e)

    End Sub
    '
    'Carica dati nel Combo+ Text
    '
    Private Sub CompilaComboValori(ByRef Combo As ComboBox, ByVal ArrayDati As String(), ByVal ArrayValori As String())
        Dim mystring As String
        Combo.Items.Clear()
        ' The empty first item lets the user pick no value.
        Combo.Items.Add("")
        For Each mystring In ArrayDati

            Combo.Items.Add(mystring.ToString)
        Next
        ' The list height follows the item count, capped at 15. For example, 4 values plus the
        ' blank item give 5 rows.
        If Combo.Items.Count < 15 Then
            Combo.MaxDropDownItems = Combo.Items.Count
        Else
            Combo.MaxDropDownItems = 15
        End If

    End Sub
    Private Sub DG_TextFiltro_DG_BottoneFiltro_Click(ByVal sender As Object, ByVal e As EventArgs) Handles DG_TextFiltro1.DG_BottoneFiltro_Click, DG_TextFiltro2.DG_BottoneFiltro_Click
        Dim MioString As String
        Dim objMemoDestinazione As Object
        Dim MioElemento As StrutturaFiltro
        ' ricavo il tipo di ricerca selezionato
        MioString = DG_Cmb_Filtro.SelectedItem?.ToString()
        ' The button's parent is the DG_TextFiltro that was clicked, so each of the two fields
        ' receives its own result.
        objMemoDestinazione = sender.Parent.DG_Text
        If MioString Is Nothing Then Exit Sub

        For Each MioElemento In DG_Array_Filtri
            If MioString = MioElemento.NomeFiltro Then
                ' se ho trovato il filtro tra quelli trasmessi al componente
                Select Case MioElemento.TipoFiltro
                    ' posso cominciare a ragionare
                    Case ValTipoFiltro.Data
                        ' apro il form data e visualizzo la data scelta
                        Dim MiaData As New FormCalendario()
                        MiaData.DG_RicercaDate = True
                        ' The dialog is modal. The chosen date is read from the shared
                        ' ValoreDelCampoDiRicerca only after it closes.
                        MiaData.ShowDialog()
                        objMemoDestinazione.Text = DG_VariabiliComuni.ValoreDelCampoDiRicerca
                    Case ValTipoFiltro.Lista
                        ' apro la maschera di ricerca verso ListaDati
                        Dim MyRitorno As String = ""
                        MyRitorno = DG_FunzioniComuni.DG_Escape(objMemoDestinazione.Text.TrimEnd)
                        ' Escaping runs first, so the "%" added here stays a wildcard. A leading
                        ' dot turns into it, for example ".ros" becomes "%ros". A lone "." is left
                        ' as it is.
                        If MyRitorno.Length > 1 And Mid(MyRitorno, 1, 1) = "." Then MyRitorno = "%" & Mid(MyRitorno, 2)
                        ' The text box is passed ByRef so the handler can write the picked value
                        ' into it.
                        RaiseEvent DG_ApriLista(objMemoDestinazione, MyRitorno, MioString)

                    Case ValTipoFiltro.Numerico, ValTipoFiltro.Stringa
                    Case ValTipoFiltro.Combo
                    Case ValTipoFiltro.ComboMultipla

                End Select
            End If
        Next

    End Sub
    '
    ' pulizia dei campi presenti sulla griglia
    '
    Public Sub Azzera()
        ' Clears the values only. The selected filter and the masks stay as they are.
        DG_TextFiltro1.DG_Combo.Text = ""
        DG_TextFiltro2.DG_Combo.Text = ""
        DG_TextFiltro1.DG_Text.Text = ""
        DG_TextFiltro2.DG_Text.Text = ""
    End Sub
    Private Sub DG_TextFiltro1_Enter(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TextFiltro1.Enter, DG_TextFiltro2.Enter
        RaiseEvent DG_TextFiltro_Enter(sender, e)
    End Sub

    Private Sub DG_TextFiltro1_Leave(ByVal sender As Object, ByVal e As System.EventArgs) Handles DG_TextFiltro1.Leave, DG_TextFiltro2.Leave
        ' se il controllo è una data, la controllo
        If sender.DG_Text.Mask = "00/00/00" AndAlso Not IsDate(sender.DG_Text.Text) Then

        Else
            RaiseEvent DG_TextFiltro_Leave(sender, e)
        End If
    End Sub
End Class
