' Shows the selected employer's eSocial events as a checkable tree, grouped into table,
' non-periodic and periodic events. The groups and events shown depend on the filter, the layout
' version, the send or exclude option, the employer's start dates and the database type. Each
' change to a filter, version or option runs FiltrarEventos, which calls MontarListaEventos and
' then TreeviewAddEvt. Starting a run validates the screen, stores the checked event types in
' _checkedEventos, and consults pending batches first. It then passes the list to
' GerenciadorMensageriaEvento, whose AtualizarProgresso events write the log and can set Cancelar.
' _checkedEventos and _gerMensageriaEvento are shared by the validation, consultation and
' processing steps.
Imports Welralix.Sped.Esocial
Public Class ChdMensageria

    ''' <summary>
    ''' These texts are added as items to cboFiltro in Load and matched against cboFiltro.Text in
    ''' FiltrarEventos and Iniciar, so one change here affects both places.
    ''' </summary>
    Const mcFiltroPersonalizado As String = "Personalizado"
    Const mcFiltroRotinaDiaria As String = "Rotina diária"
    Const mcFiltroRotinaMensal As String = "Rotina mensal"
    Const mcFiltroRotinaAnual As String = "Rotina anual"

    ''' <summary>
    ''' Only mcVersaoS1 is ever compared; any other text in cboVersao, including "2.5", is treated
    ''' as the non-S-1 layout.
    ''' </summary>
    Const mcVersao25 As String = "2.5"
    Const mcVersaoS1 As String = "S-1.3"

    ''' <summary>
    ''' Filled in tree order (group, then event) by ArmazenarEventosSelecionados; entry 0 decides
    ''' the S1000Remover skip and the exclusion checks, and the whole list is handed to
    ''' ProcessarEventos.
    ''' </summary>
    Dim _checkedEventos As New List(Of EsocialTipoEvento)

#Region "Métodos de apresentação da lista de eventos"

    Private Sub old_MontarListaEventos(ByVal checkOption As Boolean)
    End Sub

    Private Sub MontarListaEventos(ByVal todos As Boolean, ByVal evtGrupo1 As Boolean, ByVal evtGrupo2 As Boolean, ByVal evtGrupo3 As Boolean, Optional ByVal evtGrupo3Anual As Boolean = False, Optional ByVal opcaoExclusao As Boolean = False)
        Dim nodesRaiz As TreeNodeCollection
        Dim versaoS1 As Boolean = (cboVersao.Text = mcVersaoS1)
        With trvEventos
            .BeginUpdate()

            ' Clearing drops every check and selection, so callers must re-apply pre-checks after
            ' each rebuild, as FiltrarEventos does.
            .Nodes.Clear()

            ' EndUpdate must run before the early exit to balance BeginUpdate; otherwise the tree
            ' stays frozen.
            If MyApp.EmpregadorSelecionado Is Nothing Then
                .EndUpdate()
                Exit Sub
            End If

            If todos Then
                .Nodes.Add("Todos", "Selecionar todos eventos")
            End If

            ' A group is hidden while today is before the employer's start date for that phase,
            ' whatever the filter asked for.
            If Date.Today < MyApp.EmpregadorSelecionado.DtInicioEsocialTabelas Then
                evtGrupo1 = False
            End If
            If Date.Today < MyApp.EmpregadorSelecionado.DtInicioEsocialNaoPeriodicos Then
                evtGrupo2 = False
            End If
            If Date.Today < MyApp.EmpregadorSelecionado.DtInicioEsocialPeriodicos Then
                evtGrupo3 = False
            End If

            ' Only the current database offers table events; a copy database offers periodic
            ' events only.
            If MyApp.TipoBd <> ETipoBd.BdCorrente Then
                evtGrupo1 = False
                If MyApp.TipoBd = ETipoBd.BdCopia Then
                    evtGrupo2 = False
                End If
            End If

            If evtGrupo1 Then

                ' The keys "EvtGrupo1".."EvtGrupo3" are the ones FiltrarEventos uses to pre-check
                ' and select group roots.
                .Nodes.Add("EvtGrupo1", "Eventos iniciais e de tabelas")
                nodesRaiz = .Nodes("EvtGrupo1").Nodes

                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.InicioTabelas)
                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1005)
                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1010)
                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1020)
                ' In the S-1 layout, S-1030, S-1050 and S-1060 are not listed.
                If Not versaoS1 Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1030)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1050)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1060)
                End If

            End If

            If evtGrupo2 Then

                .Nodes.Add("EvtGrupo2", "Eventos não periódicos")
                nodesRaiz = .Nodes("EvtGrupo2").Nodes

                ' Outside the current database only the termination events S-2299 and S-2399 are
                ' listed in this group.
                If MyApp.TipoBd = ETipoBd.BdCorrente Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.InicioNaoPeriodicos)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2200)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2205)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2206)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2210)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2220)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2230)
                    ' S-2231 is listed only in S-1, and S-2241 and S-2250 only outside it.
                    If versaoS1 Then
                        TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2231)
                    End If
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2240)
                    If Not versaoS1 Then
                        TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2241)
                        TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2250)
                    End If
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2298)

                End If
                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2299)

                If MyApp.TipoBd = ETipoBd.BdCorrente Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2300)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2306)

                End If
                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S2399)

            End If

            If evtGrupo3 Then

                .Nodes.Add("EvtGrupo3", "Eventos periódicos")

                nodesRaiz = .Nodes("EvtGrupo3").Nodes

                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.InicioPeriodicos)

                ' The annual routine leaves out S-1210 to S-1270 but keeps S-1280, S-1295
                ' (non-S-1) and the closing events.
                If Not evtGrupo3Anual Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1210)
                    If Not versaoS1 Then
                        TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1250)
                    End If
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1260)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1270)
                End If

                TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1280)
                If Not versaoS1 Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1295)
                End If

                ' In exclusion mode the closing and reopening events S-1298 and S-1299 are not
                ' offered.
                If Not opcaoExclusao Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1298)
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1299)
                End If
                If Not versaoS1 Then
                    TreeviewAddEvt(nodesRaiz, EsocialTipoEvento.S1300)
                End If

            End If

            .EndUpdate()
        End With
    End Sub

    ''' <summary>
    ''' Node key and text come from Eventos, and the Tag keeps the enum value so that
    ''' ArmazenarEventosSelecionados and AfterCheck can read the event back. A node is greyed when
    ''' no XML creation object exists for the chosen version. BeforeCheck and BeforeSelect use that
    ''' grey colour to refuse checking and selection.
    ''' </summary>
    Private Sub TreeviewAddEvt(ByVal nodesRaiz As TreeNodeCollection, ByVal tipoEvento As EsocialTipoEvento)
        Dim versaoS1 As Boolean = (cboVersao.Text = mcVersaoS1)
        Dim noEvento As System.Windows.Forms.TreeNode
        Dim keyItem As String = Eventos.ObterNomeChave(tipoEvento)
        Dim descrItem As String = Eventos.ObterDescricaoCompleta(tipoEvento)
        ' The object is only tested for Nothing; it decides whether the event can be generated in
        ' the chosen version.
        Dim objeto As XmlEventoBase = Eventos.ObterObjetoCriacaoXml(tipoEvento, versaoS1)

        noEvento = nodesRaiz.Add(keyItem, descrItem)
        noEvento.Tag = tipoEvento

        If objeto Is Nothing Then
            noEvento.ForeColor = System.Drawing.SystemColors.GrayText
        End If

    End Sub

    Private Sub SetNodeImage(ByVal node As TreeNode, ByVal imageKey As String)
    End Sub
#End Region

#Region "Métodos de escolha da apresentação da lista de eventos"

    ''' <summary>
    ''' Both fields are cleared first and the version is set last. Every TextChanged before that
    ''' exits in FiltrarEventos on an empty field, so the list is rebuilt once, with both values in
    ''' place. Mono's drop-down lists raise no TextChanged for these assignments; their
    ''' SelectedIndexChanged, handled beside TextChanged, rebuilds the list there.
    ''' </summary>
    Public Sub FiltroDeEventosPadrao()

        'Todos os filtros são desmarcados
        Me.cboFiltro.Text = ""
        Me.cboVersao.Text = ""
        Me.optEnviar.Checked = True

        'Um filtro padrão é aplicado
        Me.cboFiltro.Text = mcFiltroPersonalizado
        Me.cboVersao.Text = mcVersaoS1

        Me.Focus()
        Me.optEnviar.Focus()

    End Sub

    Private Sub FiltrarEventos()

        ' With no employer the tree is emptied, since MontarListaEventos clears it before
        ' returning.
        If MyApp.EmpregadorSelecionado Is Nothing Then
            MontarListaEventos(False, False, False, False)
            Exit Sub
        End If

        If String.IsNullOrEmpty(Me.cboFiltro.Text) Then
            Exit Sub
        End If
        If String.IsNullOrEmpty(Me.cboVersao.Text) Then
            Exit Sub
        End If

        ' Group roots listed here are checked after the rebuild; AfterCheck then checks their
        ' children.
        Dim selectionPrefix() As String = {}
        Dim nodeSelection As String = Nothing
        Dim todos As Boolean = True
        Dim evtGrupo1 As Boolean = True
        Dim evtGrupo2 As Boolean = True
        Dim evtGrupo3 As Boolean = True
        Dim evtGrupo3Anual As Boolean = False

        Select Case Me.cboFiltro.Text
            Case mcFiltroPersonalizado
                nodeSelection = "EvtGrupo1"

            ' The daily routine pre-checks every table and non-periodic event, apart from the ones
            ' AfterCheck skips.
            Case mcFiltroRotinaDiaria
                evtGrupo3 = False
                selectionPrefix = {"EvtGrupo1", "EvtGrupo2"}
                nodeSelection = "EvtGrupo1"

            Case mcFiltroRotinaMensal
                todos = False
                evtGrupo1 = False
                evtGrupo2 = False
                nodeSelection = "EvtGrupo3"

            Case mcFiltroRotinaAnual
                todos = False
                evtGrupo1 = False
                evtGrupo2 = False
                evtGrupo3Anual = True
                nodeSelection = "EvtGrupo3"

        End Select

        If Me.optExcluir.Checked Then
            todos = False
            evtGrupo1 = False
            selectionPrefix = {}
            nodeSelection = "EvtGrupo2"
        End If

        MontarListaEventos(todos, evtGrupo1, evtGrupo2, evtGrupo3, evtGrupo3Anual, Me.optExcluir.Checked)

        With Me.trvEventos

            .BeginUpdate()

            ' The tree and both start buttons are enabled after every rebuild, even when no group
            ' was added.
            .Enabled = True

            If .Nodes.Count > 0 Then
                .ExpandAll()

                ' After ExpandAll the view is scrolled back to the first root.
                .Nodes(0).EnsureVisible()

                For Each sel As String In selectionPrefix
                    ' The key may be missing because MontarListaEventos can drop a group by date
                    ' or database type.
                    If .Nodes.ContainsKey(sel) Then
                        ' A check set in code raises BeforeCheck and AfterCheck with Action
                        ' Unknown, so the cascade to children runs while the exclusion-mode rules
                        ' are skipped.
                        .Nodes(sel).Checked = True
                    End If
                Next

                If Not String.IsNullOrEmpty(nodeSelection) Then
                    If .Nodes.ContainsKey(nodeSelection) Then
                        .SelectedNode = .Nodes(nodeSelection)
                    End If
                End If
            End If

            .EndUpdate()

            Me.tsbIniciar.Enabled = True
            Me.tsbIniciarPersonalizado.Enabled = True

        End With
    End Sub
#End Region

#Region "Métodos de registros do progresso do processo"

    ''' <summary>
    ''' Replaces both title and text; Refresh repaints at once so the change shows before the caller
    ''' continues.
    ''' </summary>
    Private Sub LogInit(ByVal title As String, ByVal text As String)

        Me.lblLog.Text = title
        Me.lblLog.Refresh()

        Me.rtbLog.Text = text
        Me.rtbLog.Refresh()

    End Sub

    ''' <summary>
    ''' A newline is added only when the box already has text, so the log never starts with a blank
    ''' line. LogAddLine(String.Empty) gives a blank separator line.
    ''' </summary>
    Private Sub LogAddLine(ByVal text As String)

        If Me.rtbLog.TextLength > 0 Then
            Me.rtbLog.AppendText(Environment.NewLine)
        End If
        LogAddText(text)

    End Sub

    ''' <summary>
    ''' Appends to the current line without a newline, which is how the "..." progress dots stay on
    ''' the same line; the caret scroll keeps the newest text in view.
    ''' </summary>
    Private Sub LogAddText(ByVal text As String)

        Me.rtbLog.AppendText(text)
        Me.rtbLog.Refresh()
        Me.rtbLog.ScrollToCaret()

    End Sub
#End Region

#Region "Métodos de processamento e controle"

    Private Sub old_ProcessarMensageria()
    End Sub

    Private Sub ArmazenarEventosSelecionados()
        _checkedEventos.Clear()
        For Each noEsocial As TreeNode In trvEventos.Nodes
            For Each noEvento As TreeNode In noEsocial.Nodes
                If noEvento.Checked Then
                    If noEvento.Tag IsNot Nothing Then
                        Dim tipoEvento As EsocialTipoEvento = CInt(noEvento.Tag)
                        _checkedEventos.Add(tipoEvento)
                    End If
                End If
            Next
        Next
    End Sub

    ''' <summary>
    ''' Checks run in this order: employer chosen, valid inscription number, selection stored, then
    ''' the event rules. With verificarEventos False, as used by the pending-batches button, only
    ''' the employer checks apply. The selection is still stored unless armazenarEventos is False.
    ''' </summary>
    Private Function VerificarCamposSelecionados(ByVal verificarEventos As Boolean, Optional ByVal armazenarEventos As Boolean = True) As Boolean
        Dim aInicioNaoPeriodicos As Boolean = False
        Dim aS2200 As Boolean = False
        Dim mdi As MdiEsocial = MyApp.MainForm

        'Verifica se um empregador foi selecionado
        If MyApp.EmpregadorSelecionado Is Nothing Then
            MsgBox("É necessário escolher um empregador antes de iniciar.", MsgBoxStyle.Exclamation)
            mdi.EmpregadorSetFocus()

            'Cancela o início do processamento
            Return False
        End If

        ' The consultations and sends that follow depend on this inscription number, so an invalid
        ' one is rejected before anything starts.
        If Not MyApp.EmpregadorSelecionado.Empregador.NumeroInscricaoValido Then
            MsgBox("É necessário escolher um empregador com um número de inscrição válido.", MsgBoxStyle.Exclamation)
            mdi.EmpregadorSetFocus()
            Return False
        End If

        If armazenarEventos Then
            ArmazenarEventosSelecionados()
        End If

        If Not verificarEventos Then
            Return True
        End If

        'Verifica se um ou mais eventos foram selecionados
        If _checkedEventos.Count = 0 Then
            'Não existem eventos selecionados.
            MsgBox("É necessário escolher um evento.", MsgBoxStyle.Exclamation)
            trvEventos.Focus()

            'Cancela o início do processamento
            Return False
        End If

        'Verifica se os eventos S-2190 e S-2200 estão selecionados simultaneamente
        For Each evt As EsocialTipoEvento In _checkedEventos
            ' InicioNaoPeriodicos is the event the message calls S-2190.
            If evt = EsocialTipoEvento.InicioNaoPeriodicos Then
                aInicioNaoPeriodicos = True
            End If
            If evt = EsocialTipoEvento.S2200 Then
                aS2200 = True
            End If
        Next
        If aInicioNaoPeriodicos And
            aS2200 Then
            MsgBox("Não é possível selecionar os eventos S-2190 e S-2200 simultaneamente.", MsgBoxStyle.Exclamation)
            trvEventos.Focus()

            'Cancela o início do processamento
            Return False
        End If

        ' Exclusion (S-3000) accepts one event. If its enum value is at or above
        ' InicioNaoPeriodicos, the employee drop-down must also be set to a single employee.
        If Me.optExcluir.Checked Then
            If _checkedEventos.Count > 1 Then
                MsgBox("Para a opção de exclusão (S-3000) só é possível selecionar um único evento.", MsgBoxStyle.Exclamation)
                Return False
            End If

            ' The list has exactly one entry here, because empty and multiple selections were
            ' rejected above.
            Dim evt As EsocialTipoEvento = _checkedEventos(0)
            If evt >= EsocialTipoEvento.InicioNaoPeriodicos And
                mdi.SelecaoDropDown.Selecao <> SelecaoControl.SelecaoFunc.ApenasUm Then
                MsgBox("Para a opção de exclusão (S-3000) de eventos não periódicos é necessário selecionar apenas um funcionário.", MsgBoxStyle.Exclamation)
                Return False
            End If

        End If

        Return True
    End Function

    ''' <summary>
    ''' Returns batch ids for the current environment and this employer's file inscription number
    ''' that have status 1 and a non-empty send protocol. They are ordered by reception time, so
    ''' older batches are consulted first.
    ''' </summary>
    Private Function VerificarLotesPendentesIds() As List(Of Integer)
        Dim rs As AdoNetRecordset
        Dim ids As New List(Of Integer)
        Dim nrInsc As String

        nrInsc = MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo

        ' Single quotes in the inscription number are doubled so the value stays inside its SQL
        ' string literal.
        rs = MyApp.db.ExecuteDataSet(
            "SELECT Id FROM EsocialMsgLotes" &
            $" WHERE Ambiente = {IdeEvento.Ambiente}" &
            $" AND EmpregadorNrInsc = '{Replace(nrInsc, "'", "''")}'" &
            $" AND Status = {1}" &
            " AND Len(ProtocoloEnvio) > 0 ORDER BY DataHoraRecepcao",
            True, Nothing
        )

        ' An empty result gives an empty list, which the caller takes as nothing pending.
        Do Until rs.EOF
            ids.Add(rs("Id"))
            rs.MoveNext()
        Loop

        Return ids

    End Function

    ''' <summary>
    ''' Button mode lets the user pick batches in LotesPendentesToolForm without a confirmation.
    ''' Automatic mode queries the database and asks first, and skips the whole check when the first
    ''' checked event is S1000Remover. Returns True when nothing is pending or every consultation
    ''' succeeds, and False if the user declines or a consultation fails.
    ''' </summary>
    Private Function VerificarLotesPendentes(ByVal disparadoPeloBotao As Boolean) As Boolean
        Dim loteIds As List(Of Integer)
        Dim resp As MsgBoxResult

        If _checkedEventos.Count > 0 And Not disparadoPeloBotao Then
            If _checkedEventos(0) = EsocialTipoEvento.S1000Remover Then
                Return True
            End If
        End If

        If disparadoPeloBotao Then
            Dim frm As New LotesPendentesToolForm
            frm.ExibirLotes()
            loteIds = frm.IdsSelecionados
        Else
            loteIds = VerificarLotesPendentesIds()
        End If

        If loteIds.Count = 0 Then
            Return True
        End If

        If Not disparadoPeloBotao Then
            resp = MsgBox($"Existe(m) {loteIds.Count} lote(s) enviado(s) mas não processado(s)." &
                Environment.NewLine & "É necessário consulta-lo(s) antes de enviar novos lotes." &
                Environment.NewLine & "Você deseja consulta-lo(s) agora?", MsgBoxStyle.YesNo)
            If resp = MsgBoxResult.No Then
                Return False
            End If
        End If

        MyApp.SetWaitCursor(True)
        LogAddLine("Iniciando processo de consulta aos lotes PENDENTES.")

        ' Assigning the WithEvents field binds AtualizarProgresso to this instance, so
        ' consultation progress reaches the same log handler as sending.
        _gerMensageriaEvento =
            New GerenciadorMensageriaEvento(MyApp.EmpregadorSelecionado)

        ' Each batch gets its own manager through the guide before it is consulted. The first
        ' failure stops the loop, leaving the later batches unconsulted, and releases the wait
        ' cursor.
        For Each lotId As Integer In loteIds
            Me._gerMensageriaEvento.Guia.CriarGerenciadorLote(lotId)
            If Not Me._gerMensageriaEvento.ProcessarEventoConsulta() Then
                LogAddLine(String.Empty)
                LogAddLine("Processo de consulta aos lotes PENDENTES abortado.")
                LogAddLine(String.Empty)
                MyApp.ReleaseWaitCursor(False)
                Return False
            End If
        Next

        LogAddLine(String.Empty)
        LogAddLine("Processo de consulta aos lotes PENDENTES finalizado.")
        LogAddLine(String.Empty)

        MyApp.ReleaseWaitCursor(False)

        Return True
    End Function

    ''' <summary>
    ''' Declared WithEvents: each new assignment moves the AtualizarProgresso handler to the new
    ''' instance, and events from the one it replaces are no longer handled.
    ''' </summary>
    Private WithEvents _gerMensageriaEvento As GerenciadorMensageriaEvento

    ''' <summary>
    ''' The selection is stored during VerificarCamposSelecionados and passed unchanged to
    ''' ProcessarEventos. If pending batches exist and the user declines to consult them, nothing is
    ''' sent. FiltrarEventos afterwards rebuilds the tree, which clears all checks.
    ''' </summary>
    Private Sub Iniciar(ByVal personalizado As Boolean)
        Dim anual As Boolean
        Dim versaoS1 As Boolean

        'Verifica se a os campos da tela estão preenchidos
        If Not VerificarCamposSelecionados(verificarEventos:=True) Then
            Exit Sub
        End If

        'Verifica se não foram enviados lotes para consulta
        If Not VerificarLotesPendentes(disparadoPeloBotao:=False) Then
            Exit Sub
        End If

        ' The annual flag is true only for "Rotina anual", which Load offers only when the
        ' competence month is December.
        anual = cboFiltro.Text = mcFiltroRotinaAnual
        versaoS1 = cboVersao.Text = mcVersaoS1

        _gerMensageriaEvento =
            New GerenciadorMensageriaEvento(MyApp.EmpregadorSelecionado)
        _gerMensageriaEvento.ProcessarEventos(_checkedEventos, Me.optExcluir.Checked, anual, versaoS1, personalizado)

        FiltrarEventos()

    End Sub

