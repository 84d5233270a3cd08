''' <summary>
''' Decides, for each eSocial event type, which companies, departments, rubrics, schedules,
''' positions or employees to send. Items to send go into guia.Filtro, and every candidate, sent or
''' not, is also reported through guia.FiltroPersonalizavelAdd. The shared constructor builds, once,
''' a registry of tables and compared columns per event. CompararHistoria uses that registry to test
''' whether a record differs from its newest history row. StatusDoEvento classifies a record from
''' earlier messages and their batch status, and the DeveEnviar functions combine both answers. SQL
''' fragments come from the selected companies, the competence and the main form's selection
''' dropdown.
''' </summary>
Friend Class FiltroXml

  '+--------------------------------------------------------------------------+
  '| Classe...: TabelaCampos                                                  |
  '|                                                                          |
  '| Objetivo.: Define qual é o nome de uma tabela dentro do software, o      |
  '|            campo id dessa tabela dentro da história, e todos campos     |
  '|            dessa tabela (dentro da história) que serão comparados para  |
  '|            o envio ao eSocial.                                           |
  '+--------------------------------------------------------------------------+
  Private Class TabelaCampos
    ''' <summary>
    ''' Key used by CompararHistoria and CamposPorTabela.
    ''' </summary>
    Public ReadOnly Property NomeTabela As String
    ''' <summary>
    ''' Column that identifies a row. CompararHistoria uses it in the WHERE clause of both the
    ''' current-table query and the history-table query, matching it against the numeric id passed
    ''' in.
    ''' </summary>
    Public ReadOnly Property NomeCampoId As String
    ''' <summary>
    ''' Physical table to query when it differs from NomeTabela. The history table is this name with
    ''' "Historia" appended, so RubricasGeral and RubricasFerias both read Eventos and
    ''' EventosHistoria by Codigo.
    ''' </summary>
    Public ReadOnly Property NomeTabelaReal As String
    ''' <summary>
    ''' Columns compared between the current row and its newest history row; one differing column
    ''' marks the record as changed. The shared constructor stores this very list instance in
    ''' sCamposPorTabela the first time its table name is seen. Later additions to it therefore show
    ''' through CamposPorTabela until a union replaces that entry.
    ''' </summary>
    Public ReadOnly Property Campos As List(Of String)

    ''' <summary>
    ''' When the third argument is omitted, CompararHistoria's IsNullOrEmpty test makes it query
    ''' NomeTabela itself. Campos starts empty and the shared constructor fills it.
    ''' </summary>
    Public Sub New(nomeTabela As String, nomeCampoId As String, Optional nomeTabelaReal As String = "")
      Me.NomeTabela = nomeTabela
      Me.NomeCampoId = nomeCampoId
      Me.NomeTabelaReal = nomeTabelaReal
      Me.Campos = New List(Of String)
    End Sub
  End Class

  '+--------------------------------------------------------------------------+
  '| Classe...: TabelasCampos                                                 |
  '|                                                                          |
  '| Objetivo.: Representa todas tabelas e campos que serão comparados em um  |
  '|            determinado tipo de evento do eSocial.                        |
  '|            Utiliza uma coleção de objetos TabelaCampos para montar a     |
  '|            coleção de TabelasCampos.                                     |
  '+--------------------------------------------------------------------------+
  Private Class TabelasCampos
    Inherits Dictionary(Of String, TabelaCampos)
  End Class

  '+--------------------------------------------------------------------------+
  '| Classe...: TabelasCamposPorEvento                                        |
  '|                                                                          |
  '| Objetivo.: Representa todas tabelas e campos de todos tipos de evento    |
  '|            do eSocial.                                                   |
  '|            Utiliza uma coleção de objetos TabelasCampos para montar a    |
  '|            coleção de coleção de tipo de evento.                         |
  '+--------------------------------------------------------------------------+
  Private Class TabelasCamposPorEvento
    Inherits Dictionary(Of EsocialTipoEvento, TabelasCampos)
  End Class

  ''' <summary>
  ''' Registry keyed by event type, then by logical table name, and filled only by the shared
  ''' constructor. CompararHistoria indexes it directly, so asking for an event or a table not
  ''' registered here throws KeyNotFoundException rather than returning a result.
  ''' </summary>
  Private Shared sTabelasCamposPorEvento As TabelasCamposPorEvento = New TabelasCamposPorEvento
  ''' <summary>
  ''' Union of the compared columns per table name across all events, built at the end of the shared
  ''' constructor. For "Empresas", the 16 InicioTabelas columns plus six new ones from S-1005 and
  ''' three from S-1020 give 25 distinct names. Shared names such as TipoIdent appear only once.
  ''' </summary>
  Private Shared sCamposPorTabela As New Dictionary(Of String, List(Of String))

  ''' <summary>
  ''' NaoExisteHistoria covers both a missing current row and a current row with no history row.
  ''' Callers act only on AtualDiferenteDeHistoria, so both of those cases count as unchanged.
  ''' </summary>
  Private Enum CompararHistoriaResultado
    NaoExisteHistoria
    AtualDiferenteDeHistoria
    AtualIgualHistoria
  End Enum

  ''' <summary>
  ''' Result of StatusDoEvento, derived from the message records stored for a record and the status
  ''' of their batch.
  ''' </summary>
  Public Enum StatusEventoEsocial
    NaoEnviado
    EnviadoMasNaoProcessado
    Aceito
    Recusado
  End Enum

  ''' <summary>
  ''' Runs once, before the first use of any shared member. Each event block starts a fresh
  ''' TabelasCampos, registers its tables, then adds the block under its event key. A repeated table
  ''' name within a block, or a repeated event key, makes Dictionary.Add throw. That fails type
  ''' initialization, and every later use of the class then throws TypeInitializationException.
  ''' </summary>
  Shared Sub New()
    Dim tabsCampos As TabelasCampos
    Dim tabCampos As TabelaCampos

    '-------------------------
    ' InicioTabelas
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Empresas:
    tabCampos = New TabelaCampos("Empresas", "Empresa")
    tabCampos.Campos.Add("TipoIdent")
    tabCampos.Campos.Add("Identificacao")
    tabCampos.Campos.Add("Nome")
    tabCampos.Campos.Add("ClassificacaoTrib")
    tabCampos.Campos.Add("NatJuridica")
    tabCampos.Campos.Add("TipoCooperativa")
    tabCampos.Campos.Add("TipoConstrutora")
    tabCampos.Campos.Add("TipoDesoneracao")
    tabCampos.Campos.Add("TipoRegEletronico")
    tabCampos.Campos.Add("EntidadeEducativa")
    tabCampos.Campos.Add("EmpresaDeTrabTemp")
    tabCampos.Campos.Add("Contato")
    tabCampos.Campos.Add("CPFContato")
    tabCampos.Campos.Add("DDD")
    tabCampos.Campos.Add("Telefone")
    tabCampos.Campos.Add("Email")
    ' Within one event a table name is a unique key; CompararHistoria looks tables up by it.
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' InicioTabelas, S-1005 and S-1020 each register "Empresas" with a different column set.
    ' Lookups are per event, so a change counts for an event only if it touches that event's
    ' columns.
    sTabelasCamposPorEvento.Add(EsocialTipoEvento.InicioTabelas, tabsCampos)

    '-------------------------
    ' S-1005: Tabelas
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Empresas:
    tabCampos = New TabelaCampos("Empresas", "Empresa")
    tabCampos.Campos.Add("TipoIdent")
    tabCampos.Campos.Add("Identificacao")
    tabCampos.Campos.Add("CNAE")
    tabCampos.Campos.Add("IndAcTrab")
    tabCampos.Campos.Add("IndFAP")
    tabCampos.Campos.Add("TipoCaepf")
    tabCampos.Campos.Add("TipoControlePonto")
    tabCampos.Campos.Add("TipoContrAprendiz")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' Departamentos:
    tabCampos = New TabelaCampos("Departamentos", "CodDepto")
    tabCampos.Campos.Add("TipoIdent")
    tabCampos.Campos.Add("Ident")
    tabCampos.Campos.Add("CnaePrep")
    tabCampos.Campos.Add("AliqRat")
    tabCampos.Campos.Add("Fap")
    tabCampos.Campos.Add("TipoCaepf")
    tabCampos.Campos.Add("TipoControlePonto")
    tabCampos.Campos.Add("TipoContrAprendiz")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' FiltrarEvento's S-1005 and S-1020 branches ask DeveEnviarTabelaAoEsocial about both
    ' "Empresas" and "Departamentos", so both entries must stay registered under these events.
    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S1005, tabsCampos)

    '-------------------------
    ' S-1010: Rubricas
    '-------------------------
    tabsCampos = New TabelasCampos

    ' RubricasGeral:
    tabCampos = New TabelaCampos("RubricasGeral", "Codigo", "Eventos")
    ' Both rubric entries read Eventos (the third constructor argument) by Codigo and differ only
    ' in the columns they compare. FiltrarEvento asks for "RubricasGeral" for every rubric, and
    ' for "RubricasFerias" only when FeriasNatRubrica is above zero.
    tabCampos.Campos.Add("Nome")
    tabCampos.Campos.Add("TipoRubrica")
    tabCampos.Campos.Add("NatRubrica")
    tabCampos.Campos.Add("CodIncidContrPrevid")
    tabCampos.Campos.Add("CodIncidIrrf")
    tabCampos.Campos.Add("CodIncidFgts")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' RubricasFerias:
    tabCampos = New TabelaCampos("RubricasFerias", "Codigo", "Eventos")
    tabCampos.Campos.Add("Nome")
    tabCampos.Campos.Add("TipoRubrica")
    tabCampos.Campos.Add("FeriasNatRubrica")
    tabCampos.Campos.Add("FeriasCodIncidIrrf")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S1010, tabsCampos)

    '-------------------------
    ' S-1020: Lotações
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Empresas:
    tabCampos = New TabelaCampos("Empresas", "Empresa")
    tabCampos.Campos.Add("TipoIdent")
    tabCampos.Campos.Add("Identificacao")
    tabCampos.Campos.Add("TipoLotacaoTrib")
    tabCampos.Campos.Add("FPAS")
    tabCampos.Campos.Add("CodTerc")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' Departamentos:
    tabCampos = New TabelaCampos("Departamentos", "CodDepto")
    ' These names differ from the Empresas block (Ident, Fpas, CodTercs). Each one must exist in
    ' both Departamentos and DepartamentosHistoria, because CompararHistoria reads it from both
    ' rows.
    tabCampos.Campos.Add("TipoIdent")
    tabCampos.Campos.Add("Ident")
    tabCampos.Campos.Add("TipoLotacaoTrib")
    tabCampos.Campos.Add("Fpas")
    tabCampos.Campos.Add("CodTercs")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S1020, tabsCampos)

    '-------------------------
    ' S-1030: Cargos / Empregos Públicos
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Cargos:
    tabCampos = New TabelaCampos("Cargos", "Cargo")
    ' Cargos is compared on description and CBO only, so edits to its other columns never make
    ' S-1030 resend a position.
    tabCampos.Campos.Add("Descricao")
    tabCampos.Campos.Add("CBO")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S1030, tabsCampos)

    '-------------------------
    ' S-1050: Horários
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Horarios:
    tabCampos = New TabelaCampos("Horarios", "CodHorario")
    ' The S-1050 entry for Horarios compares only the journey entry, journey exit and flexibility
    ' columns.
    tabCampos.Campos.Add("EntradaJornada")
    tabCampos.Campos.Add("SaidaJornada")
    tabCampos.Campos.Add("HorarioFlexivel")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' HorariosIntervalos:
    tabCampos = New TabelaCampos("HorariosIntervalos", "CodHorario")
    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S1050, tabsCampos)

    '-------------------------
    ' S-2205: Alteração Cadastral
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Funcionarios:
    tabCampos = New TabelaCampos("Funcionarios", "FuncionarioID")
    ' S-2205 registers five tables. For this event, DeveEnviarAlteracaoFuncAoEsocial compares
    ' Funcionarios, FuncionarioDocumentos and FuncionarioEndereco by FuncionarioID. It also
    ' compares the address row found through FuncionarioEndereco.EnderecoID and one entry per
    ' dependent row.
    tabCampos.Campos.Add("InscrINSS")
    tabCampos.Campos.Add("Nome")
    tabCampos.Campos.Add("NomeSocial")
    tabCampos.Campos.Add("Sexo")
    tabCampos.Campos.Add("Raca")
    tabCampos.Campos.Add("EstCivil")
    tabCampos.Campos.Add("Instrucao")
    tabCampos.Campos.Add("Nascimento")
    tabCampos.Campos.Add("Nacionalidade")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' FuncionarioDocumentos:
    tabCampos = New TabelaCampos("FuncionarioDocumentos", "FuncionarioID")
    tabCampos.Campos.Add("PIS")
    tabCampos.Campos.Add("EstrangeiroPaisOrigem")
    tabCampos.Campos.Add("CodMunicipioNascimento")
    tabCampos.Campos.Add("UFNaturalidade")
    tabCampos.Campos.Add("NomeMae")
    tabCampos.Campos.Add("NomePai")
    tabCampos.Campos.Add("CartProf")
    tabCampos.Campos.Add("CartProfSerie")
    tabCampos.Campos.Add("CartProfUF")
    tabCampos.Campos.Add("RicNr")
    tabCampos.Campos.Add("RicOrgaoEmissor")
    tabCampos.Campos.Add("RicDtExpedicao")
    tabCampos.Campos.Add("RG")
    tabCampos.Campos.Add("RGOrgaoExpedidor")
    tabCampos.Campos.Add("RGEmissao")
    tabCampos.Campos.Add("RneNr")
    tabCampos.Campos.Add("RneOrgaoEmissor")
    tabCampos.Campos.Add("RneDtExpedicao")
    tabCampos.Campos.Add("OcNr")
    tabCampos.Campos.Add("OcOrgaoEmissor")
    tabCampos.Campos.Add("OcDtExpedicao")
    tabCampos.Campos.Add("OcDtValidade")
    tabCampos.Campos.Add("CNHNumero")
    tabCampos.Campos.Add("CNHUF")
    tabCampos.Campos.Add("CNHVencimento")
    tabCampos.Campos.Add("CNHCategoria")
    tabCampos.Campos.Add("EstrangeiroClassif")
    tabCampos.Campos.Add("EstrangeiroDtChegada")
    tabCampos.Campos.Add("EstrangeiroCasadoNoBrasil")
    tabCampos.Campos.Add("EstrangeiroFilhosNoBrasil")
    tabCampos.Campos.Add("Deficiencia")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' FuncionarioEndereco
    tabCampos = New TabelaCampos("FuncionarioEndereco", "FuncionarioID")
    tabCampos.Campos.Add("DddTelefone")
    tabCampos.Campos.Add("Telefone")
    tabCampos.Campos.Add("DddCelular")
    tabCampos.Campos.Add("Celular")
    tabCampos.Campos.Add("EMail")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' Enderecos:
    tabCampos = New TabelaCampos("Enderecos", "EnderecoID")
    ' Enderecos is registered under both S-2205 and S-2306 with different column sets.
    ' TipoLogradouro and Complemento count as changes only for S-2205.
    tabCampos.Campos.Add("TipoLogradouro")
    tabCampos.Campos.Add("Logradouro")
    tabCampos.Campos.Add("PosicaoDeterminante")
    tabCampos.Campos.Add("Complemento")
    tabCampos.Campos.Add("Bairro")
    tabCampos.Campos.Add("CEP")
    tabCampos.Campos.Add("CodMunicipio")
    tabCampos.Campos.Add("UF")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' FuncionarioDependentes:
    tabCampos = New TabelaCampos("FuncionarioDependentes", "FuncionarioDependenteID")
    ' Dependents are keyed by their own FuncionarioDependenteID, so each dependent row is compared
    ' separately with its own history.
    tabCampos.Campos.Add("Tipo")
    tabCampos.Campos.Add("Nome")
    tabCampos.Campos.Add("Nascimento")
    tabCampos.Campos.Add("Identificacao")
    tabCampos.Campos.Add("DependIRRF")
    tabCampos.Campos.Add("DependSalFam")
    tabCampos.Campos.Add("IncapTrabalho")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S2205, tabsCampos)

    '-------------------------
    ' S-2206: Alteração Contratual
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Funcionarios:
    tabCampos = New TabelaCampos("Funcionarios", "FuncionarioID")
    ' For S-2206, Funcionarios is compared on contract columns, while the S-2205 entry for the
    ' same table compares personal data. A change to Nome therefore triggers only S-2205.
    tabCampos.Campos.Add("RegimeJornada")
    tabCampos.Campos.Add("Vinculo")
    tabCampos.Campos.Add("Sindicato")
    tabCampos.Campos.Add("CodCargo")
    tabCampos.Campos.Add("CategTrabalhadorEsocial")
    tabCampos.Campos.Add("TipoSalario")
    tabCampos.Campos.Add("CategoriaTrabalhador")
    tabCampos.Campos.Add("ContrExp")
    tabCampos.Campos.Add("ProrExp")
    tabCampos.Campos.Add("Horario")
    tabCampos.Campos.Add("HorasSemana")
    tabCampos.Campos.Add("TrabalhoParcial")
    tabCampos.Campos.Add("Sindicalizado")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' Horarios:
    tabCampos = New TabelaCampos("Horarios", "CodHorario")
    ' Registered because DeveEnviarAlteracaoFuncAoEsocial also compares the employee's schedule
    ' row under S-2206. These two columns differ from the ones S-1050 compares for the same table.
    tabCampos.Campos.Add("TipoJornada")
    tabCampos.Campos.Add("DescComposicao")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S2206, tabsCampos)

    '-------------------------
    ' S-2306: Alteração Contratual Trab TSV
    '-------------------------
    tabsCampos = New TabelasCampos

    ' Funcionarios:
    tabCampos = New TabelaCampos("Funcionarios", "FuncionarioID")
    ' For S-2306, only these four Funcionarios columns count as a change.
    tabCampos.Campos.Add("CategTrabalhadorEsocial")
    tabCampos.Campos.Add("Vinculo")
    tabCampos.Campos.Add("CodCargo")
    tabCampos.Campos.Add("TipoSalario")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' FuncionarioEstagiario:
    tabCampos = New TabelaCampos("FuncionarioEstagiario", "FuncionarioID")
    ' These columns are registered for S-2306 and flow into CamposPorTabela. The address rows
    ' compared for S-2306 are found through this table's InstEnsinoEnderecoId and
    ' AgntIntegEnderecoId columns.
    tabCampos.Campos.Add("NatEstagio")
    tabCampos.Campos.Add("NivEstagio")
    tabCampos.Campos.Add("AreaAtuacao")
    tabCampos.Campos.Add("NrApolice")
    tabCampos.Campos.Add("VlrBolsa")
    tabCampos.Campos.Add("DtPrevTermino")
    tabCampos.Campos.Add("CnpjInstEnsino")
    tabCampos.Campos.Add("NomeInstEnsino")
    tabCampos.Campos.Add("CnpjAgntInteg")
    tabCampos.Campos.Add("NomeAgntInteg")
    tabCampos.Campos.Add("CpfSupervisor")
    tabCampos.Campos.Add("NomeSupervisor")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    ' Enderecos
    tabCampos = New TabelaCampos("Enderecos", "EnderecoID")
    tabCampos.Campos.Add("Logradouro")
    tabCampos.Campos.Add("PosicaoDeterminante")
    tabCampos.Campos.Add("Bairro")
    tabCampos.Campos.Add("CEP")
    tabCampos.Campos.Add("CodMunicipio")
    tabCampos.Campos.Add("UF")
    tabsCampos.Add(tabCampos.NomeTabela, tabCampos)

    sTabelasCamposPorEvento.Add(EsocialTipoEvento.S2306, tabsCampos)

    '-------------------------
    ' Obter campos por tabela, independente do tipo envio
    ' É usado para montar a guia para filtragem dos campos.
    '-------------------------
    For Each tabsCampos In sTabelasCamposPorEvento.Values
      ' Merges the column lists of every event for each table name. The enumeration order of
      ' Values only affects the order of names in a merged list, not which names it holds.
      For Each tabCampos In tabsCampos.Values
        If Not sCamposPorTabela.ContainsKey(tabCampos.NomeTabela) Then
          ' The first occurrence stores the event's own list instance, not a copy.
          sCamposPorTabela.Add(tabCampos.NomeTabela, tabCampos.Campos)
        Else
          ' Enumerable.Union keeps first-seen order and drops duplicates using the default string
          ' comparer, which is case-sensitive. The result is a new list that replaces the stored
          ' one.
          sCamposPorTabela(tabCampos.NomeTabela) = Enumerable.ToList(Enumerable.Union(sCamposPorTabela(tabCampos.NomeTabela), tabCampos.Campos))
        End If
      Next
    Next
  End Sub

  ''' <summary>
  ''' Returns the stored list itself, so a caller that modifies it changes what later calls see. An
  ''' unregistered table name throws KeyNotFoundException.
  ''' </summary>
  Public Shared Function CamposPorTabela(nomeTabela As String) As List(Of String)
    Return sCamposPorTabela(nomeTabela)
  End Function

  ''' <summary>
  ''' Fills guia.Filtro with the items to send for guia.TipoEvento, and reports every candidate with
  ''' its deveEnviar flag through guia.FiltroPersonalizavelAdd. exclusaoS3000 switches to building
  ''' S-3000 exclusions of accepted events. rotinaAnual selects the annual rather than the monthly
  ''' payroll messages. filtroPersonalizavel widens the SST and absence date windows so that records
  ''' already reported are listed as well. Returns True on every path that completes.
  ''' </summary>
  Public Shared Function FiltrarEvento(guia As GuiaMensageriaEvento, exclusaoS3000 As Boolean, rotinaAnual As Boolean, filtroPersonalizavel As Boolean) As Boolean
    Dim dtTabIniValid As Date
    Dim idEsocialMsgEvento As Integer
    Dim dtCovid As Date, dtIniAfast As Date, dtFimAfast As Date, dtAdmissaoConv As Date
    Dim matriculaEvento As Integer
    Dim codEmpresa As Short
    Dim listaEmpresas As String, condEmpresas As String, condAtividade As String
    Dim condComVinculo As String, condSemVinculo As String, condRescisao As String
    Dim rs As IRecordset
    Dim filt As ItemFiltro
    Dim tabIniValid As String = Nothing
    Dim tipoOperacao As XmlTipoOperacaoEvento
    Dim deveEnviar As Boolean
    Dim funcId As Integer
    Dim nrRecibo As String
    Dim descRegistroWelralix As String
    Dim statusEvento As StatusEventoEsocial

    ' The selected companies are joined without quotes and interpolated into the IN (...) clauses
    ' below.
    listaEmpresas = String.Join(",", MyApp.EmpregadorSelecionado.ListaEmpresasSelecionadas)
    ' Every status lookup uses this representative company code, not the Empresa of the row being
    ' tested, because messages are looked up under that code.
    codEmpresa = guia.CodEmpresaRepresentante
    ' condEmpresas opens the WHERE clause, so every fragment appended after it must start with
    ' AND. That is why MontarConsultaSelecao is called with False throughout.
    condEmpresas = $" WHERE f.Empresa IN ({listaEmpresas})"
    condAtividade = MontarConsultaAtividade()
    ' Rows with TipoSalario 4, 5 or 7 are left out of the events built on this fragment: S-2200,
    ' S-2206, S-2250, S-2298 and S-2299.
    condComVinculo = " AND (f.TipoSalario <> 4" &
                     " AND f.TipoSalario <> 5" &
                     " AND f.TipoSalario <> 7)"
    ' The reverse of condComVinculo, widened to any CategTrabalhadorEsocial whose first character
    ' compares as text at or above "7". S-2300, S-2306 and S-2399 use it. Each of them still
    ' drops, row by row, any category that FuncHelper.TrabalhadorComVinculo accepts.
    condSemVinculo = " AND ((f.TipoSalario = 4" &
                     " OR f.TipoSalario = 5" &
                     " OR f.TipoSalario = 7)" &
                     " OR (Left(f.CategTrabalhadorEsocial, 1) >= 7))"

    ' Exclusion mode lists one item per employee or per company. Only items whose stored event of
    ' this type is accepted are sent, and each carries that event's receipt and message id so the
    ' exclusion can point at it.
    If exclusaoS3000 Then
      Dim tipoEvento As EsocialTipoEvento = guia.TipoEvento
      nrRecibo = Nothing
      descRegistroWelralix = Nothing

      Select Case tipoEvento
        ' Relies on the numeric order of the enum. Values from InicioPeriodicos to S1210, and
        ' every value from InicioNaoPeriodicos up, are handled per employee. Any other value, such
        ' as table events and the company-level periodic ones, falls to the single company item
        ' below.
        Case EsocialTipoEvento.InicioPeriodicos To EsocialTipoEvento.S1210, Is >= EsocialTipoEvento.InicioNaoPeriodicos
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            funcId = CInt(rs.FieldVal("FuncionarioID"))
            ' Reset for each employee because StatusDoEvento writes the receipt and description
            ' back only when it finds an accepted event.
            nrRecibo = Nothing
            descRegistroWelralix = Nothing
            deveEnviar = (StatusDoEvento(codEmpresa, tipoEvento, funcId, nrRecibo, idEsocialMsgEvento, , descRegistroWelralix, rotinaAnual) = StatusEventoEsocial.Aceito)

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.ExclusãoS3000
            filt.IdEsocialMsgEvento = idEsocialMsgEvento
            filt.NrReciboEvento = nrRecibo
            filt.RotinaAnual = rotinaAnual
            If deveEnviar Then guia.Filtro.Add(filt)

            ' When no accepted event supplied a description, one is built from the employee row.
            If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, Nothing)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviar)
            rs.MoveNext()
          Loop

        Case Else
          ' Company-level events use the representative company code as IdRegistroWelralix, as the
          ' S-1280 branch further down also does.
          funcId = codEmpresa
          deveEnviar = (StatusDoEvento(codEmpresa, tipoEvento, funcId, nrRecibo, idEsocialMsgEvento, , descRegistroWelralix, rotinaAnual) = StatusEventoEsocial.Aceito)

          filt = New ItemFiltro()
          filt.IdRegistroWelralix = funcId
          filt.TipoOperacao = XmlTipoOperacaoEvento.ExclusãoS3000
          filt.IdEsocialMsgEvento = idEsocialMsgEvento
          filt.NrReciboEvento = nrRecibo
          filt.RotinaAnual = rotinaAnual
          If deveEnviar Then guia.Filtro.Add(filt)

          ' Without a stored description, FolhaHelper builds one from the guide and the routine
          ' type.
          If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FolhaHelper.DescRegistro(guia, rotinaAnual)
          guia.FiltroPersonalizavelAdd(filt, "Empresas", descRegistroWelralix, deveEnviar)
      End Select

      Return True
    Else
      ' Table events (ordinals below InicioPeriodicos) need a validity start. It is the mandatory
      ' start date while no event of this type has a receipt for the company, and the current
      ' competence date after that. The Date feeds DeveEnviarTabelaAoEsocial, and its period
      ' string is stored on each item.
      If guia.TipoEvento < EsocialTipoEvento.InicioPeriodicos Then
        If IsPrimeiroEnvioEvento(codEmpresa, guia.TipoEvento) Then
          dtTabIniValid = MyApp.EmpregadorSelecionado.DtInicioObrigatoriedadeEsocial
        Else
          dtTabIniValid = MyApp.Competencia.Data
        End If
        tabIniValid = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(dtTabIniValid)
      End If

      Dim codDeptoIni As Integer, codDeptoFim As Integer
      Dim rsFunc As AdoNetRecordset
      Dim rsTomador As AdoNetRecordset
      Dim codHorario As Integer
      Dim rsComposicao As AdoNetRecordset
      Dim horariosPai As List(Of Integer)
      Dim listaHorarios As String
      Dim nrReciboPreliminar As String
      Dim nrReciboAdmissao As String
      Dim dtAlteracao As Date
      Dim dtProcessamento As Date
      Dim dtUltimoAfast As Date
      Dim dtExportacao As Date
      Dim rsAfast As AdoNetRecordset

      Select Case guia.TipoEvento
        Case EsocialTipoEvento.InicioTabelas
          ' InicioTabelas produces a single item for the representative company. The "{0:000}"
          ' format pads the code, so company 7 is shown as "007-" followed by the company name.
          deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Empresas", codEmpresa, tipoOperacao, dtTabIniValid)
          filt = New ItemFiltro With {.IdRegistroWelralix = codEmpresa, .TipoOperacao = tipoOperacao, .TabIniValid = tabIniValid}
          If deveEnviar Then guia.Filtro.Add(filt)
          guia.FiltroPersonalizavelAdd(filt, "Empresas", String.Format("{0:000}-{1}", codEmpresa, MyApp.EmpregadorSelecionado.NomeEmpresa), deveEnviar)

        Case EsocialTipoEvento.S1005
          ' Every selected company not marked NaoEnviarAoEsocial is a candidate. Each is tested
          ' against the S-1005 "Empresas" columns.
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Empresas" &
                                       $" WHERE Empresa IN ({listaEmpresas})" &
                                       $" AND NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " ORDER BY Identificacao, Matriz, Empresa", True, Nothing)
          Do While Not rs.EOF
            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Empresas", CInt(rs.FieldVal("Empresa")), tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("Empresa"))
            ' SubTabelaWelralix tells company items (1) from department items (2) within the same
            ' event.
            filt.SubTabelaWelralix = 1
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Empresas", String.Format("{0:000}-{1}", rs.FieldVal("Empresa"), rs.FieldVal("Nome")), deveEnviar)
            rs.MoveNext()
          Loop

          ' Departments are not restricted to the selected companies. Section codes are skipped,
          ' and a department must be both a lotação and an estabelecimento according to TabHelper.
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Departamentos" &
                                       $" WHERE NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " ORDER BY CodDepto, Ident", True, Nothing)
          Do While Not rs.EOF
            If modDepto.IsCodSecao(CInt(rs.FieldVal("CodDepto"))) Then
              rs.MoveNext()
              Continue Do
            End If
            If Not TabHelper.DeptoIsLotacao(rs) OrElse Not TabHelper.DeptoIsEstabelecimento(rs) Then
              rs.MoveNext()
              Continue Do
            End If

            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Departamentos", CInt(rs.FieldVal("CodDepto")), tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("CodDepto"))
            filt.SubTabelaWelralix = 2
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid

            ' A department counts only if at least one employee of the selected companies who
            ' passes condAtividade has a CodDepto inside the range modDepto gives for it.
            ' Otherwise the item is still listed, but not sent.
            codDeptoIni = modDepto.GetCodDepto(CInt(rs.FieldVal("CodDepto")))
            codDeptoFim = modDepto.GetCodDeptoFim(CInt(rs.FieldVal("CodDepto")))
            rsFunc = MyApp.db.ExecuteDataSet("SELECT TOP 1 f.FuncionarioID FROM Funcionarios As f" &
                                             condEmpresas &
                                             condAtividade &
                                             $" AND f.CodDepto BETWEEN {codDeptoIni} And {codDeptoFim}", True, Nothing)
            If rsFunc.RecordCount = 0 Then deveEnviar = False

            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Departamentos", String.Format("{0}-{1}", rs.FieldVal("Departamento"), rs.FieldVal("Nome")), deveEnviar)
            rs.MoveNext()
          Loop

        ' Only rubrics that have a name and a TipoRubrica above zero are candidates. Each can
        ' yield a general item and, when FeriasNatRubrica is above zero, a holiday item; both use
        ' the rubric code as IdRegistroWelralix.
        Case EsocialTipoEvento.S1010
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos" &
                                       $" WHERE NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " AND Nome <> '' AND TipoRubrica > 0 ORDER BY Codigo", True, Nothing)
          Do While Not rs.EOF
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("Codigo"))
            filt.TabIniValid = tabIniValid
            filt.TabRubrica = TabRubrica.Geral
            ' The item is passed before TipoOperacao is set so that StatusDoEvento can read
            ' TabRubrica and look only at general or only at holiday messages. tipoOperacao comes
            ' back ByRef and is copied onto the item afterwards.
            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "RubricasGeral", CInt(rs.FieldVal("Codigo")), tipoOperacao, dtTabIniValid, filt)
            filt.TipoOperacao = tipoOperacao
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Eventos", RubricasHelper.DescRegistro(CInt(rs.FieldVal("Codigo")), CStr(rs.FieldVal("Nome")), filt), deveEnviar)

            ' The holiday item repeats the same steps against "RubricasFerias", whose compared
            ' columns are the holiday ones.
            If CInt(rs.FieldVal("FeriasNatRubrica")) > 0 Then
              filt = New ItemFiltro()
              filt.IdRegistroWelralix = CInt(rs.FieldVal("Codigo"))
              filt.TabIniValid = tabIniValid
              filt.TabRubrica = TabRubrica.Ferias
              deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "RubricasFerias", CInt(rs.FieldVal("Codigo")), tipoOperacao, dtTabIniValid, filt)
              filt.TipoOperacao = tipoOperacao
              If deveEnviar Then guia.Filtro.Add(filt)
              guia.FiltroPersonalizavelAdd(filt, "Eventos", RubricasHelper.DescRegistro(CInt(rs.FieldVal("Codigo")), CStr(rs.FieldVal("Nome")), filt), deveEnviar)
            End If
            rs.MoveNext()
          Loop

        ' Unlike S-1005, this branch excludes companies whose TipoLotacaoTrib is '02'.
        Case EsocialTipoEvento.S1020
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Empresas" &
                                       $" WHERE Empresa IN ({listaEmpresas})" &
                                       $" And NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " And TipoLotacaoTrib <> '02' ORDER BY Identificacao, Matriz, Empresa", True, Nothing)
          Do While Not rs.EOF
            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Empresas", CInt(rs.FieldVal("Empresa")), tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("Empresa"))
            filt.SubTabelaWelralix = 1
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Empresas", String.Format("{0:000}-{1}", rs.FieldVal("Empresa"), rs.FieldVal("Nome")), deveEnviar)
            rs.MoveNext()
          Loop

          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Departamentos" &
                                       $" WHERE NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " ORDER BY CodDepto, Ident", True, Nothing)
          Do While Not rs.EOF
            If modDepto.IsCodSecao(CInt(rs.FieldVal("CodDepto"))) Then
              rs.MoveNext()
              Continue Do
            End If
            ' Only the lotação test applies here; S-1005 also requires the department to be an
            ' estabelecimento.
            If Not TabHelper.DeptoIsLotacao(rs) Then
              rs.MoveNext()
              Continue Do
            End If

            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Departamentos", CInt(rs.FieldVal("CodDepto")), tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("CodDepto"))
            filt.SubTabelaWelralix = 2
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid

            codDeptoIni = modDepto.GetCodDepto(CInt(rs.FieldVal("CodDepto")))
            codDeptoFim = modDepto.GetCodDeptoFim(CInt(rs.FieldVal("CodDepto")))
            rsFunc = MyApp.db.ExecuteDataSet("SELECT TOP 1 f.FuncionarioID FROM Funcionarios As f" &
                                             condEmpresas &
                                             condAtividade &
                                             $" AND f.CodDepto BETWEEN {codDeptoIni} And {codDeptoFim}", True, Nothing)
            ' With no employee in the range, a department can still qualify when the qiTomador
            ' module flag is on. TomLancamentos must then have an entry in the current competence
            ' with CodDepto in the range, joined to an employee who passes the same company and
            ' activity filters.
            If rsFunc.RecordCount = 0 Then
              If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiTomador) Then
                rsTomador = MyApp.db.ExecuteDataSet("SELECT TOP 1 tl.CodDepto FROM TomLancamentos AS tl INNER JOIN Funcionarios AS f ON f.FuncionarioID = tl.FuncionarioID" &
                                                    condEmpresas &
                                                    condAtividade &
                                                    " AND " & DbHelper.AnoMesToDbString("tl.DataCalculo", MyApp.Competencia.AnoMes, "=") &
                                                    $" AND tl.CodDepto BETWEEN {codDeptoIni} And {codDeptoFim}", True, Nothing)
                If rsTomador.RecordCount = 0 Then deveEnviar = False
              Else
                deveEnviar = False
              End If
            End If

            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Departamentos", String.Format("{0}-{1}", rs.FieldVal("Departamento"), rs.FieldVal("Nome")), deveEnviar)
            rs.MoveNext()
          Loop

        ' Inactive positions are skipped. An active one is sent only if some selected employee who
        ' passes condAtividade has that CodCargo.
        Case EsocialTipoEvento.S1030
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Cargos" &
                                       $" WHERE Inativo = {DbHelper.BooleanToDbString(False)}" &
                                       " ORDER BY Cargo", True, Nothing)
          Do While Not rs.EOF
            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Cargos", CInt(rs.FieldVal("Cargo")), tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("Cargo"))
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid

            rsFunc = MyApp.db.ExecuteDataSet("SELECT TOP 1 f.FuncionarioID FROM Funcionarios As f" &
                                             condEmpresas &
                                             condAtividade &
                                             String.Format(" AND f.CodCargo = {0}", CInt(rs.FieldVal("Cargo"))), True, Nothing)
            If rsFunc.RecordCount = 0 Then deveEnviar = False

            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Cargos", String.Format("{0:0000}-{1}", rs.FieldVal("Cargo"), rs.FieldVal("Descricao")), deveEnviar)
            rs.MoveNext()
          Loop

        ' A schedule is sent only if some employee works it directly or works a schedule built
        ' from it. Example: if HorariosComposicao lists schedule 12 as a day of schedules 30 and
        ' 31, listaHorarios becomes "30,31,12" and any employee on 30, 31 or 12 qualifies.
        Case EsocialTipoEvento.S1050
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Horarios" &
                                       $" WHERE NaoEnviarAoEsocial = {DbHelper.BooleanToDbString(False)}" &
                                       " ORDER BY CodHorario", True, Nothing)
          Do While Not rs.EOF
            codHorario = CInt(rs.FieldVal("CodHorario"))

            ' Horários que utilizam este horário em sua composição:
            rsComposicao = MyApp.db.ExecuteDataSet("SELECT DISTINCT CodHorarioPai FROM HorariosComposicao" &
                                                   $" WHERE CodHorarioDia = {codHorario}", True, Nothing)
            horariosPai = New List(Of Integer)(rsComposicao.RecordCount)
            Do While Not rsComposicao.EOF
              horariosPai.Add(CInt(rsComposicao("CodHorarioPai")))
              rsComposicao.MoveNext()
            Loop
            ' Adds the schedule itself unless it already appears as its own parent, so the IN list
            ' never repeats it.
            If Not horariosPai.Contains(codHorario) Then horariosPai.Add(codHorario)
            listaHorarios = String.Join(",", horariosPai)

            deveEnviar = DeveEnviarTabelaAoEsocial(codEmpresa, guia.TipoEvento, "Horarios", codHorario, tipoOperacao, dtTabIniValid)
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = codHorario
            filt.TipoOperacao = tipoOperacao
            filt.TabIniValid = tabIniValid

            rsFunc = MyApp.db.ExecuteDataSet("SELECT TOP 1 f.FuncionarioID FROM Funcionarios As f" &
                                             condEmpresas &
                                             condAtividade &
                                             $" AND f.Horario IN ({listaHorarios})", True, Nothing)
            If rsFunc.RecordCount = 0 Then deveEnviar = False

            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Horarios", String.Format("{0:000}-{1}", rs.FieldVal("CodHorario"), rs.FieldVal("DescHorario")), deveEnviar)
            rs.MoveNext()
          Loop

        ' Preliminary registrations consider employees admitted on or after the non-periodic start
        ' date. An accepted or pending event blocks sending; otherwise only an admission later
        ' than today is sent. nrRecibo is filled only when an accepted event exists.
        Case EsocialTipoEvento.InicioNaoPeriodicos
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.Admissao, f.CategTrabalhadorEsocial FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       $" AND f.Admissao >= {DbHelper.DateToDBString(guia.Empregador.DtInicioEsocialNaoPeriodicos)}" &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            funcId = CInt(rs.FieldVal("FuncionarioID"))
            nrRecibo = Nothing
            Select Case StatusDoEvento(codEmpresa, guia.TipoEvento, funcId, nrRecibo)
              Case StatusEventoEsocial.Aceito, StatusEventoEsocial.EnviadoMasNaoProcessado
                deveEnviar = False
              Case Else
                deveEnviar = (CDate(rs.FieldVal("Admissao")) > Today)
            End Select

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = CInt(rs.FieldVal("FuncionarioID"))
            filt.TipoOperacao = XmlTipoOperacaoEvento.RegistroPreliminar
            filt.NrReciboEvento = nrRecibo
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, String.Format(" [Admissão='{0:dd/MM/yyyy}']", CDate(rs.FieldVal("Admissao")))), deveEnviar)
            rs.MoveNext()
          Loop

        ' Admissions consider employees passing condComVinculo. The decision depends on the
        ' receipts of the preliminary registration and of the admission itself, not on
        ' CompararHistoria.
        Case EsocialTipoEvento.S2200
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial, f.NrReciboEsocial FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       condComVinculo &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            ' A category of zero skips the TrabalhadorComVinculo test, so such rows stay
            ' candidates.
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 Then
              If Not FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
                rs.MoveNext()
                Continue Do
              End If
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            nrReciboPreliminar = Nothing
            ' Both status calls are made only for the receipts they return ByRef. The preliminary
            ' receipt comes from InicioNaoPeriodicos, and the admission receipt from S-2200.
            StatusDoEvento(codEmpresa, EsocialTipoEvento.InicioNaoPeriodicos, funcId, nrReciboPreliminar)
            nrReciboAdmissao = Nothing
            StatusDoEvento(codEmpresa, EsocialTipoEvento.S2200, funcId, nrReciboAdmissao)

            deveEnviar = False
            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            ' Three cases. A preliminary receipt with no admission receipt sends the admission and
            ' points it at the preliminary one. With neither receipt, the item is sent only while
            ' the employee's NrReciboEsocial is empty. An existing admission receipt is not sent,
            ' but is kept on the item together with its origin.
            If Not String.IsNullOrEmpty(nrReciboPreliminar) AndAlso String.IsNullOrEmpty(nrReciboAdmissao) Then
              ' Possui registro preliminar, mas ainda não foi enviada a admissão:
              deveEnviar = True
              filt.NrReciboEvento = nrReciboPreliminar
              filt.OrigemRecibo = EsocialTipoEvento.InicioNaoPeriodicos
            ElseIf String.IsNullOrEmpty(nrReciboAdmissao) Then
              deveEnviar = (Len(CStr(rs.FieldVal("NrReciboEsocial"))) = 0)
            Else
              filt.NrReciboEvento = nrReciboAdmissao
              filt.OrigemRecibo = EsocialTipoEvento.S2200
            End If

            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        ' Alteration window: employees admitted after Opções.DtAlteracao are skipped, as are those
        ' with a rescission date strictly before it. A rescission on that very date still
        ' qualifies.
        Case EsocialTipoEvento.S2205
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.Admissao, f.DataRescisao, f.CategTrabalhadorEsocial FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            If CDate(rs.FieldVal("Admissao")) > Opções.DtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If
            If DataHora.TemData(CDate(rs.FieldVal("DataRescisao"))) AndAlso CDate(rs.FieldVal("DataRescisao")) < Opções.DtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            ' Compares the S-2205 tables against their newest history rows.
            deveEnviar = DeveEnviarAlteracaoFuncAoEsocial(codEmpresa, guia.TipoEvento, funcId)

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.AlteraçãoCadastral
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        Case EsocialTipoEvento.S2206
          rs = MyApp.db.ExecuteDataSet("SELECT * FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       condComVinculo &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 AndAlso Not FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            ' When FuncHelper.CovidAlteracaoSalario reports a case, the date it returns in dtCovid
            ' replaces Opções.DtAlteracao as the reference for the admission and rescission window
            ' below.
            If FuncHelper.CovidAlteracaoSalario(funcId, dtCovid) Then
              dtAlteracao = dtCovid
            Else
              dtAlteracao = Opções.DtAlteracao
            End If

            If CDate(rs.FieldVal("Admissao")) > dtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If
            If DataHora.TemData(CDate(rs.FieldVal("DataRescisao"))) AndAlso CDate(rs.FieldVal("DataRescisao")) < dtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If

            ' Experience contracts: the item is sent when the day after the experience period, or
            ' after its extension, falls in the current competence. Example: with ContrExp 45 and
            ' ProrExp 45, the days admission+46 and admission+91 are tested against
            ' MyApp.Competencia.AnoMes.
            deveEnviar = False
            ' Término do contrato de experiência ou de sua prorrogação na competência:
            If DataHora.AnoMes(DateAdd(DateInterval.Day, CInt(rs.FieldVal("ContrExp")) + 1, CDate(rs.FieldVal("Admissao")))) = MyApp.Competencia.AnoMes OrElse
               DataHora.AnoMes(DateAdd(DateInterval.Day, CInt(rs.FieldVal("ContrExp")) + CInt(rs.FieldVal("ProrExp")) + 1, CDate(rs.FieldVal("Admissao")))) = MyApp.Competencia.AnoMes Then
              deveEnviar = True
            End If
            ' A detected contractual change also sends, so either reason alone is enough.
            If DeveEnviarAlteracaoFuncAoEsocial(codEmpresa, guia.TipoEvento, funcId) Then deveEnviar = True

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.AlteraçãoContratual
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        Case EsocialTipoEvento.S2210
          ' S-2210, S-2220 and S-2240 share FiltrarEventoSst. They differ only in the employee
          ' condition and in the table and date column read.
          FiltrarEventoSst(guia, condEmpresas & condAtividade & MontarConsultaSelecao(False), "SstCat", "DtAcidente", filtroPersonalizavel)

        Case EsocialTipoEvento.S2220
          ' For S-2220, the personalizable list drops the activity condition entirely. Otherwise
          ' MontarConsultaAtividade(True) measures rescissions from the previous competence, so
          ' employees rescinded last month still appear.
          Dim condFuncSst As String = Nothing
          If filtroPersonalizavel Then
            condFuncSst = condEmpresas & MontarConsultaSelecao(False)
          Else
            condFuncSst = condEmpresas & MontarConsultaAtividade(True) & MontarConsultaSelecao(False)
          End If
          FiltrarEventoSst(guia, condFuncSst, "SstMonitSaude", "DtAso", filtroPersonalizavel)

        Case EsocialTipoEvento.S2240
          FiltrarEventoSst(guia, condEmpresas & condAtividade & MontarConsultaSelecao(False), "SstExpRisco", "DtInicioCondicao", filtroPersonalizavel)

        ' Absences: for each employee, the code finds the stored accepted S-2230 and derives the
        ' last absence date already reported. It then offers every HistAfastamentos row that
        ' starts or returns after the cut-off.
        Case EsocialTipoEvento.S2230
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial, f.Atividade, f.TipoAdmissao, f.AfastamentoInicio, f.AfastamentoFim FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            funcId = CInt(rs.FieldVal("FuncionarioID"))
            ' Reset because StatusDoEvento writes back the receipt, processing date and
            ' description only for an accepted event.
            nrRecibo = Nothing
            dtProcessamento = #1/1/1900#
            descRegistroWelralix = Nothing
            StatusDoEvento(codEmpresa, EsocialTipoEvento.S2230, funcId, nrRecibo, , dtProcessamento, descRegistroWelralix)
            ' The last reported date is the end date read from the accepted event, else its start
            ' date, else its processing date. With none of these, it falls back to the day before
            ' the non-periodic start date; the non-official start is used unless Atividade equals
            ' Atividade.Afastado. The converted admission date replaces it when that date is
            ' later.
            FuncHelper.ExtrairDatasAfast(descRegistroWelralix, dtIniAfast, dtFimAfast)

            ' Data do último afastamento enviado:
            If DataHora.TemData(dtFimAfast) Then
              dtUltimoAfast = dtFimAfast
            ElseIf DataHora.TemData(dtIniAfast) Then
              dtUltimoAfast = dtIniAfast
            ElseIf DataHora.TemData(dtProcessamento) Then
              dtUltimoAfast = dtProcessamento
            Else
              If CInt(rs.FieldVal("Atividade")) = Atividade.Afastado Then
                dtUltimoAfast = guia.Empregador.DtInicioEsocialNaoPeriodicos
              Else
                dtUltimoAfast = guia.Empregador.DtInicioEsocialOficialNaoPeriodicos
              End If
              ' Subtracting one day lets an absence that starts exactly on the fallback date pass
              ' the strict "greater than" tests below.
              dtUltimoAfast = dtUltimoAfast.AddDays(-1)
              FuncHelper.ConvTipoAdmissao(rs.FieldVal("TipoAdmissao"), funcId, , , , dtAdmissaoConv)
              If dtAdmissaoConv > dtUltimoAfast Then dtUltimoAfast = dtAdmissaoConv
            End If

            ' The personalizable list reaches back to the non-periodic start, so absences already
            ' reported are listed too. Otherwise only rows after the last reported date are read.
            If filtroPersonalizavel Then
              dtExportacao = guia.Empregador.DtInicioEsocialNaoPeriodicos
            Else
              dtExportacao = dtUltimoAfast
            End If

            ' A row qualifies when its start or its return date is strictly after dtExportacao. An
            ' absence that began earlier but returns later is therefore included for its return.
            rsAfast = MyApp.db.ExecuteDataSet("SELECT * FROM HistAfastamentos" &
                                              $" WHERE FuncionarioID = {funcId}" &
                                              $" And (Data > {DbHelper.DateToDBString(dtExportacao)}" &
                                              $" Or DataRetorno > {DbHelper.DateToDBString(dtExportacao)})" &
                                              " ORDER BY Data, DataRetorno", True, Nothing)
            If rsAfast.RecordCount <> 0 Then
              Do While Not rsAfast.EOF
                Dim dtIniEnvio As Date = #1/1/1900#
                Dim dtFimEnvio As Date = #1/1/1900#
                Dim dtAfast As Date = CDate(rsAfast("Data"))
                Dim dtRetorno As Date = CDate(rsAfast("DataRetorno"))
                Dim codMotAfast As String = CStr(rsAfast("codMotAfast"))

                ' Looks for an accepted S-2230 whose description mentions this row's start date or
                ' return date.
                GetEvento2230(codEmpresa, funcId, dtAfast, dtRetorno, nrRecibo, descRegistroWelralix)
                FuncHelper.ExtrairDatasAfast(descRegistroWelralix, dtIniAfast, dtFimAfast)

                ' Verifica se já foi enviado este afastamento:
                If DataHora.TemData(dtIniAfast) AndAlso dtIniAfast <> dtAfast Then
                  nrRecibo = Nothing
                  descRegistroWelralix = Nothing
                End If

                deveEnviar = False
                filt = New ItemFiltro()
                filt.IdRegistroWelralix = funcId
                filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
                filt.NrReciboEvento = nrRecibo

                ' The start is offered only when it is later than the last reported date and not
                ' too far ahead: up to 60 days after today for motive "15", no later than today
                ' otherwise. When the start is not offered, the return is cleared too. Example:
                ' last reported day D, absence from D+5 returning D+20, today D+30: both dates are
                ' offered.
                If dtAfast > dtUltimoAfast Then
                  If codMotAfast = "15" Then
                    If Not (dtAfast > Today.AddDays(60)) Then dtIniEnvio = dtAfast
                  Else
                    If Not (dtAfast > Today) Then dtIniEnvio = dtAfast
                  End If
                  If Not DataHora.TemData(dtIniEnvio) Then dtRetorno = #1/1/1900#
                End If
                ' When the start was already reported (on or before the last reported date), only
                ' a return after that date is offered.
                If dtRetorno > dtUltimoAfast Then dtFimEnvio = dtRetorno

                If DataHora.TemData(dtIniEnvio) OrElse DataHora.TemData(dtFimEnvio) Then
                  If DataHora.TemData(dtIniEnvio) Then filt.DataIniAfastamento = dtIniEnvio
                  If DataHora.TemData(dtFimEnvio) Then filt.DataFimAfastamento = dtFimEnvio
                  ' Even with dates to offer, the item is sent only while the HistAfastamentos row
                  ' has no IdEsocialMsgEvento.
                  If CInt(rsAfast("IdEsocialMsgEvento")) = 0 Then deveEnviar = True
                  If deveEnviar Then guia.Filtro.Add(filt)
                End If

                ' Items that are not sent show the row's full start and return dates rather than
                ' the partial dates computed for sending.
                If Not deveEnviar Then
                  filt.DataIniAfastamento = CDate(rsAfast("Data"))
                  filt.DataFimAfastamento = CDate(rsAfast("DataRetorno"))
                End If
                filt.DataAfastamentoListaDefinir(True, CDate(rsAfast("Data")))
                filt.DataAfastamentoListaDefinir(False, CDate(rsAfast("DataRetorno")))

                If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, FuncHelper.DescDatasAfast(filt))
                guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviar)
                rsAfast.MoveNext()
              Loop
            End If

            rs.MoveNext()
          Loop

        ' Notice periods: employees whose DataAvisoPrevio falls in the previous or current
        ' competence. They are sent unless the stored event is accepted or pending.
        Case EsocialTipoEvento.S2250
          rs = MyApp.db.ExecuteDataSet("Select f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial FROM Funcionarios As f" &
                                       condEmpresas &
                                       condAtividade &
                                       condComVinculo &
                                       " And (" & DbHelper.AnoMesToDbString("f.DataAvisoPrevio", MyApp.CompetenciaAnterior.AnoMes, "=") &
                                       " Or " & DbHelper.AnoMesToDbString("f.DataAvisoPrevio", MyApp.Competencia.AnoMes, "=") & ")" &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            funcId = CInt(rs.FieldVal("FuncionarioID"))
            statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, funcId)
            deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        ' Reintegrations in the current competence with TipoAdmissao '5'. Same status rule as
        ' S-2250.
        Case EsocialTipoEvento.S2298
          rs = MyApp.db.ExecuteDataSet("Select f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial FROM Funcionarios As f" &
                                       condEmpresas &
                                       condAtividade &
                                       condComVinculo &
                                       " And " & DbHelper.AnoMesToDbString("f.DtReintegracao", MyApp.Competencia.AnoMes, "=") &
                                       " And f.TipoAdmissao = '5'" &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            funcId = CInt(rs.FieldVal("FuncionarioID"))
            statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, funcId)
            deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        Case EsocialTipoEvento.S2299
          ' With a single employee selected, the competence filter on DataRescisao is dropped, so
          ' a rescission from any month can be sent. Otherwise only rescissions in the current
          ' competence are read.
          If GetSelecao() = SelecaoControl.SelecaoFunc.ApenasUm Then
            condRescisao = MontarConsultaSelecao(False)
          Else
            condRescisao = " AND " & DbHelper.AnoMesToDbString("f.DataRescisao", MyApp.Competencia.AnoMes, "=") &
                           MontarConsultaSelecao(False)
          End If

          ' This query fixes Atividade = 3 instead of using condAtividade.
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial, f.CodMovimentacao FROM Funcionarios As f" &
                                       condEmpresas &
                                       " AND f.Atividade = 3" &
                                       condComVinculo &
                                       condRescisao &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 AndAlso Not FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
              rs.MoveNext()
              Continue Do
            End If
            If CStr(rs.FieldVal("CodMovimentacao")) = "N1" Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            nrRecibo = Nothing
            descRegistroWelralix = Nothing
            statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, funcId, nrRecibo, , , descRegistroWelralix)
            deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)

            ' Desligamento enviado para outra matrícula (readmissão):
            FuncHelper.ExtrairMatricula(descRegistroWelralix, matriculaEvento)
            ' An accepted dismissal recorded under a different matrícula is treated as belonging
            ' to another contract. The item is sent again, without a receipt or a stored
            ' description. The matrícula is read from the accepted event's description by
            ' FuncHelper.ExtrairMatricula.
            If statusEvento = StatusEventoEsocial.Aceito AndAlso Not (matriculaEvento = CInt(rs.FieldVal("Matricula"))) Then
              deveEnviar = True
              descRegistroWelralix = ""
              nrRecibo = ""
            End If

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            filt.NrReciboEvento = nrRecibo
            If deveEnviar Then guia.Filtro.Add(filt)

            If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, Nothing)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviar)
            rs.MoveNext()
          Loop

        ' Workers without an employment bond: an accepted or pending event blocks sending.
        ' Otherwise the item is sent only while the employee's NrReciboEsocial is empty.
        Case EsocialTipoEvento.S2300
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial, f.NrReciboEsocial FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       condSemVinculo &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            ' Rows whose category TrabalhadorComVinculo accepts are dropped, even when
            ' condSemVinculo let them through by TipoSalario.
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 AndAlso FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            nrRecibo = Nothing
            descRegistroWelralix = Nothing
            Select Case StatusDoEvento(codEmpresa, guia.TipoEvento, funcId, nrRecibo, , , descRegistroWelralix)
              Case StatusEventoEsocial.Aceito, StatusEventoEsocial.EnviadoMasNaoProcessado
                deveEnviar = False
              Case Else
                deveEnviar = (Len(CStr(rs.FieldVal("NrReciboEsocial"))) = 0)
            End Select

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        ' Same window as S-2205, except that a rescission on Opções.DtAlteracao itself already
        ' excludes the employee.
        Case EsocialTipoEvento.S2306
          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.Admissao, f.CategTrabalhadorEsocial, f.DataRescisao FROM Funcionarios AS f" &
                                       condEmpresas &
                                       condAtividade &
                                       condSemVinculo &
                                       MontarConsultaSelecao(False) &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 AndAlso FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
              rs.MoveNext()
              Continue Do
            End If
            If CDate(rs.FieldVal("Admissao")) > Opções.DtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If
            If DataHora.TemData(CDate(rs.FieldVal("DataRescisao"))) AndAlso CDate(rs.FieldVal("DataRescisao")) <= Opções.DtAlteracao Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            deveEnviar = False
            ' Only a detected change in the compared tables, or a salary change, sends this
            ' alteration.
            If DeveEnviarAlteracaoFuncAoEsocial(codEmpresa, guia.TipoEvento, funcId) Then deveEnviar = True

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.AlteraçãoContratual
            If deveEnviar Then guia.Filtro.Add(filt)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", FuncHelper.DescRegistro(rs, False, Nothing), deveEnviar)
            rs.MoveNext()
          Loop

        Case EsocialTipoEvento.S2399
          ' Same single-selection rule as S-2299, applied to workers without an employment bond.
          If GetSelecao() = SelecaoControl.SelecaoFunc.ApenasUm Then
            condRescisao = MontarConsultaSelecao(False)
          Else
            condRescisao = " AND " & DbHelper.AnoMesToDbString("f.DataRescisao", MyApp.Competencia.AnoMes, "=") &
                           MontarConsultaSelecao(False)
          End If

          rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial FROM Funcionarios As f" &
                                       condEmpresas &
                                       " AND f.Atividade = 3" &
                                       condSemVinculo &
                                       condRescisao &
                                       " ORDER BY f.Empresa, f.Matricula", True, Nothing)
          Do While Not rs.EOF
            If CShort(rs.FieldVal("CategTrabalhadorEsocial")) > 0 AndAlso FuncHelper.TrabalhadorComVinculo(CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
              rs.MoveNext()
              Continue Do
            End If

            funcId = CInt(rs.FieldVal("FuncionarioID"))
            nrRecibo = Nothing
            descRegistroWelralix = Nothing
            statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, funcId, nrRecibo, , , descRegistroWelralix)
            deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)

            filt = New ItemFiltro()
            filt.IdRegistroWelralix = funcId
            filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
            filt.NrReciboEvento = nrRecibo
            If deveEnviar Then guia.Filtro.Add(filt)

            If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, Nothing)
            guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviar)
            rs.MoveNext()
          Loop

        Case EsocialTipoEvento.InicioPeriodicos, EsocialTipoEvento.S1210
          ' Periodic payroll events are filtered only in the annual routine or when
          ' Monitor.TipoCalculoFeito is "F". Otherwise this branch adds nothing.
          Dim tipoCalculoFeito As String = CStr(MyApp.db.ExecuteScalar("SELECT TipoCalculoFeito FROM Monitor"))
          If rotinaAnual OrElse tipoCalculoFeito = "F" Then
            Dim indApur As FolhaHelper.IndApuracao = FolhaHelper.IndicativoPeriodoApuracao(tipoCalculoFeito)
            Dim descApurAnual As String = FolhaHelper.IndicativoPeriodoApuracaoDescricao(FolhaHelper.IndApuracao.Anual)
            ' Passing the event type lets S-1210 also keep employees by payment date or
            ' complementary rescission date.
            Dim condAtividadePeriodicos As String = MontarConsultaAtividade(False, guia.TipoEvento)

            rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.Atividade, f.CodMotDeslig, f.DataRescisao, f.CategTrabalhadorEsocial FROM Funcionarios AS f" &
                                         condEmpresas &
                                         condAtividadePeriodicos &
                                         MontarConsultaSelecao(False) &
                                         " ORDER BY f.Empresa, f.Matricula", True, Nothing)
            Do While Not rs.EOF
              ' Employees rescinded before the periodic start date are never candidates.
              If DataHora.TemData(CDate(rs.FieldVal("DataRescisao"))) AndAlso CDate(rs.FieldVal("DataRescisao")) < MyApp.EmpregadorSelecionado.DtInicioEsocialPeriodicos Then
                rs.MoveNext()
                Continue Do
              End If

              funcId = CInt(rs.FieldVal("FuncionarioID"))
              ' For the monthly InicioPeriodicos run, FolhaHelper.FuncDeveEnviar1200 decides from
              ' activity, rescission, motive and category whether the employee is a candidate at
              ' all.
              If guia.TipoEvento = EsocialTipoEvento.InicioPeriodicos AndAlso Not rotinaAnual AndAlso
                 Not FolhaHelper.FuncDeveEnviar1200(funcId, CShort(rs.FieldVal("Atividade")), CDate(rs.FieldVal("DataRescisao")), CStr(rs.FieldVal("CodMotDeslig")), CShort(rs.FieldVal("CategTrabalhadorEsocial"))) Then
                rs.MoveNext()
                Continue Do
              End If

              nrRecibo = Nothing
              descRegistroWelralix = Nothing
              statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, funcId, nrRecibo, , , descRegistroWelralix, rotinaAnual)
              deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)
              ' An accepted or pending event is sent again when the current calculation is monthly
              ' and the found event's description contains the annual label. StatusDoEvento
              ' already filters by that label for InicioPeriodicos, but not for S-1210. The
              ' null-conditional keeps a missing description from throwing.
              If Not deveEnviar AndAlso indApur = FolhaHelper.IndApuracao.Mensal AndAlso If(descRegistroWelralix?.Contains(descApurAnual), False) Then deveEnviar = True

              filt = New ItemFiltro()
              filt.IdRegistroWelralix = funcId
              filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
              filt.NrReciboEvento = nrRecibo
              filt.RotinaAnual = rotinaAnual
              If deveEnviar Then guia.Filtro.Add(filt)

              If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, FolhaHelper.DescApur(rotinaAnual, True))
              guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviar)
              rs.MoveNext()
            Loop
          End If

        Case EsocialTipoEvento.S1280, EsocialTipoEvento.S1300
          ' A single company-level item, keyed by the representative company code, sent unless the
          ' stored event is accepted or pending.
          statusEvento = StatusDoEvento(codEmpresa, guia.TipoEvento, codEmpresa)
          deveEnviar = Not (statusEvento = StatusEventoEsocial.Aceito OrElse statusEvento = StatusEventoEsocial.EnviadoMasNaoProcessado)

          filt = New ItemFiltro()
          filt.IdRegistroWelralix = codEmpresa
          filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
          filt.RotinaAnual = rotinaAnual
          If deveEnviar Then guia.Filtro.Add(filt)
          guia.FiltroPersonalizavelAdd(filt, "Empresas", FolhaHelper.DescRegistro(guia, rotinaAnual), deveEnviar)

        ' These company-level events are added and marked for sending without any status check.
        Case EsocialTipoEvento.S1295, EsocialTipoEvento.S1298, EsocialTipoEvento.S1299
          filt = New ItemFiltro()
          filt.IdRegistroWelralix = codEmpresa
          filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
          filt.RotinaAnual = rotinaAnual
          guia.Filtro.Add(filt)
          guia.FiltroPersonalizavelAdd(filt, "Empresas", FolhaHelper.DescRegistro(guia, rotinaAnual), True)
      End Select

      Return True
    End If
  End Function

  ''' <summary>
  ''' Lists one item per SST record (the table and date column named by the caller) for each
  ''' employee returned by the condition. Records are read from a cut-off that follows the last
  ''' reported record. A record is sent only if it has no message id yet and no accepted event
  ''' mentions its date.
  ''' </summary>
  Private Shared Sub FiltrarEventoSst(guia As GuiaMensageriaEvento, condicaoFiltroFuncionario As String, nomeTabela As String, nomeCampoData As String, filtroPersonalizavel As Boolean)
    Dim rs As AdoNetRecordset
    Dim filt As ItemFiltro
    Dim nrRecibo As String
    Dim statusEvento As StatusEventoEsocial
    Dim dtProcessamento As Date
    Dim descRegistroWelralix As String
    Dim dtSstAnterior As Date
    Dim funcId As Integer
    ' Only S-2240 computes its first cut-off from the employee's exposure history; the other SST
    ' events use the SST start date directly.
    Dim isExpRisco As Boolean = (guia.TipoEvento = EsocialTipoEvento.S2240)

    ' Adiciona Filtro para o evento do tipo SST para cada funcionário (CAT, ASO. Exposição). De acordo com a existência de uma nova Tabela - Conforme descrito em dataTabela
    rs = MyApp.db.ExecuteDataSet("SELECT f.FuncionarioID, f.Empresa, f.Matricula, f.Nome, f.CategTrabalhadorEsocial, f.Atividade, f.TipoAdmissao" &
                                 " FROM Funcionarios AS f" &
                                 condicaoFiltroFuncionario &
                                 " ORDER BY f.Empresa, f.Matricula", True, Nothing)

    Do While Not rs.EOF
      funcId = CInt(rs("FuncionarioID"))

      nrRecibo = Nothing
      dtProcessamento = #1/1/1900#
      descRegistroWelralix = Nothing
      ' Stored accepted event of this SST type for the employee. FuncHelper.ExtrairDataSst reads,
      ' from its description, the date of the last record reported.
      statusEvento = StatusDoEvento(guia.CodEmpresaRepresentante, guia.TipoEvento, funcId, nrRecibo, , dtProcessamento, descRegistroWelralix)
      FuncHelper.ExtrairDataSst(descRegistroWelralix, dtSstAnterior)

      Dim dtInicioEsocialSst As Date
      If DataHora.TemData(dtSstAnterior) Then
        ' Envia a partir do dia seguinte à data do último evento enviado (dtSstAnterior):
        dtInicioEsocialSst = dtSstAnterior.AddDays(1)
      Else
        ' Ainda não possui histórico de envio no software, ou seja, ainda não enviou nenhum evento. Então iremos enviar a partir da data inicial de obrigatoriedade do esocial para os eventos de sst:
        If isExpRisco Then
          ' Envia a partir da data de inicio da condição ambiental sobre sua ultima situação:
          dtInicioEsocialSst = DataInicioCondicaoExpRisco(funcId, guia.Empregador.DtInicioEsocialSst)
        Else
          dtInicioEsocialSst = guia.Empregador.DtInicioEsocialSst
        End If
      End If

      Dim dtExportacao As Date
      ' The personalizable list never starts later than the SST start date, so records already
      ' reported reappear in it. Otherwise reading starts at the cut-off computed above.
      If filtroPersonalizavel AndAlso dtInicioEsocialSst > guia.Empregador.DtInicioEsocialSst Then
        dtExportacao = guia.Empregador.DtInicioEsocialSst
      Else
        dtExportacao = dtInicioEsocialSst
      End If

      ' Table and date column are interpolated as names; callers pass only the fixed pairs
      ' SstCat/DtAcidente, SstMonitSaude/DtAso and SstExpRisco/DtInicioCondicao. Rows on or after
      ' dtExportacao are read in date order, then by Id.
      Dim rsEsocialSst As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT Id, IdEsocialMsgEvento, {nomeCampoData}" &
                                                                    $" FROM {nomeTabela}" &
                                                                    $" WHERE FuncionarioID = {funcId}" &
                                                                    $" AND {nomeCampoData} >= {DbHelper.DateToDBString(dtExportacao)}" &
                                                                    $" ORDER BY {nomeCampoData}, Id", True, Nothing)

      If rsEsocialSst.RecordCount = 0 Then
        'skip
      Else
        Dim dtAlteracaoHist As Date
        Do While Not rsEsocialSst.EOF
          dtAlteracaoHist = rsEsocialSst(nomeCampoData)

          ' Finds the newest accepted event of this type whose description contains this record's
          ' date. GetEventoSst clears nrRecibo and descRegistroWelralix first, so nothing carries
          ' over from the previous record.
          Call GetEventoSst(guia.CodEmpresaRepresentante, guia.TipoEvento, funcId, dtAlteracaoHist, nrRecibo, descRegistroWelralix)
          ' A match whose extracted date differs from this record's date came from another record
          ' that mentions the same text, so its receipt and description are dropped just below.
          FuncHelper.ExtrairDataSst(descRegistroWelralix, dtSstAnterior)

          ' Verifica se ja foi enviado esta SST
          If DataHora.TemData(dtSstAnterior) AndAlso dtSstAnterior <> dtAlteracaoHist Then
            nrRecibo = Nothing
            descRegistroWelralix = Nothing
          End If

          Dim deveEnviarAoEsocial As Boolean = False

          filt = New ItemFiltro()
          filt.IdRegistroWelralix = funcId
          filt.IdRegistroWelralix2 = rsEsocialSst("Id") ' ID da tabela. Ex.: SstCat.ID
          filt.TipoOperacao = XmlTipoOperacaoEvento.Inclusão
          filt.NrReciboEvento = nrRecibo
          filt.DataSst = dtAlteracaoHist   ' Data do SST

          ' A record is sent only when its IdEsocialMsgEvento is zero and no accepted event
          ' mentions its date.
          If CInt(rsEsocialSst("IdEsocialMsgEvento")) = 0 Then
            deveEnviarAoEsocial = True
          End If

          If Not String.IsNullOrEmpty(nrRecibo) Then
            ' Já foi enviada a tabela ao eSocial
            deveEnviarAoEsocial = False
          End If

          ' Only records marked by deveEnviarAoEsocial are added to guia.Filtro; every record is
          ' shown in the review list with that flag.
          If deveEnviarAoEsocial Then guia.Filtro.Add(filt)

          If String.IsNullOrEmpty(descRegistroWelralix) Then descRegistroWelralix = FuncHelper.DescRegistro(rs, False, FuncHelper.DescDataSst(filt))
          guia.FiltroPersonalizavelAdd(filt, "Funcionários", descRegistroWelralix, deveEnviarAoEsocial)

          rsEsocialSst.MoveNext()
        Loop
      End If

      rs.MoveNext()
    Loop
  End Sub

  ''' <summary>
  ''' Reads the employee's exposure start dates newest first. It returns the earliest one on or
  ''' after dtInicioSst or, when none exists, the newest one before it; with no rows it returns the
  ''' sentinel date. Example with cut-off D and rows D+10, D+3, D-5: the walk keeps D+10, then D+3,
  ''' and stops at D-5, returning D+3. With rows D-5 and D-8 it returns D-5.
  ''' </summary>
  Private Shared Function DataInicioCondicaoExpRisco(funcId As Integer, dtInicioSst As Date) As Date
    Dim rs As AdoNetRecordset
    Dim ultimaSituacao As Date

    rs = MyApp.db.ExecuteDataSet("SELECT DtInicioCondicao" &
                                 " FROM SstExpRisco" &
                                 $" WHERE FuncionarioID = {funcId}" &
                                 " ORDER BY DtInicioCondicao DESC", True, Nothing)

    ultimaSituacao = #1/1/1900#
    Do While Not rs.EOF
      ' Verificando a partir da data de corte para definir evento que iremos enviar de envio retroativo para correção.
      If CDate(rs("DtInicioCondicao")) >= dtInicioSst Then
        ultimaSituacao = CDate(rs("DtInicioCondicao"))
      Else
        If Not DataHora.TemData(ultimaSituacao) Then ultimaSituacao = CDate(rs("DtInicioCondicao"))
        Exit Do
      End If
      rs.MoveNext()
    Loop

    Return ultimaSituacao
  End Function

  ''' <summary>
  ''' Decides whether a table record (company, department, rubric, position or schedule) must be
  ''' sent, and returns the operation through tipoOperacao. The stored event status decides first;
  ''' for an accepted record, CompararHistoria and the processing date decide whether a real change
  ''' happened since.
  ''' </summary>
  Public Shared Function DeveEnviarTabelaAoEsocial(codEmpresa As Short, tipoEvento As EsocialTipoEvento, nomeTabela As String, id As Integer,
                                                   ByRef tipoOperacao As XmlTipoOperacaoEvento, dtTabIniValid As Date,
                                                   Optional item As ItemFiltro = Nothing) As Boolean
    Dim compHist As CompararHistoriaResultado,
      statusEvento As StatusEventoEsocial,
      dtAlteracao As Date,
      dtProcessamento As Date,
      descRegistroWelralix As String,
      dtTabIniValidEvento As Date

    descRegistroWelralix = Nothing

    ' Evento inicial não tem tabela inicial:
    If tipoEvento >= EsocialTipoEvento.InicioPeriodicos Then Return False

    If id = 0 Then Return False

    ' Runs before the status is known, and throws if nomeTabela is not registered for tipoEvento.
    ' dtAlteracao receives the current row's DtAlteracao, or the sentinel date when the row is
    ' missing.
    compHist = CompararHistoria(tipoEvento, nomeTabela, id, dtAlteracao)

    ' The item lets S-1010 tell general rubric messages from holiday ones.
    statusEvento = StatusDoEvento(codEmpresa, tipoEvento, id, , , dtProcessamento, descRegistroWelralix, , item)
    ' Without an [IniValid='...'] tag in the stored description, the processing date stands in as
    ' the validity start of the accepted event.
    If Not ObterDataIniValidTab(descRegistroWelralix, dtTabIniValidEvento) Then dtTabIniValidEvento = dtProcessamento

    tipoOperacao = XmlTipoOperacaoEvento.Inclusão

    Select Case statusEvento
      Case StatusEventoEsocial.NaoEnviado
        Return True

      Case StatusEventoEsocial.EnviadoMasNaoProcessado
        ' A pending event blocks sending and resets the operation to the enum's default value.
        tipoOperacao = Nothing
        Return False

      Case StatusEventoEsocial.Aceito
        ' Houve tabela enviada anteriormente
        If DataHora.TemData(dtAlteracao) AndAlso DataHora.TemData(dtTabIniValidEvento) AndAlso DataHora.AnoMes(dtAlteracao) = DataHora.AnoMes(dtTabIniValidEvento) AndAlso dtTabIniValidEvento = dtTabIniValid Then
          tipoOperacao = XmlTipoOperacaoEvento.Alteração
        End If
        ' An accepted record is sent only if a compared column differs from the newest history row
        ' and the row changed after the accepted event was processed.
        Return (compHist = CompararHistoriaResultado.AtualDiferenteDeHistoria AndAlso dtAlteracao > dtProcessamento)

      Case StatusEventoEsocial.Recusado
        Return True
    End Select

    Return False
  End Function

  ''' <summary>
  ''' Decides whether an employee alteration (S-2205, S-2206 or S-2306) must be sent. Not-sent and
  ''' refused statuses send, a pending one blocks. For an accepted one, a salary change or a changed
  ''' compared table dated after processing sends.
  ''' </summary>
  Public Shared Function DeveEnviarAlteracaoFuncAoEsocial(codEmpresa As Short, tipoEvento As EsocialTipoEvento, funcId As Integer) As Boolean
    Dim compHist As CompararHistoriaResultado,
      statusEvento As StatusEventoEsocial,
      dtAlteracao As Date,
      dtProcessamento As Date,
      tabelas As List(Of (NomeTabela As String, NomeIdRegistro As String, CodRegistro As Integer)),
      enderecoId As Object,
      rsEstagiario As AdoNetRecordset,
      horario As Integer

    If funcId = 0 Then Return False

    ' Only dtProcessamento is requested; it dates the accepted event against which later changes
    ' and salary updates are measured.
    statusEvento = StatusDoEvento(codEmpresa, tipoEvento, funcId, , , dtProcessamento)

    ' Se já foi enviado mas ainda não teve o retorno do processamento, então não precisa enviar mais nada para o eSocial:
    Select Case statusEvento
      Case StatusEventoEsocial.NaoEnviado : Return True
      Case StatusEventoEsocial.EnviadoMasNaoProcessado : Return False
      Case StatusEventoEsocial.Recusado : Return True
    End Select

    ' Every table added here must be registered for the same event in the shared constructor, or
    ' CompararHistoria throws. Other event types leave the list empty, and the result is
    ' False.
    tabelas = New List(Of (NomeTabela As String, NomeIdRegistro As String, CodRegistro As Integer))
    Select Case tipoEvento
      Case EsocialTipoEvento.S2205
        tabelas.Add(("Funcionarios", "FuncionarioID", funcId))
        tabelas.Add(("FuncionarioDocumentos", "FuncionarioID", funcId))
        tabelas.Add(("FuncionarioEndereco", "FuncionarioID", funcId))
        ' The address is compared only when FuncionarioEndereco has a row for the employee; a
        ' Nothing result skips it.
        enderecoId = MyApp.db.ExecuteScalar($"SELECT EnderecoID FROM FuncionarioEndereco WHERE FuncionarioID = {funcId}")
        If enderecoId IsNot Nothing Then tabelas.Add(("Enderecos", "EnderecoID", CInt(enderecoId)))
        ' Each dependent row is added as its own entry, so a change to any one dependent is
        ' enough.
        rsEstagiario = MyApp.db.ExecuteDataSet($"SELECT FuncionarioDependenteID FROM FuncionarioDependentes WHERE FuncionarioID = {funcId}", True, Nothing)
        Do While Not rsEstagiario.EOF
          tabelas.Add(("FuncionarioDependentes", "FuncionarioDependenteID", CInt(rsEstagiario("FuncionarioDependenteID"))))
          rsEstagiario.MoveNext()
        Loop

      Case EsocialTipoEvento.S2206 ' Alteração Contratual e tem novo salário
        ' A salary change after the processing date sends at once, without comparing tables.
        If FuncHelper.TemSalarioAlterado(funcId, dtProcessamento) Then
          Return True
        End If
        tabelas.Add(("Funcionarios", "FuncionarioID", funcId))
        ' Ao alterar o horário, o salário vai junto, pois o campo "Salário" fica no horário:
        horario = CInt(MyApp.db.ExecuteScalar($"SELECT Horario FROM Funcionarios WHERE FuncionarioID = {funcId}"))
        tabelas.Add(("Horarios", "CodHorario", horario))

      Case EsocialTipoEvento.S2306
        If FuncHelper.TemSalarioAlterado(funcId, dtProcessamento) Then
          Return True
        End If
        tabelas.Add(("Funcionarios", "FuncionarioID", funcId))
        ' Education institution and integration agent addresses are compared as Enderecos rows
        ' when their ids are above zero.
        rsEstagiario = MyApp.db.ExecuteDataSet($"SELECT InstEnsinoEnderecoId, AgntIntegEnderecoId FROM FuncionarioEstagiario WHERE FuncionarioID = {funcId}", True, Nothing)
        If Not rsEstagiario.EOF Then
          If CInt(rsEstagiario("InstEnsinoEnderecoId")) > 0 Then
            tabelas.Add(("Enderecos", "EnderecoID", CInt(rsEstagiario("InstEnsinoEnderecoId"))))
          End If
          If CInt(rsEstagiario("AgntIntegEnderecoId")) > 0 Then
            tabelas.Add(("Enderecos", "EnderecoID", CInt(rsEstagiario("AgntIntegEnderecoId"))))
          End If
        End If
    End Select

    ' The status here is Aceito, the only value not returned above. The first table that differs
    ' from its history and changed after processing decides True.
    For Each tabela In tabelas
      compHist = CompararHistoria(tipoEvento, tabela.NomeTabela, tabela.CodRegistro, dtAlteracao)
      If statusEvento = StatusEventoEsocial.Aceito AndAlso compHist = CompararHistoriaResultado.AtualDiferenteDeHistoria AndAlso dtAlteracao > dtProcessamento Then
        Return True
      End If
    Next

    Return False
  End Function

  '+--------------------------------------------------------------------------+
  '| Objetivo.: Comparar registro atual do banco de dados, com a última       |
  '|            história do mesmo registro.                                   |
  '|                                                                          |
  '| Parâmetros.: 'nomeTabela'  - Nome da tabela em questão.                  |
  '|              'id'          - Código da tabela em questão.                |
  '|              'dtAlteracao' - Data da última alteração da tabela desejada.|
  '+--------------------------------------------------------------------------+
  Private Shared Function CompararHistoria(tipoEvento As EsocialTipoEvento, nomeTabela As String, id As Integer, ByRef dtAlteracao As Date) As CompararHistoriaResultado
    Dim tabCampos As TabelaCampos
    Dim rs As IRecordset,
      rsHist As IRecordset
    Dim sSql As String, nomeTabReal As String
    Dim campo As String

    ' Throws KeyNotFoundException when the event or the table is not registered in the shared
    ' constructor.
    tabCampos = sTabelasCamposPorEvento(tipoEvento)(nomeTabela) ' Tabela desejada
    If String.IsNullOrEmpty(tabCampos.NomeTabelaReal) Then
      nomeTabReal = tabCampos.NomeTabela
    Else
      nomeTabReal = tabCampos.NomeTabelaReal
    End If

    ' SELECT * is used so that every column in Campos, plus DtAlteracao, can be read from the
    ' current row.
    sSql = $"SELECT * FROM {nomeTabReal} WHERE {tabCampos.NomeCampoId} = {id}"
    rs = MyApp.db.ExecuteDataSet(sSql, True, Nothing)

    If rs.EOF Then
      dtAlteracao = #1/1/1900#
      Return CompararHistoriaResultado.NaoExisteHistoria
    Else
      ' dtAlteracao is returned even when the history lookup below finds no row.
      dtAlteracao = rs.FieldVal("DtAlteracao")

      ' Only the newest history row by DtAlteracao is compared.
      sSql = $"SELECT TOP 1 * FROM {nomeTabReal}Historia WHERE {tabCampos.NomeCampoId} = {id} ORDER BY DtAlteracao DESC"
      rsHist = MyApp.db.ExecuteDataSet(sSql, True, Nothing)
      If rsHist.EOF Then
        Return CompararHistoriaResultado.NaoExisteHistoria
      Else
        For Each campo In tabCampos.Campos
          ' The first differing column decides. With an empty Campos list and an existing history
          ' row, the record counts as equal.
          If rs.FieldVal(campo) <> rsHist.FieldVal(campo) Then Return CompararHistoriaResultado.AtualDiferenteDeHistoria
        Next
        Return CompararHistoriaResultado.AtualIgualHistoria
      End If
    End If
  End Function

  ''' <summary>
  ''' Classifies a record's messages for one event, company and environment. On Aceito it returns,
  ''' ByRef, the receipt, message id, processing date and description of the newest event that has a
  ''' receipt. Otherwise the outputs other than nrRecibo keep whatever the caller passed in, which
  ''' is why callers reset them before each call.
  ''' </summary>
  Public Shared Function StatusDoEvento(
      codEmpresaRepresentante As Short, tipoEvento As EsocialTipoEvento, id As Integer,
      Optional ByRef nrRecibo As String = Nothing, Optional ByRef idEsocialMsgEvento As Integer = 0, Optional ByRef dtProcessamento As Date = #1/1/1900#,
      Optional ByRef descRegistroWelralix As String = Nothing, Optional ByVal rotinaAnual As Boolean = False, Optional item As ItemFiltro = Nothing
    ) As StatusEventoEsocial
    Dim descApur As String,
      likeDescApur As String,
      condIncl As String
    Dim condAddFiltro As String = Nothing

    ' Retorna se o registro foi enviado ao eSocial e já teve o retorno do processamento dos eventos:
    nrRecibo = Nothing   ' Deixa inicializando para passar por endereço

    Select Case tipoEvento
      Case EsocialTipoEvento.InicioPeriodicos,
           EsocialTipoEvento.S1280, EsocialTipoEvento.S1295,
           EsocialTipoEvento.S1298, EsocialTipoEvento.S1299
        ' Monthly and annual payroll messages share IdRegistroWelralix, so the annual label in the
        ' description separates them: the annual routine keeps descriptions containing it, the
        ' monthly one keeps those that do not.
        descApur = FolhaHelper.IndicativoPeriodoApuracaoDescricao(FolhaHelper.IndApuracao.Anual)
        likeDescApur = DbHelper.LikeDbString(descApur, DbHelper.LikeDbStringPos.Anywhere)
        condIncl = IIf(rotinaAnual, "", "NOT ")
        condAddFiltro = $" AND evt.DescrRegistroWelralix {condIncl}{likeDescApur}"
      ' General and holiday ("Férias") rubric entries share the rubric code as IdRegistroWelralix,
      ' so the description text separates them. Without an item, only non-holiday entries are
      ' considered.
      Case EsocialTipoEvento.S1010
        likeDescApur = DbHelper.LikeDbString("Tabela='Férias'", DbHelper.LikeDbStringPos.Anywhere)
        If item IsNot Nothing AndAlso item.TabRubrica = TabRubrica.Ferias Then
          condIncl = ""
        Else
          condIncl = "NOT "
        End If
        condAddFiltro = $" AND evt.DescrRegistroWelralix {condIncl}{likeDescApur}"
    End Select

    ' Rows are read newest first, restricted to the current IdeEvento.Ambiente. The LEFT JOIN
    ' brings in the batch status and the submission protocol.
    Using rs = MyApp.db.ExecuteDataSet(
      "SELECT lot.Status AS StatusLote, lot.ProtocoloEnvio, evt.Id, evt.NrRecibo, evt.DataHoraProcessamento, evt.DescrRegistroWelralix" &
      " FROM EsocialMsgEventos AS evt" &
      " LEFT JOIN EsocialMsgLotes AS lot ON lot.Id = evt.IdEsocialMsgLote" &
      $" WHERE evt.Ambiente = {Welralix.Sped.Esocial.IdeEvento.Ambiente}" &
      $" AND evt.CodEmpresa = {codEmpresaRepresentante}" &
      $" AND evt.TipoEvento = {CInt(tipoEvento)}" &
      $" AND evt.IdRegistroWelralix = {id}" &
      condAddFiltro &
      " ORDER BY evt.Id DESC", True, Nothing)

      If rs.EOF Then
        Return StatusEventoEsocial.NaoEnviado
      End If

      ' The newest row that has a receipt wins, whatever newer rows without a receipt exist. Only
      ' when no row has a receipt does the final row (position equal to the record count) decide.
      ' Example: rows 9 (no receipt) and 5 (receipt) give Aceito with row 5's data. Rows 9 and 5
      ' with no receipts, row 5's batch refused, give Recusado.
      Do While Not rs.EOF
        If String.IsNullOrEmpty(rs("NrRecibo")) Then
          ' Caso seja o ultimo evento do cadastro e não tenha recibo:
          If rs.AbsolutePosition = rs.RecordCount Then
            ' A refused batch means Recusado and a discarded one means not sent. Any other batch
            ' counts as pending only once it has a submission protocol.
            Select Case CInt(rs("StatusLote"))
              Case EsocialMsgLoteStatus.Recusado : Return StatusEventoEsocial.Recusado
              Case EsocialMsgLoteStatus.Descartado : Return StatusEventoEsocial.NaoEnviado
              Case Else
                If String.IsNullOrEmpty(rs("ProtocoloEnvio")) Then
                  Return StatusEventoEsocial.NaoEnviado
                End If
                Return StatusEventoEsocial.EnviadoMasNaoProcessado
            End Select
          End If
        Else
          nrRecibo = rs("NrRecibo")
          idEsocialMsgEvento = rs("Id")
          dtProcessamento = rs("DataHoraProcessamento")
          descRegistroWelralix = rs("DescrRegistroWelralix")
          Return StatusEventoEsocial.Aceito
        End If
        rs.MoveNext()
      Loop
    End Using
  End Function

  ''' <summary>
  ''' Returns the newest S-2230 entry with a receipt whose description contains either date. When no
  ''' entry has a receipt, descRegistroWelralix stays Nothing.
  ''' </summary>
  Private Shared Function GetEvento2230(codEmpresaRepresentante As Short, funcId As Integer,
                                        dtIni As Date, dtFim As Date,
                                        ByRef nrRecibo As String, ByRef descRegistroWelralix As String) As Boolean
    Dim condAddFiltro As String
    Dim datas As New List(Of String)

    nrRecibo = Nothing
    descRegistroWelralix = Nothing

    ' Each date that is set adds a LIKE test on its dd/MM/yyyy text. The tests are joined with OR,
    ' so a description mentioning either date matches.
    For Each item In New Date() {dtIni, dtFim}
      If DataHora.TemData(item) Then
        datas.Add($"DescrRegistroWelralix {DbHelper.LikeDbString($"{item:dd/MM/yyyy}", DbHelper.LikeDbStringPos.Anywhere)}")
      End If
    Next

    condAddFiltro = String.Join(" OR ", datas)

    Using rs = MyApp.db.ExecuteDataSet(
      "SELECT Id, NrRecibo, DataHoraProcessamento, DescrRegistroWelralix FROM EsocialMsgEventos" &
      $" WHERE Ambiente = {Welralix.Sped.Esocial.IdeEvento.Ambiente}" &
      $" AND CodEmpresa = {codEmpresaRepresentante}" &
      $" AND TipoEvento = {CInt(EsocialTipoEvento.S2230)}" &
      $" AND IdRegistroWelralix = {funcId}" &
      $" AND ({condAddFiltro})" &
      " ORDER BY Id DESC", True, Nothing)

      ' Rows are read newest first. nrRecibo is overwritten on every row, so when none has a
      ' receipt it ends with the last row's value and the function returns False.
      Do While Not rs.EOF
        nrRecibo = rs("NrRecibo")
        If Not String.IsNullOrEmpty(nrRecibo) Then
          descRegistroWelralix = rs("DescrRegistroWelralix")
          Return True
        End If
        rs.MoveNext()
      Loop
    End Using
    Return False
  End Function

  ''' <summary>
  ''' Finds the newest event of this SST type for the employee whose description contains the date
  ''' as dd/MM/yyyy, and that has a receipt. It returns True with its receipt and description. A
  ''' description that holds the date text for another reason also matches, which FiltrarEventoSst
  ''' guards against.
  ''' </summary>
  Private Shared Function GetEventoSst(codEmpresaRepresentante As Short, tipoEvento As EsocialTipoEvento,
                                       funcId As Integer, dt As Date,
                                       ByRef nrRecibo As String, ByRef descRegistroWelralix As String) As Boolean
    Dim condAddFiltro As String

    nrRecibo = Nothing
    descRegistroWelralix = Nothing

    condAddFiltro = $"DescrRegistroWelralix {DbHelper.LikeDbString($"{dt:dd/MM/yyyy}", DbHelper.LikeDbStringPos.Anywhere)}"

    Using rs = MyApp.db.ExecuteDataSet(
      "SELECT Id, NrRecibo, DataHoraProcessamento, DescrRegistroWelralix FROM EsocialMsgEventos" &
      $" WHERE Ambiente = {Welralix.Sped.Esocial.IdeEvento.Ambiente}" &
      $" AND CodEmpresa = {codEmpresaRepresentante}" &
      $" AND TipoEvento = {CInt(tipoEvento)}" &
      $" AND IdRegistroWelralix = {funcId}" &
      $" AND {condAddFiltro}" &
      " ORDER BY Id DESC", True, Nothing)

      Do While Not rs.EOF
        nrRecibo = rs("NrRecibo")
        If Not String.IsNullOrEmpty(nrRecibo) Then
          descRegistroWelralix = rs("DescrRegistroWelralix")
          Return True
        End If
        rs.MoveNext()
      Loop
    End Using
    Return False
  End Function

  ''' <summary>
  ''' True while no event of this type for the company in the current environment has a receipt. It
  ''' does not look at IdRegistroWelralix, so one accepted record of any id makes every later call
  ''' False.
  ''' </summary>
  Private Shared Function IsPrimeiroEnvioEvento(codEmpresaRepresentante As Short, tipoEvento As EsocialTipoEvento) As Boolean
    Using rs = MyApp.db.ExecuteDataSet(
      "SELECT TOP 1 Id FROM EsocialMsgEventos" &
      $" WHERE Ambiente = {Welralix.Sped.Esocial.IdeEvento.Ambiente}" &
      $" AND CodEmpresa = {codEmpresaRepresentante}" &
      $" AND TipoEvento = {CInt(tipoEvento)}" &
      $" AND Len(NrRecibo) > 0",
      True, Nothing)

      Return (rs.RecordCount = 0)
    End Using
  End Function

  ''' <summary>
  ''' Extracts the validity start from a "[IniValid='yyyy-MM']" tag in a description. It returns
  ''' False, with the sentinel date, when the text is empty, the tag or its closing quote is
  ''' missing, or the value is not exactly seven characters.
  ''' </summary>
  Private Shared Function ObterDataIniValidTab(descRegistroWelralix As String, ByRef dtIniValidTab As Date) As Boolean
    Dim pos1 As Integer
    Dim pos2 As Integer
    Dim txt As String

    dtIniValidTab = #1/1/1900#
    If String.IsNullOrEmpty(descRegistroWelralix) Then Return False

    pos1 = descRegistroWelralix.IndexOf("[IniValid='")
    If pos1 < 0 Then
      Return False
    Else
      pos1 += Len("[IniValid='")
      pos2 = descRegistroWelralix.IndexOf("'", pos1)
      If pos2 < 0 OrElse pos2 < pos1 Then
        Return False
      End If
    End If

    txt = descRegistroWelralix.Substring(pos1, pos2 - pos1)
    If Len(txt) <> 7 Then
      ' Tamanho deve ser "2019-01"
      Return False
    Else
      ' Characters 0 to 3 give the year and 5 to 6 the month, and the day is always 1. For
      ' example, "2019-01" yields the first day of that month. Non-numeric characters make CInt
      ' throw.
      dtIniValidTab = New Date(CInt(txt.Substring(0, 4)), CInt(txt.Substring(5, 2)), 1)
      Return True
    End If
  End Function

  ''' <summary>
  ''' Reads the employee selection from the main form's dropdown; MyApp.MainForm must be an
  ''' MdiEsocial.
  ''' </summary>
  Private Shared Function GetSelecao() As SelecaoControl.SelecaoFunc
    Dim mdi As MdiEsocial = MyApp.MainForm
    Return mdi.SelecaoDropDown.Selecao
  End Function

  ''' <summary>
  ''' Builds an AND fragment that always keeps rows whose Atividade is not 3. Rows with Atividade 3
  ''' are kept only when the rescission is in or after the chosen competence and on or after the
  ''' non-periodic start date. incluirDesligadosMesAnterior moves that competence back one month.
  ''' </summary>
  Private Shared Function MontarConsultaAtividade(Optional incluirDesligadosMesAnterior As Boolean = False, Optional tipoEvento As EsocialTipoEvento = Nothing) As String
    Dim anoMes As Integer
    Dim condPeriodo As String
    Dim condPeriodoRescisao As String
    Dim dtInicioEsocialNaoPeriodicos As Date

    If incluirDesligadosMesAnterior = False Then
      anoMes = MyApp.Competencia.AnoMes
    Else
      anoMes = MyApp.CompetenciaAnterior.AnoMes
    End If

    ' For S-1210, a payment date or complementary rescission date (measured from the previous
    ' competence) can also keep the row. The DataRescisao start-date test below still applies.
    If tipoEvento = EsocialTipoEvento.S1210 Then
      condPeriodo = $"({DbHelper.AnoMesToDbString("f.DataRescisao", anoMes, ">=")} OR " &
        $"{DbHelper.AnoMesToDbString("f.DataPagtoRescisao", anoMes, ">=")} OR " &
        $"{DbHelper.AnoMesToDbString("f.DataRescisaoComplementar", MyApp.CompetenciaAnterior.AnoMes, ">=")})"
    Else
      condPeriodo = DbHelper.AnoMesToDbString("f.DataRescisao", anoMes, ">=")
    End If

    dtInicioEsocialNaoPeriodicos = MyApp.EmpregadorSelecionado.DtInicioEsocialNaoPeriodicos
    condPeriodoRescisao = $"({condPeriodo} AND f.DataRescisao >= {DbHelper.DateToDBString(dtInicioEsocialNaoPeriodicos)})"

    ' IIf is evaluated by the database, per row, inside the SQL text.
    Return $" AND IIf(f.Atividade=3, {condPeriodoRescisao}, True)"
  End Function

  Private Shared Function MontarConsultaSelecao(Optional condicaoUnica As Boolean = False) As String
    Dim sql As String = Nothing
    Dim primeiroWhereOuAnd As String

    If condicaoUnica Then
      primeiroWhereOuAnd = "WHERE"   ' sql = " WHERE f.Matricula = 1"
    Else
      primeiroWhereOuAnd = "AND"     ' sql = " WHERE f.Empresa IN (1,3) AND f.Matricula = 1"
    End If
    Dim mdi As MdiEsocial = MyApp.MainForm

    Select Case mdi.SelecaoDropDown.Selecao
      Case SelecaoControl.SelecaoFunc.Todos
        sql = Nothing

      Case SelecaoControl.SelecaoFunc.CadIni
        sql = $" {primeiroWhereOuAnd} f.Admissao < {DbHelper.DateToDBString(MyApp.EmpregadorSelecionado.DtInicioEsocialNaoPeriodicos)}"

      Case SelecaoControl.SelecaoFunc.Novos
        sql = $" {primeiroWhereOuAnd} f.Admissao >= {DbHelper.DateToDBString(MyApp.EmpregadorSelecionado.DtInicioEsocialNaoPeriodicos)}"

      Case SelecaoControl.SelecaoFunc.ApenasUm
        sql = $" {primeiroWhereOuAnd} f.Matricula = {mdi.SelecaoDropDown.MatriculaSelecionada}"

    End Select

    Return sql
  End Function

End Class
