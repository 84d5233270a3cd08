' Keeps the current company and employee for the application by holding a companies recordset and
' an employees recordset for the current company. Both are built from SQL shaped by the view and
' selection combo forms and by user restrictions. Every change goes through Atualizar: it asks
' each open IFuncionarios form except the caller whether to allow the change, moves or reloads the
' recordsets, reads the current keys from the rows, then tells those forms about the change and
' raises StatusNavegacao. ClasseBancoDados, FormComboVisao and FormComboSelecao must be set before
' the first load. A load action must run before any move or find action, since those use the
' recordsets directly.
Option Strict On
Option Explicit On

Friend Class CNavegacao

    Private Const mcstrNomeModulo As String = "CNavegacao"

    'Registro corrente
    Private mintEmpresa As Int16
    ''' <summary>
    ''' Matricula and FuncionarioID of the current employee row, set to 0 when the recordset is
    ''' empty or off a row; mintEmpresa follows the same rule for the company row.
    ''' </summary>
    Private mlngMatricula As Int32
    Private mlngFuncionarioID As Int32

    'Tabelas armazenadas para agilizar a movimentação
    Private mrstEmpresas As IRecordset
    ''' <summary>
    ''' Both recordsets stay open between calls and are replaced whole by CarregarNavegacao and
    ''' CarregarFuncionarios, which close the previous one first.
    ''' </summary>
    Private mrstFuncionarios As IRecordset

    'Formulários
    Private mfrmComboVisao As frmComboVisao
    Private mfrmComboSelecao As frmComboSelecao

    Private moBancoDados As CBancoDados                             'Banco de dados

    'Flags de estado da navegação
    Private mblnJaEstaCarregada As Boolean

    ''' <summary>
    ''' Previous/next availability, recomputed only by NotificarStatus after each notified change.
    ''' </summary>
    Private mblnTemEmpresaAnterior As Boolean
    Private mblnTemEmpresaPosterior As Boolean
    Private mblnTemFuncAnterior As Boolean
    Private mblnTemFuncPosterior As Boolean

    'Indica que foi solicitado carregamento da navegação
    Public Event CarregandoNavegacao(ByVal TemRegistros As Boolean)

    'Indica que houve uma mudança de funcionário / filtro / seleção
    Public Event StatusNavegacao(ByVal PosicaoFunc As Int32, ByVal QuantidadeFuncs As Int32)

    ''' <summary>
    ''' Returns navAcaoCancelada when a form vetoes, navNaoHaEmpresas when a load finds no company,
    ''' navNaoAchou when a find has no match or the recordset is empty, and navOK otherwise. The
    ''' steps run in a fixed order: alias mapping, veto round, the action itself, re-reading the
    ''' company (reloading employees when it may have changed), re-reading the employee,
    ''' notification and focus restore.
    ''' </summary>
    Public Overloads Function Atualizar(ByVal Acao As ENavegacaoAtualizar, Optional ByVal Matricula As Int32 = 0, Optional ByVal Empresa As Int16 = 0, Optional ByRef QuemEvocou As IFuncionarios = Nothing) As ENavegacaoAtualizarRetorno
        Dim sFormCorrente As String = Nothing
        Dim ctlFocoCorrente As Control = Nothing

        ' The names CBancoDados and the combos use, taken as the actions below.
        Select Case Acao
            Case ENavegacaoAtualizar.navBDAberto, ENavegacaoAtualizar.navCorrente, ENavegacaoAtualizar.navRefreshListaEmpresas
                Acao = ENavegacaoAtualizar.navPopulaEmpresa
            Case ENavegacaoAtualizar.navBDPrestesFechar
                Acao = ENavegacaoAtualizar.navFechaBD
            Case ENavegacaoAtualizar.navSelecao, ENavegacaoAtualizar.navParticipantes
                Acao = ENavegacaoAtualizar.navMovimentoFalso
            Case ENavegacaoAtualizar.navEmpresa
                Acao = ENavegacaoAtualizar.navEmpresaFindFirst
            Case ENavegacaoAtualizar.navMatricula, ENavegacaoAtualizar.navFuncionario
                Acao = ENavegacaoAtualizar.navFuncionarioFindFirst
            Case ENavegacaoAtualizar.navRefreshListaFuncionarios
                Acao = ENavegacaoAtualizar.navEmpresaCorrente
        End Select

        'Memoriza o último form/control ativo
        If System.Windows.Forms.Form.ActiveForm IsNot Nothing Then
            sFormCorrente = System.Windows.Forms.Form.ActiveForm.Name
            ctlFocoCorrente = System.Windows.Forms.Form.ActiveForm.ActiveControl
        End If
        ' Veto round: each IFuncionarios form except the caller gets AntesDaMudancaDeFuncionario
        ' and may set the flag. The first veto ends the call before the wait cursor is set, though
        ' forms visited earlier were already asked.
        For Each vForm As Form In System.Windows.Forms.Application.OpenForms

            If (TypeOf vForm Is IFuncionarios) Then
                If (vForm IsNot QuemEvocou) Then

                    With CType(vForm, IFuncionarios)
                        Dim bCancelaMudanca As Boolean
                        .AntesDaMudancaDeFuncionario(bCancelaMudanca)
                        If (bCancelaMudanca) Then
                            Atualizar = ENavegacaoAtualizarRetorno.navAcaoCancelada
                            Exit Function
                        End If
                    End With
                End If
            End If
        Next vForm

        ' Every exit after this point releases the wait cursor, so a new early exit must do the
        ' same.
        MyApp.SetWaitCursor()
        '------------------------------------------------------------------------------
        'Para evitar o refresh da tela, atualizar a tela, esperar pela requisicao do
        'Dispose do BD para poder "eliminar" as tabelas
        '------------------------------------------------------------------------------
        Select Case Acao
            ' Closing drops both recordsets and resets the keys and the loaded flag, without
            ' notifying forms or raising events.
            Case ENavegacaoAtualizar.navFechaBD
                If (mrstFuncionarios IsNot Nothing) Then
                    mrstFuncionarios.CloseRecordset()
                    mrstFuncionarios = Nothing
                End If
                If (mrstEmpresas IsNot Nothing) Then
                    mrstEmpresas.CloseRecordset()
                    mrstEmpresas = Nothing
                End If
                mintEmpresa = 0
                mlngMatricula = Nothing
                mlngFuncionarioID = Nothing
                mblnJaEstaCarregada = False
                Atualizar = ENavegacaoAtualizarRetorno.navOK
                MyApp.ReleaseWaitCursor(False)
                Exit Function

            Case ENavegacaoAtualizar.navMovimentoFalso
                'Simula que houve movimento de troca de funcionario com a mesma empresa.
                'Util para funcionalidades que selecionam e deselecionam registros de 
                'funcionario (Ex. Modulo Pessoal: tela Digitacao de Salario)
                Atualizar = ENavegacaoAtualizarRetorno.navOK
                ' Ends after the veto round with no after-change notification and no status event.
                MyApp.ReleaseWaitCursor(False)
                Exit Function

            Case ENavegacaoAtualizar.navPopulaEmpresa
                ' When no company is found, the change is sent to every IFuncionarios form, the
                ' caller included, since Nothing matches no form.
                If Not CarregarNavegacao() Then
                    NotificarMudanca(True, Nothing)
                    Atualizar = ENavegacaoAtualizarRetorno.navNaoHaEmpresas
                    MyApp.ReleaseWaitCursor(False)
                    Exit Function
                End If

            Case ENavegacaoAtualizar.navEmpresaMoveLast
                If (mrstEmpresas.RecordCount <> 0) Then
                    mrstEmpresas.MoveLast()
                End If

            Case ENavegacaoAtualizar.navEmpresaMoveNext
                ' The next/previous guards check BOF and EOF, not the first or last row: MoveNext
                ' on the last of 3 companies leaves the recordset at EOF, which the company step
                ' below turns into company 0.
                If (mrstEmpresas.RecordCount <> 0 And Not mrstEmpresas.EOF) Then
                    mrstEmpresas.MoveNext()
                End If

            Case ENavegacaoAtualizar.navEmpresaMovePrevious
                If (mrstEmpresas.RecordCount <> 0 And Not mrstEmpresas.BOF) Then
                    mrstEmpresas.MovePrevious()
                End If

            Case ENavegacaoAtualizar.navEmpresaMoveFirst
                If (mrstEmpresas.RecordCount <> 0) Then
                    mrstEmpresas.MoveFirst()
                End If

            Case ENavegacaoAtualizar.navEmpresaFindFirst
                If (mrstEmpresas.RecordCount = 0) Then
                    Atualizar = ENavegacaoAtualizarRetorno.navNaoAchou
                    MyApp.ReleaseWaitCursor(False)
                    Exit Function
                End If

                'Guarda o bookmark corrente
                Dim bookmark As Object
                ' A bookmark is kept only when the cursor is on a row, so a failed find can return
                ' there. For example, with company 2 current, a search for Empresa 7 with no match
                ' restores company 2's row and returns navNaoAchou without reloading or notifying.
                If (Not mrstEmpresas.BOF) And (Not mrstEmpresas.EOF) Then
                    bookmark = mrstEmpresas.Bookmark
                End If

                'Efetua a busca pela empresa
                mrstEmpresas.FindFirst("Empresa=" & CType(Empresa, String))

                'Se nao achou, retorna para a posição anterior
                If (mrstEmpresas.NoMatch) Then
                    If Not IsNothing(bookmark) Then
                        mrstEmpresas.Bookmark = bookmark
                    End If
                    Atualizar = ENavegacaoAtualizarRetorno.navNaoAchou
                    MyApp.ReleaseWaitCursor(False)
                    Exit Function
                End If

            Case ENavegacaoAtualizar.navFuncionarioMoveLast
                If (mrstFuncionarios.RecordCount <> 0) Then
                    mrstFuncionarios.MoveLast()
                End If

            Case ENavegacaoAtualizar.navFuncionarioMoveNext
                If (mrstFuncionarios.RecordCount <> 0 And Not mrstFuncionarios.EOF) Then
                    mrstFuncionarios.MoveNext()
                End If

            Case ENavegacaoAtualizar.navFuncionarioMovePrevious
                If (mrstFuncionarios.RecordCount <> 0 And Not mrstFuncionarios.BOF) Then
                    mrstFuncionarios.MovePrevious()
                End If

            Case ENavegacaoAtualizar.navFuncionarioMoveFirst
                If (mrstFuncionarios.RecordCount <> 0) Then
                    mrstFuncionarios.MoveFirst()
                End If

            Case ENavegacaoAtualizar.navFuncionarioFindFirst
                If (mrstFuncionarios.RecordCount = 0) Then
                    Atualizar = ENavegacaoAtualizarRetorno.navNaoAchou
                    MyApp.ReleaseWaitCursor(False)
                    Exit Function
                End If

                'Guarda o bookmark corrente
                Dim bookmark As Object
                ' Same pattern as the company find, limited to the current company's employees; a
                ' match moves the employee row without reloading anything.
                If (Not mrstFuncionarios.BOF) And (Not mrstFuncionarios.EOF) Then
                    bookmark = mrstFuncionarios.Bookmark
                End If

                'Efetua a busca pela matricula
                mrstFuncionarios.FindFirst("Matricula=" & Matricula)

                'Se nao achou, retorna para a posição anterior
                If (mrstFuncionarios.NoMatch) Then
                    If Not IsNothing(bookmark) Then
                        mrstFuncionarios.Bookmark = bookmark
                    End If
                    Atualizar = ENavegacaoAtualizarRetorno.navNaoAchou
                    MyApp.ReleaseWaitCursor(False)
                    Exit Function
                End If

            ' No move here. navEmpresaCorrente, also reached from navRefreshListaFuncionarios,
            ' re-reads the company and reloads its employees below; navFuncionarioCorrente only
            ' re-reads the employee and notifies.
            Case ENavegacaoAtualizar.navEmpresaCorrente
            Case ENavegacaoAtualizar.navFuncionarioCorrente
        End Select

        Dim bMudouEmpresa As Boolean

        'Verifica possível mudança de empresa corrente
        Select Case Acao
            Case ENavegacaoAtualizar.navEmpresaMoveLast, ENavegacaoAtualizar.navEmpresaMoveNext, _
                 ENavegacaoAtualizar.navEmpresaMovePrevious, ENavegacaoAtualizar.navEmpresaMoveFirst, _
                 ENavegacaoAtualizar.navEmpresaFindFirst, ENavegacaoAtualizar.navEmpresaCorrente

                ' Any company-level action re-reads the company key (0 without a current row) and
                ' rebuilds the employee recordset for it, so the employee position restarts at the
                ' first row of the new list.
                If (mrstEmpresas Is Nothing) Then
                    mintEmpresa = 0
                Else
                    With mrstEmpresas
                        If (.BOF Or .EOF Or .RecordCount = 0) Then
                            mintEmpresa = 0
                        Else
                            mintEmpresa = CType(.FieldVal("Empresa"), Int16)
                        End If
                    End With
                End If

                CarregarFuncionarios()
                bMudouEmpresa = True

            ' CarregarNavegacao already loaded the employees, so only the company-change flag is
            ' set.
            Case ENavegacaoAtualizar.navPopulaEmpresa
                bMudouEmpresa = True
        End Select

        ' Employee keys come from whatever row is current now, including after a reload; without a
        ' row both are 0.
        If (mrstFuncionarios Is Nothing) Then
            mlngMatricula = Nothing
            mlngFuncionarioID = Nothing
        Else
            With mrstFuncionarios
                If (.BOF Or .EOF Or .RecordCount = 0) Then
                    mlngMatricula = Nothing
                    mlngFuncionarioID = Nothing
                Else
                    mlngMatricula = CType(.FieldVal("Matricula"), Int32)
                    mlngFuncionarioID = CType(.FieldVal("FuncionarioID"), Int32)
                End If
            End With
        End If

        'Notificar mudanca de navegação
        NotificarMudanca(bMudouEmpresa, QuemEvocou)
        'Mantem o ultimo form/control ativo
        If ctlFocoCorrente IsNot Nothing Then
            ' Focus returns to the control that was active before the call only if
            ' modWelralix.JanelaEstaCarregada reports the remembered form as loaded. Errors from
            ' Focus are ignored, so they cannot turn a completed navigation into a failure.
            If modWelralix.JanelaEstaCarregada(sFormCorrente, True, Nothing) Then
                On Error Resume Next
                ctlFocoCorrente.Focus()
                On Error GoTo 0
            End If
        End If
        MyApp.ReleaseWaitCursor(False)
        Atualizar = ENavegacaoAtualizarRetorno.navOK
    End Function

    '   Exclui o funcionario corrente da tabela.
    '   NAO lanca o evento de atualizacao! Metodos chamadores
    '   devem se encarregar de lancar Atualizar(navFuncionarioMoveFirst)
    '   ou outro, se precisar.
    Public Sub ExcluirFuncionarioCorrente()
        ' Needs the employee recordset loaded and on a row. The keys are zeroed so the
        ' current-employee properties stop reporting the deleted row until the caller moves.
        mrstFuncionarios.Delete()
        mlngMatricula = Nothing
        mlngFuncionarioID = Nothing
    End Sub

    ''' <summary>
    ''' Closes both recordsets and drops the form and database references. JaEstaCarregada is left
    ''' as it was, and the dependencies must be set again before another load.
    ''' </summary>
    Public Sub Dispose()
        If (mrstEmpresas IsNot Nothing) Then
            mrstEmpresas.CloseRecordset()
            mrstEmpresas = Nothing
        End If

        If (mrstFuncionarios IsNot Nothing) Then
            mrstFuncionarios.CloseRecordset()
            mrstFuncionarios = Nothing
        End If

        mfrmComboVisao = Nothing
        mfrmComboSelecao = Nothing
        moBancoDados = Nothing
    End Sub

    ''' <summary>
    ''' The three current-key properties return the values stored by the last Atualizar, not a live
    ''' read of the recordsets, and 0 when there was no current row.
    ''' </summary>
    Public ReadOnly Property EmpresaCorrente() As Int16
        Get
            Return mintEmpresa
        End Get
    End Property


    Public ReadOnly Property MatriculaCorrente() As Int32
        Get
            Return mlngMatricula
        End Get
    End Property


    Public ReadOnly Property FuncionarioIDCorrente() As Int32
        Get
            Return mlngFuncionarioID
        End Get
    End Property


    ''' <summary>
    ''' Exposes the recordset held here, so moving it directly changes the position without the veto
    ''' round, key update or notifications of Atualizar.
    ''' </summary>
    Public ReadOnly Property TabelaEmpresas() As IRecordset
        Get
            Return mrstEmpresas
        End Get
    End Property


    Public ReadOnly Property TabelaFuncionarios() As IRecordset
        Get
            Return mrstFuncionarios
        End Get
    End Property


    ''' <summary>
    ''' Read by CarregarNavegacao and CarregarFuncionarios for the selection mode, order, activity
    ''' and organization SQL, so it must be set before a load.
    ''' </summary>
    Public WriteOnly Property FormComboVisao() As frmComboVisao
        Set(ByVal Value As frmComboVisao)
            mfrmComboVisao = Value
        End Set
    End Property


    Public WriteOnly Property FormComboSelecao() As frmComboSelecao
        Set(ByVal Value As frmComboSelecao)
            mfrmComboSelecao = Value
        End Set
    End Property


    Public WriteOnly Property ClasseBancoDados() As CBancoDados
        Set(ByVal Value As CBancoDados)
            moBancoDados = Value
        End Set
    End Property


    ''' <summary>
    ''' These flags reflect the state at the last NotificarStatus, not a live check of the
    ''' recordsets.
    ''' </summary>
    Public ReadOnly Property TemFuncAnterior() As Boolean
        Get
            Return mblnTemFuncAnterior
        End Get
    End Property


    Public ReadOnly Property TemFuncPosterior() As Boolean
        Get
            Return mblnTemFuncPosterior
        End Get
    End Property


    Public ReadOnly Property TemEmpresaAnterior() As Boolean
        Get
            Return mblnTemEmpresaAnterior
        End Get
    End Property


    Public ReadOnly Property TemEmpresaPosterior() As Boolean
        Get
            Return mblnTemEmpresaPosterior
        End Get
    End Property


    ''' <summary>
    ''' True after any CarregarNavegacao, even one that found no company; reset only by navFechaBD.
    ''' </summary>
    Public ReadOnly Property JaEstaCarregada() As Boolean
        Get
            Return mblnJaEstaCarregada
        End Get
    End Property


    ''' <summary>
    ''' Sets the four previous/next flags from the two recordset positions and raises
    ''' StatusNavegacao with a 1-based position; needs both recordsets loaded. With 10 employees at
    ''' AbsolutePosition 0 there is no previous, there is a next, and the event gets (1, 10); at
    ''' position 9 there is a previous, no next, and the event gets (10, 10).
    ''' </summary>
    Private Sub NotificarStatus()
        'Notificar mudanca na posicao do funcionario
        Dim lPosicao As Int32
        Dim lQtdFuncs As Int32

        With mrstEmpresas
            If (.BOF Or (.AbsolutePosition <= 0)) Then
                mblnTemEmpresaAnterior = False
            Else
                mblnTemEmpresaAnterior = True
            End If
            If (.EOF Or (.AbsolutePosition = .RecordCount - 1)) Then
                mblnTemEmpresaPosterior = False
            Else
                mblnTemEmpresaPosterior = True
            End If
        End With

        With mrstFuncionarios
            'Navegação
            If (.BOF Or (.AbsolutePosition <= 0)) Then
                mblnTemFuncAnterior = False
            Else
                mblnTemFuncAnterior = True
            End If
            If (.EOF Or (.AbsolutePosition = .RecordCount - 1)) Then
                mblnTemFuncPosterior = False
            Else
                mblnTemFuncPosterior = True
            End If

            lPosicao = .AbsolutePosition + 1
            lQtdFuncs = .RecordCount
        End With

        'gerar evento
        RaiseEvent StatusNavegacao(lPosicao, lQtdFuncs)

    End Sub

    'Carrega a tabela de navegação com as empresas e 
    ' funcionarios de acordo com as opções de visao incluindo selecao e restricao
    ' de usuario. Retorna TRUE caso encontre uma empresa para navegacao.
    Private Function CarregarNavegacao() As Boolean
        'Monta o SQL base para o recordset de abertura caso na selecao esteja selecionada
        'a opcao de "sem selecao" ou o check box de refresh automatica esteja desmarcado
        Dim strSQL As String
        Dim strWhere As String = Nothing
        ' Uses the selection form's company SQL only when selection mode is on and the view form's
        ' refresh option is checked. Otherwise it queries all companies, limited by the user's
        ' restrictions when there are any.
        If (mfrmComboSelecao.Selecao = frmComboSelecao.ESelecao.slcSelecao And mfrmComboVisao.RefreshSelecao) Then
            strSQL = mfrmComboSelecao.SQLSelecaoEmpresa
        Else
            'Restringe por usuario pela visao mais restritiva na validacao de usuario da tela de navegacao
            If (MainShared.gUser.UsuarioTemRestricoes) Then
                'Obtem restricoes de usuario
                strWhere = MainShared.gUser(Security.EAreaRestricao._AreaRestricaoMin)
                'caso qtd de empresas seja > 0, adiciona expressao de restricoes de usuario
                If (Len(strWhere) > 0) Then
                    ' Restrictions carry the employee alias prefix, which is removed because
                    ' Empresas is queried without an alias: a restriction such as f.Empresa IN
                    ' (1,2) becomes WHERE Empresa IN (1,2).
                    strWhere = " WHERE " & Replace(strWhere, "f.", Nothing)
                End If
            End If
            strSQL = "SELECT * FROM Empresas" & strWhere
        End If

        Dim strOrderBy As String
        ' Organizacao is a bit set; with the company-name bit on, companies are ordered by Nome,
        ' else by code. The clause is appended to either query, so the selection SQL must accept a
        ' trailing ORDER BY.
        If ((mfrmComboVisao.Organizacao And frmComboVisao.EVisaoOrganizacao.voEmpresaNome) <> 0) Then
            strOrderBy = " ORDER BY Nome"
        Else
            strOrderBy = " ORDER BY Empresa"
        End If

        If (mrstEmpresas IsNot Nothing) Then
            mrstEmpresas.CloseRecordset()
        End If
        ' The keys are cleared after the reload and set again from the first row below.
        mrstEmpresas = moBancoDados.BancoDados.ExecuteDataSet(strSQL & strOrderBy, True, Nothing)
        mintEmpresa = 0
        mlngMatricula = Nothing
        mlngFuncionarioID = Nothing

        With mrstEmpresas
            ' With rows, the recordset goes to its last row and back to the first, leaving the
            ' first company current, and CarregandoNavegacao(True) is raised before that company's
            ' employees load. With none, the company stays 0 and CarregarFuncionarios still runs,
            ' so the employee recordset is a query for company 0 rather than Nothing, and
            ' NotificarStatus has a recordset to read.
            If (Not .EOF) Then
                .MoveLast()
                .MoveFirst()
                mintEmpresa = CType(.FieldVal("Empresa"), Int16)
                RaiseEvent CarregandoNavegacao(True)
                CarregarFuncionarios()
                CarregarNavegacao = True
            Else
                RaiseEvent CarregandoNavegacao(False)
                CarregarFuncionarios()
                CarregarNavegacao = False
            End If
        End With

        mblnJaEstaCarregada = True
    End Function


    ' Carrega a tabela de funcionarios da empresa corrente de acordo com
    ' as opções de visao incluindo selecao e restricao de usuario.
    Private Sub CarregarFuncionarios()
        Dim strSQL As String
        Dim strSQLFrom As String
        Dim strWhere As String = Nothing

        strSQLFrom = MainShared.GetOrganizacaoFrom("")

        ' The text from MainShared.GetOrganizacaoFrom is placed directly after SELECT f.*, so it
        ' must bring its own leading space and the f alias. Company 3 with no selection or
        ' restriction gives SELECT f.*<from> WHERE f.Empresa=3, followed by the view's activity
        ' and organization SQL.
        strSQL = "SELECT f.*" & strSQLFrom & " WHERE f.Empresa=" & CType(mintEmpresa, String)
        ' The selection filter uses the same conditions as for companies and takes precedence;
        ' user restrictions apply only when it is empty, never both.
        If (mfrmComboSelecao.Selecao = frmComboSelecao.ESelecao.slcSelecao And mfrmComboVisao.RefreshSelecao) Then
            strWhere = Me.mfrmComboSelecao.SQLSelecaoFuncionarios
        End If

        If (Len(strWhere) = 0) Then
            If (MainShared.gUser.UsuarioTemRestricoes) Then
                strWhere = MainShared.gUser.GetUserRestrictionsQuery
            End If
        End If
        If (Len(strWhere) > 0) Then
            strSQL = strSQL & " AND " & strWhere
        End If
        If (Len(Me.mfrmComboVisao.SQLAtividade) > 0) Then
            ' No space is added after AND, so SQLAtividade must start with one.
            strSQL = strSQL & " AND" & Me.mfrmComboVisao.SQLAtividade
        End If
        ' SQLOrganizacao is appended as it stands, after every WHERE condition.
        strSQL = strSQL & Me.mfrmComboVisao.SQLOrganizacao
        If (mrstFuncionarios IsNot Nothing) Then
            mrstFuncionarios.CloseRecordset()
        End If
        mrstFuncionarios = moBancoDados.BancoDados.ExecuteDataSet(strSQL, True, Nothing)
        ' When there are rows, this ends on the first employee after reaching the last.
        If (Not mrstFuncionarios.EOF) Then
            mrstFuncionarios.MoveLast()
            mrstFuncionarios.MoveFirst()
        End If
    End Sub

    ''' <summary>
    ''' Visible IFuncionarios forms other than the caller get DepoisDaMudancaDeFuncionario, and
    ''' hidden ones get MudouMasNaoAtualizou instead; the status flags and event follow.
    ''' </summary>
    Private Sub NotificarMudanca(ByVal MudouEmpresa As Boolean, ByRef QuemEvocou As IFuncionarios)
        For Each vForm As Form In System.Windows.Forms.Application.OpenForms
            If (TypeOf vForm Is IFuncionarios) Then
                If (vForm IsNot QuemEvocou) Then
                    With CType(vForm, IFuncionarios)
                        If vForm.Visible Then
                            .DepoisDaMudancaDeFuncionario(MudouEmpresa)
                        Else
                            .MudouMasNaoAtualizou(MudouEmpresa)
                        End If
                    End With
                End If
            End If
        Next vForm
        Call NotificarStatus()
    End Sub
End Class
