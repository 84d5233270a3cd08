Partial Friend Class MdiEsocial

    ''' <summary>
    ''' Events raised by the shared database object reach the handlers below through this field; it
    ''' stays Nothing until Iniciar assigns the instance it creates, so no database handler runs
    ''' before that point.
    ''' </summary>
    Dim WithEvents mclsBancoDadosEventos As CBancoDados
    ''' <summary>
    ''' Events from the shared navigation object reach the handlers below through this field; like
    ''' the database field, Iniciar assigns it only after both objects have been created and linked
    ''' to each other.
    ''' </summary>
    Dim WithEvents mclsNavegacaoEventos As CNavegacao
    ''' <summary>
    ''' Employer selector built in CriarElementosDaBarraDeFerramentas and hosted in the selection
    ''' toolbar. WithEvents lets EmpregadorChanged reset the messaging window's filter. It is
    ''' Nothing until Iniciar runs, so EmpregadorSetFocus and the open/close handlers depend on that
    ''' order.
    ''' </summary>
    Public WithEvents EmpregadorDropDown As EmpregadorControl
    ''' <summary>
    ''' Employee-selection dropdown, created next to the employer selector; this form handles none
    ''' of its events.
    ''' </summary>
    Public SelecaoDropDown As SelecaoControl

    ''' <summary>
    ''' Maps a logical panel to one of the five status labels. Any enum value not listed leaves
    ''' through Exit Sub, so the status bar is untouched and painel is never used unassigned.
    ''' </summary>
    Public Sub SetStatusBar(panel As EStatusBarPanels, text As String)
        Dim painel As ToolStripStatusLabel
        Select Case panel
            Case EStatusBarPanels.LeftContentPanel
                painel = ToolStripStatusLabel1
            Case EStatusBarPanels.DatabasePathPanel
                painel = ToolStripStatusLabel2
            Case EStatusBarPanels.DatabaseTypePanel
                painel = ToolStripStatusLabel3
            Case EStatusBarPanels.DatePanel
                painel = ToolStripStatusLabel4
            Case EStatusBarPanels.UserNamePanel
                painel = ToolStripStatusLabel5
            Case Else
                Exit Sub
        End Select
        painel.Text = text
    End Sub

    ''' <summary>
    ''' EmpregadorDropDown exists only after Iniciar has built the toolbar; before that the field is
    ''' Nothing.
    ''' </summary>
    Public Sub EmpregadorSetFocus()
        EmpregadorDropDown.Focus()
    End Sub

    ''' <summary>
    ''' Write-only: the value is shown uppercased in the user panel, e.g. "operador" becomes
    ''' "OPERADOR".
    ''' </summary>
    Public WriteOnly Property NomeUsuarioCorrente() As String
        Set(value As String)
            SetStatusBar(EStatusBarPanels.UserNamePanel, UCase(value))
        End Set
    End Property


    Private Sub AbrirMenuItem_Click(ByVal sender As System.Object, _
            ByVal e As System.EventArgs) Handles AbrirMenuItem.Click
        ' Opening goes entirely through the shared database object; this form only reacts to its
        ' AbrindoBancoDeDados event.
        gclsBancoDados.MostrarDialogoAbrirBD()
    End Sub

    Private Sub FecharMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles FecharMenuItem.Click
        ' Asks the database object to close with the definitive-close option, passing empty
        ' strings for both text arguments.
        gclsBancoDados.CarregaBancoDados(EOperacoesCarregaBD.cbdFechaBD, "", "", EOpcoesCarregaBD.cbdFecharDefinitivamente)
    End Sub

    Private Sub RecentesMenuItem_DropDownItemClicked(ByVal sender As System.Object, ByVal e As System.Windows.Forms.ToolStripItemClickedEventArgs) Handles RecentesMenuItem.DropDownItemClicked
        ' The clicked submenu item is passed as it is. The database object owns this submenu
        ' through MenuRecentes, which Iniciar sets, so it decides which file the item refers to.
        gclsBancoDados.ProcessaRecentes(e.ClickedItem)
    End Sub

    Private Sub SairMenuItem_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles SairMenuItem.Click
        ' Close raises FormClosing first, so the navigation check there can still keep the window
        ' open.
        Me.Close()
    End Sub

    ''' <summary>
    ''' Navigation is asked to Atualizar with position 0 and no targets. If it answers
    ''' navAcaoCancelada, the close is cancelled. The Nothing check matters when the licence check
    ''' closed the form before Iniciar created the object.
    ''' </summary>
    Private Sub MdiEsocial_FormClosing(sender As Object, e As FormClosingEventArgs) Handles Me.FormClosing
        If Not gclsNavegacao Is Nothing Then
            e.Cancel = (gclsNavegacao.Atualizar(0, Nothing, Nothing, Nothing) = ENavegacaoAtualizarRetorno.navAcaoCancelada)
        End If
    End Sub

    ''' <summary>
    ''' The database object is finalized and the global cleared so later code cannot reach it.
    ''' MyApp.Terminate runs in every case, including when Iniciar never ran.
    ''' </summary>
    Private Sub MdiEsocial_FormClosed(sender As Object, e As FormClosedEventArgs) Handles Me.FormClosed
        If Not gclsBancoDados Is Nothing Then
            gclsBancoDados.Finalizar()
            gclsBancoDados = Nothing
        End If
        MyApp.Terminate()
    End Sub

    Private Sub MdiEsocial_Load(sender As Object, e As EventArgs) Handles Me.Load
        ' The return-list menu is disabled and hidden on every start; no code here turns it back
        ' on.
        ListaRetornoToolStripMenuItem.Enabled = False
        ListaRetornoToolStripMenuItem.Visible = False

        Me.Icon = My.Resources.app_Esocial
        Me.Text = String.Format("GalsaVia eSocial v{0} (Ambiente de Produção) -> OFICIAL", Application.ProductVersion)


        ' Without client release the window closes and returns before Iniciar. The globals then
        ' stay Nothing, which both closing handlers check for.
        If Not LoginClienteHelper.ClienteLiberado Then
            Me.Close()
            Return
        End If

        Iniciar()
    End Sub

    ''' <summary>
    ''' What the main window does once the licence check in MdiEsocial_Load has passed.
    ''' </summary>
    Friend Sub Iniciar()
        ' MyApp receives this form before anything else is set up; VerificarAtualizacoes later
        ' uses MyApp.MainForm as a dialog owner.
        MyApp.Init(Me)

        ' Seção parcialmente baseada no código gerado pelo assistente de BDs
        '
        CriarElementosDaBarraDeFerramentas()

        ' The view and selection combos are bound to their toolbar combo boxes. Only after this
        ' are they handed to the navigation object below.
        frmComboVisao.Init(VisaoToolStripComboBox)
        frmComboSelecao.Init(SelecaoToolStripComboBox)

        ' Both objects are created, then cross-linked: navigation gets the database object, and
        ' the database object gets navigation. This lets each call the other, and all links exist
        ' before any database is opened further down.
        gclsBancoDados = New CBancoDados
        gclsNavegacao = New CNavegacao
        MyApp.nav = gclsNavegacao

        With gclsBancoDados
            .NomeArquivoINI = MyApp.ArquivoIni
            .VersaoAtual = "1139"
            .ObjetoMDI = Me
            .MenuRecentes = RecentesMenuItem
        End With

        With gclsNavegacao
            .ClasseBancoDados = gclsBancoDados
            .FormComboSelecao = frmComboSelecao
            .FormComboVisao = frmComboVisao
        End With

        gclsBancoDados.ClasseNavegacao = gclsNavegacao

        ' Assigning the WithEvents fields wires the handlers in this form. This must come before
        ' the command-line or INI load below, so the first opening is already caught by
        ' AbrindoBancoDeDados.
        mclsBancoDadosEventos = gclsBancoDados
        mclsNavegacaoEventos = gclsNavegacao

        frmComboSelecao.AdmSelecao(True, False)

        Dim strArquivoCmdLine As String

        ' Only the first command-line argument is used as a database file. With no arguments,
        ' strArquivoCmdLine stays Nothing.
        With My.Application.CommandLineArgs
            If .Count > 0 Then
                strArquivoCmdLine = .Item(0)
            End If
        End With

        ' When ProcessaLinhaDeComando returns False, the database recorded in the INI file is
        ' loaded instead, with the False option.
        If Not gclsBancoDados.ProcessaLinhaDeComando(strArquivoCmdLine) Then
            gclsBancoDados.CarregaBDPeloINI(False)
        End If
    End Sub


    ''' <summary>
    ''' Fills the selection toolbar in display order: label, employer selector, label, employee
    ''' selector. A ToolStrip lays out items left to right in the order they are added.
    ''' </summary>
    Private Sub CriarElementosDaBarraDeFerramentas()
        'empregador
        Dim LabelEmpregador As New ToolStripLabel("Selecione o empregador:")
        SelecaoToolStrip.Items.Add(LabelEmpregador)

        EmpregadorDropDown = New EmpregadorControl
        Dim tsEmpregador As New ToolStripControlHost(EmpregadorDropDown)
        ' Width of at least 350 px (250 for the employee selector). The height matches the label
        ' so both sit on the same line.
        EmpregadorDropDown.MinimumSize = New Size(350, LabelEmpregador.Height)

        ' Padding is left 0, top 1, right 10, bottom 2, which leaves a 10 px gap before the next
        ' label.
        tsEmpregador.Margin = New Padding(0, 1, 10, 2)
        SelecaoToolStrip.Items.Add(tsEmpregador)

        'seleção
        Dim LabelSelecao As New ToolStripLabel("Seleção de funcionários:")
        SelecaoToolStrip.Items.Add(LabelSelecao)
        SelecaoDropDown = New SelecaoControl
        Dim tsSelecao As New ToolStripControlHost(SelecaoDropDown)
        SelecaoDropDown.MinimumSize = New Size(250, LabelSelecao.Height)

        tsSelecao.Margin = New Padding(0, 1, 10, 2)
        SelecaoToolStrip.Items.Add(tsSelecao)


    End Sub

    ''' <summary>
    ''' Any change of employer resets the messaging window to its default event filter.
    ''' </summary>
    Private Sub EmpregadorDropDown_EmpregadorChanged() Handles EmpregadorDropDown.EmpregadorChanged
        ChdMensageria.FiltroDeEventosPadrao()
    End Sub

    '--------------------------------------------------------------------
    '-------------- CBancoDadosEventos Classe Event Handlers ------------
    '--------------------------------------------------------------------
    Private Sub mclsBancoDadosEventos_AbrindoBancoDeDados(ByRef monitor As IRecordset) Handles mclsBancoDadosEventos.AbrindoBancoDeDados
        ' The monitor record supplies the current date and the database type that MyApp stores for
        ' the open database.
        Dim strTipoBanco As String

        ' The status updates below read MyApp.TipoBd and MyApp.Competencia, so this call must come
        ' first.
        MyApp.OpenedDb(gclsBancoDados.BancoDados, CDate(monitor.FieldVal("DataCorrente")), gclsBancoDados.CaminhoCompletoBD, CInt(monitor.FieldVal("TipoBd")))

        ' Atualizar a StatusBar
        '
        ' Tipo de Banco é uma string hardcoded
        '
        Select Case MyApp.TipoBd
            ' Each of the three known database types gets a fixed label for the type panel.
            Case ETipoBd.BdCorrente
                strTipoBanco = "CORRENTE"
            Case ETipoBd.BdHistoria
                strTipoBanco = "HISTÓRIA"
            Case ETipoBd.BdCopia
                strTipoBanco = "CÓPIA"
        End Select

        Me.SetStatusBar(EStatusBarPanels.DatabasePathPanel, FormsShared.HandleAmpersand(gclsBancoDados.CaminhoCompletoBD, True))
        Me.SetStatusBar(EStatusBarPanels.DatabaseTypePanel, strTipoBanco)
        ' The competence is shown as a full month name and year in the current culture, e.g. under
        ' English culture March 2024 appears as "March/2024".
        Me.SetStatusBar(EStatusBarPanels.DatePanel, Format(MyApp.Competencia.Data, "MMMM/yyyy"))
        Me.SetStatusBar(EStatusBarPanels.UserNamePanel, UCase(gUser.NomeUsuario))

        ' Força a recriação das Visões / Seleções
        '
        frmComboVisao.AdmVisao(True, 0&, 0&)

        ' The employer selector is told that a database is now open (True); the closing handler
        ' sends False.
        Me.EmpregadorDropDown.DbChanged(True)

        'Abrir a tela de mensagens
        ChdMensageria.MdiParent = Me
        ChdMensageria.FormBorderStyle = FormBorderStyle.Sizable
        ChdMensageria.ControlBox = False
        ChdMensageria.MaximizeBox = False
        ChdMensageria.MinimizeBox = False
        ChdMensageria.Show()
        ChdMensageria.BringToFront()

        ' Child windows are tiled vertically; SizeChanged repeats this on every resize.
        LayoutMdi(MdiLayout.TileVertical)

    End Sub

    ''' <summary>
    ''' Only menus that need an open database follow habilitarMenus. Open, recent files and exit are
    ''' not touched, so they stay usable without a database.
    ''' </summary>
    Private Sub mclsBancoDadosEventos_AtualizarEstadoDosMenus(ByVal habilitarMenus As Boolean) Handles _
            mclsBancoDadosEventos.AtualizarEstadoDosMenus

        EventosMenu.Enabled = habilitarMenus
        RelatoriosMenu.Enabled = habilitarMenus

        FerramentasMenu.Enabled = habilitarMenus
        FecharMenuItem.Enabled = habilitarMenus

        SelecaoToolStrip.Enabled = habilitarMenus

    End Sub

    ''' <summary>
    ''' Empty handler: no specific converter is supplied, and ConvEsp is left as the caller passed
    ''' it.
    ''' </summary>
    Private Sub mclsBancoDadosEventos_CriarObjetoConvEspecifico( _
            ByRef ConvEsp As QIBDConv.IConversorEspecifico) Handles _
            mclsBancoDadosEventos.CriarObjetoConvEspecifico

    End Sub

    Private Sub mclsBancoDadosEventos_FechandoBancoDeDados() Handles _
            mclsBancoDadosEventos.FechandoBancoDeDados

        ' Mirrors the opening steps in reverse: the selector is told False, the messaging window
        ' closes, the four database panels are cleared, and MyApp.ClosedDb runs last. The left
        ' content panel keeps its text.
        Me.EmpregadorDropDown.DbChanged(False)

        ChdMensageria.Close()

        ' Atualizar a StatusBar
        '
        Me.SetStatusBar(EStatusBarPanels.DatabasePathPanel, String.Empty)
        Me.SetStatusBar(EStatusBarPanels.DatabaseTypePanel, String.Empty)
        Me.SetStatusBar(EStatusBarPanels.DatePanel, String.Empty)
        Me.SetStatusBar(EStatusBarPanels.UserNamePanel, String.Empty)

        MyApp.ClosedDb()

    End Sub

    Private Sub mclsBancoDadosEventos_MostrarJanelasPadrao() Handles _
            mclsBancoDadosEventos.MostrarJanelasPadrao

    End Sub

    '--------------------------------------------------------------------
    '---------------- CNavegacao Classe Event Handlers ------------------
    '--------------------------------------------------------------------
    Private Sub mclsNavegacaoEventos_CarregandoNavegacao(ByVal TemRegistros As Boolean) Handles mclsNavegacaoEventos.CarregandoNavegacao

    End Sub

    Private Sub mclsNavegacaoEventos_StatusNavegacao(ByVal PosicaoFunc As Integer, ByVal QuantidadeFuncs As Integer) Handles mclsNavegacaoEventos.StatusNavegacao

    End Sub

    Private Sub WebServicesMenu_Click(sender As Object, e As EventArgs)

    End Sub

    Private Sub GerenciarEventosESocialMenu_Click(sender As Object, e As EventArgs) Handles EventosMenu.Click

    End Sub

    Private Sub MensageriaEsocialMenu_Click(sender As Object, e As EventArgs) Handles MensageriaEsocialMenu.Click

        ' Shows the messaging window again and brings it in front of any other child windows.
        ChdMensageria.Show()
        ChdMensageria.BringToFront()

    End Sub
    Private Sub VisualizarEventosAceitosMenu_Click(sender As Object, e As EventArgs) Handles VisualizarEventosAceitosMenu.Click
        ' Modal, owned by this window.
        EventosEnviadosViewer.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' On every resize the messaging window comes to the front, and the children are re-tiled with
    ''' the same vertical layout used after opening.
    ''' </summary>
    Private Sub MdiEsocial_SizeChanged(sender As Object, e As EventArgs) Handles Me.SizeChanged

        ChdMensageria.BringToFront()
        LayoutMdi(MdiLayout.TileVertical)

    End Sub

    Private Sub AboutToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AboutToolStripMenuItem.Click
        Sobre.ShowDialog(Me)

    End Sub

    ''' <summary>
    ''' Each report menu opens its report only when an employer is selected; otherwise the click
    ''' does nothing further here.
    ''' </summary>
    Private Sub RelLotesPendentesMenu_Click(sender As Object, e As EventArgs) Handles RelLotesPendentesMenu.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelLotesPendentes, Me)

        End If

    End Sub

    Private Sub RelEventosRecusadosMenu_Click(sender As Object, e As EventArgs) Handles RelEventosRecusadosMenu.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelEventosRecusados, Me)

        End If

    End Sub

    Private Sub RelEventosAceitosMenu_Click(sender As Object, e As EventArgs) Handles RelEventosAceitosMenu.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelEventosAceitos, Me)

        End If

    End Sub

    Private Sub RelMovimentacoesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles RelMovimentacoesToolStripMenuItem.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelMovimentacoesFunc, Me)

        End If

    End Sub

    Private Sub RelAlteracoesTabelasMenu_Click(sender As Object, e As EventArgs) Handles RelAlteracoesTabelasMenu.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelAlteracoesTabelas, Me)

        End If

    End Sub

    Private Sub ConfTotalFolhaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConfTotalFolhaToolStripMenuItem.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            ' The payroll-total check opens the RelListaRetorno report, under the same employer
            ' guard.
            CrystalHelper.ShowReportDialog(RelListaRetorno, Me)

        End If

    End Sub

    Private Sub CálculosDaFolhaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CálculosDaFolhaToolStripMenuItem.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then

            CrystalHelper.ShowReportDialog(RelCalculosFolha, Me)

        End If

    End Sub

    Private Sub AjudaGalsaViaToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles AjudaGalsaViaToolStripMenuItem.Click
        ' Help links go through AbrirNoNavegador, so they also work where Process.Start rejects an
        ' address.
        AbrirNoNavegador("http://ajuda.velquim.example/")
    End Sub

    Private Sub TabelasDoESocial2402ToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Process.Start("http://suporte.velquim.example/LayOuts/eSocial/Tabelas_eSocial%20v2.4.02.pdf")

    End Sub

    Private Sub LeiautesDoESocial2402ToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Process.Start("http://suporte.velquim.example/LayOuts/eSocial/Leiautes_eSocial_v2.4.02.pdf")

    End Sub

    Private Sub ESocialToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Process.Start("https://portal.esocial.gov.br/")

    End Sub

    Private Sub ESocialWebToolStripMenuItem_Click(sender As Object, e As EventArgs)

        Process.Start("https://login.esocial.gov.br/")

    End Sub

    ''' <summary>
    ''' Options dialog, modal and owned by this window.
    ''' </summary>
    Private Sub OptionsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles OptionsToolStripMenuItem.Click

        Opções.ShowDialog(Me)

    End Sub

    Private Sub ProcuraçãoEletrônicaorientaçõesToolStripMenuItem_Click(sender As Object, e As EventArgs)
        Process.Start("https://portal.esocial.gov.br/manuais/orientacoes-assinatura-digital-e-procuracao-eletronica")
    End Sub

    Private Sub AjudaDocManualEsocial_Click(sender As Object, e As EventArgs) Handles AjudaDocManualEsocial.Click
        AbrirNoNavegador("https://www.gov.br/esocial/pt-br/documentacao-tecnica/documentacao-tecnica")
    End Sub

    Private Sub AjudaDCTFWeb_Click(sender As Object, e As EventArgs) Handles AjudaDCTFWeb.Click
        AbrirNoNavegador("https://cav.receita.fazenda.gov.br/")
    End Sub


    Private Sub AjudaGRFGTS_Click(sender As Object, e As EventArgs) Handles AjudaGRFGTS.Click
        AbrirNoNavegador("https://fgtsdigital.sistema.gov.br/portal/login")
    End Sub

    Private Sub AjudaEsocialWeb_Click(sender As Object, e As EventArgs) Handles AjudaEsocialWeb.Click
        AbrirNoNavegador("https://login.esocial.gov.br/")
    End Sub

    Private Sub AjudaDocManualDCTFWeb_Click(sender As Object, e As EventArgs) Handles AjudaDocManualDCTFWeb.Click
        AbrirNoNavegador("https://www.gov.br/receitafederal/pt-br/centrais-de-conteudo/publicacoes/manuais/manual-dctfweb/manual-dctfweb-fevereiro-2023.pdf/view")
    End Sub


    Private Sub AjudaDocManualGRFGTS_Click(sender As Object, e As EventArgs)
        Process.Start("chrome-extension://efaidnbmnnnibpcajpcglclefindmkaj/https://www.gov.br/trabalho-e-emprego/pt-br/servicos/empregador/fgtsdigital/manual-e-documentacao-tecnica/manual-do-orientacao-do-fgts-digital-versao-1-1-01-03-2024.pdf")
    End Sub


    Private Sub AjudaDocProcuraçãoEletrônica_Click(sender As Object, e As EventArgs) Handles AjudaDocProcuraçãoEletrônica.Click
        AbrirNoNavegador("https://www.gov.br/esocial/pt-br/acesso-ao-sistema/orientacoes-assinatura-digital-e-procuracao-eletronica")
    End Sub

    Private Sub AjudaDocManualEFDReinf_Click(sender As Object, e As EventArgs) Handles AjudaDocManualEFDReinf.Click
        AbrirNoNavegador("https://suporte.velquim.example/LayOuts/EFD-Reinf/Manual%20da%20EFD-Reinf%20vers%c3%a3o%202.1.1.1.pdf")
    End Sub

    Private Sub AjudaDocSuporteGalsaVia_Click(sender As Object, e As EventArgs) Handles AjudaDocSuporteGalsaVia.Click
        AbrirNoNavegador("http://suporte.velquim.example/")
    End Sub


    Private Sub CAEPFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CAEPFToolStripMenuItem.Click
        AbrirNoNavegador("https://www.gov.br/pt-br/servicos/consultar-atividade-economica-pessoa-fisica")
    End Sub

    Private Sub CNOToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles CNOToolStripMenuItem.Click
        AbrirNoNavegador("https://www.gov.br/pt-br/servicos/migrar-cadastro-especifico-do-inss-cei-para-cadastro-nacional-de-obras")
    End Sub

    Private Sub SuporteDaDCTFWebToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuporteDaDCTFWebToolStripMenuItem.Click
        AbrirNoNavegador("https://www.gov.br/receitafederal/pt-br/assuntos/orientacao-tributaria/declaracoes-e-demonstrativos/DCTFWeb")
    End Sub

    Private Sub SuporteDaEFDReinfToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles SuporteDaEFDReinfToolStripMenuItem.Click
        AbrirNoNavegador("http://sped.rfb.gov.br/projeto/show/1196")
    End Sub

    ''' <summary>
    ''' Hands the address to the system's browser. Mono 6.6 to 6.12 refuses an address in Process.Start (it no
    ''' longer passes it on to xdg-open), so there xdg-open gets it directly.
    ''' </summary>
    Private Shared Sub AbrirNoNavegador(url As String)
        Try
            Process.Start(url)
        Catch ex As System.ComponentModel.Win32Exception When Type.GetType("Mono.Runtime") IsNot Nothing
            Process.Start("xdg-open", url)
        End Try
    End Sub

    ''' <summary>
    ''' A True result means the installer was started; the window then closes, still passing through
    ''' FormClosing.
    ''' </summary>
    Private Sub VerificarAtualizacoesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles VerificarAtualizacoesToolStripMenuItem.Click
        If VerificarAtualizacoes() Then
            Me.Close()
        End If

    End Sub
    ''' <summary>
    ''' Returns True whenever the installer is launched. This happens both when the local installer
    ''' is already current and after a successful download. It returns False only when the download
    ''' fails.
    ''' </summary>
    Public Function VerificarAtualizacoes() As Boolean

        MyApp.SetWaitCursor()

        ' The installer file sits in the application folder, and its own file version is the local
        ' version compared below.
        Dim strLocalFile = MyApp.CombinarPastaApp("InstaladorGalsaVia.exe")
        ' The AtualizacoesUrl app setting overrides the built-in download folder. The value must
        ' end with a slash, because file names are appended to it directly.
        Dim strPastaDownloads As String = If(System.Configuration.ConfigurationManager.AppSettings("AtualizacoesUrl"), "http://velquim.example/downloads/produtos/")
        Dim precisaAtualizar As Boolean

        ' With no local installer there is nothing to compare, so a download is forced.
        If Not ArquivoExiste(strLocalFile) Then
            precisaAtualizar = True
        Else
            'Verificar existência de atualizações
            Dim strXmlUltimaVersao As String
            Using client = New System.Net.WebClient()
                strXmlUltimaVersao = client.DownloadString(strPastaDownloads & "UltimaVersaoInstalador.xml")
            End Using

            If strXmlUltimaVersao Is Nothing Then
                precisaAtualizar = False
            Else
                Dim strVersaoOnline As String = Edicao.ExtrairTexto(strXmlUltimaVersao, "versao=""", """")
                Dim strVersaoLocal As String = FileVersionInfo.GetVersionInfo(strLocalFile).FileVersion
                precisaAtualizar = New Version(strVersaoOnline) > New Version(strVersaoLocal)
            End If
        End If

        If precisaAtualizar Then

            Dim downloadSuccess As Boolean
            Dim strEx As String = Nothing
            Dim frmProgress = New frmStatusProgresso
            ' A status dialog without a progress bar stays up while the installer downloads.
            frmProgress.ShowDialog("Verificar atualizações", MyApp.MainForm, frmStatusProgresso.EShowOptions.soDontShowProgressBar, False)
            frmProgress.m_strStatusText = "Baixando Instalador GalsaVia..."
            Using client = New System.Net.WebClient()
                Try
                    ' The download overwrites the local installer at the same path that is started
                    ' afterwards.
                    client.DownloadFile(strPastaDownloads & "InstaladorGalsaVia.exe", strLocalFile)
                    downloadSuccess = True
                Catch ex As Exception
                    strEx = ex.Message
                    downloadSuccess = False
                End Try
            End Using
            frmProgress.Close()

            If Not downloadSuccess Then
                MsgBox("Não foi possível baixar o instalador da internet." +
                vbNewLine + vbNewLine + strEx, MsgBoxStyle.Exclamation)
                MyApp.ReleaseWaitCursor(False)
                Return False
            End If

        End If

        Process.Start(strLocalFile)
        MyApp.ReleaseWaitCursor(False)

        Return True
    End Function

    ''' <summary>
    ''' Reads return-processing XML files from a fixed folder. For each S5001 or S5002 totalizer, it
    ''' finds the employee by CPF and writes the base-file receipt into the latest matching message
    ''' event when the stored receipt differs. It then reports updated versus seen counts.
    ''' </summary>
    Private Sub ExtrairNrReciboDoXml()
        MyApp.SetWaitCursor()

        Dim dirCaminho = New System.IO.DirectoryInfo("C:\Velquim\Dados\Cliente 2020-09\xml")
        Dim arquivos = dirCaminho.GetFiles("*_RetornoProcessamento.xml")

        Dim atualizadosS1200 As Integer
        Dim totS1200 As Integer
        Dim atualizadosS1210 As Integer
        Dim totS1210 As Integer

        For Each arquivo In arquivos
            Dim doc = XElement.Load(arquivo.FullName)
            Dim objEsocial = Welralix.Sped.Xml.DeserializeFromXNode(Of Welralix.Sped.Esocial.RetornoProcessamentoLote.eSocial)(doc)
            ' The null-conditional chain yields Nothing when any level of the return structure is
            ' missing.
            Dim eventos = objEsocial?.retornoProcessamentoLoteEventos?.retornoEventos?.evento
            For Each evento In eventos

                ' Events without totalizers are skipped.
                If evento.tot Is Nothing Then Continue For

                For Each objTot In evento.tot
                    Dim objEvento
                    Dim cpf As String
                    Dim nrRecibo As String
                    Dim tpEvento As Integer

                    ' S5001 is counted as event type 1200 and S5002 as 1210. Every totalizer of
                    ' those types counts toward the totals; any other type is skipped before
                    ' querying.
                    If objTot.tipo = "S5001" Then
                        objEvento = Welralix.Sped.Xml.DeserializeFromXmlNode(Of Welralix.Sped.Esocial.VersaoCompleta.S5001.eSocial)(objTot.Any)
                        tpEvento = 1200
                        totS1200 = totS1200 + 1
                        cpf = objEvento.evtBasesTrab.ideTrabalhador.cpfTrab
                        nrRecibo = objEvento.evtBasesTrab.ideEvento.nrRecArqBase
                    ElseIf objTot.tipo = "S5002" Then
                        objEvento = Welralix.Sped.Xml.DeserializeFromXmlNode(Of Welralix.Sped.Esocial.VersaoCompleta.S5002.eSocial)(objTot.Any)
                        tpEvento = 1210
                        totS1210 = totS1210 + 1
                        cpf = objEvento.evtIrrfBenef.ideTrabalhador.cpfTrab
                        nrRecibo = objEvento.evtIrrfBenef.ideEvento.nrRecArqBase
                    Else
                        Continue For
                    End If

                    ' When several records share a CPF, the highest FuncionarioID wins.
                    ' Apostrophes in the CPF are doubled for the SQL literal.
                    Dim funcId = MyApp.db.ExecuteScalar("SELECT TOP 1 FuncionarioID FROM FuncionarioDocumentos" & " WHERE CPF = '" & Replace(cpf, "'", "''") & "'" & " ORDER BY FuncionarioID DESC")
                    ' Selects the event row for the current environment, competence, employee and
                    ' type, taking the one with the highest NrRecibo.
                    Dim rs = MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM EsocialMsgEventos" & $" WHERE Ambiente = {Welralix.Sped.Esocial.IdeEvento.Ambiente}" & $" AND Competencia = '{Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.Competencia.Data)}'" & $" AND IdRegistroWelralix = {funcId}" & $" AND TipoEvento = {tpEvento}" & " ORDER BY NrRecibo DESC", False, Nothing)

                    ' Only rows whose receipt differs are edited, so the message can read, e.g.,
                    ' "S-1200: 3 de 10" when seven already matched.
                    If rs.RecordCount > 0 AndAlso CStr(rs!NrRecibo) <> nrRecibo Then
                        rs.Edit()
                        rs!NrRecibo = nrRecibo
                        rs.Update(False)

                        Select Case tpEvento
                            Case 1200
                                atualizadosS1200 += 1
                            Case 1210
                                atualizadosS1210 += 1
                        End Select

                    End If
                Next
            Next
        Next


        MyApp.ReleaseWaitCursor(False)

        MsgBox(
        $"S-1200: {atualizadosS1200} de {totS1200}" & vbNewLine &
        $"S-1210: {atualizadosS1210} de {totS1210}")

    End Sub

    ''' <summary>
    ''' Walks every address row and tests the e-mail with EmailAddressAttribute; an empty e-mail
    ''' counts as valid.
    ''' </summary>
    Private Sub VerificarEmails()

        Dim rs = MyApp.db.ExecuteDataSet("SELECT FuncionarioID, Empresa, Matricula, EMail FROM FuncionarioEndereco", True, Nothing)
        Do While Not rs.EOF
            Dim valido As Boolean
            If String.IsNullOrEmpty(CStr(rs!Email)) Then
                valido = True
            Else
                valido = New System.ComponentModel.DataAnnotations.EmailAddressAttribute().IsValid(rs!Email)
            End If

            If Not valido Then

            End If
            rs.MoveNext()
        Loop
    End Sub


    Private Sub LayoutsToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles LayoutsToolStripMenuItem.Click
        AbrirNoNavegador("https://www.gov.br/esocial/pt-br/documentacao-tecnica/leiautes-esocial-v-1-2-nt-02-2024/index.html")

    End Sub

    Private Sub EnviarBdToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles EnviarBdToolStripMenuItem.Click
        ' After the password check, the full database path is copied to the clipboard so it can be
        ' pasted into the transfer page that opens next.
        If Not frmSenhaLgpd.VerificarSenha("Enviar banco de dados para Velquim") Then Return

        Clipboard.Clear()
        Clipboard.SetText(gclsBancoDados.CaminhoCompletoBD)
        AbrirNoNavegador("https://transfer.velquim.example/")

    End Sub

    Private Sub ResgatarNumeroDeReciboToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ResgatarNumeroDeReciboToolStripMenuItem.Click

        ' The receipt-rescue dialog opens only with an employer selected, and it is modal to this
        ' window.
        If EmpregadorHelper.EmpregadorSelecionado() Then
            Dim frmResgatarRecibo = New ResgatarRecibo
            frmResgatarRecibo.ShowDialog(Me)

        End If

    End Sub

    Private Sub HistóricoDeVersõesToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles HistóricoDeVersõesToolStripMenuItem.Click
        AbrirNoNavegador("https://suporte.velquim.example/Versoes/Default.html")

    End Sub

    ''' <summary>
    ''' Same employer guard as the other report menus.
    ''' </summary>
    Private Sub MenuConferirCP_Click(sender As Object, e As EventArgs) Handles MenuConferirCP.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then
            CrystalHelper.ShowReportDialog(RelConferirCP, Me)
        End If
    End Sub

    Private Sub ConferênciaDeFGTSToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConferênciaDeFGTSToolStripMenuItem.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then
            CrystalHelper.ShowReportDialog(RelConferirFGTS, Me)
        End If
    End Sub

    Private Sub ConferênciaDeIRRFToolStripMenuItem_Click(sender As Object, e As EventArgs) Handles ConferênciaDeIRRFToolStripMenuItem.Click

        If EmpregadorHelper.EmpregadorSelecionado() Then
            CrystalHelper.ShowReportDialog(RelConferirIRRF, Me)
        End If
    End Sub

End Class
