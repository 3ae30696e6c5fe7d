''' <summary>
''' Main window: one menu for each archive with one entry for each of its reports, the check
''' entry that compares with the previous period, the period of each archive and the import of network archives. An entry
''' opens the archive's report window.
''' </summary>
Public Class frmStatistiche
    Inherits System.Windows.Forms.Form

    Private ReadOnly menuPrincipale As New MenuStrip()
    Private ReadOnly mnuPeriodoPrecedente As New ToolStripMenuItem("Confronta con periodo precedente") With {.CheckOnClick = True}

    Public Sub New(ByVal owner As String, ByVal userName As String, ByVal flag As Boolean, ByVal databaseName As String)
        Me.Text = "Statistiche"
        AppSettings.LoadFromXML()
        AggiungiArchivio(Globals.TBL_FORM_NAME_DATABASE_PRATICHE, GetType(Globals.EnumReportPratiche), Function() New frmReportPratiche())
        AggiungiPeriodo(Globals.DB_PRA_NAME, Globals.EnumTipoPeriodo.etpTuttiPRA)
        AggiungiArchivio(Globals.TBL_FORM_NAME_DATABASE_ESPLETAMENTI, GetType(Globals.EnumReportEspletamenti), Function() New frmReportEspletamenti())
        AggiungiPeriodo(Globals.DB_ESP_NAME, Globals.EnumTipoPeriodo.etpTuttiESP)
        AggiungiArchivio(Globals.TBL_FORM_NAME_DATABASE_BIGLIETTI, GetType(Globals.EnumReportBiglietti), Function() New frmReportBiglietti())
        AggiungiPeriodo(Globals.DB_BIG_NAME, Globals.EnumTipoPeriodo.etpTuttiBiglietti)
        AggiungiArchivio(Globals.TBL_FORM_NAME_DATABASE_VOLI, GetType(Globals.EnumReportTop), Function() New frmReportVoli())
        menuPrincipale.Items.Add(mnuPeriodoPrecedente)
        ' Mono draws no check mark on a top-level item: the state shows as its background.
        AddHandler mnuPeriodoPrecedente.CheckedChanged, Sub() mnuPeriodoPrecedente.BackColor = If(mnuPeriodoPrecedente.Checked, SystemColors.ControlDark, Color.Empty)
        AddHandler menuPrincipale.Items.Add("Importa archivi...").Click, AddressOf Importa
        Me.MainMenuStrip = menuPrincipale
        Me.Controls.Add(menuPrincipale)
    End Sub

    Public Sub New(ByVal species As String, ByVal flag As Boolean)
        Me.New("", "", flag, "")
    End Sub

    Private Sub AggiungiArchivio(ByVal titolo As String, ByVal tipoReport As Type, ByVal creaFinestra As Func(Of frmReportBase))
        Dim menu As New ToolStripMenuItem(titolo)
        For Each valore As Object In [Enum].GetValues(tipoReport)
            Dim indice As Integer = CInt(valore)
            AddHandler menu.DropDownItems.Add(valore.ToString().Substring(3)).Click, Sub() ApriReport(creaFinestra(), indice)
        Next
        menuPrincipale.Items.Add(menu)
    End Sub

    ''' <summary>The zip archives chosen by the user go to the import window.</summary>
    Private Sub Importa(ByVal sender As Object, ByVal e As EventArgs)
        Using scelta As New OpenFileDialog With {.Multiselect = True, .Filter = "Archivi zip|*.zip"}
            If scelta.ShowDialog(Me) <> DialogResult.OK Then Return
            Dim files As New Collections.Specialized.StringCollection()
            files.AddRange(scelta.FileNames)
            Using importazione As New frmImporta With {.FilesToProcess = files}
                importazione.ShowDialog(Me)
            End Using
        End Using
    End Sub

    ''' <summary>The "Periodo" entry of the archive menu added last opens its period inputs.</summary>
    Private Sub AggiungiPeriodo(ByVal archivio As String, ByVal tipo As Globals.EnumTipoPeriodo)
        Dim menu As ToolStripMenuItem = DirectCast(menuPrincipale.Items(menuPrincipale.Items.Count - 1), ToolStripMenuItem)
        AddHandler menu.DropDownItems.Add("Periodo...").Click, Sub() Call New frmPeriodo(Application.StartupPath & "\" & archivio, tipo).Show(Me)
    End Sub

    Private Sub ApriReport(ByVal finestra As frmReportBase, ByVal indice As Integer)
        finestra.SetReportIndex(indice)
        finestra.SetReportPeriodo(mnuPeriodoPrecedente.Checked)
        finestra.Show(Me)
    End Sub

End Class
