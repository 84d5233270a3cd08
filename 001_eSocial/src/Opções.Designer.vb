<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class Opções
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
        Me.btnOK = New System.Windows.Forms.Button()
        Me.grpAlteracaoFunc = New System.Windows.Forms.GroupBox()
        Me.fraDtEfeito = New System.Windows.Forms.GroupBox()
        Me.dtpEfeito = New System.Windows.Forms.DateTimePicker()
        Me.optDtEfeitoManual = New System.Windows.Forms.RadioButton()
        Me.optDtEfeitoUsarTabela = New System.Windows.Forms.RadioButton()
        Me.Label1 = New System.Windows.Forms.Label()
        Me.dtpAlteracao = New System.Windows.Forms.DateTimePicker()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.grpDissidio = New System.Windows.Forms.GroupBox()
        Me.dgvDissidio = New System.Windows.Forms.DataGridView()
        Me.ColunaMes = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColunaCodRubrica = New System.Windows.Forms.DataGridViewComboBoxColumn()
        Me.lblAcordoColetivo = New System.Windows.Forms.Label()
        Me.dtpAcordoColetivo = New System.Windows.Forms.DateTimePicker()
        Me.grpAlteracaoFunc.SuspendLayout()
        Me.fraDtEfeito.SuspendLayout()
        Me.grpDissidio.SuspendLayout()
        CType(Me.dgvDissidio, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'btnOK
        '
        Me.btnOK.Location = New System.Drawing.Point(404, 449)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(75, 23)
        Me.btnOK.TabIndex = 2
        Me.btnOK.Text = "&OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'grpAlteracaoFunc
        '
        Me.grpAlteracaoFunc.Controls.Add(Me.fraDtEfeito)
        Me.grpAlteracaoFunc.Controls.Add(Me.Label1)
        Me.grpAlteracaoFunc.Controls.Add(Me.dtpAlteracao)
        Me.grpAlteracaoFunc.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.grpAlteracaoFunc.Location = New System.Drawing.Point(12, 11)
        Me.grpAlteracaoFunc.Name = "grpAlteracaoFunc"
        Me.grpAlteracaoFunc.Size = New System.Drawing.Size(548, 144)
        Me.grpAlteracaoFunc.TabIndex = 0
        Me.grpAlteracaoFunc.TabStop = False
        Me.grpAlteracaoFunc.Text = "Eventos de alteração cadastral e contratual (S-2205, S-2206, S-2306)"
        '
        'fraDtEfeito
        '
        Me.fraDtEfeito.Controls.Add(Me.dtpEfeito)
        Me.fraDtEfeito.Controls.Add(Me.optDtEfeitoManual)
        Me.fraDtEfeito.Controls.Add(Me.optDtEfeitoUsarTabela)
        Me.fraDtEfeito.Location = New System.Drawing.Point(14, 60)
        Me.fraDtEfeito.Name = "fraDtEfeito"
        Me.fraDtEfeito.Size = New System.Drawing.Size(518, 69)
        Me.fraDtEfeito.TabIndex = 2
        Me.fraDtEfeito.TabStop = False
        Me.fraDtEfeito.Text = "Data dos efeitos remuneratórios da alteração contratual (S-2206), informada quando" &
    " há reajuste salarial"
        '
        'dtpEfeito
        '
        Me.dtpEfeito.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpEfeito.Location = New System.Drawing.Point(230, 42)
        Me.dtpEfeito.Name = "dtpEfeito"
        Me.dtpEfeito.Size = New System.Drawing.Size(95, 20)
        Me.dtpEfeito.TabIndex = 2
        Me.dtpEfeito.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'optDtEfeitoManual
        '
        Me.optDtEfeitoManual.AutoSize = True
        Me.optDtEfeitoManual.Location = New System.Drawing.Point(18, 42)
        Me.optDtEfeitoManual.Name = "optDtEfeitoManual"
        Me.optDtEfeitoManual.Size = New System.Drawing.Size(209, 17)
        Me.optDtEfeitoManual.TabIndex = 1
        Me.optDtEfeitoManual.Text = "Informar a data de efeito manualmente:"
        Me.optDtEfeitoManual.UseVisualStyleBackColor = True
        '
        'optDtEfeitoUsarTabela
        '
        Me.optDtEfeitoUsarTabela.AutoSize = True
        Me.optDtEfeitoUsarTabela.Location = New System.Drawing.Point(18, 19)
        Me.optDtEfeitoUsarTabela.Name = "optDtEfeitoUsarTabela"
        Me.optDtEfeitoUsarTabela.Size = New System.Drawing.Size(490, 17)
        Me.optDtEfeitoUsarTabela.TabIndex = 0
        Me.optDtEfeitoUsarTabela.Text = "Usar campo 'Data Base' (Tabela de Sindicatos) para compor o mês da data (ano da C" &
    "ompetência)."
        Me.optDtEfeitoUsarTabela.UseVisualStyleBackColor = True
        '
        'Label1
        '
        Me.Label1.AutoSize = True
        Me.Label1.Location = New System.Drawing.Point(21, 30)
        Me.Label1.Name = "Label1"
        Me.Label1.Size = New System.Drawing.Size(95, 13)
        Me.Label1.TabIndex = 0
        Me.Label1.Text = "Data de alteração:"
        '
        'dtpAlteracao
        '
        Me.dtpAlteracao.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAlteracao.Location = New System.Drawing.Point(122, 28)
        Me.dtpAlteracao.Name = "dtpAlteracao"
        Me.dtpAlteracao.Size = New System.Drawing.Size(95, 20)
        Me.dtpAlteracao.TabIndex = 1
        Me.dtpAlteracao.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'btnCancelar
        '
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(485, 449)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(75, 23)
        Me.btnCancelar.TabIndex = 3
        Me.btnCancelar.Text = "&Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'grpDissidio
        '
        Me.grpDissidio.Controls.Add(Me.dgvDissidio)
        Me.grpDissidio.Controls.Add(Me.lblAcordoColetivo)
        Me.grpDissidio.Controls.Add(Me.dtpAcordoColetivo)
        Me.grpDissidio.Location = New System.Drawing.Point(12, 160)
        Me.grpDissidio.Margin = New System.Windows.Forms.Padding(2)
        Me.grpDissidio.Name = "grpDissidio"
        Me.grpDissidio.Padding = New System.Windows.Forms.Padding(2)
        Me.grpDissidio.Size = New System.Drawing.Size(548, 284)
        Me.grpDissidio.TabIndex = 1
        Me.grpDissidio.TabStop = False
        Me.grpDissidio.Text = "Reajuste Salarial (Dissídio) feito após a Data Base"
        '
        'dgvDissidio
        '
        Me.dgvDissidio.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvDissidio.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColunaMes, Me.ColunaCodRubrica})
        Me.dgvDissidio.Location = New System.Drawing.Point(25, 64)
        Me.dgvDissidio.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvDissidio.Name = "dgvDissidio"
        Me.dgvDissidio.Size = New System.Drawing.Size(497, 201)
        Me.dgvDissidio.TabIndex = 2
        '
        'ColunaMes
        '
        Me.ColunaMes.HeaderText = "Mês"
        Me.ColunaMes.MaxInputLength = 2
        Me.ColunaMes.Name = "ColunaMes"
        Me.ColunaMes.Width = 70
        '
        'ColunaCodRubrica
        '
        Me.ColunaCodRubrica.DisplayStyle = System.Windows.Forms.DataGridViewComboBoxDisplayStyle.ComboBox
        Me.ColunaCodRubrica.HeaderText = "Rubrica/Evento"
        Me.ColunaCodRubrica.Name = "ColunaCodRubrica"
        Me.ColunaCodRubrica.Width = 350
        '
        'lblAcordoColetivo
        '
        Me.lblAcordoColetivo.AutoSize = True
        Me.lblAcordoColetivo.Location = New System.Drawing.Point(22, 30)
        Me.lblAcordoColetivo.Name = "lblAcordoColetivo"
        Me.lblAcordoColetivo.Size = New System.Drawing.Size(126, 13)
        Me.lblAcordoColetivo.TabIndex = 0
        Me.lblAcordoColetivo.Text = "Data do Acordo Coletivo:"
        '
        'dtpAcordoColetivo
        '
        Me.dtpAcordoColetivo.Checked = False
        Me.dtpAcordoColetivo.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAcordoColetivo.Location = New System.Drawing.Point(152, 28)
        Me.dtpAcordoColetivo.Name = "dtpAcordoColetivo"
        Me.dtpAcordoColetivo.ShowCheckBox = True
        Me.dtpAcordoColetivo.Size = New System.Drawing.Size(95, 20)
        Me.dtpAcordoColetivo.TabIndex = 1
        Me.dtpAcordoColetivo.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'Opções
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(572, 482)
        Me.Controls.Add(Me.grpDissidio)
        Me.Controls.Add(Me.btnCancelar)
        Me.Controls.Add(Me.grpAlteracaoFunc)
        Me.Controls.Add(Me.btnOK)
        Me.Name = "Opções"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Opções"
        Me.grpAlteracaoFunc.ResumeLayout(False)
        Me.grpAlteracaoFunc.PerformLayout()
        Me.fraDtEfeito.ResumeLayout(False)
        Me.fraDtEfeito.PerformLayout()
        Me.grpDissidio.ResumeLayout(False)
        Me.grpDissidio.PerformLayout()
        CType(Me.dgvDissidio, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents btnOK As Button
    Friend WithEvents grpAlteracaoFunc As GroupBox
    Friend WithEvents Label1 As Label
    Friend WithEvents dtpAlteracao As DateTimePicker
    Friend WithEvents btnCancelar As Button
    Friend WithEvents grpDissidio As GroupBox
    Friend WithEvents dgvDissidio As DataGridView
    Friend WithEvents lblAcordoColetivo As Label
    Friend WithEvents dtpAcordoColetivo As DateTimePicker
    Friend WithEvents ColunaMes As DataGridViewTextBoxColumn
    Friend WithEvents ColunaCodRubrica As DataGridViewComboBoxColumn
    Friend WithEvents fraDtEfeito As GroupBox
    Friend WithEvents dtpEfeito As DateTimePicker
    Friend WithEvents optDtEfeitoManual As RadioButton
    Friend WithEvents optDtEfeitoUsarTabela As RadioButton
End Class
