<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class RelEventosAceitos
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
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

    'Exigido pelo Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'OBSERVAÇÃO: o procedimento a seguir é exigido pelo Windows Form Designer
    'Pode ser modificado usando o Windows Form Designer.  
    'Não o modifique usando o editor de códigos.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.fraFiltroPeriodo = New System.Windows.Forms.GroupBox()
        Me.lblPeriodoAte = New System.Windows.Forms.Label()
        Me.dtpAte = New System.Windows.Forms.DateTimePicker()
        Me.lblPeriodoDe = New System.Windows.Forms.Label()
        Me.dtpDe = New System.Windows.Forms.DateTimePicker()
        Me.fraFiltroPeriodo.SuspendLayout()
        Me.SuspendLayout()
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(344, 82)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 2
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(262, 82)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 1
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'fraFiltroPeriodo
        '
        Me.fraFiltroPeriodo.Controls.Add(Me.lblPeriodoAte)
        Me.fraFiltroPeriodo.Controls.Add(Me.dtpAte)
        Me.fraFiltroPeriodo.Controls.Add(Me.lblPeriodoDe)
        Me.fraFiltroPeriodo.Controls.Add(Me.dtpDe)
        Me.fraFiltroPeriodo.Location = New System.Drawing.Point(11, 12)
        Me.fraFiltroPeriodo.Name = "fraFiltroPeriodo"
        Me.fraFiltroPeriodo.Size = New System.Drawing.Size(411, 64)
        Me.fraFiltroPeriodo.TabIndex = 0
        Me.fraFiltroPeriodo.TabStop = False
        Me.fraFiltroPeriodo.Text = "Período de processamento"
        '
        'lblPeriodoAte
        '
        Me.lblPeriodoAte.AutoSize = True
        Me.lblPeriodoAte.Location = New System.Drawing.Point(216, 29)
        Me.lblPeriodoAte.Name = "lblPeriodoAte"
        Me.lblPeriodoAte.Size = New System.Drawing.Size(26, 13)
        Me.lblPeriodoAte.TabIndex = 2
        Me.lblPeriodoAte.Text = "Até:"
        '
        'dtpAte
        '
        Me.dtpAte.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpAte.Location = New System.Drawing.Point(248, 25)
        Me.dtpAte.Name = "dtpAte"
        Me.dtpAte.Size = New System.Drawing.Size(100, 20)
        Me.dtpAte.TabIndex = 3
        '
        'lblPeriodoDe
        '
        Me.lblPeriodoDe.AutoSize = True
        Me.lblPeriodoDe.Location = New System.Drawing.Point(36, 29)
        Me.lblPeriodoDe.Name = "lblPeriodoDe"
        Me.lblPeriodoDe.Size = New System.Drawing.Size(24, 13)
        Me.lblPeriodoDe.TabIndex = 0
        Me.lblPeriodoDe.Text = "De:"
        '
        'dtpDe
        '
        Me.dtpDe.Format = System.Windows.Forms.DateTimePickerFormat.Short
        Me.dtpDe.Location = New System.Drawing.Point(66, 25)
        Me.dtpDe.Name = "dtpDe"
        Me.dtpDe.Size = New System.Drawing.Size(100, 20)
        Me.dtpDe.TabIndex = 1
        '
        'RelEventosAceitos
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(436, 116)
        Me.Controls.Add(Me.fraFiltroPeriodo)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.btnOK)
        Me.FormBorderStyle = System.Windows.Forms.FormBorderStyle.FixedDialog
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "RelEventosAceitos"
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Eventos aceitos"
        Me.fraFiltroPeriodo.ResumeLayout(False)
        Me.fraFiltroPeriodo.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents btnCancelar As System.Windows.Forms.Button
    Friend WithEvents btnOK As System.Windows.Forms.Button
    Friend WithEvents fraFiltroPeriodo As System.Windows.Forms.GroupBox
    Friend WithEvents lblPeriodoAte As System.Windows.Forms.Label
    Friend WithEvents dtpAte As System.Windows.Forms.DateTimePicker
    Friend WithEvents lblPeriodoDe As System.Windows.Forms.Label
    Friend WithEvents dtpDe As System.Windows.Forms.DateTimePicker
End Class
