''' <summary>
''' Dialog that shows one group of saved period settings from AppSettings.Values and returns the
''' user's choice. The caller must set TipoElaborazionePeriodo before the form loads. On load, that
''' value picks PeriodoPra, PeriodoEsp or PeriodoBig to fill the four labels. btnMantieni makes the
''' dialog return Yes and btnCrea makes it return No.
''' </summary>
Public Class frmPeriodoPrecedente

    Private _tipoElaborazionePeriodo As Globals.EnumTipoPeriodo
    Public Property TipoElaborazionePeriodo() As Globals.EnumTipoPeriodo
        Get
            Return _tipoElaborazionePeriodo
        End Get
        Set(ByVal value As Globals.EnumTipoPeriodo)
            _tipoElaborazionePeriodo = value
        End Set
    End Property
    Private Sub frmPeriodoPrecedente_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load
        ' A value matched by no Case leaves the labels with their designer text.
        Select Case TipoElaborazionePeriodo
            Case Globals.EnumTipoPeriodo.etpTuttiPRA, Globals.EnumTipoPeriodo.etpPratiche
                Me.lblElaboraSu.Text = AppSettings.Values.PeriodoPra.ElaboraSu
                Me.lblPeriodo.Text = AppSettings.Values.PeriodoPra.Periodo
                ' NumeroPeriodi needs CStr, while the other three values are assigned to the
                ' labels directly.
                Me.lblNumPeriodi.Text = CStr(AppSettings.Values.PeriodoPra.NumeroPeriodi)
                Me.lblDa.Text = AppSettings.Values.PeriodoPra.DataInizio

            Case Globals.EnumTipoPeriodo.etpTuttiESP, Globals.EnumTipoPeriodo.etpEspletamenti
                Me.lblElaboraSu.Text = AppSettings.Values.PeriodoEsp.ElaboraSu
                Me.lblPeriodo.Text = AppSettings.Values.PeriodoEsp.Periodo
                Me.lblNumPeriodi.Text = CStr(AppSettings.Values.PeriodoEsp.NumeroPeriodi)
                Me.lblDa.Text = AppSettings.Values.PeriodoEsp.DataInizio

            Case Globals.EnumTipoPeriodo.etpTuttiBiglietti
                Me.lblElaboraSu.Text = AppSettings.Values.PeriodoBig.ElaboraSu
                Me.lblPeriodo.Text = AppSettings.Values.PeriodoBig.Periodo
                Me.lblNumPeriodi.Text = CStr(AppSettings.Values.PeriodoBig.NumeroPeriodi)
                Me.lblDa.Text = AppSettings.Values.PeriodoBig.DataInizio

        End Select

    End Sub

    Private Sub btnMantieni_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnMantieni.Click
        ' Setting DialogResult on a modal form closes it, and ShowDialog returns this value.
        Me.DialogResult = Windows.Forms.DialogResult.Yes
    End Sub

    Private Sub btnCrea_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles btnCrea.Click
        Me.DialogResult = Windows.Forms.DialogResult.No
    End Sub
End Class
