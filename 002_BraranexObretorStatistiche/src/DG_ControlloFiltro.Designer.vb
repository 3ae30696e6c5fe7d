<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DG_ControlloFiltro
    Inherits System.Windows.Forms.UserControl

    'UserControl esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        If disposing AndAlso components IsNot Nothing Then
            components.Dispose()
        End If
        MyBase.Dispose(disposing)
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla con l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.DG_Cmb_Filtro = New System.Windows.Forms.ComboBox()
        Me.DG_TextFiltro2 = New Braranex.Obretor.Statistiche.DG_TextFiltro()
        Me.DG_TextFiltro1 = New Braranex.Obretor.Statistiche.DG_TextFiltro()
        Me.SuspendLayout()
        '
        'DG_Cmb_Filtro
        '
        Me.DG_Cmb_Filtro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DG_Cmb_Filtro.FormattingEnabled = True
        Me.DG_Cmb_Filtro.Location = New System.Drawing.Point(0, 0)
        Me.DG_Cmb_Filtro.Name = "DG_Cmb_Filtro"
        Me.DG_Cmb_Filtro.Size = New System.Drawing.Size(134, 21)
        Me.DG_Cmb_Filtro.TabIndex = 71
        '
        'DG_TextFiltro2
        '
        Me.DG_TextFiltro2.Location = New System.Drawing.Point(286, 0)
        Me.DG_TextFiltro2.Name = "DG_TextFiltro2"
        Me.DG_TextFiltro2.Size = New System.Drawing.Size(145, 21)
        Me.DG_TextFiltro2.TabIndex = 73
        '
        'DG_TextFiltro1
        '
        Me.DG_TextFiltro1.Location = New System.Drawing.Point(138, 0)
        Me.DG_TextFiltro1.Name = "DG_TextFiltro1"
        Me.DG_TextFiltro1.Size = New System.Drawing.Size(145, 21)
        Me.DG_TextFiltro1.TabIndex = 72
        '
        'DG_ControlloFiltro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DG_TextFiltro1)
        Me.Controls.Add(Me.DG_TextFiltro2)
        Me.Controls.Add(Me.DG_Cmb_Filtro)
        Me.Name = "DG_ControlloFiltro"
        Me.Size = New System.Drawing.Size(432, 20)
        Me.ResumeLayout(False)

    End Sub
    Public WithEvents DG_Cmb_Filtro As System.Windows.Forms.ComboBox
    Public WithEvents DG_TextFiltro1 As Braranex.Obretor.Statistiche.DG_TextFiltro
    Public WithEvents DG_TextFiltro2 As Braranex.Obretor.Statistiche.DG_TextFiltro
End Class
