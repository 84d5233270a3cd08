Imports Welralix.Sped.Esocial

<Global.Microsoft.VisualBasic.CompilerServices.DesignerGenerated()> _
Partial Class MdiEsocial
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
        Me.components = New System.ComponentModel.Container()
        Dim resources As System.ComponentModel.ComponentResourceManager = New System.ComponentModel.ComponentResourceManager(GetType(MdiEsocial))
        Me.MenuStrip = New System.Windows.Forms.MenuStrip()
        Me.ArquivoMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AbrirMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RecentesMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FecharMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArquivoToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.SairMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EventosMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.MensageriaEsocialMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.VisualizarEventosAceitosMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelatoriosMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelLotesPendentesMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelEventosRecusadosMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelEventosAceitosMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelatoriosMenuSeparador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.RelMovimentacoesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelatoriosMenuSeparador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.ConfTotalFolhaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CálculosDaFolhaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ListaRetornoToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.RelatoriosMenuSeparador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.RelAlteracoesTabelasMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripSeparator2 = New System.Windows.Forms.ToolStripSeparator()
        Me.MenuConferirCP = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConferênciaDeFGTSToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ConferênciaDeIRRFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FerramentasMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.ResgatarNumeroDeReciboToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.FerramentasMenuSeparador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.OptionsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaMenu = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaGalsaViaToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.EnviarBdToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.VerificarAtualizacoesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.HistóricoDeVersõesToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuSeparador1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AjudaEsocialWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaDCTFWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaGRFGTS = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuSeparador2 = New System.Windows.Forms.ToolStripSeparator()
        Me.DocumentaçãoTécnica = New System.Windows.Forms.ToolStripMenuItem()
        Me.LayoutsToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem1 = New System.Windows.Forms.ToolStripSeparator()
        Me.AjudaDocManualEsocial = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaDocManualDCTFWeb = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaDocManualEFDReinf = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem7 = New System.Windows.Forms.ToolStripSeparator()
        Me.SuporteDaDCTFWebToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.SuporteDaEFDReinfToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.AjudaDocProcuraçãoEletrônica = New System.Windows.Forms.ToolStripMenuItem()
        Me.CAEPFToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.CNOToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuItem6 = New System.Windows.Forms.ToolStripSeparator()
        Me.AjudaDocSuporteGalsaVia = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuSeparador3 = New System.Windows.Forms.ToolStripSeparator()
        Me.EsocialCentralDeAtendimento0800ToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ToolStripMenuSeparador5 = New System.Windows.Forms.ToolStripSeparator()
        Me.AboutToolStripMenuItem = New System.Windows.Forms.ToolStripMenuItem()
        Me.ArquivoToolStrip = New System.Windows.Forms.ToolStrip()
        Me.AbrirToolStripButton = New System.Windows.Forms.ToolStripSplitButton()
        Me.SalvarToolStripButton = New System.Windows.Forms.ToolStripButton()
        Me.ToolStripSeparator1 = New System.Windows.Forms.ToolStripSeparator()
        Me.ToolTip = New System.Windows.Forms.ToolTip(Me.components)
        Me.StatusStrip = New System.Windows.Forms.StatusStrip()
        Me.ToolStripStatusLabel1 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel2 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel3 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel4 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripStatusLabel5 = New System.Windows.Forms.ToolStripStatusLabel()
        Me.ToolStripAtalhos = New System.Windows.Forms.ToolStrip()
        Me.ToolStripButton1 = New System.Windows.Forms.ToolStripButton()
        Me.ToolbarsToolStripPanel = New System.Windows.Forms.ToolStripPanel()
        Me.VisaoSelecaoToolStrip = New System.Windows.Forms.ToolStrip()
        Me.VisaoToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.VisaoToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.SelecaoToolStripLabel = New System.Windows.Forms.ToolStripLabel()
        Me.SelecaoToolStripComboBox = New System.Windows.Forms.ToolStripComboBox()
        Me.SelecaoToolStrip = New System.Windows.Forms.ToolStrip()
        Me.MenuStrip.SuspendLayout()
        Me.ArquivoToolStrip.SuspendLayout()
        Me.StatusStrip.SuspendLayout()
        Me.ToolbarsToolStripPanel.SuspendLayout()
        Me.VisaoSelecaoToolStrip.SuspendLayout()
        Me.SuspendLayout()
        '
        'MenuStrip
        '
        Me.MenuStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.MenuStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ArquivoMenu, Me.EventosMenu, Me.RelatoriosMenu, Me.FerramentasMenu, Me.AjudaMenu})
        Me.MenuStrip.Location = New System.Drawing.Point(0, 0)
        Me.MenuStrip.Name = "MenuStrip"
        Me.MenuStrip.Padding = New System.Windows.Forms.Padding(5, 2, 0, 2)
        Me.MenuStrip.Size = New System.Drawing.Size(1581, 28)
        Me.MenuStrip.TabIndex = 5
        Me.MenuStrip.Text = "MenuStrip"
        '
        'ArquivoMenu
        '
        Me.ArquivoMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbrirMenuItem, Me.RecentesMenuItem, Me.FecharMenuItem, Me.ArquivoToolStripSeparator1, Me.SairMenuItem})
        Me.ArquivoMenu.ImageTransparentColor = System.Drawing.SystemColors.ActiveBorder
        Me.ArquivoMenu.Name = "ArquivoMenu"
        Me.ArquivoMenu.Size = New System.Drawing.Size(75, 24)
        Me.ArquivoMenu.Text = "&Arquivo"
        '
        'AbrirMenuItem
        '
        Me.AbrirMenuItem.Image = CType(resources.GetObject("AbrirMenuItem.Image"), System.Drawing.Image)
        Me.AbrirMenuItem.ImageTransparentColor = System.Drawing.Color.Black
        Me.AbrirMenuItem.Name = "AbrirMenuItem"
        Me.AbrirMenuItem.Size = New System.Drawing.Size(151, 26)
        Me.AbrirMenuItem.Text = "&Abrir"
        '
        'RecentesMenuItem
        '
        Me.RecentesMenuItem.Name = "RecentesMenuItem"
        Me.RecentesMenuItem.Size = New System.Drawing.Size(151, 26)
        Me.RecentesMenuItem.Text = "R&ecentes"
        '
        'FecharMenuItem
        '
        Me.FecharMenuItem.Name = "FecharMenuItem"
        Me.FecharMenuItem.Size = New System.Drawing.Size(151, 26)
        Me.FecharMenuItem.Text = "Fechar"
        '
        'ArquivoToolStripSeparator1
        '
        Me.ArquivoToolStripSeparator1.Name = "ArquivoToolStripSeparator1"
        Me.ArquivoToolStripSeparator1.Size = New System.Drawing.Size(148, 6)
        '
        'SairMenuItem
        '
        Me.SairMenuItem.Name = "SairMenuItem"
        Me.SairMenuItem.Size = New System.Drawing.Size(151, 26)
        Me.SairMenuItem.Text = "Sai&r"
        '
        'EventosMenu
        '
        Me.EventosMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.MensageriaEsocialMenu, Me.VisualizarEventosAceitosMenu})
        Me.EventosMenu.Name = "EventosMenu"
        Me.EventosMenu.Size = New System.Drawing.Size(74, 24)
        Me.EventosMenu.Text = "Eventos"
        '
        'MensageriaEsocialMenu
        '
        Me.MensageriaEsocialMenu.Name = "MensageriaEsocialMenu"
        Me.MensageriaEsocialMenu.Size = New System.Drawing.Size(273, 26)
        Me.MensageriaEsocialMenu.Text = "Mensageria eSocial"
        '
        'VisualizarEventosAceitosMenu
        '
        Me.VisualizarEventosAceitosMenu.Name = "VisualizarEventosAceitosMenu"
        Me.VisualizarEventosAceitosMenu.Size = New System.Drawing.Size(273, 26)
        Me.VisualizarEventosAceitosMenu.Text = "Visualizar eventos enviados"
        '
        'RelatoriosMenu
        '
        Me.RelatoriosMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.RelLotesPendentesMenu, Me.RelEventosRecusadosMenu, Me.RelEventosAceitosMenu, Me.RelatoriosMenuSeparador1, Me.RelMovimentacoesToolStripMenuItem, Me.RelatoriosMenuSeparador2, Me.ConfTotalFolhaToolStripMenuItem, Me.CálculosDaFolhaToolStripMenuItem, Me.ListaRetornoToolStripMenuItem, Me.RelatoriosMenuSeparador3, Me.RelAlteracoesTabelasMenu, Me.ToolStripSeparator2, Me.MenuConferirCP, Me.ConferênciaDeFGTSToolStripMenuItem, Me.ConferênciaDeIRRFToolStripMenuItem})
        Me.RelatoriosMenu.Name = "RelatoriosMenu"
        Me.RelatoriosMenu.ShortcutKeys = CType((System.Windows.Forms.Keys.Alt Or System.Windows.Forms.Keys.R), System.Windows.Forms.Keys)
        Me.RelatoriosMenu.Size = New System.Drawing.Size(90, 24)
        Me.RelatoriosMenu.Text = "Relatórios"
        '
        'RelLotesPendentesMenu
        '
        Me.RelLotesPendentesMenu.Name = "RelLotesPendentesMenu"
        Me.RelLotesPendentesMenu.Size = New System.Drawing.Size(430, 26)
        Me.RelLotesPendentesMenu.Text = "Lotes pendentes..."
        '
        'RelEventosRecusadosMenu
        '
        Me.RelEventosRecusadosMenu.Name = "RelEventosRecusadosMenu"
        Me.RelEventosRecusadosMenu.Size = New System.Drawing.Size(430, 26)
        Me.RelEventosRecusadosMenu.Text = "Eventos recusados..."
        '
        'RelEventosAceitosMenu
        '
        Me.RelEventosAceitosMenu.Name = "RelEventosAceitosMenu"
        Me.RelEventosAceitosMenu.Size = New System.Drawing.Size(430, 26)
        Me.RelEventosAceitosMenu.Text = "Eventos aceitos..."
        '
        'RelatoriosMenuSeparador1
        '
        Me.RelatoriosMenuSeparador1.Name = "RelatoriosMenuSeparador1"
        Me.RelatoriosMenuSeparador1.Size = New System.Drawing.Size(427, 6)
        '
        'RelMovimentacoesToolStripMenuItem
        '
        Me.RelMovimentacoesToolStripMenuItem.Name = "RelMovimentacoesToolStripMenuItem"
        Me.RelMovimentacoesToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.RelMovimentacoesToolStripMenuItem.Text = "Movimentações de entrada e saída de funcionários"
        '
        'RelatoriosMenuSeparador2
        '
        Me.RelatoriosMenuSeparador2.Name = "RelatoriosMenuSeparador2"
        Me.RelatoriosMenuSeparador2.Size = New System.Drawing.Size(427, 6)
        '
        'ConfTotalFolhaToolStripMenuItem
        '
        Me.ConfTotalFolhaToolStripMenuItem.Name = "ConfTotalFolhaToolStripMenuItem"
        Me.ConfTotalFolhaToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.ConfTotalFolhaToolStripMenuItem.Text = "Conferência dos Totalizadores..."
        '
        'CálculosDaFolhaToolStripMenuItem
        '
        Me.CálculosDaFolhaToolStripMenuItem.Name = "CálculosDaFolhaToolStripMenuItem"
        Me.CálculosDaFolhaToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.CálculosDaFolhaToolStripMenuItem.Text = "Totalizadores da Folha..."
        '
        'ListaRetornoToolStripMenuItem
        '
        Me.ListaRetornoToolStripMenuItem.Name = "ListaRetornoToolStripMenuItem"
        Me.ListaRetornoToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.ListaRetornoToolStripMenuItem.Text = "Lista retorno..."
        Me.ListaRetornoToolStripMenuItem.Visible = False
        '
        'RelatoriosMenuSeparador3
        '
        Me.RelatoriosMenuSeparador3.Name = "RelatoriosMenuSeparador3"
        Me.RelatoriosMenuSeparador3.Size = New System.Drawing.Size(427, 6)
        Me.RelatoriosMenuSeparador3.Visible = False
        '
        'RelAlteracoesTabelasMenu
        '
        Me.RelAlteracoesTabelasMenu.Enabled = False
        Me.RelAlteracoesTabelasMenu.Name = "RelAlteracoesTabelasMenu"
        Me.RelAlteracoesTabelasMenu.Size = New System.Drawing.Size(430, 26)
        Me.RelAlteracoesTabelasMenu.Text = "Alterações nas tabelas"
        Me.RelAlteracoesTabelasMenu.Visible = False
        '
        'ToolStripSeparator2
        '
        Me.ToolStripSeparator2.Name = "ToolStripSeparator2"
        Me.ToolStripSeparator2.Size = New System.Drawing.Size(427, 6)
        '
        'MenuConferirCP
        '
        Me.MenuConferirCP.Name = "MenuConferirCP"
        Me.MenuConferirCP.Size = New System.Drawing.Size(430, 26)
        Me.MenuConferirCP.Text = "Conferência de CP..."
        '
        'ConferênciaDeFGTSToolStripMenuItem
        '
        Me.ConferênciaDeFGTSToolStripMenuItem.Name = "ConferênciaDeFGTSToolStripMenuItem"
        Me.ConferênciaDeFGTSToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.ConferênciaDeFGTSToolStripMenuItem.Text = "Conferência de FGTS..."
        '
        'ConferênciaDeIRRFToolStripMenuItem
        '
        Me.ConferênciaDeIRRFToolStripMenuItem.Name = "ConferênciaDeIRRFToolStripMenuItem"
        Me.ConferênciaDeIRRFToolStripMenuItem.Size = New System.Drawing.Size(430, 26)
        Me.ConferênciaDeIRRFToolStripMenuItem.Text = "Conferência de IRRF..."
        '
        'FerramentasMenu
        '
        Me.FerramentasMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ResgatarNumeroDeReciboToolStripMenuItem, Me.FerramentasMenuSeparador1, Me.OptionsToolStripMenuItem})
        Me.FerramentasMenu.Name = "FerramentasMenu"
        Me.FerramentasMenu.Size = New System.Drawing.Size(104, 24)
        Me.FerramentasMenu.Text = "Ferra&mentas"
        '
        'ResgatarNumeroDeReciboToolStripMenuItem
        '
        Me.ResgatarNumeroDeReciboToolStripMenuItem.Name = "ResgatarNumeroDeReciboToolStripMenuItem"
        Me.ResgatarNumeroDeReciboToolStripMenuItem.Size = New System.Drawing.Size(272, 26)
        Me.ResgatarNumeroDeReciboToolStripMenuItem.Text = "Resgatar número de recibo"
        '
        'FerramentasMenuSeparador1
        '
        Me.FerramentasMenuSeparador1.Name = "FerramentasMenuSeparador1"
        Me.FerramentasMenuSeparador1.Size = New System.Drawing.Size(269, 6)
        '
        'OptionsToolStripMenuItem
        '
        Me.OptionsToolStripMenuItem.Name = "OptionsToolStripMenuItem"
        Me.OptionsToolStripMenuItem.Size = New System.Drawing.Size(272, 26)
        Me.OptionsToolStripMenuItem.Text = "&Opções"
        '
        'AjudaMenu
        '
        Me.AjudaMenu.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AjudaGalsaViaToolStripMenuItem, Me.EnviarBdToolStripMenuItem, Me.VerificarAtualizacoesToolStripMenuItem, Me.HistóricoDeVersõesToolStripMenuItem, Me.ToolStripMenuSeparador1, Me.AjudaEsocialWeb, Me.AjudaDCTFWeb, Me.AjudaGRFGTS, Me.ToolStripMenuSeparador2, Me.DocumentaçãoTécnica, Me.ToolStripMenuSeparador3, Me.EsocialCentralDeAtendimento0800ToolStripMenuItem, Me.ToolStripMenuSeparador5, Me.AboutToolStripMenuItem})
        Me.AjudaMenu.Name = "AjudaMenu"
        Me.AjudaMenu.Size = New System.Drawing.Size(62, 24)
        Me.AjudaMenu.Text = "Aj&uda"
        '
        'AjudaGalsaViaToolStripMenuItem
        '
        Me.AjudaGalsaViaToolStripMenuItem.Name = "AjudaGalsaViaToolStripMenuItem"
        Me.AjudaGalsaViaToolStripMenuItem.ShortcutKeys = System.Windows.Forms.Keys.F1
        Me.AjudaGalsaViaToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.AjudaGalsaViaToolStripMenuItem.Text = "Ajuda GalsaVia"
        '
        'EnviarBdToolStripMenuItem
        '
        Me.EnviarBdToolStripMenuItem.Name = "EnviarBdToolStripMenuItem"
        Me.EnviarBdToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.EnviarBdToolStripMenuItem.Text = "Enviar banco de dados para Velquim"
        '
        'VerificarAtualizacoesToolStripMenuItem
        '
        Me.VerificarAtualizacoesToolStripMenuItem.Name = "VerificarAtualizacoesToolStripMenuItem"
        Me.VerificarAtualizacoesToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.VerificarAtualizacoesToolStripMenuItem.Text = "Verificar atualizações..."
        '
        'HistóricoDeVersõesToolStripMenuItem
        '
        Me.HistóricoDeVersõesToolStripMenuItem.Name = "HistóricoDeVersõesToolStripMenuItem"
        Me.HistóricoDeVersõesToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.HistóricoDeVersõesToolStripMenuItem.Text = "Histórico de versões"
        '
        'ToolStripMenuSeparador1
        '
        Me.ToolStripMenuSeparador1.Name = "ToolStripMenuSeparador1"
        Me.ToolStripMenuSeparador1.Size = New System.Drawing.Size(414, 6)
        '
        'AjudaEsocialWeb
        '
        Me.AjudaEsocialWeb.Name = "AjudaEsocialWeb"
        Me.AjudaEsocialWeb.Size = New System.Drawing.Size(417, 26)
        Me.AjudaEsocialWeb.Text = "eSocial Web..."
        '
        'AjudaDCTFWeb
        '
        Me.AjudaDCTFWeb.Name = "AjudaDCTFWeb"
        Me.AjudaDCTFWeb.Size = New System.Drawing.Size(417, 26)
        Me.AjudaDCTFWeb.Text = "DCTF Web..."
        '
        'AjudaGRFGTS
        '
        Me.AjudaGRFGTS.Name = "AjudaGRFGTS"
        Me.AjudaGRFGTS.Size = New System.Drawing.Size(417, 26)
        Me.AjudaGRFGTS.Text = "FGTS Digital..."
        '
        'ToolStripMenuSeparador2
        '
        Me.ToolStripMenuSeparador2.Name = "ToolStripMenuSeparador2"
        Me.ToolStripMenuSeparador2.Size = New System.Drawing.Size(414, 6)
        '
        'DocumentaçãoTécnica
        '
        Me.DocumentaçãoTécnica.DropDownItems.AddRange(New System.Windows.Forms.ToolStripItem() {Me.LayoutsToolStripMenuItem, Me.ToolStripMenuItem1, Me.AjudaDocManualEsocial, Me.AjudaDocManualDCTFWeb, Me.AjudaDocManualEFDReinf, Me.ToolStripMenuItem7, Me.SuporteDaDCTFWebToolStripMenuItem, Me.SuporteDaEFDReinfToolStripMenuItem, Me.AjudaDocProcuraçãoEletrônica, Me.CAEPFToolStripMenuItem, Me.CNOToolStripMenuItem, Me.ToolStripMenuItem6, Me.AjudaDocSuporteGalsaVia})
        Me.DocumentaçãoTécnica.Name = "DocumentaçãoTécnica"
        Me.DocumentaçãoTécnica.Size = New System.Drawing.Size(417, 26)
        Me.DocumentaçãoTécnica.Text = "Documentação Técnica"
        '
        'LayoutsToolStripMenuItem
        '
        Me.LayoutsToolStripMenuItem.Name = "LayoutsToolStripMenuItem"
        Me.LayoutsToolStripMenuItem.Size = New System.Drawing.Size(291, 26)
        Me.LayoutsToolStripMenuItem.Text = "Leiautes eSocial versão S-1.2..."
        '
        'ToolStripMenuItem1
        '
        Me.ToolStripMenuItem1.Name = "ToolStripMenuItem1"
        Me.ToolStripMenuItem1.Size = New System.Drawing.Size(288, 6)
        '
        'AjudaDocManualEsocial
        '
        Me.AjudaDocManualEsocial.Name = "AjudaDocManualEsocial"
        Me.AjudaDocManualEsocial.Size = New System.Drawing.Size(291, 26)
        Me.AjudaDocManualEsocial.Text = "Manual do eSocialWeb..."
        '
        'AjudaDocManualDCTFWeb
        '
        Me.AjudaDocManualDCTFWeb.Name = "AjudaDocManualDCTFWeb"
        Me.AjudaDocManualDCTFWeb.Size = New System.Drawing.Size(291, 26)
        Me.AjudaDocManualDCTFWeb.Text = "Manual da DCTFWeb..."
        '
        'AjudaDocManualEFDReinf
        '
        Me.AjudaDocManualEFDReinf.Name = "AjudaDocManualEFDReinf"
        Me.AjudaDocManualEFDReinf.Size = New System.Drawing.Size(291, 26)
        Me.AjudaDocManualEFDReinf.Text = "Manual do EFD-Reinf..."
        '
        'ToolStripMenuItem7
        '
        Me.ToolStripMenuItem7.Name = "ToolStripMenuItem7"
        Me.ToolStripMenuItem7.Size = New System.Drawing.Size(288, 6)
        '
        'SuporteDaDCTFWebToolStripMenuItem
        '
        Me.SuporteDaDCTFWebToolStripMenuItem.Name = "SuporteDaDCTFWebToolStripMenuItem"
        Me.SuporteDaDCTFWebToolStripMenuItem.Size = New System.Drawing.Size(291, 26)
        Me.SuporteDaDCTFWebToolStripMenuItem.Text = "Suporte da DCTFWeb..."
        '
        'SuporteDaEFDReinfToolStripMenuItem
        '
        Me.SuporteDaEFDReinfToolStripMenuItem.Name = "SuporteDaEFDReinfToolStripMenuItem"
        Me.SuporteDaEFDReinfToolStripMenuItem.Size = New System.Drawing.Size(291, 26)
        Me.SuporteDaEFDReinfToolStripMenuItem.Text = "Suporte da EFD-Reinf..."
        '
        'AjudaDocProcuraçãoEletrônica
        '
        Me.AjudaDocProcuraçãoEletrônica.Name = "AjudaDocProcuraçãoEletrônica"
        Me.AjudaDocProcuraçãoEletrônica.Size = New System.Drawing.Size(291, 26)
        Me.AjudaDocProcuraçãoEletrônica.Text = "Procuração Eletrônica..."
        '
        'CAEPFToolStripMenuItem
        '
        Me.CAEPFToolStripMenuItem.Name = "CAEPFToolStripMenuItem"
        Me.CAEPFToolStripMenuItem.Size = New System.Drawing.Size(291, 26)
        Me.CAEPFToolStripMenuItem.Text = "CAEPF..."
        '
        'CNOToolStripMenuItem
        '
        Me.CNOToolStripMenuItem.Name = "CNOToolStripMenuItem"
        Me.CNOToolStripMenuItem.Size = New System.Drawing.Size(291, 26)
        Me.CNOToolStripMenuItem.Text = "CNO..."
        '
        'ToolStripMenuItem6
        '
        Me.ToolStripMenuItem6.Name = "ToolStripMenuItem6"
        Me.ToolStripMenuItem6.Size = New System.Drawing.Size(288, 6)
        '
        'AjudaDocSuporteGalsaVia
        '
        Me.AjudaDocSuporteGalsaVia.Name = "AjudaDocSuporteGalsaVia"
        Me.AjudaDocSuporteGalsaVia.Size = New System.Drawing.Size(291, 26)
        Me.AjudaDocSuporteGalsaVia.Text = "suporte.velquim.example..."
        '
        'ToolStripMenuSeparador3
        '
        Me.ToolStripMenuSeparador3.Name = "ToolStripMenuSeparador3"
        Me.ToolStripMenuSeparador3.Size = New System.Drawing.Size(414, 6)
        '
        'EsocialCentralDeAtendimento0800ToolStripMenuItem
        '
        Me.EsocialCentralDeAtendimento0800ToolStripMenuItem.Name = "EsocialCentralDeAtendimento0800ToolStripMenuItem"
        Me.EsocialCentralDeAtendimento0800ToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.EsocialCentralDeAtendimento0800ToolStripMenuItem.Text = "0800 730 0888 - Central de Atendimento eSocial "
        '
        'ToolStripMenuSeparador5
        '
        Me.ToolStripMenuSeparador5.Name = "ToolStripMenuSeparador5"
        Me.ToolStripMenuSeparador5.Size = New System.Drawing.Size(414, 6)
        '
        'AboutToolStripMenuItem
        '
        Me.AboutToolStripMenuItem.Name = "AboutToolStripMenuItem"
        Me.AboutToolStripMenuItem.Size = New System.Drawing.Size(417, 26)
        Me.AboutToolStripMenuItem.Text = "&Sobre"
        '
        'ArquivoToolStrip
        '
        Me.ArquivoToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.ArquivoToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ArquivoToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.AbrirToolStripButton, Me.SalvarToolStripButton, Me.ToolStripSeparator1})
        Me.ArquivoToolStrip.Location = New System.Drawing.Point(8, 0)
        Me.ArquivoToolStrip.Name = "ArquivoToolStrip"
        Me.ArquivoToolStrip.Size = New System.Drawing.Size(91, 31)
        Me.ArquivoToolStrip.TabIndex = 6
        Me.ArquivoToolStrip.Text = "ToolStrip"
        '
        'AbrirToolStripButton
        '
        Me.AbrirToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.AbrirToolStripButton.Image = CType(resources.GetObject("AbrirToolStripButton.Image"), System.Drawing.Image)
        Me.AbrirToolStripButton.ImageTransparentColor = System.Drawing.Color.Black
        Me.AbrirToolStripButton.Name = "AbrirToolStripButton"
        Me.AbrirToolStripButton.Size = New System.Drawing.Size(43, 28)
        Me.AbrirToolStripButton.Text = "Abrir banco de dados"
        '
        'SalvarToolStripButton
        '
        Me.SalvarToolStripButton.DisplayStyle = System.Windows.Forms.ToolStripItemDisplayStyle.Image
        Me.SalvarToolStripButton.Image = CType(resources.GetObject("SalvarToolStripButton.Image"), System.Drawing.Image)
        Me.SalvarToolStripButton.ImageTransparentColor = System.Drawing.Color.Black
        Me.SalvarToolStripButton.Name = "SalvarToolStripButton"
        Me.SalvarToolStripButton.Size = New System.Drawing.Size(29, 28)
        Me.SalvarToolStripButton.Text = "Salvar cópia do banco de dados"
        '
        'ToolStripSeparator1
        '
        Me.ToolStripSeparator1.Name = "ToolStripSeparator1"
        Me.ToolStripSeparator1.Size = New System.Drawing.Size(6, 31)
        '
        'StatusStrip
        '
        Me.StatusStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.StatusStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.ToolStripStatusLabel1, Me.ToolStripStatusLabel2, Me.ToolStripStatusLabel3, Me.ToolStripStatusLabel4, Me.ToolStripStatusLabel5})
        Me.StatusStrip.Location = New System.Drawing.Point(0, 831)
        Me.StatusStrip.Name = "StatusStrip"
        Me.StatusStrip.Padding = New System.Windows.Forms.Padding(1, 0, 19, 0)
        Me.StatusStrip.Size = New System.Drawing.Size(1581, 22)
        Me.StatusStrip.TabIndex = 9
        Me.StatusStrip.Text = "StatusStrip"
        '
        'ToolStripStatusLabel1
        '
        Me.ToolStripStatusLabel1.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel1.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel1.Name = "ToolStripStatusLabel1"
        Me.ToolStripStatusLabel1.Size = New System.Drawing.Size(1545, 16)
        Me.ToolStripStatusLabel1.Spring = True
        Me.ToolStripStatusLabel1.TextAlign = System.Drawing.ContentAlignment.MiddleLeft
        '
        'ToolStripStatusLabel2
        '
        Me.ToolStripStatusLabel2.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel2.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel2.Name = "ToolStripStatusLabel2"
        Me.ToolStripStatusLabel2.Size = New System.Drawing.Size(4, 16)
        '
        'ToolStripStatusLabel3
        '
        Me.ToolStripStatusLabel3.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel3.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel3.Name = "ToolStripStatusLabel3"
        Me.ToolStripStatusLabel3.Size = New System.Drawing.Size(4, 16)
        '
        'ToolStripStatusLabel4
        '
        Me.ToolStripStatusLabel4.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel4.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel4.Name = "ToolStripStatusLabel4"
        Me.ToolStripStatusLabel4.Size = New System.Drawing.Size(4, 16)
        '
        'ToolStripStatusLabel5
        '
        Me.ToolStripStatusLabel5.BorderSides = CType((((System.Windows.Forms.ToolStripStatusLabelBorderSides.Left Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Top) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Right) _
            Or System.Windows.Forms.ToolStripStatusLabelBorderSides.Bottom), System.Windows.Forms.ToolStripStatusLabelBorderSides)
        Me.ToolStripStatusLabel5.BorderStyle = System.Windows.Forms.Border3DStyle.SunkenOuter
        Me.ToolStripStatusLabel5.Name = "ToolStripStatusLabel5"
        Me.ToolStripStatusLabel5.Size = New System.Drawing.Size(4, 16)
        '
        'ToolStripAtalhos
        '
        Me.ToolStripAtalhos.AutoSize = False
        Me.ToolStripAtalhos.Dock = System.Windows.Forms.DockStyle.Left
        Me.ToolStripAtalhos.GripStyle = System.Windows.Forms.ToolStripGripStyle.Hidden
        Me.ToolStripAtalhos.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.ToolStripAtalhos.LayoutStyle = System.Windows.Forms.ToolStripLayoutStyle.VerticalStackWithOverflow
        Me.ToolStripAtalhos.Location = New System.Drawing.Point(0, 59)
        Me.ToolStripAtalhos.Name = "ToolStripAtalhos"
        Me.ToolStripAtalhos.Size = New System.Drawing.Size(93, 586)
        Me.ToolStripAtalhos.TabIndex = 10
        Me.ToolStripAtalhos.Visible = False
        '
        'ToolStripButton1
        '
        Me.ToolStripButton1.Name = "ToolStripButton1"
        Me.ToolStripButton1.Size = New System.Drawing.Size(23, 23)
        '
        'ToolbarsToolStripPanel
        '
        Me.ToolbarsToolStripPanel.Controls.Add(Me.ArquivoToolStrip)
        Me.ToolbarsToolStripPanel.Dock = System.Windows.Forms.DockStyle.Top
        Me.ToolbarsToolStripPanel.Location = New System.Drawing.Point(0, 28)
        Me.ToolbarsToolStripPanel.Name = "ToolbarsToolStripPanel"
        Me.ToolbarsToolStripPanel.Orientation = System.Windows.Forms.Orientation.Horizontal
        Me.ToolbarsToolStripPanel.RowMargin = New System.Windows.Forms.Padding(3, 0, 0, 0)
        Me.ToolbarsToolStripPanel.Size = New System.Drawing.Size(1048, 31)
        Me.ToolbarsToolStripPanel.Visible = False
        '
        'VisaoSelecaoToolStrip
        '
        Me.VisaoSelecaoToolStrip.Dock = System.Windows.Forms.DockStyle.None
        Me.VisaoSelecaoToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.VisaoSelecaoToolStrip.Items.AddRange(New System.Windows.Forms.ToolStripItem() {Me.VisaoToolStripLabel, Me.VisaoToolStripComboBox, Me.SelecaoToolStripLabel, Me.SelecaoToolStripComboBox})
        Me.VisaoSelecaoToolStrip.Location = New System.Drawing.Point(107, 30)
        Me.VisaoSelecaoToolStrip.Name = "VisaoSelecaoToolStrip"
        Me.VisaoSelecaoToolStrip.Size = New System.Drawing.Size(476, 28)
        Me.VisaoSelecaoToolStrip.TabIndex = 7
        Me.VisaoSelecaoToolStrip.Visible = False
        '
        'VisaoToolStripLabel
        '
        Me.VisaoToolStripLabel.Name = "VisaoToolStripLabel"
        Me.VisaoToolStripLabel.Size = New System.Drawing.Size(48, 25)
        Me.VisaoToolStripLabel.Text = "Visão:"
        '
        'VisaoToolStripComboBox
        '
        Me.VisaoToolStripComboBox.DropDownHeight = 1
        Me.VisaoToolStripComboBox.IntegralHeight = False
        Me.VisaoToolStripComboBox.Name = "VisaoToolStripComboBox"
        Me.VisaoToolStripComboBox.Size = New System.Drawing.Size(252, 28)
        '
        'SelecaoToolStripLabel
        '
        Me.SelecaoToolStripLabel.Margin = New System.Windows.Forms.Padding(20, 1, 0, 2)
        Me.SelecaoToolStripLabel.Name = "SelecaoToolStripLabel"
        Me.SelecaoToolStripLabel.Size = New System.Drawing.Size(64, 25)
        Me.SelecaoToolStripLabel.Text = "Seleção:"
        '
        'SelecaoToolStripComboBox
        '
        Me.SelecaoToolStripComboBox.DropDownHeight = 1
        Me.SelecaoToolStripComboBox.IntegralHeight = False
        Me.SelecaoToolStripComboBox.Name = "SelecaoToolStripComboBox"
        Me.SelecaoToolStripComboBox.Size = New System.Drawing.Size(75, 28)
        '
        'SelecaoToolStrip
        '
        Me.SelecaoToolStrip.ImageScalingSize = New System.Drawing.Size(24, 24)
        Me.SelecaoToolStrip.Location = New System.Drawing.Point(0, 28)
        Me.SelecaoToolStrip.Name = "SelecaoToolStrip"
        Me.SelecaoToolStrip.Size = New System.Drawing.Size(1581, 25)
        Me.SelecaoToolStrip.TabIndex = 13
        '
        'MdiEsocial
        '
        Me.AutoScaleDimensions = New System.Drawing.SizeF(8.0!, 16.0!)
        Me.AutoScaleMode = System.Windows.Forms.AutoScaleMode.Font
        Me.ClientSize = New System.Drawing.Size(1581, 853)
        Me.Controls.Add(Me.SelecaoToolStrip)
        Me.Controls.Add(Me.ToolStripAtalhos)
        Me.Controls.Add(Me.ToolbarsToolStripPanel)
        Me.Controls.Add(Me.VisaoSelecaoToolStrip)
        Me.Controls.Add(Me.StatusStrip)
        Me.Controls.Add(Me.MenuStrip)
        Me.IsMdiContainer = True
        Me.MainMenuStrip = Me.MenuStrip
        Me.Margin = New System.Windows.Forms.Padding(4)
        Me.Name = "MdiEsocial"
        Me.StartPosition = System.Windows.Forms.FormStartPosition.CenterScreen
        Me.Text = "GalsaVia eSocial"
        Me.MenuStrip.ResumeLayout(False)
        Me.MenuStrip.PerformLayout()
        Me.ArquivoToolStrip.ResumeLayout(False)
        Me.ArquivoToolStrip.PerformLayout()
        Me.StatusStrip.ResumeLayout(False)
        Me.StatusStrip.PerformLayout()
        Me.ToolbarsToolStripPanel.ResumeLayout(False)
        Me.ToolbarsToolStripPanel.PerformLayout()
        Me.VisaoSelecaoToolStrip.ResumeLayout(False)
        Me.VisaoSelecaoToolStrip.PerformLayout()
        Me.ResumeLayout(False)
        Me.PerformLayout()

    End Sub
    Friend WithEvents AjudaMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AboutToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents OptionsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolTip As System.Windows.Forms.ToolTip
    Friend WithEvents ArquivoToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents AbrirToolStripButton As System.Windows.Forms.ToolStripSplitButton
    Friend WithEvents SalvarToolStripButton As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SairMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArquivoMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AbrirMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ArquivoToolStripSeparator1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MenuStrip As System.Windows.Forms.MenuStrip
    Friend WithEvents FerramentasMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RecentesMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FecharMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents StatusStrip As System.Windows.Forms.StatusStrip
    Friend WithEvents ToolStripStatusLabel1 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel2 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel3 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel4 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripStatusLabel5 As System.Windows.Forms.ToolStripStatusLabel
    Friend WithEvents ToolStripAtalhos As System.Windows.Forms.ToolStrip
    Friend WithEvents ToolStripButton1 As System.Windows.Forms.ToolStripButton
    Friend WithEvents ToolbarsToolStripPanel As System.Windows.Forms.ToolStripPanel
    Friend WithEvents VisaoSelecaoToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents VisaoToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SelecaoToolStripLabel As System.Windows.Forms.ToolStripLabel
    Friend WithEvents SelecaoToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents VisaoToolStripComboBox As System.Windows.Forms.ToolStripComboBox
    Friend WithEvents EventosMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatoriosMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelEventosRecusadosMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelAlteracoesTabelasMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelLotesPendentesMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelEventosAceitosMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatoriosMenuSeparador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents SelecaoToolStrip As System.Windows.Forms.ToolStrip
    Friend WithEvents AjudaGalsaViaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuSeparador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ToolStripMenuSeparador3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ConfTotalFolhaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatoriosMenuSeparador3 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EsocialCentralDeAtendimento0800ToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaDCTFWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaGRFGTS As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuSeparador2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents DocumentaçãoTécnica As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaDocManualEsocial As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaDocManualDCTFWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaEsocialWeb As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaDocSuporteGalsaVia As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem7 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents AjudaDocProcuraçãoEletrônica As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents AjudaDocManualEFDReinf As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem6 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents CálculosDaFolhaToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CAEPFToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents CNOToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuporteDaDCTFWebToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents SuporteDaEFDReinfToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VerificarAtualizacoesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuSeparador5 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents RelMovimentacoesToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents RelatoriosMenuSeparador2 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents ListaRetornoToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents LayoutsToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ToolStripMenuItem1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents EnviarBdToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents ResgatarNumeroDeReciboToolStripMenuItem As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents FerramentasMenuSeparador1 As System.Windows.Forms.ToolStripSeparator
    Friend WithEvents MensageriaEsocialMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents VisualizarEventosAceitosMenu As System.Windows.Forms.ToolStripMenuItem
    Friend WithEvents HistóricoDeVersõesToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents MenuConferirCP As ToolStripMenuItem
    Friend WithEvents ToolStripSeparator2 As ToolStripSeparator
    Friend WithEvents ConferênciaDeFGTSToolStripMenuItem As ToolStripMenuItem
    Friend WithEvents ConferênciaDeIRRFToolStripMenuItem As ToolStripMenuItem
End Class