#End Region

#Region "Controle de visualização do formulário"

    ''' <summary>
    ''' The annual filter is offered only for a December competence, and version 2.5 only before a
    ''' fixed cutoff date. Setting cboVersao.Text raises FiltrarEventos, which returns at once
    ''' because cboFiltro is still empty, so no tree is built here.
    ''' </summary>
    Private Sub ChdMensageria_Load(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles MyBase.Load

        Me.tsbRemoverEmpregador.Enabled = False
        Me.tsbRemoverEmpregador.Visible = False

        Me.cboFiltro.Items.Add(mcFiltroPersonalizado)
        Me.cboFiltro.Items.Add(mcFiltroRotinaDiaria)
        Me.cboFiltro.Items.Add(mcFiltroRotinaMensal)

        If MyApp.Competencia.Data.Month = 12 Then
            Me.cboFiltro.Items.Add(mcFiltroRotinaAnual)
        End If

        Me.cboVersao.Items.Add(mcVersaoS1)
        If Date.Today < #5/22/2022# Then
            Me.cboVersao.Items.Add(mcVersao25)
        End If

        ' The S-1 layout is the starting version; the filter stays empty until
        ' FiltroDeEventosPadrao or the user fills it.
        Me.cboVersao.Text = mcVersaoS1

        'Exibe o log inicializado
        LogInit(String.Empty, "Aguardando início do processo.")

        'Deixa os botões configurados de acordo com a existência de processamento em andamento
        Me.tsbParar.Enabled = False
        Me.tsbParar.Visible = False

        Me.tsbIniciar.Enabled = True

    End Sub
#End Region

#Region "Handlers dos objetos da tela"

    Private Sub trvEventos_AfterCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewEventArgs) Handles trvEventos.AfterCheck
        Dim isRoot As Boolean = (e.Node.Parent Is Nothing)
        Dim fvalue As Boolean

        If e.Node.Equals(Me.trvEventos.Nodes("Todos")) Then
            For i As Int32 = 1 To Me.trvEventos.Nodes.Count - 1
                Me.trvEventos.Nodes(i).Checked = e.Node.Checked
            Next
        Else
            fvalue = e.Node.Checked
            For Each child As TreeNode In e.Node.Nodes
                If Not fvalue Then
                    child.Checked = False
                Else
                    ' Every child carries an enum Tag set by TreeviewAddEvt.
                    Dim evtTipo As EsocialTipoEvento = CType(child.Tag, EsocialTipoEvento)
                    ' InicioNaoPeriodicos stays unchecked when its group is checked. Example:
                    ' checking "Eventos não periódicos" checks S-2200 but not InicioNaoPeriodicos,
                    ' which VerificarCamposSelecionados would reject together.
                    If evtTipo = EsocialTipoEvento.S1295 OrElse
                        evtTipo = EsocialTipoEvento.S1298 OrElse
                        evtTipo = EsocialTipoEvento.S1299 OrElse
                        evtTipo = EsocialTipoEvento.InicioNaoPeriodicos Then
                        child.Checked = False
                    Else
                        ' A greyed child stays unchecked even here, because BeforeCheck cancels
                        ' any check on a grey node.
                        child.Checked = True
                    End If
                End If
            Next
        End If

        'Seleciona o nó efetivamente marcado
        trvEventos.SelectedNode = e.Node

    End Sub
    ''' <summary>
    ''' Grey nodes are refused in every case. The exclusion rules then apply only to user actions
    ''' that check a node: roots are refused, and a leaf is refused while another leaf is checked.
    ''' Example: with S-2200 checked, clicking S-2299 is cancelled with a message; unchecking S-2200
    ''' first allows it.
    ''' </summary>
    Private Sub trvEventos_BeforeCheck(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvEventos.BeforeCheck
        Dim isRoot As Boolean

        'Cancela a alteração caso o nó não possa ser marcado
        e.Cancel = (e.Node.ForeColor = SystemColors.GrayText)

        ' Programmatic checks arrive with Action Unknown, so cascades and pre-checks pass without
        ' the single-event rule.
        If e.Cancel OrElse e.Action = TreeViewAction.Unknown OrElse Not Me.optExcluir.Checked Then
            Exit Sub
        End If

        If e.Node.Checked Then
            Exit Sub
        End If

        isRoot = (e.Node.Parent Is Nothing)
        If isRoot Then
            e.Cancel = True
            MsgBox("Para a opção de exclusão (S-3000) só é possível selecionar um único evento.", MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        'Verifica se já tem algum outro evento marcado
        For Each nRaiz As TreeNode In Me.trvEventos.Nodes
            For Each nEvento As TreeNode In nRaiz.Nodes
                If nEvento.Checked Then
                    e.Cancel = True
                    MsgBox("Para a opção de exclusão (S-3000) só é possível selecionar um único evento.", MsgBoxStyle.Exclamation)
                    Exit Sub
                End If
            Next
        Next

    End Sub
    ''' <summary>
    ''' Greyed nodes cannot be selected either, so SelectedNode never points at an event that cannot
    ''' be generated.
    ''' </summary>
    Private Sub trvEventos_BeforeSelect(ByVal sender As Object, ByVal e As System.Windows.Forms.TreeViewCancelEventArgs) Handles trvEventos.BeforeSelect


        'Cancela a seleção caso o nó não possa ser selecionado
        e.Cancel = (e.Node.ForeColor = SystemColors.GrayText)


    End Sub

    Private Sub optPersonalizado_CheckedChanged(sender As Object, e As EventArgs)
    End Sub

    Private Sub optRotinaDiaria_CheckedChanged(sender As Object, e As EventArgs)
    End Sub
    Private Sub optRotinaMensal_CheckedChanged(sender As Object, e As EventArgs)

    End Sub
    ''' <summary>
    ''' Picking from the list can raise both events, which rebuilds the tree twice with the same
    ''' result.
    ''' </summary>
    Private Sub cboFiltro_TextChanged(sender As Object, e As EventArgs) Handles cboFiltro.TextChanged, cboFiltro.SelectedIndexChanged
        FiltrarEventos()
    End Sub

    Private Sub cboVersao_TextChanged(sender As Object, e As EventArgs) Handles cboVersao.TextChanged, cboVersao.SelectedIndexChanged
        FiltrarEventos()
    End Sub

    ''' <summary>
    ''' Switching between send and exclude changes which groups and events MontarListaEventos
    ''' offers, so the tree is rebuilt.
    ''' </summary>
    Private Sub optEnviar_CheckedChanged(sender As Object, e As EventArgs) Handles optEnviar.CheckedChanged
        FiltrarEventos()
    End Sub

    Private Sub optExcluir_CheckedChanged(sender As Object, e As EventArgs) Handles optExcluir.CheckedChanged
        FiltrarEventos()
    End Sub

    Private Sub optRemoverEmpregador_CheckedChanged(sender As Object, e As EventArgs)

    End Sub

    Private Sub old_tsbIniciar_Click(sender As Object, e As EventArgs)


    End Sub

    Private Sub old_tsbContinuar_Click(sender As Object, e As EventArgs)

    End Sub

    ''' <summary>
    ''' Keeps the custom-start button in step with tsbIniciar, which the progress handler disables
    ''' during a run.
    ''' </summary>
    Private Sub tsbIniciar_EnabledChanged(sender As Object, e As EventArgs) Handles tsbIniciar.EnabledChanged
        Me.tsbIniciarPersonalizado.Enabled = Me.tsbIniciar.Enabled
    End Sub
    Private Sub tsbIniciar_Click(ByVal sender As System.Object, ByVal e As System.EventArgs) Handles tsbIniciar.Click
        Iniciar(False)
    End Sub

    Private Sub tsbIniciarPersonalizado_Click(sender As Object, e As EventArgs) Handles tsbIniciarPersonalizado.Click
        Iniciar(True)
    End Sub

    Private Sub tsbParar_Click(sender As Object, e As EventArgs) Handles tsbParar.Click


    End Sub

    ''' <summary>
    ''' Needs only an employer, not checked events, and clears the log before the batches picked in
    ''' the tool form are consulted.
    ''' </summary>
    Private Sub tsbVerificarLotesPendentes_Click(sender As Object, e As EventArgs) Handles tsbVerificarLotesPendentes.Click

        'Verifica se a os campos da tela estão preenchidos - apenas verifica se um empregador foi selecionado
        If Not VerificarCamposSelecionados(verificarEventos:=False) Then
            Exit Sub
        End If

        'Limpa o log das mensagens anteriores
        LogInit(String.Empty, String.Empty)

        'Verifica se não foram enviados lotes para consulta
        If Not VerificarLotesPendentes(disparadoPeloBotao:=True) Then
            Exit Sub
        End If

    End Sub

    Private Sub tsbRemoverEmpregador_Click(sender As Object, e As EventArgs) Handles tsbRemoverEmpregador.Click

    End Sub

    ''' <summary>
    ''' The first Select writes a log line or progress dots for each stage. The second Select
    ''' decides, on send, consultation or processing failures, whether to cancel the remaining
    ''' events.
    ''' </summary>
    Private Sub _gerMensageriaEvento_AtualizarProgresso(ByVal e As GerenciadorMensageriaEventArgs) Handles _gerMensageriaEvento.AtualizarProgresso
        Dim msg As String
        Select Case e.Etapa

            ' Disabling tsbIniciar also disables the custom-start button through EnabledChanged;
            ' completion re-enables both.
            Case EtapasProcessoMensageria.ProcessoEventosIniciando
                Me.tsbIniciar.Enabled = False
                MyApp.SetWaitCursor(True)
                LogInit("Andamento do processo:", "Iniciando processo.")

            Case EtapasProcessoMensageria.ProcessoEventosCompletou
                Me.tsbIniciar.Enabled = True
                MyApp.ReleaseWaitCursor(False)

                LogAddLine(String.Empty)
                LogAddLine("Processo finalizado.")
                LogAddLine(String.Empty)


            Case EtapasProcessoMensageria.ProcessoEventoIniciando
                LogAddLine(String.Empty)
                LogAddLine($"Processando evento '{e.NomeEvento}', empregador {MyApp.EmpregadorSelecionado.Empregador.NrInscricaoArquivo}.")


            Case EtapasProcessoMensageria.CriacaoDoLoteIniciando
                LogAddLine($" • Criando lote(s) e enviando ao eSocial.")

            Case EtapasProcessoMensageria.CriacaoDoLoteFalhou
                If String.IsNullOrEmpty(e.MsgRotinaCriacaoXml) Then
                    LogAddLine($" • A criação do(s) arquivo(s) de lote falhou.")
                Else
                    LogAddLine($" • Arquivo de lote não foi criado: '{e.MsgRotinaCriacaoXml}'")
                End If

            Case EtapasProcessoMensageria.CriacaoDoLoteCompletou
                LogAddText($"...")

            Case EtapasProcessoMensageria.EnvioDoLoteIniciando
                LogAddText($"...")

            Case EtapasProcessoMensageria.EnvioDoLoteFalhou
                LogAddLine($" • Envio do evento não foi finalizado com sucesso, resposta: {e.Lote.CodRespostaEnvio}-'{e.Lote.DescRespostaEnvio}'.")

            Case EtapasProcessoMensageria.EnvioDoLoteCompletou
                LogAddText($"...")

            Case EtapasProcessoMensageria.ConsultaAoLoteIniciando
                LogAddLine($" • Consultando retorno do processamento do evento.")

            Case EtapasProcessoMensageria.ConsultaAoLoteFalhouNovaTentativa
                LogAddText($"...")

            Case EtapasProcessoMensageria.ConsultaAoLoteFalhou
                LogAddLine($"   -> Processamento do evento não finalizado, resposta: {e.Lote.CodRespostaProcessamento}-'{e.Lote.DescRespostaProcessamento}'.")

            Case EtapasProcessoMensageria.ConsultaAoLoteCompletou
                LogAddText($"...")

            Case EtapasProcessoMensageria.LoteProcessadoFalhas

                ' For each failed event, its occurrences are listed, or else the overall
                ' processing response. A missing link in the returned structure makes the chain
                ' Nothing and skips that part.
                For Each retEvtBundle As RetornoEventoBundle In e.Lote.RetornoEventosFalhos
                    LogAddLine($" • {retEvtBundle.DbEvento.DescrRegistroWelralix}.")

                    'Registra os retornos de alerta, se houver
                    Dim ocorrencias As RetornoEvento.TOcorrenciasOcorrencia() =
                        retEvtBundle.RetornoEvento?.retornoEvento?.processamento?.ocorrencias

                    If ocorrencias IsNot Nothing Then
                        For Each ocor As RetornoEvento.TOcorrenciasOcorrencia In retEvtBundle.RetornoEvento?.retornoEvento?.processamento?.ocorrencias
                            ' Occurrences of tipo 2 get the "[AVISO] " prefix; codes are padded to
                            ' three digits, so 7 is logged as "007".
                            Dim sTipo As String = If(ocor.tipo = 2, "[AVISO] ", Nothing)
                            Dim sLoc As String = If(String.IsNullOrEmpty(ocor.localizacao),
                                String.Empty,
                                $"[Localização: {ocor.localizacao}]"
                            )
                            LogAddLine($"   -> {sTipo}{ocor.codigo:000}: {ocor.descricao} {sLoc}")
                        Next

                    Else
                        Dim resposta As RetornoEvento.TDadosProcessamentoEvento =
                            retEvtBundle.RetornoEvento?.retornoEvento?.processamento
                        If resposta IsNot Nothing Then
                            LogAddLine($"   -> {resposta.cdResposta:000}: {resposta.descResposta}")
                        End If
                    End If
                Next
                LogAddLine($" • Foram processados com sucesso {e.ProcessamentoTotalEventosSucesso} de {e.ProcessamentoTotalEventos} eventos enviados no lote.")

            Case EtapasProcessoMensageria.LoteProcessadoSucesso
                LogAddLine($" • Foram processados com sucesso {e.ProcessamentoTotalEventosSucesso} de {e.ProcessamentoTotalEventos} eventos enviados no lote.")

            Case EtapasProcessoMensageria.ProcessoEventosCancelado
                ' Logged only when more events remain. Example: 3 selected and cancelled at event
                ' 2 prints the line; cancelled at event 3 does not.
                If e.EventosTotal > 1 AndAlso e.EventoNumero < e.EventosTotal Then
                    'se apenas um único evento foi selecionado e ele foi cancelado,
                    'a inclusão da frase é desnecessária
                    LogAddLine($"O processo foi CANCELADO.")
                End If

            Case EtapasProcessoMensageria.ProcessoEventoIgnorado
                LogAddLine($"O evento foi IGNORADO.")

            Case EtapasProcessoMensageria.ProcessoEventoFalhou

            Case EtapasProcessoMensageria.ProcessoEventoCompletou

        End Select

        Select Case e.Etapa
            Case _
                EtapasProcessoMensageria.EnvioDoLoteFalhou,
                EtapasProcessoMensageria.ConsultaAoLoteFalhou,
                EtapasProcessoMensageria.LoteProcessadoFalhas
                ' A failure of InicioTabelas or S1000Remover always stops the run without asking;
                ' for other events the user is asked only while more events remain, for example at
                ' event 2 of 3 but not at 3 of 3.
                If e.TipoEvento = EsocialTipoEvento.InicioTabelas Or
                    e.TipoEvento = EsocialTipoEvento.S1000Remover Then
                    e.Cancelar = True

                Else
                    'Consulta falhará se num. inscr. do empregador for inválido
                    'Permite descartar o envio dos demais eventos
                    If e.EventoNumero < e.EventosTotal Then
                        msg = $"O processamento do evento {e.NomeEvento} não foi finalizado com sucesso." &
                            Environment.NewLine & "Você deseja processar o próximo evento selecionado, mesmo assim?"
                        ' Answering No sets Cancelar, which stops the remaining selected events.
                        If MsgBox(msg, vbYesNo, Nothing) = vbNo Then
                            e.Cancelar = True
                        End If
                    End If
                End If
        End Select

    End Sub

#End Region

End Class
