<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmImporta
    Inherits System.Windows.Forms.Form

    'Form esegue l'override del metodo Dispose per pulire l'elenco dei componenti.
    <System.Diagnostics.DebuggerNonUserCode()> _
    Protected Overrides Sub Dispose(ByVal disposing As Boolean)
        Try
            If disposing AndAlso components IsNot Nothing Then
                components.Dispose()
            End If
        Finally
            MyBase.Dispose(disposing)
        End Try
    End Sub

    'Richiesto da Progettazione Windows Form
    Private components As System.ComponentModel.IContainer

    'NOTA: la procedura che segue è richiesta da Progettazione Windows Form
    'Può essere modificata in Progettazione Windows Form.  
    'Non modificarla mediante l'editor del codice.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.gbxModalità = New System.Windows.Forms.GroupBox
        Me.rbtAggiungi = New System.Windows.Forms.RadioButton
        Me.rbtAzzera = New System.Windows.Forms.RadioButton
        Me.btnImporta = New System.Windows.Forms.Button
        Me.Label1 = New System.Windows.Forms.Label
        Me.lstFiles = New System.Windows.Forms.ListBox
        Me.gbxModalità.SuspendLayout()
        Me.SuspendLayout()
        '
        'gbxModalità
        '
        Me.gbxModalità.Controls.Add(Me.rbtAggiungi)
        Me.gbxModalità.Controls.Add(Me.rbtAzzera)
        Me.gbxModalità.Location = New System.Drawing.Point(12, 56)
        Me.gbxModalità.Name = "gbxModalità"
        Me.gbxModalità.Size = New System.Drawing.Size(252, 85)
        Me.gbxModalità.TabIndex = 0
        Me.gbxModalità.TabStop = False
        Me.gbxModalità.Text = "Modalità di archiviazione"
        '
        'rbtAggiungi
        '
        Me.rbtAggiungi.AutoSize = True
        Me.rbtAggiungi.Location = New System.Drawing.Point(15, 51)
        Me.rbtAggiungi.Name = "rbtAggiungi"
        Me.rbtAggiungi.Size = New System.Drawing.Size(156, 17)
        Me.rbtAggiungi.TabIndex = 1
        Me.rbtAggiungi.Text = "Aggiungi ad archivi esistenti"
        Me.rbtAggiungi.UseVisualStyleBackColor = True
        '
        'rbtAzzera
        '
        Me.rbtAzzera.AutoSize = True
        Me.rbtAzzera.Checked = True
        Me.rbtAzzera.Location = New System.Drawing.Point(15, 28)
        Me.rbtAzzera.Name = "rbtAzzera"
        Me.rbtAzzera.Size = New System.Drawing.Size(132, 17)
        Me.rbtAzzera.TabIndex = 0
        Me.rbtAzzera.TabStop = True
        Me.rbtAzzera.Text = "Azzera archivi esistenti"
        Me.rbtAzzera.UseVisualStyleBackColor = True
        '
        'btnImporta
        '
        Me.btnImporta.Anchor = CType((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnImporta.Location = New System.Drawing.Point(328, 76)
        Me.btnImporta.Name = "btnImporta"
        Me.btnImporta.Size = New System.Drawing.Size(124, 48)
        Me.btnImporta.TabIndex = 1
        Me.btnImporta.Text = "Importa"
        Me.btnImporta.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.Anchor = System.Windows.Forms.AnchorStyles.Top
        Me.Label1.AutoSize = True
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 15.75!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.Location = New System.Drawing.Point(78, 5)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(308, 25)
        Me.Label1.TabIndex = 2
        Me.Label1.Text = "Procedura Importazione dati"
        '
        'lstFiles
        '
        Me.lstFiles.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.lstFiles.FormattingEnabled = True
        Me.lstFiles.Location = New System.Drawing.Point(12, 151)
        Me.lstFiles.Name = "lstFiles"
        Me.lstFiles.SelectionMode = System.Windows.Forms.SelectionMode.None
        Me.lstFiles.Size = New System.Drawing.Size(440, 290)
        Me.lstFiles.TabIndex = 3
        '
        'frmImporta
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(464, 451)
        Me.Controls.Add(Me.lstFiles)
        Me.Controls.Add(Me.Label1)
        Me.Controls.Add(Me.btnImporta)
        Me.Controls.Add(Me.gbxModalità)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmImporta"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Importazione file Network"
        Me.gbxModalità.ResumeLayout(False)
        Me.gbxModalità.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents gbxModalità As System.Windows.Forms.GroupBox
    Friend WithEvents rbtAzzera As System.Windows.Forms.RadioButton
    Friend WithEvents btnImporta As System.Windows.Forms.Button
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents lstFiles As System.Windows.Forms.ListBox
    Friend WithEvents rbtAggiungi As System.Windows.Forms.RadioButton
End Class
