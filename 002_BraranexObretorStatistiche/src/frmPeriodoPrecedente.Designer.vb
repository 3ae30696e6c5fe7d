<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class frmPeriodoPrecedente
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
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(frmPeriodoPrecedente))
        Me.btnCrea = New System.Windows.Forms.Button
        Me.btnMantieni = New System.Windows.Forms.Button
        Me.Label2 = New System.Windows.Forms.Label
        Me.Label3 = New System.Windows.Forms.Label
        Me.Label4 = New System.Windows.Forms.Label
        Me.Label5 = New System.Windows.Forms.Label
        Me.lblElaboraSu = New System.Windows.Forms.Label
        Me.lblPeriodo = New System.Windows.Forms.Label
        Me.lblNumPeriodi = New System.Windows.Forms.Label
        Me.lblDa = New System.Windows.Forms.Label
        Me.GroupBox2 = New System.Windows.Forms.GroupBox
        Me.Label1 = New System.Windows.Forms.Label
        Me.GroupBox1 = New System.Windows.Forms.GroupBox
        Me.GroupBox2.SuspendLayout()
        Me.GroupBox1.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCrea
        '
        Me.btnCrea.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCrea.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCrea.Image = My.Resources.Resources.Delete
        Me.btnCrea.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnCrea.Location = New System.Drawing.Point(141, 197)
        Me.btnCrea.Name = "btnCrea"
        Me.btnCrea.Padding = New System.Windows.Forms.Padding(5, 0, 5, 0)
        Me.btnCrea.Size = New System.Drawing.Size(140, 30)
        Me.btnCrea.TabIndex = 5
        Me.btnCrea.Text = "Crea Nuovo Archivio"
        Me.btnCrea.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnCrea.UseVisualStyleBackColor = True
        '
        'btnMantieni
        '
        Me.btnMantieni.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnMantieni.Image = My.Resources.Resources.CheckMark
        Me.btnMantieni.ImageAlign = System.Drawing.ContentAlignment.MiddleLeft
        Me.btnMantieni.Location = New System.Drawing.Point(5, 197)
        Me.btnMantieni.Name = "btnMantieni"
        Me.btnMantieni.Padding = New System.Windows.Forms.Padding(5, 0, 8, 0)
        Me.btnMantieni.Size = New System.Drawing.Size(130, 30)
        Me.btnMantieni.TabIndex = 4
        Me.btnMantieni.Text = "Mantieni Archivio"
        Me.btnMantieni.TextAlign = System.Drawing.ContentAlignment.MiddleRight
        Me.btnMantieni.UseVisualStyleBackColor = True
        '
        'Label2
        '
        Me.Label2.AutoSize = True
        Me.Label2.Location = New System.Drawing.Point(6, 23)
        Me.Label2.Name = "Label2"
        Me.Label2.Size = New System.Drawing.Size(60, 13)
        Me.Label2.TabIndex = 0
        Me.Label2.Text = "Elabora su:"
        '
        'Label3
        '
        Me.Label3.AutoSize = True
        Me.Label3.Location = New System.Drawing.Point(6, 48)
        Me.Label3.Name = "Label3"
        Me.Label3.Size = New System.Drawing.Size(46, 13)
        Me.Label3.TabIndex = 1
        Me.Label3.Text = "Periodo:"
        '
        'Label4
        '
        Me.Label4.AutoSize = True
        Me.Label4.Location = New System.Drawing.Point(6, 73)
        Me.Label4.Name = "Label4"
        Me.Label4.Size = New System.Drawing.Size(57, 13)
        Me.Label4.TabIndex = 2
        Me.Label4.Text = "N° Periodi:"
        '
        'Label5
        '
        Me.Label5.AutoSize = True
        Me.Label5.Location = New System.Drawing.Point(6, 98)
        Me.Label5.Name = "Label5"
        Me.Label5.Size = New System.Drawing.Size(24, 13)
        Me.Label5.TabIndex = 3
        Me.Label5.Text = "Da:"
        '
        'lblElaboraSu
        '
        Me.lblElaboraSu.BackColor = System.Drawing.Color.White
        Me.lblElaboraSu.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblElaboraSu.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblElaboraSu.Location = New System.Drawing.Point(98, 20)
        Me.lblElaboraSu.Name = "lblElaboraSu"
        Me.lblElaboraSu.Padding = New System.Windows.Forms.Padding(3, 2, 0, 0)
        Me.lblElaboraSu.Size = New System.Drawing.Size(164, 20)
        Me.lblElaboraSu.TabIndex = 4
        '
        'lblPeriodo
        '
        Me.lblPeriodo.BackColor = System.Drawing.Color.White
        Me.lblPeriodo.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblPeriodo.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblPeriodo.Location = New System.Drawing.Point(98, 45)
        Me.lblPeriodo.Name = "lblPeriodo"
        Me.lblPeriodo.Padding = New System.Windows.Forms.Padding(3, 2, 0, 0)
        Me.lblPeriodo.Size = New System.Drawing.Size(164, 20)
        Me.lblPeriodo.TabIndex = 5
        '
        'lblNumPeriodi
        '
        Me.lblNumPeriodi.BackColor = System.Drawing.Color.White
        Me.lblNumPeriodi.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblNumPeriodi.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblNumPeriodi.Location = New System.Drawing.Point(98, 70)
        Me.lblNumPeriodi.Name = "lblNumPeriodi"
        Me.lblNumPeriodi.Padding = New System.Windows.Forms.Padding(3, 2, 0, 0)
        Me.lblNumPeriodi.Size = New System.Drawing.Size(164, 20)
        Me.lblNumPeriodi.TabIndex = 6
        '
        'lblDa
        '
        Me.lblDa.BackColor = System.Drawing.Color.White
        Me.lblDa.BorderStyle = System.Windows.Forms.BorderStyle.FixedSingle
        Me.lblDa.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblDa.Location = New System.Drawing.Point(98, 95)
        Me.lblDa.Name = "lblDa"
        Me.lblDa.Padding = New System.Windows.Forms.Padding(3, 2, 0, 0)
        Me.lblDa.Size = New System.Drawing.Size(164, 20)
        Me.lblDa.TabIndex = 7
        '
        'GroupBox2
        '
        Me.GroupBox2.Controls.Add(Me.lblDa)
        Me.GroupBox2.Controls.Add(Me.lblNumPeriodi)
        Me.GroupBox2.Controls.Add(Me.lblPeriodo)
        Me.GroupBox2.Controls.Add(Me.lblElaboraSu)
        Me.GroupBox2.Controls.Add(Me.Label5)
        Me.GroupBox2.Controls.Add(Me.Label4)
        Me.GroupBox2.Controls.Add(Me.Label3)
        Me.GroupBox2.Controls.Add(Me.Label2)
        Me.GroupBox2.Location = New System.Drawing.Point(6, 59)
        Me.GroupBox2.Name = "GroupBox2"
        Me.GroupBox2.Size = New System.Drawing.Size(274, 132)
        Me.GroupBox2.TabIndex = 1
        Me.GroupBox2.TabStop = False
        '
        'Label1
        '
        Me.Label1.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
                    Or System.Windows.Forms.AnchorStyles.Left) _
                    Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.Label1.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.Label1.ForeColor = System.Drawing.Color.FromArgb(CType(CType(0, Byte), Integer), CType(CType(0, Byte), Integer), CType(CType(192, Byte), Integer))
        Me.Label1.Location = New System.Drawing.Point(6, 13)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(262, 30)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "In archivio sono già presenti dati in base alle seguenti selezioni:"
        '
        'GroupBox1
        '
        Me.GroupBox1.Controls.Add(Me.Label1)
        Me.GroupBox1.Location = New System.Drawing.Point(6, 2)
        Me.GroupBox1.Name = "GroupBox1"
        Me.GroupBox1.Size = New System.Drawing.Size(274, 51)
        Me.GroupBox1.TabIndex = 0
        Me.GroupBox1.TabStop = False
        '
        'frmPeriodoPrecedente
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(284, 230)
        Me.Controls.Add(Me.btnCrea)
        Me.Controls.Add(Me.btnMantieni)
        Me.Controls.Add(Me.GroupBox2)
        Me.Controls.Add(Me.GroupBox1)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedSingle
        Me.Icon = CType(resources.GetObject("$this.Icon"), System.Drawing.Icon)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "frmPeriodoPrecedente"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Dati Periodo"
        Me.GroupBox2.ResumeLayout(False)
        Me.GroupBox2.PerformLayout()
        Me.GroupBox1.ResumeLayout(False)
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCrea As System.Windows.Forms.Button
    Friend WithEvents btnMantieni As System.Windows.Forms.Button
    Friend WithEvents Label2 As System.Windows.Forms.Label
    Friend WithEvents Label3 As System.Windows.Forms.Label
    Friend WithEvents Label4 As System.Windows.Forms.Label
    Friend WithEvents Label5 As System.Windows.Forms.Label
    Friend WithEvents lblElaboraSu As System.Windows.Forms.Label
    Friend WithEvents lblPeriodo As System.Windows.Forms.Label
    Friend WithEvents lblNumPeriodi As System.Windows.Forms.Label
    Friend WithEvents lblDa As System.Windows.Forms.Label
    Friend WithEvents GroupBox2 As System.Windows.Forms.GroupBox
    Friend WithEvents Label1 As System.Windows.Forms.Label
    Friend WithEvents GroupBox1 As System.Windows.Forms.GroupBox
End Class
