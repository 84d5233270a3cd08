<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EventosEnviadosViewer
    Inherits System.Windows.Forms.Form

    'Form overrides dispose to clean up the component list.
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

    'Required by the Windows Form Designer
    Private components As System.ComponentModel.IContainer

    'NOTE: The following procedure is required by the Windows Form Designer
    'It can be modified using the Windows Form Designer.  
    'Do not modify it using the code editor.
    <System.Diagnostics.DebuggerStepThrough()> _
    Private Sub InitializeComponent()
        Me.fraFiltroPeriodo = New System.Windows.Forms.GroupBox()
        Me.lblPeriodoAte = New System.Windows.Forms.Label()
        Me.dtpAte = New System.Windows.Forms.DateTimePicker()
        Me.lblPeriodoDe = New System.Windows.Forms.Label()
        Me.dtpDe = New System.Windows.Forms.DateTimePicker()
        Me.fraFiltroFuncionarios = New System.Windows.Forms.GroupBox()
        Me.txtMatricula = New System.Windows.Forms.TextBox()
        Me.optMatricula = New System.Windows.Forms.RadioButton()
        Me.optTodosFuncionarios = New System.Windows.Forms.RadioButton()
        Me.fraFiltroEventos = New System.Windows.Forms.GroupBox()
        Me.cboEvento = New System.Windows.Forms.ComboBox()
        Me.optEventosEscolher = New System.Windows.Forms.RadioButton()
        Me.optTodosEventos = New System.Windows.Forms.RadioButton()
        Me.fraFiltro = New System.Windows.Forms.GroupBox()
        Me.fraFiltroEstado = New System.Windows.Forms.GroupBox()
        Me.optEstadoRecusados = New System.Windows.Forms.RadioButton()
        Me.optEstadoAceitos = New System.Windows.Forms.RadioButton()
        Me.btnAplicarFiltro = New System.Windows.Forms.Button()
        Me.dgvEventos = New System.Windows.Forms.DataGridView()
        Me.ColTipoEvento = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDataHora = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColCompetencia = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColDescricao = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColNrRecibo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.ColRaizArquivo = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.btnDetalhes = New System.Windows.Forms.Button()
        Me.fraFiltroPeriodo.SuspendLayout()
        Me.fraFiltroFuncionarios.SuspendLayout()
        Me.fraFiltroEventos.SuspendLayout()
        Me.fraFiltro.SuspendLayout()
        Me.fraFiltroEstado.SuspendLayout()
        CType(Me.dgvEventos, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'fraFiltroPeriodo
        '
        Me.fraFiltroPeriodo.Controls.Add(Me.lblPeriodoAte)
        Me.fraFiltroPeriodo.Controls.Add(Me.dtpAte)
        Me.fraFiltroPeriodo.Controls.Add(Me.lblPeriodoDe)
        Me.fraFiltroPeriodo.Controls.Add(Me.dtpDe)
        Me.fraFiltroPeriodo.Location = New System.Drawing.Point(572, 22)
        Me.fraFiltroPeriodo.Name = "fraFiltroPeriodo"
        Me.fraFiltroPeriodo.Size = New System.Drawing.Size(160, 80)
        Me.fraFiltroPeriodo.TabIndex = 3
        Me.fraFiltroPeriodo.TabStop = False
        Me.fraFiltroPeriodo.Text = "Período"
        '
        'lblPeriodoAte
        '
        Me.lblPeriodoAte.AutoSize = True
        Me.lblPeriodoAte.Location = New System.Drawing.Point(20, 51)
        Me.lblPeriodoAte.Name = "lblPeriodoAte"
        Me.lblPeriodoAte.Size = New System.Drawing.Size(26, 13)
        Me.lblPeriodoAte.TabIndex = 2
        Me.lblPeriodoAte.Text = "Até:"
        '
        'dtpAte
        '
        Me.dtpAte.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpAte.Location = New System.Drawing.Point(50, 50)
        Me.dtpAte.Name = "dtpAte"
        Me.dtpAte.Size = New System.Drawing.Size(95, 20)
        Me.dtpAte.TabIndex = 3
        Me.dtpAte.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'lblPeriodoDe
        '
        Me.lblPeriodoDe.AutoSize = True
        Me.lblPeriodoDe.Location = New System.Drawing.Point(18, 25)
        Me.lblPeriodoDe.Name = "lblPeriodoDe"
        Me.lblPeriodoDe.Size = New System.Drawing.Size(24, 13)
        Me.lblPeriodoDe.TabIndex = 0
        Me.lblPeriodoDe.Text = "De:"
        '
        'dtpDe
        '
        Me.dtpDe.Format = System.Windows.Forms.DateTimePickerFormat.[Short]
        Me.dtpDe.Location = New System.Drawing.Point(50, 24)
        Me.dtpDe.Name = "dtpDe"
        Me.dtpDe.Size = New System.Drawing.Size(95, 20)
        Me.dtpDe.TabIndex = 1
        Me.dtpDe.Value = New Date(1753, 1, 1, 0, 0, 0, 0)
        '
        'fraFiltroFuncionarios
        '
        Me.fraFiltroFuncionarios.Controls.Add(Me.txtMatricula)
        Me.fraFiltroFuncionarios.Controls.Add(Me.optMatricula)
        Me.fraFiltroFuncionarios.Controls.Add(Me.optTodosFuncionarios)
        Me.fraFiltroFuncionarios.Location = New System.Drawing.Point(381, 22)
        Me.fraFiltroFuncionarios.Name = "fraFiltroFuncionarios"
        Me.fraFiltroFuncionarios.Size = New System.Drawing.Size(173, 80)
        Me.fraFiltroFuncionarios.TabIndex = 2
        Me.fraFiltroFuncionarios.TabStop = False
        Me.fraFiltroFuncionarios.Text = "Funcionários"
        '
        'txtMatricula
        '
        Me.txtMatricula.Location = New System.Drawing.Point(88, 45)
        Me.txtMatricula.Name = "txtMatricula"
        Me.txtMatricula.Size = New System.Drawing.Size(55, 20)
        Me.txtMatricula.TabIndex = 2
        '
        'optMatricula
        '
        Me.optMatricula.AutoSize = True
        Me.optMatricula.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optMatricula.Location = New System.Drawing.Point(16, 45)
        Me.optMatricula.Margin = New System.Windows.Forms.Padding(2)
        Me.optMatricula.Name = "optMatricula"
        Me.optMatricula.Size = New System.Drawing.Size(73, 17)
        Me.optMatricula.TabIndex = 1
        Me.optMatricula.Text = "Matrícula:"
        Me.optMatricula.UseVisualStyleBackColor = True
        '
        'optTodosFuncionarios
        '
        Me.optTodosFuncionarios.AutoSize = True
        Me.optTodosFuncionarios.Checked = True
        Me.optTodosFuncionarios.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTodosFuncionarios.Location = New System.Drawing.Point(16, 24)
        Me.optTodosFuncionarios.Margin = New System.Windows.Forms.Padding(2)
        Me.optTodosFuncionarios.Name = "optTodosFuncionarios"
        Me.optTodosFuncionarios.Size = New System.Drawing.Size(115, 17)
        Me.optTodosFuncionarios.TabIndex = 0
        Me.optTodosFuncionarios.TabStop = True
        Me.optTodosFuncionarios.Text = "Todos funcionários"
        Me.optTodosFuncionarios.UseVisualStyleBackColor = True
        '
        'fraFiltroEventos
        '
        Me.fraFiltroEventos.Controls.Add(Me.cboEvento)
        Me.fraFiltroEventos.Controls.Add(Me.optEventosEscolher)
        Me.fraFiltroEventos.Controls.Add(Me.optTodosEventos)
        Me.fraFiltroEventos.Location = New System.Drawing.Point(197, 22)
        Me.fraFiltroEventos.Name = "fraFiltroEventos"
        Me.fraFiltroEventos.Size = New System.Drawing.Size(166, 80)
        Me.fraFiltroEventos.TabIndex = 1
        Me.fraFiltroEventos.TabStop = False
        Me.fraFiltroEventos.Text = "Eventos"
        '
        'cboEvento
        '
        Me.cboEvento.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.cboEvento.FormattingEnabled = True
        Me.cboEvento.Items.AddRange(New Object() {"1000;Empregador", "1005", "1010", "1020", "1030", "1050", "2190", "2200", "2230", "2250", "2298", "2299"})
        Me.cboEvento.Location = New System.Drawing.Point(93, 44)
        Me.cboEvento.Name = "cboEvento"
        Me.cboEvento.Size = New System.Drawing.Size(52, 21)
        Me.cboEvento.TabIndex = 2
        '
        'optEventosEscolher
        '
        Me.optEventosEscolher.AutoSize = True
        Me.optEventosEscolher.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEventosEscolher.Location = New System.Drawing.Point(16, 45)
        Me.optEventosEscolher.Margin = New System.Windows.Forms.Padding(2)
        Me.optEventosEscolher.Name = "optEventosEscolher"
        Me.optEventosEscolher.Size = New System.Drawing.Size(82, 17)
        Me.optEventosEscolher.TabIndex = 1
        Me.optEventosEscolher.Text = "Escolher: S-"
        Me.optEventosEscolher.UseVisualStyleBackColor = True
        '
        'optTodosEventos
        '
        Me.optTodosEventos.AutoSize = True
        Me.optTodosEventos.Checked = True
        Me.optTodosEventos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optTodosEventos.Location = New System.Drawing.Point(16, 24)
        Me.optTodosEventos.Margin = New System.Windows.Forms.Padding(2)
        Me.optTodosEventos.Name = "optTodosEventos"
        Me.optTodosEventos.Size = New System.Drawing.Size(96, 17)
        Me.optTodosEventos.TabIndex = 0
        Me.optTodosEventos.TabStop = True
        Me.optTodosEventos.Text = "Todos eventos"
        Me.optTodosEventos.UseVisualStyleBackColor = True
        '
        'fraFiltro
        '
        Me.fraFiltro.Controls.Add(Me.fraFiltroEstado)
        Me.fraFiltro.Controls.Add(Me.btnAplicarFiltro)
        Me.fraFiltro.Controls.Add(Me.fraFiltroPeriodo)
        Me.fraFiltro.Controls.Add(Me.fraFiltroEventos)
        Me.fraFiltro.Controls.Add(Me.fraFiltroFuncionarios)
        Me.fraFiltro.Location = New System.Drawing.Point(17, 12)
        Me.fraFiltro.Name = "fraFiltro"
        Me.fraFiltro.Size = New System.Drawing.Size(840, 115)
        Me.fraFiltro.TabIndex = 0
        Me.fraFiltro.TabStop = False
        Me.fraFiltro.Text = "Filtro"
        '
        'fraFiltroEstado
        '
        Me.fraFiltroEstado.Controls.Add(Me.optEstadoRecusados)
        Me.fraFiltroEstado.Controls.Add(Me.optEstadoAceitos)
        Me.fraFiltroEstado.Location = New System.Drawing.Point(16, 22)
        Me.fraFiltroEstado.Name = "fraFiltroEstado"
        Me.fraFiltroEstado.Size = New System.Drawing.Size(166, 80)
        Me.fraFiltroEstado.TabIndex = 0
        Me.fraFiltroEstado.TabStop = False
        Me.fraFiltroEstado.Text = "Estado dos eventos"
        '
        'optEstadoRecusados
        '
        Me.optEstadoRecusados.AutoSize = True
        Me.optEstadoRecusados.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEstadoRecusados.Location = New System.Drawing.Point(16, 45)
        Me.optEstadoRecusados.Margin = New System.Windows.Forms.Padding(2)
        Me.optEstadoRecusados.Name = "optEstadoRecusados"
        Me.optEstadoRecusados.Size = New System.Drawing.Size(121, 17)
        Me.optEstadoRecusados.TabIndex = 1
        Me.optEstadoRecusados.Text = "Eventos Recusados"
        Me.optEstadoRecusados.UseVisualStyleBackColor = True
        '
        'optEstadoAceitos
        '
        Me.optEstadoAceitos.AutoSize = True
        Me.optEstadoAceitos.Checked = True
        Me.optEstadoAceitos.Font = New System.Drawing.Font("Microsoft Sans Serif", 8.25!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.optEstadoAceitos.Location = New System.Drawing.Point(16, 24)
        Me.optEstadoAceitos.Margin = New System.Windows.Forms.Padding(2)
        Me.optEstadoAceitos.Name = "optEstadoAceitos"
        Me.optEstadoAceitos.Size = New System.Drawing.Size(102, 17)
        Me.optEstadoAceitos.TabIndex = 0
        Me.optEstadoAceitos.TabStop = True
        Me.optEstadoAceitos.Text = "Eventos Aceitos"
        Me.optEstadoAceitos.UseVisualStyleBackColor = True
        '
        'btnAplicarFiltro
        '
        Me.btnAplicarFiltro.Location = New System.Drawing.Point(750, 43)
        Me.btnAplicarFiltro.Name = "btnAplicarFiltro"
        Me.btnAplicarFiltro.Size = New System.Drawing.Size(75, 41)
        Me.btnAplicarFiltro.TabIndex = 4
        Me.btnAplicarFiltro.Text = "Aplicar filtro"
        Me.btnAplicarFiltro.UseVisualStyleBackColor = True
        '
        'dgvEventos
        '
        Me.dgvEventos.AllowUserToAddRows = False
        Me.dgvEventos.AllowUserToDeleteRows = False
        Me.dgvEventos.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvEventos.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.ColTipoEvento, Me.ColDataHora, Me.ColCompetencia, Me.ColDescricao, Me.ColNrRecibo, Me.ColRaizArquivo})
        Me.dgvEventos.Location = New System.Drawing.Point(17, 142)
        Me.dgvEventos.MultiSelect = False
        Me.dgvEventos.Name = "dgvEventos"
        Me.dgvEventos.ReadOnly = True
        Me.dgvEventos.RowHeadersVisible = False
        Me.dgvEventos.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.FullRowSelect
        Me.dgvEventos.Size = New System.Drawing.Size(1043, 421)
        Me.dgvEventos.StandardTab = True
        Me.dgvEventos.TabIndex = 1
        '
        'ColTipoEvento
        '
        Me.ColTipoEvento.DataPropertyName = "TipoEvento"
        Me.ColTipoEvento.HeaderText = "Tipo"
        Me.ColTipoEvento.Name = "ColTipoEvento"
        Me.ColTipoEvento.ReadOnly = True
        Me.ColTipoEvento.Width = 40
        '
        'ColDataHora
        '
        Me.ColDataHora.DataPropertyName = "DataHoraProcessamento"
        Me.ColDataHora.HeaderText = "Processamento"
        Me.ColDataHora.Name = "ColDataHora"
        Me.ColDataHora.ReadOnly = True
        '
        'ColCompetencia
        '
        Me.ColCompetencia.DataPropertyName = "Competencia"
        Me.ColCompetencia.HeaderText = "Compet."
        Me.ColCompetencia.Name = "ColCompetencia"
        Me.ColCompetencia.ReadOnly = True
        Me.ColCompetencia.Width = 60
        '
        'ColDescricao
        '
        Me.ColDescricao.DataPropertyName = "DescrRegistroWelralix"
        Me.ColDescricao.HeaderText = "Descrição"
        Me.ColDescricao.Name = "ColDescricao"
        Me.ColDescricao.ReadOnly = True
        Me.ColDescricao.Width = 500
        '
        'ColNrRecibo
        '
        Me.ColNrRecibo.DataPropertyName = "NrRecibo"
        Me.ColNrRecibo.HeaderText = "Nr. Recibo"
        Me.ColNrRecibo.Name = "ColNrRecibo"
        Me.ColNrRecibo.ReadOnly = True
        Me.ColNrRecibo.Width = 150
        '
        'ColRaizArquivo
        '
        Me.ColRaizArquivo.HeaderText = "Raiz arquivos XML"
        Me.ColRaizArquivo.Name = "ColRaizArquivo"
        Me.ColRaizArquivo.ReadOnly = True
        Me.ColRaizArquivo.Width = 170
        '
        'btnDetalhes
        '
        Me.btnDetalhes.Location = New System.Drawing.Point(872, 49)
        Me.btnDetalhes.Name = "btnDetalhes"
        Me.btnDetalhes.Size = New System.Drawing.Size(129, 55)
        Me.btnDetalhes.TabIndex = 2
        Me.btnDetalhes.Text = "Visualizar detalhes do evento selecionado"
        Me.btnDetalhes.UseVisualStyleBackColor = True
        '
        'EventosEnviadosViewer
        '
        Me.AcceptButton = Me.btnAplicarFiltro
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1072, 575)
        Me.Controls.Add(Me.btnDetalhes)
        Me.Controls.Add(Me.dgvEventos)
        Me.Controls.Add(Me.fraFiltro)
        Me.Name = "EventosEnviadosViewer"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Visualizador de Eventos Enviados"
        Me.fraFiltroPeriodo.ResumeLayout(False)
        Me.fraFiltroPeriodo.PerformLayout()
        Me.fraFiltroFuncionarios.ResumeLayout(False)
        Me.fraFiltroFuncionarios.PerformLayout()
        Me.fraFiltroEventos.ResumeLayout(False)
        Me.fraFiltroEventos.PerformLayout()
        Me.fraFiltro.ResumeLayout(False)
        Me.fraFiltroEstado.ResumeLayout(False)
        Me.fraFiltroEstado.PerformLayout()
        CType(Me.dgvEventos, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraFiltroPeriodo As GroupBox
    Friend WithEvents lblPeriodoAte As Label
    Friend WithEvents dtpAte As DateTimePicker
    Friend WithEvents lblPeriodoDe As Label
    Friend WithEvents dtpDe As DateTimePicker
    Friend WithEvents fraFiltroFuncionarios As GroupBox
    Friend WithEvents txtMatricula As TextBox
    Friend WithEvents optMatricula As RadioButton
    Friend WithEvents optTodosFuncionarios As RadioButton
    Friend WithEvents fraFiltroEventos As GroupBox
    Friend WithEvents cboEvento As ComboBox
    Friend WithEvents optEventosEscolher As RadioButton
    Friend WithEvents optTodosEventos As RadioButton
    Friend WithEvents fraFiltro As GroupBox
    Friend WithEvents btnAplicarFiltro As Button
    Friend WithEvents dgvEventos As DataGridView
    Friend WithEvents btnDetalhes As Button
    Friend WithEvents ColTipoEvento As DataGridViewTextBoxColumn
    Friend WithEvents ColDataHora As DataGridViewTextBoxColumn
    Friend WithEvents ColCompetencia As DataGridViewTextBoxColumn
    Friend WithEvents ColDescricao As DataGridViewTextBoxColumn
    Friend WithEvents ColNrRecibo As DataGridViewTextBoxColumn
    Friend WithEvents ColRaizArquivo As DataGridViewTextBoxColumn
    Friend WithEvents fraFiltroEstado As GroupBox
    Friend WithEvents optEstadoRecusados As RadioButton
    Friend WithEvents optEstadoAceitos As RadioButton
End Class
