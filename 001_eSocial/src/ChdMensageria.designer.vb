<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class ChdMensageria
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(ChdMensageria))
        Me.tlpPrincipal = New System.Windows.Forms.TableLayoutPanel()
        Me.tlpEsquerda = New System.Windows.Forms.TableLayoutPanel()
        Me.ImageListEventos = New System.Windows.Forms.ImageList(Me.components)
        Me.lblEventos = New System.Windows.Forms.Label()
        Me.panOpcoesEventos = New System.Windows.Forms.Panel()
        Me.lblVersao = New System.Windows.Forms.Label()
        Me.cboVersao = New System.Windows.Forms.ComboBox()
        Me.lblFiltro = New System.Windows.Forms.Label()
        Me.optEnviar = New System.Windows.Forms.RadioButton()
        Me.cboFiltro = New System.Windows.Forms.ComboBox()
        Me.optExcluir = New System.Windows.Forms.RadioButton()
        Me.tlpDireita = New System.Windows.Forms.TableLayoutPanel()
        Me.rtbLog = New System.Windows.Forms.RichTextBox()
        Me.ToolStripComandos = New System.Windows.Forms.ToolStrip()
        Me.tsbIniciar = New System.Windows.Forms.ToolStripButton()
        Me.tsbIniciarPersonalizado = New System.Windows.Forms.ToolStripButton()
        Me.tsbVerificarLotesPendentes = New System.Windows.Forms.ToolStripButton()
        Me.tsbRemoverEmpregador = New System.Windows.Forms.ToolStripButton()
        Me.tsbParar = New System.Windows.Forms.ToolStripButton()
        Me.lblLog = New System.Windows.Forms.Label()
        Me.ImageListComandos = New System.Windows.Forms.ImageList(Me.components)
        Me.ImageListComandosNew = New System.Windows.Forms.ImageList(Me.components)
        Me.trvEventos = New eSocial.FixedTreeView()
        Me.tlpPrincipal.SuspendLayout()
        Me.tlpEsquerda.SuspendLayout()
        Me.panOpcoesEventos.SuspendLayout()
        Me.tlpDireita.SuspendLayout()
        Me.ToolStripComandos.SuspendLayout()
        Me.SuspendLayout()
        '
        'tlpPrincipal
        '
        Me.tlpPrincipal.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpPrincipal.AutoScroll = True
        Me.tlpPrincipal.AutoSize = True
        Me.tlpPrincipal.ColumnCount = 2
        Me.tlpPrincipal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPrincipal.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 50.0!))
        Me.tlpPrincipal.Controls.Add(Me.tlpEsquerda, 0, 0)
        Me.tlpPrincipal.Controls.Add(Me.tlpDireita, 1, 0)
        Me.tlpPrincipal.Location = New System.Drawing.Point(9, 10)
        Me.tlpPrincipal.Margin = New System.Windows.Forms.Padding(2)
        Me.tlpPrincipal.Name = "tlpPrincipal"
        Me.tlpPrincipal.RowCount = 1
        Me.tlpPrincipal.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpPrincipal.Size = New System.Drawing.Size(1132, 576)
        Me.tlpPrincipal.TabIndex = 0
        '
        'tlpEsquerda
        '
        Me.tlpEsquerda.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpEsquerda.AutoScroll = True
        Me.tlpEsquerda.AutoSize = True
        Me.tlpEsquerda.ColumnCount = 1
        Me.tlpEsquerda.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEsquerda.Controls.Add(Me.trvEventos, 0, 4)
        Me.tlpEsquerda.Controls.Add(Me.lblEventos, 0, 2)
        Me.tlpEsquerda.Controls.Add(Me.panOpcoesEventos, 0, 3)
        Me.tlpEsquerda.Location = New System.Drawing.Point(2, 2)
        Me.tlpEsquerda.Margin = New System.Windows.Forms.Padding(2)
        Me.tlpEsquerda.Name = "tlpEsquerda"
        Me.tlpEsquerda.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.tlpEsquerda.RowCount = 5
        Me.tlpEsquerda.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpEsquerda.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpEsquerda.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpEsquerda.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 31.0!))
        Me.tlpEsquerda.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpEsquerda.Size = New System.Drawing.Size(562, 572)
        Me.tlpEsquerda.TabIndex = 0
        '
        'ImageListEventos
        '
        Me.ImageListEventos.ImageStream = CType(resources.GetObject("ImageListEventos.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListEventos.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListEventos.Images.SetKeyName(0, "Vazio")
        Me.ImageListEventos.Images.SetKeyName(1, "EmEspera")
        Me.ImageListEventos.Images.SetKeyName(2, "Processando")
        Me.ImageListEventos.Images.SetKeyName(3, "Play")
        Me.ImageListEventos.Images.SetKeyName(4, "Sucesso")
        Me.ImageListEventos.Images.SetKeyName(5, "Alerta")
        Me.ImageListEventos.Images.SetKeyName(6, "Erro")
        '
        'lblEventos
        '
        Me.lblEventos.AutoSize = True
        Me.lblEventos.Location = New System.Drawing.Point(4, 0)
        Me.lblEventos.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblEventos.Name = "lblEventos"
        Me.lblEventos.Size = New System.Drawing.Size(177, 13)
        Me.lblEventos.TabIndex = 2
        Me.lblEventos.Text = "Selecione o(s) evento(s) do eSocial:"
        '
        'panOpcoesEventos
        '
        Me.panOpcoesEventos.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.panOpcoesEventos.Controls.Add(Me.lblVersao)
        Me.panOpcoesEventos.Controls.Add(Me.cboVersao)
        Me.panOpcoesEventos.Controls.Add(Me.lblFiltro)
        Me.panOpcoesEventos.Controls.Add(Me.optEnviar)
        Me.panOpcoesEventos.Controls.Add(Me.cboFiltro)
        Me.panOpcoesEventos.Controls.Add(Me.optExcluir)
        Me.panOpcoesEventos.Location = New System.Drawing.Point(4, 18)
        Me.panOpcoesEventos.Margin = New System.Windows.Forms.Padding(2)
        Me.panOpcoesEventos.Name = "panOpcoesEventos"
        Me.panOpcoesEventos.Size = New System.Drawing.Size(554, 27)
        Me.panOpcoesEventos.TabIndex = 3
        '
        'lblVersao
        '
        Me.lblVersao.AutoSize = True
        Me.lblVersao.Location = New System.Drawing.Point(255, 4)
        Me.lblVersao.Name = "lblVersao"
        Me.lblVersao.Size = New System.Drawing.Size(43, 13)
        Me.lblVersao.TabIndex = 2
        Me.lblVersao.Text = "Versão:"
        '
        'cboVersao
        '
        Me.cboVersao.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboVersao.FormattingEnabled = True
        Me.cboVersao.Location = New System.Drawing.Point(304, 1)
        Me.cboVersao.Name = "cboVersao"
        Me.cboVersao.Size = New System.Drawing.Size(55, 21)
        Me.cboVersao.TabIndex = 3
        '
        'lblFiltro
        '
        Me.lblFiltro.AutoSize = True
        Me.lblFiltro.Location = New System.Drawing.Point(365, 4)
        Me.lblFiltro.Name = "lblFiltro"
        Me.lblFiltro.Size = New System.Drawing.Size(32, 13)
        Me.lblFiltro.TabIndex = 4
        Me.lblFiltro.Text = "Filtro:"
        '
        'optEnviar
        '
        Me.optEnviar.AutoSize = True
        Me.optEnviar.Checked = True
        Me.optEnviar.Location = New System.Drawing.Point(0, 2)
        Me.optEnviar.Margin = New System.Windows.Forms.Padding(2)
        Me.optEnviar.Name = "optEnviar"
        Me.optEnviar.Size = New System.Drawing.Size(96, 17)
        Me.optEnviar.TabIndex = 0
        Me.optEnviar.TabStop = True
        Me.optEnviar.Text = "Enviar eventos"
        Me.optEnviar.UseVisualStyleBackColor = True
        '
        'cboFiltro
        '
        Me.cboFiltro.DropDownStyle = System.Windows.Forms.ComboBoxStyle.DropDownList
        Me.cboFiltro.FormattingEnabled = True
        Me.cboFiltro.Location = New System.Drawing.Point(403, 1)
        Me.cboFiltro.Name = "cboFiltro"
        Me.cboFiltro.Size = New System.Drawing.Size(110, 21)
        Me.cboFiltro.TabIndex = 5
        '
        'optExcluir
        '
        Me.optExcluir.AutoSize = True
        Me.optExcluir.Location = New System.Drawing.Point(100, 2)
        Me.optExcluir.Margin = New System.Windows.Forms.Padding(2)
        Me.optExcluir.Name = "optExcluir"
        Me.optExcluir.Size = New System.Drawing.Size(140, 17)
        Me.optExcluir.TabIndex = 1
        Me.optExcluir.Text = "Excluir eventos (S-3000)"
        Me.optExcluir.UseVisualStyleBackColor = True
        '
        'tlpDireita
        '
        Me.tlpDireita.Anchor = CType((((System.Windows.Forms.AnchorStyles.Top Or System.Windows.Forms.AnchorStyles.Bottom) _
            Or System.Windows.Forms.AnchorStyles.Left) _
            Or System.Windows.Forms.AnchorStyles.Right), System.Windows.Forms.AnchorStyles)
        Me.tlpDireita.AutoScroll = True
        Me.tlpDireita.AutoSize = True
        Me.tlpDireita.ColumnCount = 1
        Me.tlpDireita.ColumnStyles.Add(New System.Windows.Forms.ColumnStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDireita.Controls.Add(Me.rtbLog, 0, 1)
        Me.tlpDireita.Controls.Add(Me.ToolStripComandos, 0, 2)
        Me.tlpDireita.Controls.Add(Me.lblLog, 0, 0)
        Me.tlpDireita.Location = New System.Drawing.Point(568, 2)
        Me.tlpDireita.Margin = New System.Windows.Forms.Padding(2)
        Me.tlpDireita.Name = "tlpDireita"
        Me.tlpDireita.Padding = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.tlpDireita.RowCount = 3
        Me.tlpDireita.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Absolute, 16.0!))
        Me.tlpDireita.RowStyles.Add(New System.Windows.Forms.RowStyle(System.Windows.Forms.SizeType.Percent, 100.0!))
        Me.tlpDireita.RowStyles.Add(New System.Windows.Forms.RowStyle())
        Me.tlpDireita.Size = New System.Drawing.Size(562, 572)
        Me.tlpDireita.TabIndex = 2
        '
        'rtbLog
        '
        Me.rtbLog.DetectUrls = False
        Me.rtbLog.Dock = System.Windows.Forms.DockStyle.Fill
        Me.rtbLog.Location = New System.Drawing.Point(4, 18)
        Me.rtbLog.Margin = New System.Windows.Forms.Padding(2)
        Me.rtbLog.Name = "rtbLog"
        Me.rtbLog.ReadOnly = True
        Me.rtbLog.Size = New System.Drawing.Size(554, 521)
        Me.rtbLog.TabIndex = 4
        Me.rtbLog.Text = ""
        '
        'ToolStripComandos
        '
        Me.ToolStripComandos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.ToolStripComandos.ImageScalingSize = New System.Drawing.Size(32, 32)
        Me.ToolStripComandos.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.tsbIniciar, Me.tsbIniciarPersonalizado, Me.tsbVerificarLotesPendentes, Me.tsbRemoverEmpregador, Me.tsbParar})
        Me.ToolStripComandos.Location = New System.Drawing.Point(2, 541)
        Me.ToolStripComandos.Name = "ToolStripComandos"
        Me.ToolStripComandos.Size = New System.Drawing.Size(558, 31)
        Me.ToolStripComandos.TabIndex = 5
        '
        'tsbIniciar
        '
        Me.tsbIniciar.Image = My.Resources.Resources.button_Play_24
        Me.tsbIniciar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbIniciar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIniciar.Name = "tsbIniciar"
        Me.tsbIniciar.Size = New System.Drawing.Size(67, 28)
        Me.tsbIniciar.Text = "Iniciar"
        '
        'tsbIniciarPersonalizado
        '
        Me.tsbIniciarPersonalizado.Image = My.Resources.Resources.button_CustomPlay_24
        Me.tsbIniciarPersonalizado.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbIniciarPersonalizado.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbIniciarPersonalizado.Name = "tsbIniciarPersonalizado"
        Me.tsbIniciarPersonalizado.Size = New System.Drawing.Size(142, 28)
        Me.tsbIniciarPersonalizado.Text = "Personalizar e Iniciar"
        '
        'tsbVerificarLotesPendentes
        '
        Me.tsbVerificarLotesPendentes.Image = My.Resources.Resources.button_TickBoxBlue_24
        Me.tsbVerificarLotesPendentes.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbVerificarLotesPendentes.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbVerificarLotesPendentes.Name = "tsbVerificarLotesPendentes"
        Me.tsbVerificarLotesPendentes.Size = New System.Drawing.Size(163, 28)
        Me.tsbVerificarLotesPendentes.Text = "Verificar lotes pendentes"
        '
        'tsbRemoverEmpregador
        '
        Me.tsbRemoverEmpregador.Image = My.Resources.Resources.button_Delete_24
        Me.tsbRemoverEmpregador.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbRemoverEmpregador.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbRemoverEmpregador.Name = "tsbRemoverEmpregador"
        Me.tsbRemoverEmpregador.Size = New System.Drawing.Size(150, 28)
        Me.tsbRemoverEmpregador.Text = "Remover empregador"
        '
        'tsbParar
        '
        Me.tsbParar.Enabled = False
        Me.tsbParar.Image = CType(resources.GetObject("tsbParar.Image"), System.Drawing.Image)
        Me.tsbParar.ImageScaling = System.Windows.Forms.ToolStripItemImageScaling.None
        Me.tsbParar.ImageTransparentColor = System.Drawing.Color.Magenta
        Me.tsbParar.Name = "tsbParar"
        Me.tsbParar.Size = New System.Drawing.Size(54, 20)
        Me.tsbParar.Text = "Parar"
        '
        'lblLog
        '
        Me.lblLog.AutoSize = True
        Me.lblLog.Font = New System.Drawing.Font("Microsoft Sans Serif", 7.8!, System.Drawing.FontStyle.Bold, System.Drawing.GraphicsUnit.Point, CType(0, Byte))
        Me.lblLog.Location = New System.Drawing.Point(4, 0)
        Me.lblLog.Margin = New System.Windows.Forms.Padding(2, 0, 2, 0)
        Me.lblLog.Name = "lblLog"
        Me.lblLog.Size = New System.Drawing.Size(41, 13)
        Me.lblLog.TabIndex = 6
        Me.lblLog.Text = "lblLog"
        '
        'ImageListComandos
        '
        Me.ImageListComandos.ImageStream = CType(resources.GetObject("ImageListComandos.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListComandos.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListComandos.Images.SetKeyName(0, "Start")
        Me.ImageListComandos.Images.SetKeyName(1, "Continue")
        Me.ImageListComandos.Images.SetKeyName(2, "Pause")
        Me.ImageListComandos.Images.SetKeyName(3, "Stop")
        Me.ImageListComandos.Images.SetKeyName(4, "Verificar")
        '
        'ImageListComandosNew
        '
        Me.ImageListComandosNew.ImageStream = CType(resources.GetObject("ImageListComandosNew.ImageStream"), System.Windows.Forms.ImageListStreamer)
        Me.ImageListComandosNew.TransparentColor = System.Drawing.Color.Transparent
        Me.ImageListComandosNew.Images.SetKeyName(0, "Start")
        Me.ImageListComandosNew.Images.SetKeyName(1, "CustomStart")
        Me.ImageListComandosNew.Images.SetKeyName(2, "Continue")
        Me.ImageListComandosNew.Images.SetKeyName(3, "Pause")
        Me.ImageListComandosNew.Images.SetKeyName(4, "Stop")
        Me.ImageListComandosNew.Images.SetKeyName(5, "Verify")
        Me.ImageListComandosNew.Images.SetKeyName(6, "Verify2")
        Me.ImageListComandosNew.Images.SetKeyName(7, "Verify3")
        Me.ImageListComandosNew.Images.SetKeyName(8, "Verify4")
        '
        'trvEventos
        '
        Me.trvEventos.CheckBoxes = True
        Me.trvEventos.Dock = System.Windows.Forms.DockStyle.Fill
        Me.trvEventos.ImageIndex = 0
        Me.trvEventos.ImageList = Me.ImageListEventos
        Me.trvEventos.Location = New System.Drawing.Point(4, 49)
        Me.trvEventos.Margin = New System.Windows.Forms.Padding(2)
        Me.trvEventos.Name = "trvEventos"
        Me.trvEventos.SelectedImageIndex = 0
        Me.trvEventos.Size = New System.Drawing.Size(554, 521)
        Me.trvEventos.TabIndex = 5
        '
        'ChdMensageria
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1150, 596)
        Me.Controls.Add(Me.tlpPrincipal)
        Me.Margin = New System.Windows.Forms.Padding(2)
        Me.Name = "ChdMensageria"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Mensageria eSocial"
        Me.tlpPrincipal.ResumeLayout(False)
        Me.tlpPrincipal.PerformLayout()
        Me.tlpEsquerda.ResumeLayout(False)
        Me.tlpEsquerda.PerformLayout()
        Me.panOpcoesEventos.ResumeLayout(False)
        Me.panOpcoesEventos.PerformLayout()
        Me.tlpDireita.ResumeLayout(False)
        Me.tlpDireita.PerformLayout()
        Me.ToolStripComandos.ResumeLayout(False)
        Me.ToolStripComandos.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents tlpPrincipal As TableLayoutPanel
    Friend WithEvents tlpDireita As TableLayoutPanel
    Friend WithEvents tlpEsquerda As TableLayoutPanel
    Friend WithEvents trvEventos As FixedTreeView
    Friend WithEvents lblEventos As Label
    Friend WithEvents ImageListEventos As ImageList
    Friend WithEvents panOpcoesEventos As Panel
    Friend WithEvents ImageListComandos As ImageList
    Friend WithEvents rtbLog As RichTextBox
    Friend WithEvents ToolStripComandos As ToolStrip
    Friend WithEvents tsbIniciar As ToolStripButton
    Friend WithEvents tsbParar As ToolStripButton
    Friend WithEvents lblLog As Label
    Friend WithEvents tsbVerificarLotesPendentes As ToolStripButton
    Friend WithEvents optExcluir As RadioButton
    Friend WithEvents tsbIniciarPersonalizado As ToolStripButton
    Friend WithEvents ImageListComandosNew As ImageList
    Friend WithEvents tsbRemoverEmpregador As ToolStripButton
    Friend WithEvents cboFiltro As ComboBox
    Friend WithEvents optEnviar As RadioButton
    Friend WithEvents lblFiltro As Label
    Friend WithEvents lblVersao As Label
    Friend WithEvents cboVersao As ComboBox
End Class
