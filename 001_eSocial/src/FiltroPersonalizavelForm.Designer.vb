<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()>
Partial Class FiltroPersonalizavelForm
    Inherits System.Windows.Forms.Form

    'Descartar substituições de formulário para limpar a lista de componentes.
    <System.Diagnostics.DebuggerNonUserCode()>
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
    <System.Diagnostics.DebuggerStepThrough()>
    Private Sub InitializeComponent()
        Dim DataGridViewCellStyle8 As System.Windows.Forms.DataGridViewCellStyle = New System.Windows.Forms.DataGridViewCellStyle()
        Me.tlpPrincipal = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpBotoes = New System.Windows.Forms.TableLayoutPanel()
        Me.btnCancelar = New System.Windows.Forms.Button()
        Me.btnOK = New System.Windows.Forms.Button()
        Me.lblTotal = New System.Windows.Forms.Label()
        Me.dgvFiltro = New System.Windows.Forms.DataGridView()
        Me.lblEvento = New System.Windows.Forms.Label()
        Me.Selecionado = New System.Windows.Forms.DataGridViewCheckBoxColumn()
        Me.NomeTabela = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.DescricaoRegistro = New System.Windows.Forms.DataGridViewTextBoxColumn()
        Me.tlpPrincipal.SuspendLayout()
        Me.tlpBotoes.SuspendLayout()
        CType(Me.dgvFiltro, System.ComponentModel.ISupportInitialize).BeginInit()
        Me.SuspendLayout()
        '
        'tlpPrincipal
        '
        Me.tlpPrincipal.Anchor = CType(((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right, System.Windows.Forms.AnchorStyles)
        Me.tlpPrincipal.ColumnCount = 1
        Me.tlpPrincipal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPrincipal.Controls.Add(Me.tlpBotoes, 0, 2)
        Me.tlpPrincipal.Controls.Add(Me.dgvFiltro, 0, 1)
        Me.tlpPrincipal.Controls.Add(Me.lblEvento, 0, 0)
        Me.tlpPrincipal.Location = New System.Drawing.Point(9, 10)
        Me.tlpPrincipal.Name = "tlpPrincipal"
        Me.tlpPrincipal.RowCount = 3
        Me.tlpPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 24.0!))
        Me.tlpPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 34.0!))
        Me.tlpPrincipal.Size = New System.Drawing.Size(916, 459)
        Me.tlpPrincipal.TabIndex = 0
        '
        'tlpBotoes
        '
        Me.tlpBotoes.ColumnCount = 3
        Me.tlpBotoes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBotoes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlpBotoes.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Absolute, 85.0!))
        Me.tlpBotoes.Controls.Add(Me.btnCancelar, 2, 0)
        Me.tlpBotoes.Controls.Add(Me.btnOK, 1, 0)
        Me.tlpBotoes.Controls.Add(Me.lblTotal, 0, 0)
        Me.tlpBotoes.Dock = System.Windows.Forms.DockStyle.Fill
        Me.tlpBotoes.Location = New System.Drawing.Point(3, 428)
        Me.tlpBotoes.Margin = New System.Windows.Forms.Padding(3, 3, 0, 3)
        Me.tlpBotoes.Name = "tlpBotoes"
        Me.tlpBotoes.RowCount = 1
        Me.tlpBotoes.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpBotoes.Size = New System.Drawing.Size(913, 28)
        Me.tlpBotoes.TabIndex = 0
        '
        'btnCancelar
        '
        Me.btnCancelar.Anchor = CType((System.Windows.Forms.AnchorStyles.Bottom Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.btnCancelar.DialogResult = System.Windows.Forms.DialogResult.Cancel
        Me.btnCancelar.Location = New System.Drawing.Point(832, 3)
        Me.btnCancelar.Margin = New System.Windows.Forms.Padding(2)
        Me.btnCancelar.Name = "btnCancelar"
        Me.btnCancelar.Size = New System.Drawing.Size(79, 23)
        Me.btnCancelar.TabIndex = 1
        Me.btnCancelar.Text = "Cancelar"
        Me.btnCancelar.UseVisualStyleBackColor = True
        '
        'btnOK
        '
        Me.btnOK.Anchor = System.Windows.Forms.AnchorStyles.Bottom
        Me.btnOK.DialogResult = System.Windows.Forms.DialogResult.OK
        Me.btnOK.Location = New System.Drawing.Point(746, 3)
        Me.btnOK.Margin = New System.Windows.Forms.Padding(2)
        Me.btnOK.Name = "btnOK"
        Me.btnOK.Size = New System.Drawing.Size(79, 23)
        Me.btnOK.TabIndex = 0
        Me.btnOK.Text = "OK"
        Me.btnOK.UseVisualStyleBackColor = True
        '
        'lblTotal
        '
        Me.lblTotal.AutoSize = True
        Me.lblTotal.Dock = System.Windows.Forms.DockStyle.Fill
        Me.lblTotal.Location = New System.Drawing.Point(2, 0)
        Me.lblTotal.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblTotal.Name = "lblTotal"
        Me.lblTotal.Size = New System.Drawing.Size(739, 28)
        Me.lblTotal.TabIndex = 2
        Me.lblTotal.Text = "Total"
        Me.lblTotal.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'dgvFiltro
        '
        Me.dgvFiltro.AllowUserToAddRows = False
        Me.dgvFiltro.AllowUserToDeleteRows = False
        Me.dgvFiltro.ColumnHeadersHeightSizeMode = System.Windows.Forms.DataGridViewColumnHeadersHeightSizeMode.AutoSize
        Me.dgvFiltro.Columns.AddRange(New System.Windows.Forms.DataGridViewColumn() {Me.Selecionado, Me.NomeTabela, Me.DescricaoRegistro})
        Me.dgvFiltro.Dock = System.Windows.Forms.DockStyle.Fill
        Me.dgvFiltro.Location = New System.Drawing.Point(2, 26)
        Me.dgvFiltro.Margin = New System.Windows.Forms.Padding(2)
        Me.dgvFiltro.Name = "dgvFiltro"
        DataGridViewCellStyle8.Alignment = System.Windows.Forms.DataGridViewContentAlignment.MiddleLeft
        DataGridViewCellStyle8.BackColor = System.Drawing.SystemColors.ActiveCaption
        DataGridViewCellStyle8.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Regular, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        DataGridViewCellStyle8.ForeColor = System.Drawing.SystemColors.WindowText
        DataGridViewCellStyle8.SelectionBackColor = System.Drawing.SystemColors.Highlight
        DataGridViewCellStyle8.SelectionForeColor = System.Drawing.SystemColors.HighlightText
        DataGridViewCellStyle8.WrapMode = System.Windows.Forms.DataGridViewTriState.[True]
        Me.dgvFiltro.RowHeadersDefaultCellStyle = DataGridViewCellStyle8
        Me.dgvFiltro.RowHeadersVisible = False
        Me.dgvFiltro.RowTemplate.Height = 24
        Me.dgvFiltro.Size = New System.Drawing.Size(912, 397)
        Me.dgvFiltro.TabIndex = 1
        '
        'lblEvento
        '
        Me.lblEvento.AutoSize = True
        Me.lblEvento.Font = New System.Drawing.Font("Microsoft Sans Serif", 10.0!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblEvento.Location = New System.Drawing.Point(2, 0)
        Me.lblEvento.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEvento.Name = "lblEvento"
        Me.lblEvento.Size = New System.Drawing.Size(58, 17)
        Me.lblEvento.TabIndex = 2
        Me.lblEvento.Text = "Evento"
        '
        'Selecionado
        '
        Me.Selecionado.DataPropertyName = "Selecionado"
        Me.Selecionado.HeaderText = ""
        Me.Selecionado.Name = "Selecionado"
        Me.Selecionado.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.Selecionado.Width = 50
        '
        'NomeTabela
        '
        Me.NomeTabela.DataPropertyName = "NomeTabela"
        Me.NomeTabela.HeaderText = "Tabela"
        Me.NomeTabela.Name = "NomeTabela"
        Me.NomeTabela.ReadOnly = True
        Me.NomeTabela.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        '
        'DescricaoRegistro
        '
        Me.DescricaoRegistro.DataPropertyName = "DescricaoRegistro"
        Me.DescricaoRegistro.HeaderText = "Descrição do registro"
        Me.DescricaoRegistro.Name = "DescricaoRegistro"
        Me.DescricaoRegistro.ReadOnly = True
        Me.DescricaoRegistro.SortMode = System.Windows.Forms.DataGridViewColumnSortMode.NotSortable
        Me.DescricaoRegistro.Width = 300
        ' Set once no column sorts automatically: Mono checks that here, not at EndInit.
        Me.dgvFiltro.SelectionMode = System.Windows.Forms.DataGridViewSelectionMode.ColumnHeaderSelect
        '
        'FiltroPersonalizavelForm
        '
        Me.AcceptButton = Me.btnOK
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.CancelButton = Me.btnCancelar
        Me.ClientSize = New System.Drawing.Size(934, 476)
        Me.Controls.Add(Me.tlpPrincipal)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.MaximizeBox = False
        Me.MinimizeBox = False
        Me.Name = "FiltroPersonalizavelForm"
        Me.ShowIcon = False
        Me.ShowInTaskbar = False
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Seleção de registros para envio"
        Me.tlpPrincipal.ResumeLayout(False)
        Me.tlpPrincipal.PerformLayout()
        Me.tlpBotoes.ResumeLayout(False)
        Me.tlpBotoes.PerformLayout()
        CType(Me.dgvFiltro, System.ComponentModel.ISupportInitialize).EndInit()
        Me.ResumeLayout(False)

    End Sub

    Friend WithEvents tlpPrincipal As TableLayoutPanel
    Friend WithEvents tlpBotoes As TableLayoutPanel
    Friend WithEvents btnCancelar As Button
    Friend WithEvents btnOK As Button
    Friend WithEvents dgvFiltro As DataGridView
    Friend WithEvents lblEvento As Label
    Friend WithEvents lblTotal As Label
    Friend WithEvents Selecionado As DataGridViewCheckBoxColumn
    Friend WithEvents NomeTabela As DataGridViewTextBoxColumn
    Friend WithEvents DescricaoRegistro As DataGridViewTextBoxColumn
End Class
