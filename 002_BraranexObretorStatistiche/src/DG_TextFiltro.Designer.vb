<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class DG_TextFiltro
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
    'Non modificarla nell'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(DG_TextFiltro))
        Me.DG_Button = New DevComponents.DotNetBar.ButtonX
        Me.DG_Text = New System.Windows.Forms.MaskedTextBox
        Me.DG_Combo = New System.Windows.Forms.ComboBox
        Me.SuspendLayout()
        '
        'DG_Button
        '
        Me.DG_Button.AccessibleRole = System.Windows.Forms.AccessibleRole.PushButton
        Me.DG_Button.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Button.ColorScheme.DockSiteBackColorGradientAngle = 0
        Me.DG_Button.Image = CType(resources.GetObject("DG_Button.Image"), System.Drawing.Image)
        Me.DG_Button.Location = New System.Drawing.Point(152, 3)
        Me.DG_Button.Name = "DG_Button"
        Me.DG_Button.Size = New System.Drawing.Size(16, 16)
        Me.DG_Button.TabIndex = 44
        '
        'DG_Text
        '
        Me.DG_Text.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Text.Location = New System.Drawing.Point(0, 0)
        Me.DG_Text.Name = "DG_Text"
        Me.DG_Text.Size = New System.Drawing.Size(170, 20)
        Me.DG_Text.TabIndex = 45
        '
        'DG_Combo
        '
        Me.DG_Combo.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.DG_Combo.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.DG_Combo.FormattingEnabled = True
        Me.DG_Combo.Location = New System.Drawing.Point(0, 0)
        Me.DG_Combo.Name = "DG_Combo"
        Me.DG_Combo.Size = New System.Drawing.Size(171, 21)
        Me.DG_Combo.TabIndex = 46
        Me.DG_Combo.Visible = False
        '
        'DG_TextFiltro
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.Controls.Add(Me.DG_Button)
        Me.Controls.Add(Me.DG_Combo)
        Me.Controls.Add(Me.DG_Text)
        Me.Name = "DG_TextFiltro"
        Me.Size = New System.Drawing.Size(171, 23)
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents DG_Button As DevComponents.DotNetBar.ButtonX
    Public WithEvents DG_Text As System.Windows.Forms.MaskedTextBox
    Friend WithEvents DG_Combo As System.Windows.Forms.ComboBox

End Class
