Option Explicit On

Imports System.Text

Friend Class Security

    '=========================================================================
    ' As seções do programa, com um identificador numérico. Todas as que
    ' começam com os 3 últimos dígitos zerado não devem ser utilizadas,
    ' pois não são válidas mas são utilizadas para montar a tela de
    ' permissões.
    '=========================================================================
    Public Enum ESecoes
        TabelasEmpresas = 100100
        TabelasDepartamentos = 100200
        TabelasEventos = 100300
        TabelasCentrosDeCusto = 100400
        TabelasCargos = 100500
        TabelasHorários = 100600
        TabelasBancos = 100700
        TabelasSindicatos = 100800
        TabelasVariáveis = 100900
        TabelasFornecedores = 101000
        FuncionáriosCadastro = 200100
        FuncionáriosMaisCadastro = 200200
        FuncionáriosImprimir = 200300
        FuncionáriosImportação = 200400
        FuncionáriosFoto = 200500
        FerramentasBancoDados = 600400
        FerramentasGerenciais = 600500
        FerramentasConsultas = 600600
        FerramentasOpções = 600700

        FolhaTabelasIrrf = 10100100
        FolhaTabelasInss = 10100200
        FolhaTabelasReajusteSalarial = 10100400
        FolhaTabelasLivres = 10100500
        FolhaTabelasIntegraçãoContábil = 10100600

        FolhaFuncionáriosLançamentosIndividuais = 10200100
        FolhaFuncionáriosLançamentosEmLote = 10200200
        FolhaFuncionáriosLançamentosGlobais = 10200300
        FolhaFuncionáriosLançamentosViaImportação = 10200400
        FolhaFuncionáriosImprimirLançamentos = 10200500
        FolhaFuncionáriosFFVisualizar = 10200600
        FolhaFuncionáriosFFImprimir = 10200700
        FolhaFuncionáriosFFEditar = 10200800
        FolhaFuncionáriosFFApagarCélulas = 10200900
        FolhaFuncionáriosFFMovimentarColunas = 10201000

        FolhaCálculosFolha = 10300100
        FolhaCálculosAdiantamento = 10300200
        FolhaCálculosSalário13Parcela1 = 10300300
        FolhaCálculosSalário13Parcela2 = 10300400
        FolhaCálculosSalário13Diferença = 10300500
        FolhaCálculosReajusteSalarial = 10300600
        FolhaCálculosRescisão = 10300700
        FolhaCálculosRescisãoComplementar = 10300800
        FolhaCálculosRescisãoColetiva = 10300900
        FolhaCálculosFérias = 10301000
        FolhaCálculosFériasColetivas = 10301100
        FolhaCálculosComplementoDeFérias = 10301200
        FolhaCálculosAfastamento = 10301300

        FolhaRelFolha = 10400100
        FolhaRelRecibos = 10400200
        FolhaRelPagamentos = 10400300
        FolhaRelGuias = 10400400
        FolhaRelAdmissão = 10400500
        FolhaRelRescisão = 10400600
        FolhaRelCestaBásica = 10400700
        FolhaRelValeTransporte = 10400800
        FolhaRelPlanilha = 10400900
        FolhaRelControle = 10401000
        FolhaRelGerenciais = 10401100
        FolhaRelGerador = 10401200

        FolhaFechamentoDoMês = 10500100
        FolhaFechamentoProvisões = 10500200
        FolhaFechamentoIntegraçãoContábil = 10500300
        FolhaFechamentoRais = 10500400
        FolhaFechamentoDirf = 10500500
        FolhaFechamentoComprovanteDeRendimentos = 10500600
        FolhaFechamentoDoAno = 10500700

        RegTabelasPlanodeContas = 20100100
        RegFuncionáriosMaisCadastroRegistro = 20200100
        RegHistóricosAfastamentos = 20300100
        RegHistóricosCargosSalários = 20300200
        RegHistóricosContribuiçãoSindical = 20300300
        RegHistóricosFérias = 20300400
        RegHistóricosInss = 20300500
        RegHistóricosFgts = 20300600
        RegHistóricosSalárioFamília = 20300700
        RegHistóricosFolha = 20300800
        RegHistóricosOcorrências = 20300900
        RegHistóricosTransferências = 20301000
        RegHistóricosProvisões = 20301100
        RegRelatórios = 20400100
        RegFerramentasFotos = 20600100
        RegFerramentasExportar = 20600200
        RegFerramentasImportar = 20600300
        RegFerramentasBancoDadosImportarBD = 20600400

        PtoArquivoImportaçãoDoRelógio = 30000100
        PtoArquivoExportaçãoParaFolha = 30000200
        PtoTabelasFeriados = 30100100
        PtoTabelasExceções = 30100200
        PtoTabelasOcorrências = 30100300
        PtoTabelasPerfisDeConfiguração = 30100400
        PtoTabelasREPs = 30100500
        PtoTabelasMotivos = 30100600
        PtoFuncionáriosMaisCadastroPonto = 30200100
        PtoFuncionáriosEspelhoCartãoPonto = 30200200
        PtoFuncionáriosMarcações = 30200300
        PtoFuncionáriosFolgas = 30200400
        PtoFuncionáriosNotas = 30200500
        PtoEspelhos = 30300100
        PtoRelatórios = 30400100
        PtoFerramentasLançamentosGlobais = 30600100
        PtoFerramentasExcluirEspelhos = 30600300
        PtoFerramentasOpções = 30600400

        BhArquivoExportarParaFolha = 40000100
        BhFuncionáriosBancoDeHoras = 40200100
        BhRelatórios = 40400100
        BhFerramentasOpções = 40600100

        SstTabelasCargos = 50100100
        SstTabelasFatorDeRisco = 50100200
        SstTabelasRegistroAmbiental = 50100300
        SstTabelasMonitoraçãoBiológica = 50100400
        SstTabelasNaturezaDeExame = 50100500
        SstTabelasEquipamentos = 50100700
        SstTabelasCipa = 50100800
        SstFuncionáriosMaisCadastroSegurançaSaúde = 50200100
        SstSegurançaControleDeEquipamentos = 50300100
        SstSaúdeCat = 50400100
        SstSaúdeLotação = 50400200
        SstSaúdeExposição = 50400300
        SstSaúdeExames = 50400400
        SstSaúdeProfissiografia = 50400500
        SstRelatórios = 50500100
        SstFerramentasOpções = 50600100

        BenTabelasPlanos = 60100100
        BenBenefíciosValeTransporte = 60300100
        BenBenefíciosPensãoAlimentícia = 60300200
        BenBenefíciosValeRefeição = 60300300
        BenBenefíciosAssistênciaMédica = 60300400
        BenBenefíciosReembolsosDescontos = 60300500
        BenRelatórios = 60400100
        BenFerramentasOpções = 60600200

        TrTabelasCargos = 70100100
        TrTabelasHabilidades = 70100200
        TrTabelasCursos = 70100300
        TrTabelasFornecedores = 70100400
        TrFuncionáriosLançamentosGlobais = 70200100
        TrFuncionáriosHistóricosCursos = 70200200
        TrRelatórios = 70400100

        TomFuncionáriosLançamentosTomador = 80200100
        TomFuncionáriosBasesTomador = 80200200
        TomTomadorTrazerFolha = 80300100
        TomTomadorCalcular = 80300200
        TomTomadorExcluir = 80300300
        TomTomadorSefip = 80300400
        TomRelatóriosFolhaPagamento = 80400100

    End Enum

    '=========================================================================
    ' Os sistemas disponíveis no programa: Folha de Pagamento, Registro
    ' Eletrônico, Ponto Eletrônico, Banco de Horas, Segurança e Higiene e
    ' Benefícios.
    '=========================================================================
    Public Enum ESistemas
        SistemaFolha = 100000
        SistemaRegistro = 200000
        SistemaPonto = 300000
        SistemaBcoHoras = 400000
        SistemaSegSaude = 500000
        SistemaBeneficios = 600000
        SistemaTreinamento = 700000
        SistemaTomador = 800000
    End Enum

    '=========================================================================
    ' Os tipos de permissão para cada seção do programa.
    '=========================================================================
    Public Enum EPermissoes
        PermissaoNenhuma = &H0
        PermissaoLeitura = &H1
        PermissaoAtualizar = &H2
        PermissaoInserir = &H4
        PermissaoExcluir = &H8
        PermissaoExecutar = &H10
        PermissaoTotal = &HFFFFFFFF
    End Enum

    '=====================================================================
    ' Para facilitar a identificação das áreas de restrição, ao invés
    ' de usar números, são usados os enum abaixo
    '=====================================================================
    Public Enum EAreaRestricao
        _AreaRestricaoMin = 1
        Empresa = 1
        Departamento = 2
        CentroCusto = 3
        Cargo = 4
        _AreaRestricaoMax = 4
    End Enum

    ' Constante com o nome do módulo usado na rotina de tratamento de erros
    Private Const mcstrNomeModulo As String = "Security"

    ' A conexão com o banco de dados passada por telas ou outros módulos
    Private mdb As AdoNetDatabase

    '=====================================================================
    ' As variáveis abaixo identificam o usuário corrente
    '=====================================================================
    ' Identificador único do usuário
    Private mlngUsuarioID As Integer

    ' Nome único do usuário
    Private mstrNomeUsuario As String

    ' Administrador tem todos os direitos (usuário com nome "administrador")
    Private mblnAdministrador As Boolean

    ' True se o usuário tem alguma restrição (ex: só pode ver uma determinada empresa)
    Private mblnUsuarioTemRestricoes As Boolean

    ' A query que filtra os registros de acordo com as restrições de acesso
    Private mstrUserRestrictionsQuery As String

    '=====================================================================
    ' As permissões que o usuário tem para cada seção do programa
    '=====================================================================
    Private mudtPermissoes() As SSecaoPermissoes
    Private mlngPermissoesUBound As Integer

    '=====================================================================
    ' As áreas onde há restrição de acesso para o usuário:
    ' tudo (exceto), só vê o que estiver na lista, etc.
    ' Para as áreas com restrições há uma "query" que pode ser
    ' incluída nas consultas e uma lista de códigos que podem ser visualizados
    '=====================================================================
    Private mudtRestricaoAreas() As SRestricaoArea
    Private mlngRestricaoCodigos(,) As Integer

    '=========================================================================
    ' O registro armazena a permissão de uma seção do programa
    '=========================================================================
    Private Structure SSecaoPermissoes
        Dim Secao As ESecoes
        Dim Permissoes As EPermissoes
    End Structure

    '=====================================================================
    ' Para cada área com restrição temos as seguintes propriedades:
    '=====================================================================
    Private Structure SRestricaoArea
        Dim PermitirTodosComExcecao As Boolean
        Dim AreaTemRestricao As Boolean
        Dim CodigosIdxFim As Short
        Dim Query As String
    End Structure

    '=========================================================================
    ' Inicialização da classe
    '=========================================================================
    Private Sub Class_Initialize()
        mlngPermissoesUBound = -1
    End Sub

    Public Sub New()
        Class_Initialize()
    End Sub

    '=========================================================================
    ' Finalização da classe
    '=========================================================================
    Private Sub Class_Terminate()
        DesconectarBD()
    End Sub

    '=========================================================================
    ' Passa a conexão para o banco de dados a ser utilizada. Tem que
    ' ser chamada antes de qualquer outro método.
    '=========================================================================
    Public Sub ConectarBD(ByVal db As AdoNetDatabase)
        mdb = db
    End Sub

    '=========================================================================
    ' Limpa a conexão para o banco de dados
    '=========================================================================
    Public Sub DesconectarBD()
        mdb = Nothing
    End Sub

    '=========================================================================
    ' <AcessoTotal>
    '-------------------------------------------------------------------------
    ' Verifica se o usuário tem permissão total para uma determinada seção
    ' do programa. O objetivo da verificação com permissão total é
    ' criar condições originais para depois definir se pode ou não. Quando
    ' for necessária permissão total, chame essa função, quando for
    ' necessária permissão mínima, chame a função AcessoPermitido.
    ' Dica para aplicar especial atenção: funções que apagam dados.
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   ESecoes Secao - Seção a ser verificada
    '-------------------------------------------------------------------------
    ' </AcessoTotal>
    '=========================================================================
    Public Function AcessoTotal( _
                    ByVal Secao As ESecoes _
                ) As Boolean
        ' Deixa pronta a condição para retorno positivo...
        AcessoTotal = True
        If Not GetUserPermissions(Secao) = EPermissoes.PermissaoTotal Then
            ' Emite mensagem de erro, e ajusta o retorno, de acordo
            MsgBox( _
                "Acesso não permitido." & vbNewLine & vbNewLine & _
                "Para acessar essa função é necessário Permissão Total. " & _
                "Solicite permissão ao administrador do Banco de Dados.", _
                MsgBoxStyle.Critical)
            AcessoTotal = False
        End If
    End Function

    '=========================================================================
    ' <AcessoPermitido>
    '-------------------------------------------------------------------------
    ' Verifica se o usuário tem permissão mínima, como parâmetro na chamada,
    ' para uma determinada seção do programa. O objetivo é verificar se
    ' tem permissão, independente do tipo. Se precisa de permissão total
    ' em determinada função, utilize a AcessoTotal.
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   ESecoes Secao - Seção a ser verificada
    '-------------------------------------------------------------------------
    ' </AcessoPermitido>
    '=========================================================================
    Public Function AcessoPermitido( _
                    ByVal Secao As ESecoes _
                ) As Boolean
        ' Deixa pronta a condição para retorno positivo...
        AcessoPermitido = True
        If GetUserPermissions(Secao) = EPermissoes.PermissaoNenhuma Then
            ' Emite mensagem de erro, e ajusta o retorno, de acordo
            MsgBox( _
                "Acesso não permitido." & vbNewLine & vbNewLine & _
                "Se você precisa acessar essa função, solicite permissão ao administrador do Banco de Dados.", _
                MsgBoxStyle.Critical)
            AcessoPermitido = False
        End If
    End Function

    '=========================================================================
    ' <AjustarPermissoes>
    '-------------------------------------------------------------------------
    ' Ajusta as permissões para o código do usuário corrente em
    ' um form para só deixar aquilo que ele tem direito a ver. Começa
    ' eliminando tudo no caso dele ser bloqueado de qualquer acesso. Depois
    ' do if, vêm as permissões mais completas.
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Form Form - Ponteiro para o form cujos controles serão ajustados
    '   ESecoes Secao - Seção corrente de verificação
    '-------------------------------------------------------------------------
    ' </AjustarPermissoes>
    '=========================================================================
    Public Function AjustarPermissoes( _
                    ByVal Form As Form, _
                    ByVal Secao As ESecoes _
                ) As EPermissoes
        Dim ctl As Control
        Dim Perm As EPermissoes

        ' Usuário bloqueado, eliminar qualquer acesso
        Perm = GetUserPermissions(Secao)
        Select Case Perm
            Case EPermissoes.PermissaoNenhuma
                MsgBox("Acesso não permitido.", MsgBoxStyle.Critical)
            Case EPermissoes.PermissaoLeitura
                ' Habilita apenas o botão sair e ajuda
                For Each ctl In TodosControles(Form)
                    If TypeOf ctl Is TextBox Or _
                        TypeOf ctl Is CheckBox Or _
                        TypeOf ctl Is RadioButton Or _
                        TypeOf ctl Is ComboBox Or _
                        TypeOf ctl Is ListBox Then
                        ctl.Enabled = False
                    End If
                    If TypeOf ctl Is Button Then
                        If Not ctl.Name = "cmdSair" And _
                            Not ctl.Name = "cmdAjuda" And _
                            Not ctl.Name = "cmdCancelar" Then
                            ctl.Enabled = False
                        End If
                    End If
                    If TypeOf ctl Is MaskedTextBox Then
                        ctl.Enabled = False
                    End If
                Next
        End Select

        ' Retorna o valor das permissões da seção corrente, para ser avaliado fora
        AjustarPermissoes = Perm
    End Function

    '=========================================================================
    ' <Autenticar>
    '-------------------------------------------------------------------------
    ' Localiza o usuário e a senha informados na tabela de usuários e
    ' se existirem, monta a query que filtra os registros de acordo com
    ' as restrições de disponibilidade de acesso de empresas, departamentos
    ' ou seções, centros de custo ou cargos
    '-------------------------------------------------------------------------
    ' Retorno:
    '   True se os dados informados são válidos
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Nome - Nome que foi enviado para o login
    '   Senha - Senha que foi enviada para o login
    '-------------------------------------------------------------------------
    ' </Autenticar>
    '=========================================================================
    Public Function Autenticar( _
                    ByVal NomeUsuario As String, _
                    ByVal SenhaUsuario As String _
                ) As Boolean
        Dim sSql As String
        Dim rs As IRecordset

        ' Não validado ainda...
        Autenticar = False
        ' Prepara o SQL e busca o usuário
        rs = mdb.ExecuteReader("SELECT * FROM Usuarios WHERE UCase(NomeUsuario)=" & DbHelper.FormatDBString(UCase(NomeUsuario)))
        ' Se não achou, erro direto
        If rs.RecordCount = 0 Then Return False

        ' Se recebeu a senha especial da inicialização sob o depurador,
        ' não tenta confirmar
        If Not (SenhaUsuario = "@@" And System.Diagnostics.Debugger.IsAttached) Then
            ' Verifica a senha
            If Not UCase(SenhaUsuario) = UCase(EncryptDecryptPassword( _
                CType(rs.FieldVal("SenhaUsuario"), String))) Then Exit Function
        End If

        ' Jóia, senha ok, logon efetuado!!!
        ' Durante esse processo, determina também quais permissões de acesso
        ' o usuário tem, a partir de seus grupos de usuário e demais prerrogativas
        ' Salva o nome e o ID de usuário
        mlngUsuarioID = CType(rs.FieldVal("UsuarioID"), Integer)
        mstrNomeUsuario = CType(rs.FieldVal("NomeUsuario"), String)

        ' Determina se é administrador
        If LCase(mstrNomeUsuario) = "administrador" Then
            mblnAdministrador = True
        Else
            mblnAdministrador = False
        End If

        ' Carrega as permissões e demais controles de segurança para o usuário
        LoadUserPermissions(mlngUsuarioID)
        LoadUserRestrictions(mlngUsuarioID)

        ' Atualiza a data/hora do último acesso desse usuário.
        sSql = "UPDATE Usuarios SET DtUltimoAcesso={0} WHERE UsuarioID={1}"
        sSql = String.Format(sSql, _
            DbHelper.DateTimeToDBString(Now), _
            mlngUsuarioID)
        mdb.ExecuteNonQuery(sSql)

        ' Processado com sucesso, retorna o OK
        Autenticar = True
    End Function

    '=========================================================================
    ' <GetUserPermissions>
    '-------------------------------------------------------------------------
    ' Verifica se há uma permissão de acesso para a seção e se houver,
    ' o maior valor de acesso nela contida.
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Secao - Seção a ser buscada
    '-------------------------------------------------------------------------
    ' </GetUserPermissions>
    '=========================================================================
    Public Function GetUserPermissions( _
                    ByVal Secao As ESecoes _
                ) As EPermissoes
        Dim i As Integer

        ' Avalia a permissão para um acesso nessa seção
        ' Usuário administrador libera tudo
        If mblnAdministrador Then
            GetUserPermissions = EPermissoes.PermissaoTotal
            Exit Function
        End If

        GetUserPermissions = EPermissoes.PermissaoNenhuma
        If mlngPermissoesUBound < 0 Then Exit Function

        ' Avalia todas as seções para o usuário, voltando a permissão
        For i = 0 To mlngPermissoesUBound
            If Secao = mudtPermissoes(i).Secao Then
                GetUserPermissions = mudtPermissoes(i).Permissoes
                Exit For
            End If
        Next
    End Function

    '=====================================================================
    ' Informa se o usuário tem restrição de dados para a área informada,
    ' retorna true/false, e os dados complementares de acordo com o que
    ' foi definido:
    ' PermitirTodosComExcecao - lista de exceção ou inclusão
    ' Células - lista de empresas/setores/centro custo que o usuário
    ' pode ou não visualizar (conforme a circunstânciaa)
    '=====================================================================
    Public Function GetUserRestrictions( _
                    ByVal Area As EAreaRestricao, _
                    ByRef PermitirTodosComExcecao As Boolean, _
                    ByRef Codigos() As Integer _
                ) As Boolean
        ' Default, sem restrições
        GetUserRestrictions = False

        If mblnAdministrador Then Exit Function

        ' Se não tiver restrição no lançamento menos 1, não há nada a fazer
        If Not mudtRestricaoAreas(Area).AreaTemRestricao Then Exit Function

        ' Devolve os valores armazenados para o parametrização
        PermitirTodosComExcecao = mudtRestricaoAreas(Area).PermitirTodosComExcecao

        ReDim Codigos(mudtRestricaoAreas(Area).CodigosIdxFim)
        Dim n As Short
        For n = 0 To mudtRestricaoAreas(Area).CodigosIdxFim
            Codigos(n) = CInt(mlngRestricaoCodigos(Area, n))
        Next

        ' Renova com toda as informações necessárias
        GetUserRestrictions = True
    End Function

    '=====================================================================
    ' Adiciona um usuário
    '=====================================================================
    Public Sub AddUser(ByVal Nome As String, ByVal Senha As String)
        Senha = EncryptDecryptPassword(Senha)
        Dim strSql As String = "INSERT INTO Usuarios (NomeUsuario, SenhaUsuario) VALUES ({0}, {1})"
        strSql = String.Format(strSql, _
            DbHelper.FormatDBString(Nome), DbHelper.FormatDBString(Senha))
        mdb.ExecuteNonQuery(strSql)
    End Sub

    '=========================================================================
    ' <EditUserName>
    '-------------------------------------------------------------------------
    ' Coloca o nome de um usuário
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Id - Código do usuário
    '   Nome do usuário
    '-------------------------------------------------------------------------
    ' </EditUserName>
    '=========================================================================
    Public Sub EditUserName(ByVal Id As Integer, ByVal Nome As String)
        If Len(Nome) > 30 Then
            MsgBox("O nome do usuário não pode ter mais que 30 caracteres.", _
                MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Dim strSql As String = "UPDATE Usuarios SET NomeUsuario={0} WHERE UsuarioID={1}"
        strSql = String.Format(strSql, _
            DbHelper.FormatDBString(Nome), Id)
        mdb.ExecuteNonQuery(strSql)
    End Sub

    '=========================================================================
    ' <EditUserPassword>
    '-------------------------------------------------------------------------
    ' Coloca a senha de um usuário
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Id - Código do usuário
    '   Senha do usuário
    '-------------------------------------------------------------------------
    ' </EditUserPassword>
    '=========================================================================
    Public Sub EditUserPassword(ByVal Id As Integer, ByVal Senha As String)
        If Len(Senha) > 20 Then
            MsgBox("A senha do usuário não pode ter mais que 20 caracteres.", _
                MsgBoxStyle.Exclamation)
            Exit Sub
        End If

        Senha = EncryptDecryptPassword(Senha)
        Dim strSql As String = "UPDATE Usuarios SET SenhaUsuario={0} WHERE UsuarioID={1}"
        strSql = String.Format(strSql, _
            DbHelper.FormatDBString(Senha), Id)
        mdb.ExecuteNonQuery(strSql)
    End Sub

    '=========================================================================
    ' <DeleteUser>
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Id - Código do usuário
    '-------------------------------------------------------------------------
    ' </DeleteUser>
    '=========================================================================
    Private Sub DeleteUser_rever(ByVal Id As Integer)
    End Sub

    '=========================================================================
    ' <ListSections>
    '-------------------------------------------------------------------------
    ' Lista todas as seções do programa e traz as permissões que um
    ' usuário tem sobre cada uma delas.
    ' Devolve uma matriz de nome de sezções por número com várias colunas,
    ' sendo que a primeira coluna é o nome da seção
    ' a segunda coluna é o número da seção
    ' a terceira coluna é o nome
    ' a welralix coluna é o conjunto de permissões daquele usuário para aquela seção.
    '
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   UsuarioID - Código do usuário
    '-------------------------------------------------------------------------
    ' </ListSections>
    '=========================================================================
    Public Function ListSections(ByVal UsuarioID As Integer) As Object(,)
        Dim n As Integer
        Dim list(153, 3) As Object

        ' Carrega as permissões desse usuário conforme a matriz global
        ' de permissões. Se o usuário não for adminitrador, carrega
        ' somente aquilo que ele tem. Se for administrador, carrega todas
        ' as permissões com privilégio total
        Dim udtPermissoes() As SSecaoPermissoes = mudtPermissoes
        Dim lngPermissoesUBound As Integer = mlngPermissoesUBound
        Dim blnAdministrador As Boolean = mblnAdministrador
        LoadUserPermissions(UsuarioID)
        mblnAdministrador = (blnAdministrador And UsuarioID = mlngUsuarioID)

        '---------------------------------------------------------------------
        ' Tabelas comuns
        '---------------------------------------------------------------------
        n = 0
        list(n, 0) = "Comum"
        list(n, 1) = 0

        ' Tabelas comuns
        addSection(ESecoes.TabelasEmpresas, "Tabelas: Empresas", list, n)
        addSection(ESecoes.TabelasDepartamentos, "Tabelas: Departamentos", list, n)
        addSection(ESecoes.TabelasEventos, "Tabelas: Eventos", list, n)
        addSection(ESecoes.TabelasCentrosDeCusto, "Tabelas: Centros de Custo", list, n)
        addSection(ESecoes.TabelasCargos, "Tabelas: Cargos", list, n)
        addSection(ESecoes.TabelasHorários, "Tabelas: Horários", list, n)
        addSection(ESecoes.TabelasBancos, "Tabelas: Bancos", list, n)
        addSection(ESecoes.TabelasSindicatos, "Tabelas: Sindicatos", list, n)
        addSection(ESecoes.TabelasVariáveis, "Tabelas: Variáveis", list, n)
        addSection(ESecoes.TabelasFornecedores, "Tabelas: Fornecedores", list, n)
        addSection(ESecoes.FuncionáriosCadastro, "Funcionários: Cadastro", list, n)
        addSection(ESecoes.FuncionáriosMaisCadastro, "Funcionários: Mais Cadastro", list, n)
        addSection(ESecoes.FuncionáriosImprimir, "Funcionários: Imprimir", list, n)
        addSection(ESecoes.FuncionáriosImportação, "Funcionários: Importação", list, n)
        addSection(ESecoes.FuncionáriosFoto, "Funcionários: Foto", list, n)
        addSection(ESecoes.FerramentasBancoDados, "Ferramentas: Banco de Dados", list, n)
        addSection(ESecoes.FerramentasGerenciais, "Ferramentas: Gerenciais", list, n)
        addSection(ESecoes.FerramentasConsultas, "Ferramentas: Consultas", list, n)
        addSection(ESecoes.FerramentasOpções, "Ferramentas: Opções", list, n)

        '---------------------------------------------------------------------
        ' Sistema de Folha de Pagamento
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Folha de Pagamento"
        list(n, 1) = 1

        addSection(ESecoes.FolhaTabelasIrrf, "Tabelas: Irrf", list, n)
        addSection(ESecoes.FolhaTabelasInss, "Tabelas: Inss", list, n)
        addSection(ESecoes.FolhaTabelasReajusteSalarial, "Tabelas: Reajuste Salarial", list, n)
        addSection(ESecoes.FolhaTabelasLivres, "Tabelas: Tabelas Livres", list, n)
        addSection(ESecoes.FolhaTabelasIntegraçãoContábil, "Tabelas: Integração Contábil", list, n)

        addSection(ESecoes.FolhaFuncionáriosLançamentosIndividuais, "Funcionários: Lançamentos Individuais", list, n)
        addSection(ESecoes.FolhaFuncionáriosLançamentosEmLote, "Funcionários: Lançamentos em Lote", list, n)
        addSection(ESecoes.FolhaFuncionáriosLançamentosGlobais, "Funcionários: Lançamentos Globais", list, n)
        addSection(ESecoes.FolhaFuncionáriosLançamentosViaImportação, "Funcionários: Lançamentos via Importação", list, n)
        addSection(ESecoes.FolhaFuncionáriosImprimirLançamentos, "Funcionários: Imprimir Lançamentos", list, n)

        addSection(ESecoes.FolhaFuncionáriosFFVisualizar, "Funcionários: Ficha Financeira: Visualizar", list, n)
        addSection(ESecoes.FolhaFuncionáriosFFImprimir, "Funcionários: Ficha Financeira: Imprimir", list, n)
        addSection(ESecoes.FolhaFuncionáriosFFEditar, "Funcionários: Ficha Financeira: Editar", list, n)
        addSection(ESecoes.FolhaFuncionáriosFFApagarCélulas, "Funcionários: Ficha Financeira: Apagar Células", list, n)
        addSection(ESecoes.FolhaFuncionáriosFFMovimentarColunas, "Funcionários: Ficha Financeira: Movimentar Colunas", list, n)

        addSection(ESecoes.FolhaCálculosFolha, "Cálculos: Folha de Pagamento", list, n)
        addSection(ESecoes.FolhaCálculosAdiantamento, "Cálculos: Adiantamento", list, n)
        addSection(ESecoes.FolhaCálculosSalário13Parcela1, "Cálculos: 1ª Parcela do 13º Salário", list, n)
        addSection(ESecoes.FolhaCálculosSalário13Parcela2, "Cálculos: 2ª Parcela do 13º Salário", list, n)
        addSection(ESecoes.FolhaCálculosSalário13Diferença, "Cálculos: Diferença do 13º Salário", list, n)
        addSection(ESecoes.FolhaCálculosReajusteSalarial, "Cálculos: Reajuste Salarial", list, n)
        addSection(ESecoes.FolhaCálculosRescisão, "Cálculos: Rescisão", list, n)
        addSection(ESecoes.FolhaCálculosRescisãoComplementar, "Cálculos: Rescisão Complementar", list, n)
        addSection(ESecoes.FolhaCálculosRescisãoColetiva, "Cálculos: Rescisão Coletiva", list, n)
        addSection(ESecoes.FolhaCálculosFérias, "Cálculos: Férias", list, n)
        addSection(ESecoes.FolhaCálculosFériasColetivas, "Cálculos: Férias Coletivas", list, n)
        addSection(ESecoes.FolhaCálculosComplementoDeFérias, "Cálculos: Complemento de Férias", list, n)
        addSection(ESecoes.FolhaCálculosAfastamento, "Cálculos: Afastamento", list, n)

        addSection(ESecoes.FolhaRelFolha, "Relatórios: Folha de Pagamento", list, n)
        addSection(ESecoes.FolhaRelRecibos, "Relatórios: Recibos", list, n)
        addSection(ESecoes.FolhaRelPagamentos, "Relatórios: Pagamentos", list, n)
        addSection(ESecoes.FolhaRelGuias, "Relatórios: Guias e Declarações", list, n)
        addSection(ESecoes.FolhaRelAdmissão, "Relatórios: Admissão", list, n)
        addSection(ESecoes.FolhaRelRescisão, "Relatórios: Rescisão", list, n)
        addSection(ESecoes.FolhaRelCestaBásica, "Relatórios: Cesta Básica", list, n)
        addSection(ESecoes.FolhaRelValeTransporte, "Relatórios: Vale Transporte", list, n)
        addSection(ESecoes.FolhaRelPlanilha, "Relatórios: Planilha de Lançamentos", list, n)
        addSection(ESecoes.FolhaRelControle, "Relatórios: Controle", list, n)
        addSection(ESecoes.FolhaRelGerenciais, "Relatórios: Gerenciais", list, n)
        addSection(ESecoes.FolhaRelGerador, "Relatórios: Gerador de Relatórios", list, n)

        addSection(ESecoes.FolhaFechamentoDoMês, "Fechamento: Fechamento do Mês", list, n)
        addSection(ESecoes.FolhaFechamentoProvisões, "Fechamento: Provisões", list, n)
        addSection(ESecoes.FolhaFechamentoIntegraçãoContábil, "Fechamento: Integração Contábil", list, n)
        addSection(ESecoes.FolhaFechamentoRais, "Fechamento: Rais", list, n)
        addSection(ESecoes.FolhaFechamentoDirf, "Fechamento: Dirf", list, n)
        addSection(ESecoes.FolhaFechamentoComprovanteDeRendimentos, "Fechamento: Comprovante de Rendimentos", list, n)
        addSection(ESecoes.FolhaFechamentoDoAno, "Fechamento: Fechamento do Ano", list, n)

        '---------------------------------------------------------------------
        ' Sistema de Registro Eletrônico
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Registro Eletrônico"
        list(n, 1) = 2

        addSection(ESecoes.RegTabelasPlanodeContas, "Funcionários: Tabelas: Plano de Contas", list, n)
        addSection(ESecoes.RegFuncionáriosMaisCadastroRegistro, "Funcionários: Mais Cadastro Registro", list, n)
        addSection(ESecoes.RegHistóricosAfastamentos, "Históricos: Afastamentos", list, n)
        addSection(ESecoes.RegHistóricosCargosSalários, "Históricos: Cargos e Salários", list, n)
        addSection(ESecoes.RegHistóricosContribuiçãoSindical, "Históricos: Contribuição Sindical", list, n)
        addSection(ESecoes.RegHistóricosFérias, "Históricos: Férias", list, n)
        addSection(ESecoes.RegHistóricosInss, "Históricos: Inss", list, n)
        addSection(ESecoes.RegHistóricosFgts, "Históricos: Fgts", list, n)
        addSection(ESecoes.RegHistóricosSalárioFamília, "Históricos: Salário Família", list, n)
        addSection(ESecoes.RegHistóricosFolha, "Históricos: Folha", list, n)
        addSection(ESecoes.RegHistóricosOcorrências, "Históricos: Ocorrências", list, n)
        addSection(ESecoes.RegHistóricosTransferências, "Históricos: Transferências", list, n)
        addSection(ESecoes.RegHistóricosProvisões, "Históricos: Provisões", list, n)
        addSection(ESecoes.RegRelatórios, "Relatórios", list, n)
        addSection(ESecoes.RegFerramentasFotos, "Ferramentas: Fotos", list, n)
        addSection(ESecoes.RegFerramentasExportar, "Ferramentas: Exportar", list, n)
        addSection(ESecoes.RegFerramentasImportar, "Ferramentas: Importar", list, n)
        addSection(ESecoes.RegFerramentasBancoDadosImportarBD, "Ferramentas: Banco de Dados: Importar banco de dados", list, n)

        '---------------------------------------------------------------------
        ' Ponto Eletrônico
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Ponto Eletrônico"
        list(n, 1) = 3

        addSection(ESecoes.PtoArquivoImportaçãoDoRelógio, "Arquivo: Importação do Relógio", list, n)
        addSection(ESecoes.PtoArquivoExportaçãoParaFolha, "Arquivo: Exportação para Folha", list, n)
        addSection(ESecoes.PtoTabelasFeriados, "Tabelas: Feriados", list, n)
        addSection(ESecoes.PtoTabelasExceções, "Tabelas: Exceções", list, n)
        addSection(ESecoes.PtoTabelasOcorrências, "Tabelas: Ocorrências", list, n)
        addSection(ESecoes.PtoTabelasPerfisDeConfiguração, "Tabelas: Perfis de Configuração", list, n)
        addSection(ESecoes.PtoTabelasREPs, "Tabelas: REPs", list, n)
        addSection(ESecoes.PtoTabelasMotivos, "Tabelas: Motivos", list, n)
        addSection(ESecoes.PtoFuncionáriosMaisCadastroPonto, "Funcionários: Mais Cadastro Ponto", list, n)
        addSection(ESecoes.PtoFuncionáriosEspelhoCartãoPonto, "Funcionários: Espelho Cartão Ponto", list, n)
        addSection(ESecoes.PtoFuncionáriosMarcações, "Funcionários: Marcações", list, n)
        addSection(ESecoes.PtoFuncionáriosFolgas, "Funcionários: Folgas", list, n)
        addSection(ESecoes.PtoFuncionáriosNotas, "Funcionários: Notas", list, n)
        addSection(ESecoes.PtoEspelhos, "Espelhos", list, n)
        addSection(ESecoes.PtoRelatórios, "Relatórios", list, n)
        addSection(ESecoes.PtoFerramentasLançamentosGlobais, "Ferramentas: Lançamentos Globais", list, n)
        addSection(ESecoes.PtoFerramentasExcluirEspelhos, "Ferramentas: Excluir Espelhos", list, n)
        addSection(ESecoes.PtoFerramentasOpções, "Ferramentas: Opções", list, n)

        '---------------------------------------------------------------------
        ' Banco de Horas
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Banco de Horas"
        list(n, 1) = 4

        addSection(ESecoes.BhArquivoExportarParaFolha, "Arquivo: Exportar para Folha", list, n)
        addSection(ESecoes.BhFuncionáriosBancoDeHoras, "Funcionários: Banco de Horas", list, n)
        addSection(ESecoes.BhRelatórios, "Relatórios", list, n)
        addSection(ESecoes.BhFerramentasOpções, "Ferramentas: Opções", list, n)

        '---------------------------------------------------------------------
        ' Sistema de Segurança e Saúde
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Segurança e Saúde"
        list(n, 1) = 5

        addSection(ESecoes.SstTabelasCargos, "Tabelas: Cargos", list, n)
        addSection(ESecoes.SstTabelasFatorDeRisco, "Tabelas: Fator de Risco", list, n)
        addSection(ESecoes.SstTabelasRegistroAmbiental, "Tabelas: Registro Ambiental", list, n)
        addSection(ESecoes.SstTabelasMonitoraçãoBiológica, "Tabelas: Monitoração Biológica", list, n)
        addSection(ESecoes.SstTabelasNaturezaDeExame, "Tabelas: Natureza de Exame", list, n)
        addSection(ESecoes.SstTabelasEquipamentos, "Tabelas: Equipamentos", list, n)
        addSection(ESecoes.SstTabelasCipa, "Tabelas: Cipa", list, n)
        addSection(ESecoes.SstFuncionáriosMaisCadastroSegurançaSaúde, "Funcionários: Mais Cadastro Segurança e Saúde", list, n)
        addSection(ESecoes.SstSegurançaControleDeEquipamentos, "Segurança: Controle de Equipamentos", list, n)

        addSection(ESecoes.SstSaúdeCat, "Saúde: Cat", list, n)
        addSection(ESecoes.SstSaúdeLotação, "Saúde: Lotação", list, n)
        addSection(ESecoes.SstSaúdeExposição, "Saúde: Exposição", list, n)
        addSection(ESecoes.SstSaúdeExames, "Saúde: Exames", list, n)
        addSection(ESecoes.SstSaúdeProfissiografia, "Saúde: Profissiografia", list, n)

        addSection(ESecoes.SstRelatórios, "Relatórios", list, n)
        addSection(ESecoes.SstFerramentasOpções, "Ferramentas: Opções", list, n)

        '---------------------------------------------------------------------
        ' Benefícios
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Benefícios"
        list(n, 1) = 6

        addSection(ESecoes.BenTabelasPlanos, "Tabelas: Seguradoras-Planos", list, n)

        addSection(ESecoes.BenBenefíciosValeTransporte, "Benefícios: Vale Transporte", list, n)
        addSection(ESecoes.BenBenefíciosPensãoAlimentícia, "Benefícios: Pensão Alimentícia", list, n)
        addSection(ESecoes.BenBenefíciosValeRefeição, "Benefícios: Vale Refeição e Vale Alimentação", list, n)
        addSection(ESecoes.BenBenefíciosAssistênciaMédica, "Benefícios: Assistência Médica", list, n)
        addSection(ESecoes.BenBenefíciosReembolsosDescontos, "Benefícios: Reembolsos e Descontos", list, n)

        addSection(ESecoes.BenRelatórios, "Relatórios", list, n)
        addSection(ESecoes.BenFerramentasOpções, "Ferramentas: Opções", list, n)

        '---------------------------------------------------------------------
        ' Treinamento
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Treinamento"
        list(n, 1) = 7

        addSection(ESecoes.TrTabelasCargos, "Tabelas: Cargos", list, n)
        addSection(ESecoes.TrTabelasHabilidades, "Tabelas: Habilidades", list, n)
        addSection(ESecoes.TrTabelasCursos, "Tabelas: Cursos", list, n)
        addSection(ESecoes.TrTabelasFornecedores, "Tabelas: Fornecedores", list, n)
        addSection(ESecoes.TrFuncionáriosLançamentosGlobais, "Funcionários: Lançamentos Globais", list, n)
        addSection(ESecoes.TrFuncionáriosHistóricosCursos, "Funcionários: Histórico de Cursos", list, n)
        addSection(ESecoes.TrRelatórios, "Relatórios", list, n)

        '---------------------------------------------------------------------
        ' Tomador
        '---------------------------------------------------------------------
        n = n + 1
        list(n, 0) = "Tomador"
        list(n, 1) = 8

        addSection(ESecoes.TomFuncionáriosLançamentosTomador, "Funcionários: Lançamentos por Tomador ", list, n)
        addSection(ESecoes.TomFuncionáriosBasesTomador, "Funcionários: Bases por Tomador", list, n)
        addSection(ESecoes.TomTomadorTrazerFolha, "Tomador: Trazer da Folha", list, n)
        addSection(ESecoes.TomTomadorCalcular, "Tomador: Calcular", list, n)
        addSection(ESecoes.TomTomadorExcluir, "Tomador: Excluir", list, n)
        addSection(ESecoes.TomTomadorSefip, "Tomador: Sefip", list, n)
        addSection(ESecoes.TomRelatóriosFolhaPagamento, "Relatórios: Folha de Pagamento", list, n)

        ' Restaura as permissões do usuário corrente
        mudtPermissoes = udtPermissoes
        mlngPermissoesUBound = lngPermissoesUBound
        mblnAdministrador = blnAdministrador

        Return list
    End Function

    '=========================================================================
    ' <SetUserPermissions>
    '-------------------------------------------------------------------------
    ' Grava uma lista de direitos de acesso às várias seções do programa
    ' para um usuário. A lista vem em um object(,) com três colunas. A
    ' primeira é um texto, que identifica o menu; a segunda é o identificador
    ' da seção, que começa com o identificador do sistema e as duas últimas
    ' determinam a seção; já a terceira coluna é o valor total de permissão
    ' concedida.
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   UsuarioID - Código do usuário
    '   list() - Como variant, para ser recebido do VB. Deve ter 3 colunas
    '-------------------------------------------------------------------------
    ' </SetUserPermissions>
    '=========================================================================
    Public Sub SetUserPermissions(ByVal UsuarioID As Integer, _
                    ByRef list(,) As Object _
                )
        Dim i As Integer
        Dim rs As IRecordset

        ' Abre a tabela de permissões para o usuário
        rs = mdb.ExecuteDataSet("SELECT * FROM UsuariosPermissoes WHERE UsuarioID=" & UsuarioID, False, Nothing)

        For i = 0 To UBound(list)
            If Val(list(i, 1)) < ESistemas.SistemaFolha Then
                Continue For
            End If

            ' Procura a seção na tabela de permissões
            rs.FindFirst("Secao=" & list(i, 1))
            If rs.NoMatch Then
                ' Caso não tenha achado, insere a linha
                rs.AddNew()
                ' Indica o código do usuário
                rs.FieldVal("UsuarioID") = UsuarioID
                ' Indica em que sistema se encaixa a chave
                rs.FieldVal("Sistema") = 0
                ' Indica a seção da chave
                rs.FieldVal("Secao") = list(i, 1)
            Else
                rs.Edit()
            End If

            ' Grava o número da permissão da seção, caso existente, inclusive
            rs.FieldVal("Permissoes") = list(i, 3)
            rs.Update(False)
        Next
    End Sub

    '=====================================================================
    ' Lista todas as áreas com restrição, sua situação e o que está restrito
    ' Ex: Empresas: todos menos estes; Departamentos: todos menos estes, etc
    '=====================================================================
    Public Function ListRestrictions(ByVal UsuarioID As Integer, _
                   ByVal Area As EAreaRestricao, _
                   ByRef PermitirTodosComExcecao As Boolean, _
                   ByRef Codigos() As String _
                 ) As Boolean
        ' Guarda as restrições do usuário corrente, restauradas ao final
        Dim udtRestricaoAreas() As SRestricaoArea = mudtRestricaoAreas
        Dim lngRestricaoCodigos(,) As Integer = mlngRestricaoCodigos
        Dim blnUsuarioTemRestricoes As Boolean = mblnUsuarioTemRestricoes
        Dim strUserRestrictionsQuery As String = mstrUserRestrictionsQuery
        Dim blnAdministrador As Boolean = mblnAdministrador

        Try
            ' Carrega as permissões desse usuário conforme a matriz global
            ' de permissões
            mblnAdministrador = False
            LoadUserRestrictions(UsuarioID)

            ' Se não tiver restrição na área, não há nada a fazer
            If Not mudtRestricaoAreas(Area).AreaTemRestricao Then Return False

            ' Devolve os valores armazenados para o parametrização
            PermitirTodosComExcecao = mudtRestricaoAreas(Area).PermitirTodosComExcecao

            ReDim Codigos(mudtRestricaoAreas(Area).CodigosIdxFim)
            Dim n As Short
            For n = 0 To mudtRestricaoAreas(Area).CodigosIdxFim
                Codigos(n) = mlngRestricaoCodigos(Area, n)
            Next

            ' Renova com toda as informações necessárias
            Return True
        Finally
            mudtRestricaoAreas = udtRestricaoAreas
            mlngRestricaoCodigos = lngRestricaoCodigos
            mblnUsuarioTemRestricoes = blnUsuarioTemRestricoes
            mstrUserRestrictionsQuery = strUserRestrictionsQuery
            mblnAdministrador = blnAdministrador
        End Try
    End Function

    '=========================================================================
    ' As restrições a serem colocadas para o usuário:
    ' Area: área de restrição (Empresa, Departamento, etc)
    ' PermitirTodosComExcecao: True - considera todos os códigos como permitidos
    '       à exceção dos lançados    
    ' * Codigos: vetor de códigos a serem considerados
    ' * USADO PARA FUNCIONÁRIOS APENAS
    '=====================================================================
    Public Sub SetUserRestrictions(ByVal UsuarioID As Integer, _
                                ByVal Area As EAreaRestricao, _
                                ByVal TemListaDeCodigos As Boolean, _
                                ByVal PermitirTodosComExcecao As Boolean, _
                                ByRef Codigos() As Integer _
                )

        Dim n As Short
        Dim rs As IRecordset
        Dim strSql As String
        Dim rl As Integer

        ' Abre a tabela de permissões para o usuário
        strSql = "SELECT * FROM UsuariosRestricoes WHERE UsuarioID=" & UsuarioID & " AND AreaRestricao=" & CInt(Area)
        rs = mdb.ExecuteDataSet(strSql, False, Nothing)

        ' Se não tem lista de códigos, ou seja, a área de restrição
        ' foi eliminada, apaga qualquer resquício de restrição
        If Not TemListaDeCodigos Then
            ' Se já tinha restrição, limpa
            If Not rs.EOF Then
                strSql = "DELETE * FROM UsuariosRestricoes WHERE UsuarioID=" & UsuarioID & " AND AreaRestricao=" & CInt(Area)
                mdb.ExecuteNonQuery(strSql)
            End If
        Else
            ' Se tem lista de códigos, chega se existe o registro ou não
            ' da área de restição e atualiza o PermitirTodosComExcecao
            If rs.EOF Then
                rs.AddNew()
                rs.FieldVal("UsuarioID") = UsuarioID
                rs.FieldVal("AreaRestricao") = Area
            Else
                rs.Edit()
            End If

            rs.FieldVal("PermitirTodosComExcecao") = PermitirTodosComExcecao
            rs.Update(False)

            ' Agora pega o código que foi gerado
            rl = CType(rs.FieldVal("UsuarioRestricaoID"), Integer)

            ' Apaga tudo de restrições que tem a ver com ele
            strSql = "DELETE * FROM UsuariosRestricoesCodigos WHERE UsuarioRestricaoID=" & rl
            mdb.ExecuteNonQuery(strSql)

            ' Monta a lista de códigos de exceção para o lançamento
            strSql = "SELECT * FROM UsuariosRestricoesCodigos WHERE UsuarioRestricaoID=" & rl
            rs = mdb.ExecuteDataSet(strSql, False, Nothing)

            For n = LBound(Codigos) To UBound(Codigos)
                If Codigos(n) > 0 Then
                    rs.AddNew()
                    rs.FieldVal("UsuarioRestricaoID") = rl
                    ' Guarda os códigos na matriz de resgistros
                    rs.FieldVal("CodigoArea") = Codigos(n)
                    rs.Update(False)
                End If
            Next
        End If
    End Sub

    '=========================================================================
    ' <AtualizarPermissoesUsuarioCorrente>
    '-------------------------------------------------------------------------
    ' Recarrega as permissões do usuário corrente
    '-------------------------------------------------------------------------
    Public Sub AtualizarPermissoesUsuarioCorrente()
        ' Carrega as permissões do usuário corrente
        LoadUserPermissions(mlngUsuarioID)
        ' Carrega as restrições do usuário corrente
        LoadUserRestrictions(mlngUsuarioID)
    End Sub

    '=========================================================================
    ' <EncryptDecrypt>
    '-------------------------------------------------------------------------
    ' Criptografa/Descriptografa o texto passado como parâmetro
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   sourceText - Texto
    '-------------------------------------------------------------------------
    ' </EncryptDecrypt>
    '=========================================================================
    Public Function EncryptDecrypt( _
                    ByVal sourceText As String _
                ) As String
        Dim key_position As Integer
        Dim s As Integer
        Dim UBoundKey As Integer

        Dim key(19) As Byte
        Dim ResultString As Byte()

        If sourceText Is Nothing Then
            Return String.Empty
        End If

        If Len(sourceText) = 0 Then
            Return String.Empty
        End If

        ResultString = Encoding.Default.GetBytes(sourceText)

        ' Chave de criptografia (valores a definir)
        key(0) = &H0
        key(1) = &H0
        key(2) = &H0
        key(3) = &H0
        key(4) = &H0
        key(5) = &H0
        key(6) = &H0
        key(7) = &H0
        key(8) = &H0
        key(9) = &H0
        key(10) = &H0
        key(11) = &H0
        key(12) = &H0
        key(13) = &H0
        key(14) = &H0
        key(15) = &H0
        key(16) = &H0
        key(17) = &H0
        key(18) = &H0
        key(19) = &H0

        key_position = -1
        UBoundKey = UBound(key)

        ' XOR each character in the InputString with a value from the key:
        For s = 0 To sourceText.Length - 1
            key_position = key_position + 1
            If key_position > UBoundKey Then key_position = 0
            ResultString(s) = ResultString(s) Xor key(key_position)
        Next
        Return Encoding.Default.GetString(ResultString)
    End Function

    '=====================================================================
    ' Propriedades públicas do usuário corrente
    '=====================================================================
    Public ReadOnly Property UsuarioID() As Integer
        Get
            UsuarioID = mlngUsuarioID
        End Get
    End Property

    '=========================================================================
    ' O NOme do usuário retornado na autenticação
    '=========================================================================
    Public ReadOnly Property NomeUsuario() As String
        Get
            NomeUsuario = mstrNomeUsuario
        End Get
    End Property

    '=====================================================================
    ' Propriedades de restrição do usuário corrente
    '  -> True se o usuário em questão tem restrições
    '  -> A query que determina o acesso a dados que o usuário pode ou não ter
    '  -> Uma query para cada área de restrição
    '=====================================================================
    Public ReadOnly Property UsuarioTemRestricoes() As Boolean
        Get
            UsuarioTemRestricoes = mblnUsuarioTemRestricoes
        End Get
    End Property

    Public ReadOnly Property GetUserRestrictionsQuery() As String
        Get
            GetUserRestrictionsQuery = mstrUserRestrictionsQuery
        End Get
    End Property

    Default Public ReadOnly Property GetUserRestrictionsQueryByArea(ByVal Area As EAreaRestricao) As String
        Get
            ' Se tiver um problema com a área de restrição, não segue em frente
            If Area < EAreaRestricao._AreaRestricaoMin Or Area > EAreaRestricao._AreaRestricaoMax Then
                Return Nothing
            End If
            GetUserRestrictionsQueryByArea = mudtRestricaoAreas(Area).Query
        End Get
    End Property

#Region "Funções auxiliares"
    '=========================================================================
    ' <EncryptDecryptPassword>
    '-------------------------------------------------------------------------
    ' Criptografa/Descriptografa uma senha
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   password - Senha
    '-------------------------------------------------------------------------
    ' </EncryptDecryptPassword>
    '=========================================================================
    Private Function EncryptDecryptPassword(ByVal password As String) As String
        If Len(password) > 20 Then Exit Function
        EncryptDecryptPassword = EncryptDecrypt(password)
    End Function

    '=====================================================================
    ' Devolve todos os controles contidos no controle, inclusive os aninhados
    '=====================================================================
    Private Function TodosControles(ByVal Pai As Control) As List(Of Control)
        Dim lista As New List(Of Control)
        For Each c As Control In Pai.Controls
            lista.Add(c)
            lista.AddRange(TodosControles(c))
        Next
        Return lista
    End Function

    '=====================================================================
    ' Carrega as informações de permissão para o usuário corrente
    '=====================================================================
    Private Sub LoadUserPermissions(ByVal UsuarioID As Integer)
        Dim rs As IRecordset
        Dim n As Integer

        ' Reinicia a tabela de permissões
        mudtPermissoes = Nothing
        mlngPermissoesUBound = -1

        ' Carrega as permissões que o usuário tem
        rs = mdb.ExecuteDataSet("SELECT Secao, Permissoes FROM UsuariosPermissoes WHERE UsuarioID=" & UsuarioID & " ORDER BY Secao", True, Nothing)

        ' Se não tiver, beleza, sem permissões mesmo
        If rs.RecordCount = 0 Then
            Exit Sub
        End If

        ' Dimensiona a matriz para receber os valores
        rs.MoveLast()
        rs.MoveFirst()
        mlngPermissoesUBound = rs.RecordCount - 1
        ReDim mudtPermissoes(mlngPermissoesUBound)

        ' Guarda as informações de criticidade
        Do While Not rs.EOF
            ' A seção a que se refere
            mudtPermissoes(n).Secao = CType(rs.FieldVal("Secao"), ESecoes)
            mudtPermissoes(n).Permissoes = CType(rs.FieldVal("Permissoes"), EPermissoes)

            ' Passa adiante
            n = n + 1
            ' Passa para o próximo
            rs.MoveNext()
        Loop
    End Sub

    '=====================================================================
    ' Carrega as informações de restrição do usuário
    '=====================================================================
    Private Sub LoadUserRestrictions(ByVal UsuarioID As Integer)
        Dim rs As IRecordset
        Dim rs2 As IRecordset
        Dim a As Short
        Dim rc As Short
        Dim l As EAreaRestricao

        ' Reinicia a tabela de permissões
        ReDim mudtRestricaoAreas(EAreaRestricao._AreaRestricaoMax)
        ReDim mlngRestricaoCodigos(EAreaRestricao._AreaRestricaoMax, 0)
        rc = 0

        ' Para sistema, só vale o lançamento, e não tem retrição
        If mblnAdministrador Then
            mblnUsuarioTemRestricoes = False
            Exit Sub
        End If

        ' Carrega as restrições que o usuário pode ter
        rs = mdb.ExecuteDataSet("SELECT * FROM UsuariosRestricoes WHERE UsuarioID=" & UsuarioID & " ORDER BY AreaRestricao", True, Nothing)

        ' Se não tiver, beleza, sem retrições mesmo
        If rs.RecordCount = 0 Then
            mblnUsuarioTemRestricoes = False
            Exit Sub
        End If

        ' Guarda as informações de criticidade
        Do While Not rs.EOF
            ' A área a que se refere e a tabela com as informações de restrição
            l = CType(rs.FieldVal("AreaRestricao"), EAreaRestricao)
            mudtRestricaoAreas(l).PermitirTodosComExcecao = CType(rs.FieldVal("PermitirTodosComExcecao"), Boolean)

            ' Descobre quantos códigos podem estar envolvidos...
            rs2 = mdb.ExecuteDataSet("SELECT * FROM UsuariosRestricoesCodigos WHERE UsuarioRestricaoID=" & rs.FieldVal("UsuarioRestricaoID") & " ORDER BY CodigoArea", True, Nothing)
            ' Se tem algum registro e maior que o atual... guarda...
            If Not rs2.EOF Then
                rs2.MoveLast()
                rs2.MoveFirst()
                If rs2.RecordCount - 1 > rc Then
                    ' Ajusta o ubound... e prossegue no carregamento....
                    rc = CType(rs2.RecordCount - 1, Short)
                    ' Remonta a matriz com o número de restrições máximo...
                    ReDim Preserve mlngRestricaoCodigos(EAreaRestricao._AreaRestricaoMax, rc)
                End If
            End If

            ' Carrega todos os códigos retornados
            a = -1
            Do While Not rs2.EOF
                a = a + 1
                mlngRestricaoCodigos(l, a) = CType(rs2.FieldVal("CodigoArea"), Integer)
                rs2.MoveNext()
            Loop
            ' Já login condicional ou não, não interessa
            mudtRestricaoAreas(l).AreaTemRestricao = (a >= 0)
            ' Se tiver restrição, vai ficar de acordo no fim de resturuo
            mudtRestricaoAreas(l).CodigosIdxFim = a

            ' Se tiver restrição na área, é restrição para quem tiver restrição
            If mudtRestricaoAreas(l).AreaTemRestricao Then mblnUsuarioTemRestricoes = True

            ' Próximo da área de restrição lançada
            rs.MoveNext()
        Loop

        ' Finalmente, monta a query de restrições
        MontarQueryRestricoes()
    End Sub

    '=========================================================================
    ' <addSection>
    '-------------------------------------------------------------------------
    ' Adiciona seção à matriz que será lida no VB
    '-------------------------------------------------------------------------
    ' Parâmetros:
    '-------------------------------------------------------------------------
    '   Name - Nome da seção
    '   SectionId - Número da seção
    '   list() - Lista que será avaliada pelo VB6
    '   Index - Índice atual para adicionar a seção
    '-------------------------------------------------------------------------
    ' </addSection>
    '=========================================================================
    Private Sub addSection(ByVal IdSecao As ESecoes, ByRef NomeSecao As String, ByRef list(,) As Object, ByRef Index As Integer)
        Index = Index + 1
        list(Index, 1) = IdSecao
        list(Index, 2) = NomeSecao
        list(Index, 3) = GetUserPermissions(IdSecao)
    End Sub

    '=====================================================================
    ' Monta as queries que pode ser retornadas para cada área de restrição
    '=====================================================================
    Private Sub MontarQueryRestricoes()
        Dim n As Short
        Dim strNot As String
        Dim strOr As String
        Dim strCampo As String
        Dim q As Integer

        ' Para cada área de restrição, monta a query necessária para
        ' aquela área específica
        For n = 1 To EAreaRestricao._AreaRestricaoMax
            ' Se a área não tem restrição, pula...
            If Not mudtRestricaoAreas(n).AreaTemRestricao Then Continue For

            ' Reinicia o retorno
            Dim msg As String = Nothing
            ' Se incluir com exceção, monta um NOT anterior ao IN
            ' Se não for com exceção, não inclui o NOT. Desta forma,
            ' incluindo com exceção, cria-se uma lista de exceção, mas
            ' flagando sem exceção, pode-se escolher uma lista específica
            ' de elementos que serão incluídos.
            If mudtRestricaoAreas(n).PermitirTodosComExcecao Then
                strNot = " Not"
            Else
                strNot = Nothing
            End If

            ' Monta a lista de códigos de restrição
            ' Para o setor o procedimento é um pouco diferente
            ' porque temos seção também na restrição
            If Not n = EAreaRestricao.Departamento Then
                Select Case n
                    Case EAreaRestricao.Empresa
                        strCampo = "f.Empresa"
                    Case EAreaRestricao.CentroCusto
                        strCampo = "f.CentroCusto"
                    Case EAreaRestricao.Cargo
                        strCampo = "f.CodCargo"
                End Select
                strOr = Nothing
                For q = 0 To mudtRestricaoAreas(n).CodigosIdxFim
                    msg = msg & strOr & mlngRestricaoCodigos(n, q)
                    strOr = ","
                Next
                msg = " (" & strCampo & strNot & " In (" & msg & ")) "
            Else
                strCampo = "f.CodDepto"
                strOr = Nothing
                For q = 0 To mudtRestricaoAreas(n).CodigosIdxFim
                    Dim k = mlngRestricaoCodigos(n, q)
                    If IsCodSecao(k) Then
                        msg = msg & strOr & strCampo & "=" & k
                    Else
                        msg = msg & strOr & strCampo & " Between " & k & " And " & GetCodDeptoFim(k)
                    End If
                    strOr = " OR "
                Next
                msg = strNot & " (" & msg & ") "
            End If

            ' Guarda a queyr para uso
            mudtRestricaoAreas(n).Query = msg
        Next

        ' Conclui com uma única query para todos os itens
        mstrUserRestrictionsQuery = Nothing
        strOr = Nothing
        For n = 1 To EAreaRestricao._AreaRestricaoMax
            If Len(mudtRestricaoAreas(n).Query) > 0 Then
                mstrUserRestrictionsQuery = mstrUserRestrictionsQuery & strOr & mudtRestricaoAreas(n).Query
                strOr = " AND "
            End If
        Next
    End Sub
#End Region

End Class
