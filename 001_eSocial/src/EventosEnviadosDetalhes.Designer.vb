<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class EventosEnviadosDetalhes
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
        Me.fraDetalhe = New System.Windows.Forms.GroupBox
        Me.txtCompetencia = New System.Windows.Forms.TextBox
        Me.lblCompetencia = New System.Windows.Forms.Label
        Me.txtTipo = New System.Windows.Forms.TextBox
        Me.lblTipo = New System.Windows.Forms.Label
        Me.txtProtocoloLote = New System.Windows.Forms.TextBox
        Me.lblProtocoloLote = New System.Windows.Forms.Label
        Me.txtNrRecibo = New System.Windows.Forms.TextBox
        Me.lblNrRecibo = New System.Windows.Forms.Label
        Me.txtProcessamento = New System.Windows.Forms.TextBox
        Me.lblProcessamento = New System.Windows.Forms.Label
        Me.txtDescricao = New System.Windows.Forms.TextBox
        Me.lblDescricao = New System.Windows.Forms.Label
        Me.fraArquivosXml = New System.Windows.Forms.GroupBox
        Me.btnPrepararParaEnvio = New System.Windows.Forms.Button
        Me.btnAbrirLocalRetorno = New System.Windows.Forms.Button
        Me.btnAbrirLocalEnvio = New System.Windows.Forms.Button
        Me.btnSelecionarPasta = New System.Windows.Forms.Button
        Me.txtPastaArquivos = New System.Windows.Forms.TextBox
        Me.lblPastaArquivos = New System.Windows.Forms.Label
        Me.webXml = New System.Windows.Forms.WebBrowser
        Me.btnVisualizarRetorno = New System.Windows.Forms.Button
        Me.btnVisualizarEnvio = New System.Windows.Forms.Button
        Me.txtArquivoRetorno = New System.Windows.Forms.TextBox
        Me.lblArquivoRetorno = New System.Windows.Forms.Label
        Me.txtArquivoEnvio = New System.Windows.Forms.TextBox
        Me.lblArquivoEnvio = New System.Windows.Forms.Label
        Me.txtIdEvento = New System.Windows.Forms.TextBox()
        Me.lblIdEvento = New System.Windows.Forms.Label()
        Me.fraDetalhe.SuspendLayout()
        Me.fraArquivosXml.SuspendLayout()
        Me.SuspendLayout()
        '
        'fraDetalhe
        '
        Me.fraDetalhe.Controls.Add(Me.txtIdEvento)
        Me.fraDetalhe.Controls.Add(Me.lblIdEvento)
        Me.fraDetalhe.Controls.Add(Me.txtCompetencia)
        Me.fraDetalhe.Controls.Add(Me.lblCompetencia)
        Me.fraDetalhe.Controls.Add(Me.txtTipo)
        Me.fraDetalhe.Controls.Add(Me.lblTipo)
        Me.fraDetalhe.Controls.Add(Me.txtProtocoloLote)
        Me.fraDetalhe.Controls.Add(Me.lblProtocoloLote)
        Me.fraDetalhe.Controls.Add(Me.txtNrRecibo)
        Me.fraDetalhe.Controls.Add(Me.lblNrRecibo)
        Me.fraDetalhe.Controls.Add(Me.txtProcessamento)
        Me.fraDetalhe.Controls.Add(Me.lblProcessamento)
        Me.fraDetalhe.Controls.Add(Me.txtDescricao)
        Me.fraDetalhe.Controls.Add(Me.lblDescricao)
        Me.fraDetalhe.Location = New System.Drawing.Point(12, 13)
        Me.fraDetalhe.Name = "fraDetalhe"
        Me.fraDetalhe.Size = New System.Drawing.Size(818, 105)
        Me.fraDetalhe.TabIndex = 0
        Me.fraDetalhe.TabStop = False
        Me.fraDetalhe.Text = "Detalhe do evento"
        '
        'txtCompetencia
        '
        Me.txtCompetencia.Location = New System.Drawing.Point(208, 22)
        Me.txtCompetencia.Name = "txtCompetencia"
        Me.txtCompetencia.ReadOnly = True
        Me.txtCompetencia.Size = New System.Drawing.Size(56, 20)
        Me.txtCompetencia.TabIndex = 3
        '
        'lblCompetencia
        '
        Me.lblCompetencia.AutoSize = True
        Me.lblCompetencia.Location = New System.Drawing.Point(130, 25)
        Me.lblCompetencia.Name = "lblCompetencia"
        Me.lblCompetencia.Size = New System.Drawing.Size(72, 13)
        Me.lblCompetencia.TabIndex = 2
        Me.lblCompetencia.Text = "Competência:"
        '
        'txtTipo
        '
        Me.txtTipo.Location = New System.Drawing.Point(70, 22)
        Me.txtTipo.Name = "txtTipo"
        Me.txtTipo.ReadOnly = True
        Me.txtTipo.Size = New System.Drawing.Size(54, 20)
        Me.txtTipo.TabIndex = 1
        '
        'lblTipo
        '
        Me.lblTipo.AutoSize = True
        Me.lblTipo.Location = New System.Drawing.Point(9, 25)
        Me.lblTipo.Name = "lblTipo"
        Me.lblTipo.Size = New System.Drawing.Size(31, 13)
        Me.lblTipo.TabIndex = 0
        Me.lblTipo.Text = "Tipo:"
        '
        'txtProtocoloLote
        '
        Me.txtProtocoloLote.Location = New System.Drawing.Point(557, 74)
        Me.txtProtocoloLote.Name = "txtProtocoloLote"
        Me.txtProtocoloLote.ReadOnly = True
        Me.txtProtocoloLote.Size = New System.Drawing.Size(250, 20)
        Me.txtProtocoloLote.TabIndex = 13
        '
        'lblProtocoloLote
        '
        Me.lblProtocoloLote.AutoSize = True
        Me.lblProtocoloLote.Location = New System.Drawing.Point(472, 77)
        Me.lblProtocoloLote.Name = "lblProtocoloLote"
        Me.lblProtocoloLote.Size = New System.Drawing.Size(79, 13)
        Me.lblProtocoloLote.TabIndex = 12
        Me.lblProtocoloLote.Text = "Protocolo Lote:"
        '
        'txtNrRecibo
        '
        Me.txtNrRecibo.Location = New System.Drawing.Point(70, 74)
        Me.txtNrRecibo.Name = "txtNrRecibo"
        Me.txtNrRecibo.ReadOnly = True
        Me.txtNrRecibo.Size = New System.Drawing.Size(250, 20)
        Me.txtNrRecibo.TabIndex = 11
        '
        'lblNrRecibo
        '
        Me.lblNrRecibo.AutoSize = True
        Me.lblNrRecibo.Location = New System.Drawing.Point(9, 77)
        Me.lblNrRecibo.Name = "lblNrRecibo"
        Me.lblNrRecibo.Size = New System.Drawing.Size(61, 13)
        Me.lblNrRecibo.TabIndex = 10
        Me.lblNrRecibo.Text = "Nr. Recibo:"
        '
        'txtProcessamento
        '
        Me.txtProcessamento.Location = New System.Drawing.Point(359, 22)
        Me.txtProcessamento.Name = "txtProcessamento"
        Me.txtProcessamento.ReadOnly = True
        Me.txtProcessamento.Size = New System.Drawing.Size(123, 20)
        Me.txtProcessamento.TabIndex = 5
        '
        'lblProcessamento
        '
        Me.lblProcessamento.AutoSize = True
        Me.lblProcessamento.Location = New System.Drawing.Point(270, 25)
        Me.lblProcessamento.Name = "lblProcessamento"
        Me.lblProcessamento.Size = New System.Drawing.Size(83, 13)
        Me.lblProcessamento.TabIndex = 4
        Me.lblProcessamento.Text = "Processamento:"
        '
        'txtDescricao
        '
        Me.txtDescricao.Location = New System.Drawing.Point(70, 48)
        Me.txtDescricao.Name = "txtDescricao"
        Me.txtDescricao.ReadOnly = True
        Me.txtDescricao.Size = New System.Drawing.Size(737, 20)
        Me.txtDescricao.TabIndex = 9
        '
        'lblDescricao
        '
        Me.lblDescricao.AutoSize = True
        Me.lblDescricao.Location = New System.Drawing.Point(9, 51)
        Me.lblDescricao.Name = "lblDescricao"
        Me.lblDescricao.Size = New System.Drawing.Size(58, 13)
        Me.lblDescricao.TabIndex = 8
        Me.lblDescricao.Text = "Descrição:"
        '
        'fraArquivosXml
        '
        Me.fraArquivosXml.Controls.Add(Me.btnPrepararParaEnvio)
        Me.fraArquivosXml.Controls.Add(Me.btnAbrirLocalRetorno)
        Me.fraArquivosXml.Controls.Add(Me.btnAbrirLocalEnvio)
        Me.fraArquivosXml.Controls.Add(Me.btnSelecionarPasta)
        Me.fraArquivosXml.Controls.Add(Me.txtPastaArquivos)
        Me.fraArquivosXml.Controls.Add(Me.lblPastaArquivos)
        Me.fraArquivosXml.Controls.Add(Me.webXml)
        Me.fraArquivosXml.Controls.Add(Me.btnVisualizarRetorno)
        Me.fraArquivosXml.Controls.Add(Me.btnVisualizarEnvio)
        Me.fraArquivosXml.Controls.Add(Me.txtArquivoRetorno)
        Me.fraArquivosXml.Controls.Add(Me.lblArquivoRetorno)
        Me.fraArquivosXml.Controls.Add(Me.txtArquivoEnvio)
        Me.fraArquivosXml.Controls.Add(Me.lblArquivoEnvio)
        Me.fraArquivosXml.Location = New System.Drawing.Point(12, 124)
        Me.fraArquivosXml.Name = "fraArquivosXml"
        Me.fraArquivosXml.Size = New System.Drawing.Size(820, 482)
        Me.fraArquivosXml.TabIndex = 1
        Me.fraArquivosXml.TabStop = False
        Me.fraArquivosXml.Text = "Arquivos XML do evento"
        '
        'btnPrepararParaEnvio
        '
        Me.btnPrepararParaEnvio.Location = New System.Drawing.Point(684, 43)
        Me.btnPrepararParaEnvio.Name = "btnPrepararParaEnvio"
        Me.btnPrepararParaEnvio.Size = New System.Drawing.Size(105, 48)
        Me.btnPrepararParaEnvio.TabIndex = 11
        Me.btnPrepararParaEnvio.Text = "Preparar arquivos para envio"
        Me.btnPrepararParaEnvio.UseVisualStyleBackColor = True
        '
        'btnAbrirLocalRetorno
        '
        Me.btnAbrirLocalRetorno.Location = New System.Drawing.Point(611, 69)
        Me.btnAbrirLocalRetorno.Name = "btnAbrirLocalRetorno"
        Me.btnAbrirLocalRetorno.Size = New System.Drawing.Size(67, 23)
        Me.btnAbrirLocalRetorno.TabIndex = 10
        Me.btnAbrirLocalRetorno.Text = "Abrir local"
        Me.btnAbrirLocalRetorno.UseVisualStyleBackColor = True
        '
        'btnAbrirLocalEnvio
        '
        Me.btnAbrirLocalEnvio.Location = New System.Drawing.Point(611, 43)
        Me.btnAbrirLocalEnvio.Name = "btnAbrirLocalEnvio"
        Me.btnAbrirLocalEnvio.Size = New System.Drawing.Size(67, 23)
        Me.btnAbrirLocalEnvio.TabIndex = 6
        Me.btnAbrirLocalEnvio.Text = "Abrir local"
        Me.btnAbrirLocalEnvio.UseVisualStyleBackColor = True
        '
        'btnSelecionarPasta
        '
        Me.btnSelecionarPasta.Location = New System.Drawing.Point(506, 17)
        Me.btnSelecionarPasta.Name = "btnSelecionarPasta"
        Me.btnSelecionarPasta.Size = New System.Drawing.Size(27, 23)
        Me.btnSelecionarPasta.TabIndex = 2
        Me.btnSelecionarPasta.Text = "..."
        Me.btnSelecionarPasta.UseVisualStyleBackColor = True
        '
        'txtPastaArquivos
        '
        Me.txtPastaArquivos.Location = New System.Drawing.Point(52, 19)
        Me.txtPastaArquivos.Name = "txtPastaArquivos"
        Me.txtPastaArquivos.Size = New System.Drawing.Size(447, 20)
        Me.txtPastaArquivos.TabIndex = 1
        '
        'lblPastaArquivos
        '
        Me.lblPastaArquivos.AutoSize = True
        Me.lblPastaArquivos.Location = New System.Drawing.Point(9, 22)
        Me.lblPastaArquivos.Name = "lblPastaArquivos"
        Me.lblPastaArquivos.Size = New System.Drawing.Size(37, 13)
        Me.lblPastaArquivos.TabIndex = 0
        Me.lblPastaArquivos.Text = "Pasta:"
        '
        'webXml
        '
        Me.webXml.Location = New System.Drawing.Point(12, 100)
        Me.webXml.MinimumSize = New System.Drawing.Size(20, 20)
        Me.webXml.Name = "webXml"
        Me.webXml.Size = New System.Drawing.Size(795, 376)
        Me.webXml.TabIndex = 12
        '
        'btnVisualizarRetorno
        '
        Me.btnVisualizarRetorno.Location = New System.Drawing.Point(506, 69)
        Me.btnVisualizarRetorno.Name = "btnVisualizarRetorno"
        Me.btnVisualizarRetorno.Size = New System.Drawing.Size(99, 23)
        Me.btnVisualizarRetorno.TabIndex = 9
        Me.btnVisualizarRetorno.Text = "Visualizar XML"
        Me.btnVisualizarRetorno.UseVisualStyleBackColor = True
        '
        'btnVisualizarEnvio
        '
        Me.btnVisualizarEnvio.Location = New System.Drawing.Point(506, 43)
        Me.btnVisualizarEnvio.Name = "btnVisualizarEnvio"
        Me.btnVisualizarEnvio.Size = New System.Drawing.Size(99, 23)
        Me.btnVisualizarEnvio.TabIndex = 5
        Me.btnVisualizarEnvio.Text = "Visualizar XML"
        Me.btnVisualizarEnvio.UseVisualStyleBackColor = True
        '
        'txtArquivoRetorno
        '
        Me.txtArquivoRetorno.Location = New System.Drawing.Point(52, 71)
        Me.txtArquivoRetorno.Name = "txtArquivoRetorno"
        Me.txtArquivoRetorno.ReadOnly = True
        Me.txtArquivoRetorno.Size = New System.Drawing.Size(447, 20)
        Me.txtArquivoRetorno.TabIndex = 8
        '
        'lblArquivoRetorno
        '
        Me.lblArquivoRetorno.AutoSize = True
        Me.lblArquivoRetorno.Location = New System.Drawing.Point(9, 74)
        Me.lblArquivoRetorno.Name = "lblArquivoRetorno"
        Me.lblArquivoRetorno.Size = New System.Drawing.Size(48, 13)
        Me.lblArquivoRetorno.TabIndex = 7
        Me.lblArquivoRetorno.Text = "Retorno:"
        '
        'txtArquivoEnvio
        '
        Me.txtArquivoEnvio.Location = New System.Drawing.Point(52, 45)
        Me.txtArquivoEnvio.Name = "txtArquivoEnvio"
        Me.txtArquivoEnvio.ReadOnly = True
        Me.txtArquivoEnvio.Size = New System.Drawing.Size(447, 20)
        Me.txtArquivoEnvio.TabIndex = 4
        '
        'lblArquivoEnvio
        '
        Me.lblArquivoEnvio.AutoSize = True
        Me.lblArquivoEnvio.Location = New System.Drawing.Point(9, 48)
        Me.lblArquivoEnvio.Name = "lblArquivoEnvio"
        Me.lblArquivoEnvio.Size = New System.Drawing.Size(37, 13)
        Me.lblArquivoEnvio.TabIndex = 3
        Me.lblArquivoEnvio.Text = "Envio:"
        '
        'txtIdEvento
        '
        Me.txtIdEvento.Location = New System.Drawing.Point(557, 22)
        Me.txtIdEvento.Name = "txtIdEvento"
        Me.txtIdEvento.ReadOnly = True
        Me.txtIdEvento.Size = New System.Drawing.Size(250, 20)
        Me.txtIdEvento.TabIndex = 7
        '
        'lblIdEvento
        '
        Me.lblIdEvento.AutoSize = True
        Me.lblIdEvento.Location = New System.Drawing.Point(496, 25)
        Me.lblIdEvento.Name = "lblIdEvento"
        Me.lblIdEvento.Size = New System.Drawing.Size(58, 13)
        Me.lblIdEvento.TabIndex = 6
        Me.lblIdEvento.Text = "ID Evento:"
        '
        'EventoAceitoDetalhes
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(6.0!, 13.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(844, 618)
        Me.Controls.Add(Me.fraArquivosXml)
        Me.Controls.Add(Me.fraDetalhe)
        Me.Name = "EventoAceitoDetalhes"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterParent
        Me.Text = "Detalhes do Evento Aceito"
        Me.fraDetalhe.ResumeLayout(False)
        Me.fraDetalhe.PerformLayout()
        Me.fraArquivosXml.ResumeLayout(False)
        Me.fraArquivosXml.PerformLayout()
        Me.ResumeLayout(False)

    End Sub
    Friend WithEvents fraDetalhe As System.Windows.Forms.GroupBox
    Friend WithEvents txtDescricao As System.Windows.Forms.TextBox
    Friend WithEvents lblDescricao As System.Windows.Forms.Label
    Friend WithEvents txtProtocoloLote As System.Windows.Forms.TextBox
    Friend WithEvents lblProtocoloLote As System.Windows.Forms.Label
    Friend WithEvents txtNrRecibo As System.Windows.Forms.TextBox
    Friend WithEvents lblNrRecibo As System.Windows.Forms.Label
    Friend WithEvents txtProcessamento As System.Windows.Forms.TextBox
    Friend WithEvents lblProcessamento As System.Windows.Forms.Label
    Friend WithEvents fraArquivosXml As System.Windows.Forms.GroupBox
    Friend WithEvents btnVisualizarRetorno As System.Windows.Forms.Button
    Friend WithEvents btnVisualizarEnvio As System.Windows.Forms.Button
    Friend WithEvents txtArquivoRetorno As System.Windows.Forms.TextBox
    Friend WithEvents lblArquivoRetorno As System.Windows.Forms.Label
    Friend WithEvents txtArquivoEnvio As System.Windows.Forms.TextBox
    Friend WithEvents lblArquivoEnvio As System.Windows.Forms.Label
    Friend WithEvents txtCompetencia As System.Windows.Forms.TextBox
    Friend WithEvents lblCompetencia As System.Windows.Forms.Label
    Friend WithEvents txtTipo As System.Windows.Forms.TextBox
    Friend WithEvents lblTipo As System.Windows.Forms.Label
    Friend WithEvents webXml As System.Windows.Forms.WebBrowser
    Friend WithEvents txtPastaArquivos As System.Windows.Forms.TextBox
    Friend WithEvents lblPastaArquivos As System.Windows.Forms.Label
    Friend WithEvents btnSelecionarPasta As System.Windows.Forms.Button
    Friend WithEvents btnAbrirLocalRetorno As System.Windows.Forms.Button
    Friend WithEvents btnAbrirLocalEnvio As System.Windows.Forms.Button
    Friend WithEvents btnPrepararParaEnvio As System.Windows.Forms.Button
    Friend WithEvents txtIdEvento As System.Windows.Forms.TextBox
    Friend WithEvents lblIdEvento As System.Windows.Forms.Label
End Class
