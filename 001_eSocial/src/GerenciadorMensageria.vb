' Supporting types for the eSocial messaging manager: a filter item carrying selection data, a
' guide that holds the state of the event being built, a loader of an employee's health-plan
' totals, rubric helpers and an abstract XML generator. GuiaMensageriaEvento is the shared state:
' NovoEvento resets it for an event type, FiltroPersonalizavelAdd fills the selectable filter
' list, CriarGerenciadorLote attaches a new or stored lot, and CriarDbEvento builds the message
' record that DuplicarDbEvento copies for further records. XmlEventoBase.GerarXml(guia) stores the
' guide before running the subclass generator, so generators read everything from it. ObterPlanos
' returns one entry per health operator, with dependant amounts split across dependants.
Imports Welralix

Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports Welralix.DAL.Models

''' <summary>
''' Classes de suporte para implementação do Manager de mensageria
''' </summary>
Friend Class ItemFiltroPersonalizavel
  Inherits ItemFiltro

  ''' <summary>
  ''' Table name and record description shown for a custom send; both are set by
  ''' FiltroPersonalizavelAdd.
  ''' </summary>
  Public Property NomeTabela As String
  Public Property DescricaoRegistro As String
  ''' <summary>
  ''' FiltroAutomatico also seeds Selecionado, so automatically filtered items start out selected
  ''' and manual ones start unselected.
  ''' </summary>
  Public Property FiltroAutomatico As Boolean
  Public Property Selecionado As Boolean

  ''' <summary>
  ''' Leaves every inherited filter field at its default.
  ''' </summary>
  Public Sub New()
  End Sub

  ''' <summary>
  ''' Cria um objeto de filtro personalizável a partir de um objeto comum
  ''' </summary>
  Public Sub New(item As ItemFiltro)
    ' Only the fields listed here are carried over from the source item, so a field added to
    ' ItemFiltro stays at its default in the copy unless it is added here.
    Me.IdRegistroWelralix = item.IdRegistroWelralix
    Me.IdRegistroWelralix2 = item.IdRegistroWelralix2
    Me.SubTabelaWelralix = item.SubTabelaWelralix
    Me.TipoOperacao = item.TipoOperacao
    Me.TabIniValid = item.TabIniValid
    Me.Tab1005EnviarFap = item.Tab1005EnviarFap
    Me.TabRubrica = item.TabRubrica
    Me.DataSst = item.DataSst
    Me.DataIniAfastamento = item.DataIniAfastamento
    Me.DataFimAfastamento = item.DataFimAfastamento
    Me.DataIniAfastamentoLista = item.DataIniAfastamentoLista
    Me.DataFimAfastamentoLista = item.DataFimAfastamentoLista
    Me.IdEsocialMsgEvento = item.IdEsocialMsgEvento
    Me.NrReciboEvento = item.NrReciboEvento
    Me.Retificacao = item.Retificacao
    Me.OrigemRecibo = item.OrigemRecibo
    Me.RotinaAnual = item.RotinaAnual
  End Sub

End Class


Partial Friend Class GuiaMensageriaEvento
  '----------------------------------------------------
  Public Empregador As EmpregadorEmpresas
  ''' <summary>
  ''' Copied from the employer at construction; CriarDbEvento stamps it on each message record as
  ''' CodEmpresa.
  ''' </summary>
  Public CodEmpresaRepresentante As Short
  Public TipoEvento As EsocialTipoEvento
  ''' <summary>
  ''' Both lists are created with the guide, and the methods shown only clear them, so outside
  ''' references to them stay valid across events.
  ''' </summary>
  Public Filtro As New List(Of ItemFiltro)
  Public FiltroPersonalizavel As New List(Of ItemFiltroPersonalizavel)
  Public EnvioPersonalizado As Boolean
  Public MsgRotinaCriacaoXml As String
  Public GerenciadorLote As GerenciadorLote
  Public DbEvento As EsocialMsgEvento
  '----------------------------------------------------

  Public Sub New(empregador As EmpregadorEmpresas)
    Me.Empregador = empregador
    Me.CodEmpresaRepresentante = empregador.CodEmpresaRepresentante
  End Sub

  ''' <summary>
  ''' Cria um novo evento e zera informações associadas ao evento anterior
  ''' </summary>
  Public Sub NovoEvento(tipoEvento As EsocialTipoEvento)
    ' DbEvento and MsgRotinaCriacaoXml are not reset here, so a new record must still be created
    ' with CriarDbEvento for the new event.
    Me.TipoEvento = tipoEvento
    Me.Filtro.Clear()
    Me.FiltroPersonalizavel.Clear()
    Me.GerenciadorLote = Nothing
  End Sub

  ''' <summary>
  ''' Cria um objeto de filtro personalizável e o adiciona à lista de filtros do manager
  ''' </summary>
  Public Sub FiltroPersonalizavelAdd(item As ItemFiltro, nomeTabela As String, descRegistro As String,
                                     filtroAutomatico As Boolean)
    ' Items with TipoOperacao 0 are skipped, so the custom list only holds items that carry an
    ' operation.
    If item.TipoOperacao = 0 Then Return
    Dim novoItem As New ItemFiltroPersonalizavel(item)
    novoItem.NomeTabela = nomeTabela
    novoItem.DescricaoRegistro = descRegistro
    novoItem.FiltroAutomatico = filtroAutomatico
    novoItem.Selecionado = filtroAutomatico
    Me.FiltroPersonalizavel.Add(novoItem)
  End Sub

  ''' <summary>
  ''' Cria um novo gerenciador de Lotes para armazemento de eventos em um novo lote
  ''' </summary>
  Public Sub CriarGerenciadorLote(grupo As GrupoEnvio)
    ' Passes the inner Empregador object of the wrapper, not the wrapper itself.
    Me.GerenciadorLote = New GerenciadorLote(grupo, Empregador.Empregador, ObterTransmissor())
  End Sub

  ''' <summary>
  ''' Cria um gerenciador de lote para carregar um lote existente
  ''' </summary>
  Public Sub CriarGerenciadorLote(idLote As Integer)
    ' When loading a stored lot, the event type is taken from the first event of the first lot; if
    ' there is no lot or no event, TipoEvento keeps its previous value.
    Me.GerenciadorLote = New GerenciadorLote(idLote)
    If Me.GerenciadorLote.Lotes.Count > 0 Then
      If Me.GerenciadorLote.Lotes(0).DbEventos.Count > 0 Then
        Me.TipoEvento = CType(Me.GerenciadorLote.Lotes(0).DbEventos(0).TipoEvento, EsocialTipoEvento)
      End If
    End If
  End Sub

  ''' <summary>
  ''' Cria um objeto de mensagem de evento para o registro welralix informado
  ''' </summary>
  Public Sub CriarDbEvento(idRegistroWelralix As Integer, descrRegistroWelralix As String, competencia As String,
                           Optional indPeriodoApuracao As FolhaHelper.IndApuracao = 0, Optional subTabelaWelralix As Byte = 0)
    Me.DbEvento = New EsocialMsgEvento
    ' S1000Remover is persisted as event type 0 instead of its enum value.
    If Me.TipoEvento = EsocialTipoEvento.S1000Remover Then
      Me.DbEvento.TipoEvento = 0
    Else
      Me.DbEvento.TipoEvento = CShort(Me.TipoEvento)
    End If
    Me.DbEvento.IdEvento = Helpers.IdEvento(Me.Empregador.Empregador)
    Me.DbEvento.CodEmpresa = Me.CodEmpresaRepresentante
    Me.DbEvento.Competencia = competencia
    Me.DbEvento.IndPeriodoApuracao = indPeriodoApuracao
    Me.DbEvento.SubTabelaWelralix = subTabelaWelralix
    Me.DbEvento.IdRegistroWelralix = idRegistroWelralix
    Me.DbEvento.DescrRegistroWelralix = descrRegistroWelralix
  End Sub

  ''' <summary>
  ''' Cria um novo objeto de mensagem de evento a partir do objeto persistido anteriormente (DbEvento)
  ''' </summary>
  Public Function DuplicarDbEvento(idRegistroWelralix As Integer, descrRegistroWelralix As String) As EsocialMsgEvento
    ' Copies every field of the current DbEvento except the record id and description, including
    ' the same IdEvento; CriarDbEvento must have run first, since Me.DbEvento is read without a
    ' check.
    Dim dbEve As New EsocialMsgEvento
    dbEve.TipoEvento = Me.DbEvento.TipoEvento
    dbEve.IdEvento = Me.DbEvento.IdEvento
    dbEve.CodEmpresa = Me.DbEvento.CodEmpresa
    dbEve.Competencia = Me.DbEvento.Competencia
    dbEve.IndPeriodoApuracao = Me.DbEvento.IndPeriodoApuracao
    dbEve.SubTabelaWelralix = Me.DbEvento.SubTabelaWelralix
    dbEve.IdRegistroWelralix = idRegistroWelralix
    dbEve.DescrRegistroWelralix = descrRegistroWelralix
    Return dbEve
  End Function

End Class

Friend Class FuncOperadoraPlanoSaude
  '----------------------------------------------------
  Public CnpjOperadora As String
  Public RegistroAns As String
  Public ValorTitular As Decimal
  Public Dependentes As List(Of FuncDependentePlano)
  '----------------------------------------------------

  ''' <summary>
  ''' Obtém os planos de saúde do funcionário associados a um fornecedor de serviço de saúde
  ''' </summary>
  Public Shared Function ObterPlanos(funcId As Integer, dtCompetencia As Date) As List(Of FuncOperadoraPlanoSaude)

    ' Sums titular and dependant values per operator (CNPJ and ANS code) for one employee and one
    ' month, ordered by CNPJ.
    Dim rst = MyApp.db.ExecuteDataSet("SELECT " &
      "seg.CNPJ, seg.CodANS, SUM(hist.ValorTitular) AS TotalTitular, SUM(hist.ValorDependente) AS TotalDependentes" &
      " FROM (BenHistAssMed AS hist" &
      " INNER JOIN BenSeguradoraPlanos AS plano ON plano.SeguradoraPlanoID = hist.SeguradoraPlanoID)" &
      " INNER JOIN BenTabFornecedores AS seg ON seg.CodFornecedor = plano.CodFornecedor" &
      $" WHERE hist.FuncionarioID = {funcId}" &
      $" AND hist.Competencia = {DbHelper.DateToDBString(dtCompetencia)}" &
      " GROUP BY seg.CNPJ, seg.CodANS ORDER BY seg.CNPJ", True, Nothing)

    Dim lista As New List(Of FuncOperadoraPlanoSaude)
    While Not rst.EOF
      Dim ops As New FuncOperadoraPlanoSaude
      ' CnpjOperadora keeps digits only, while the raw CNPJ is passed to ObterDependentes because
      ' that query matches it against the stored column value.
      ops.CnpjOperadora = Helpers.FiltrarNumeros(rst("CNPJ"))
      ops.RegistroAns = rst("CodANS")
      ops.ValorTitular = Helpers.ConvDec(rst("TotalTitular"), 2)

      ' Dependentes stays Nothing when the operator has no dependant amount, so callers must check
      ' it before use.
      If CDec(rst("TotalDependentes")) > 0 Then
        ops.Dependentes = ObterDependentes(funcId, rst("CNPJ"), dtCompetencia)
      End If

      lista.Add(ops)
      rst.MoveNext()
    End While
    Return lista
  End Function

  ''' <summary>
  ''' Obtém os planos de saúde dos dependentes do funcionário associados a um fornecedor de serviço de saúde
  ''' </summary>
  Private Shared Function ObterDependentes(funcId As Integer, cnpjSeguradora As String, dtCompetencia As Date) As List(Of FuncDependentePlano)
    Dim lst As New List(Of FuncDependentePlano)

    ' History rows of the same employee, month and operator, matched by raw CNPJ with apostrophes
    ' doubled inside the quoted literal, and with a positive dependant value.
    Dim rst1 = MyApp.db.ExecuteDataSet("SELECT hist.NrDependentes, hist.FuncionarioDependenteID, hist.ValorDependente" &
      " FROM BenHistAssMed AS hist" &
      " INNER JOIN BenSeguradoraPlanos AS plano ON plano.SeguradoraPlanoID = hist.SeguradoraPlanoID" &
      $" WHERE hist.FuncionarioID = {funcId}" &
      $" AND hist.Competencia = {DbHelper.DateToDBString(dtCompetencia)}" &
      $" AND plano.CodFornecedor IN (SELECT CodFornecedor FROM BenTabFornecedores WHERE CNPJ = '{If(cnpjSeguradora, "").Replace("'", "''")}')" &
      " AND hist.ValorDependente > 0 ORDER BY hist.BenHistAssMedID", True, Nothing)

    Dim dependente As FuncDependentePlano

    While Not rst1.EOF
      ' A row with NrDependentes above zero covers several dependants and its value is split
      ' evenly among the first N dependants flagged DependAssMed; otherwise the row names a single
      ' dependant by FuncionarioDependenteID.
      If CShort(rst1("NrDependentes")) > 0 Then
        Dim rstDeps = MyApp.db.ExecuteDataSet($"SELECT TOP {rst1("NrDependentes")}" &
          " TipoIdent, Identificacao, Nome, Tipo, Nascimento" &
          " FROM FuncionarioDependentes" &
          $" WHERE FuncionarioID = {funcId}" &
          $" AND DependAssMed = {DbHelper.BooleanToDbString(True)}" &
          " ORDER BY FuncionarioDependenteID", True, Nothing)

        ' Example: ValorDependente 300.00 with NrDependentes 3 gives 100.00 per dependant. If
        ' fewer flagged dependants exist than NrDependentes, only those found receive a share.
        Dim valorRateio = CDec(rst1("ValorDependente")) / CShort(rst1("NrDependentes"))

        While Not rstDeps.EOF
          dependente = AdicionarDependente(lst, rstDeps)
          ' Accumulated with += because AdicionarDependente returns the existing entry for a name
          ' already listed, so amounts from several history rows add up on one dependant.
          dependente.Valor += Helpers.ConvDec(valorRateio, 2)
          rstDeps.MoveNext()
        End While

      Else
        Dim rstDeps = MyApp.db.ExecuteDataSet("SELECT TipoIdent, Identificacao, Nome, Tipo, Nascimento" &
          " FROM FuncionarioDependentes" &
          $" WHERE FuncionarioDependenteID = {rst1("FuncionarioDependenteID")}", True, Nothing)
        ' A referenced dependant that no longer exists adds nothing.
        If Not rstDeps.EOF Then
          dependente = AdicionarDependente(lst, rstDeps)
          dependente.Valor += Helpers.ConvDec(rst1("ValorDependente"), 2)
        End If
      End If

      rst1.MoveNext()
    End While

    Return lst
  End Function

  ''' <summary>
  ''' Adiciona um dependente na lista de dependentes ou retorna o objeto caso já exista na lista
  ''' </summary>
  Private Shared Function AdicionarDependente(depsList As List(Of FuncDependentePlano), depsRst As IRecordset) As FuncDependentePlano
    Dim deps As FuncDependentePlano
    ' An existing entry is found by its Nome value with an exact, case-sensitive comparison.
    deps = depsList.Find(Function(dep) dep.Nome.Equals(CStr(depsRst.FieldVal("Nome"))))
    If deps Is Nothing Then
      deps = New FuncDependentePlano
      deps.Tipo = FuncHelper.ConvTipoDependente(CByte(depsRst.FieldVal("Tipo")))
      deps.Cpf = FuncHelper.CpfDependente(CByte(depsRst.FieldVal("TipoIdent")), CStr(depsRst.FieldVal("Identificacao")))
      deps.Nome = depsRst.FieldVal("Nome")
      deps.DtNascimento = depsRst.FieldVal("Nascimento")
      ' Starts at zero; the callers add each share after this returns.
      deps.Valor = 0
      depsList.Add(deps)
    End If
    Return deps
  End Function

  Friend Class FuncDependentePlano
    '----------------------------------------------------
    Public Tipo As String
    Public Cpf As String
    Public Nome As String
    Public DtNascimento As Date
    Public Valor As Decimal
    '----------------------------------------------------
  End Class
End Class


Friend Class RubricasHelper

  'Identificador da tabela associada
  Public Shared Function IdeTabRubr(Optional tabelaRubrica As TabRubrica = TabRubrica.Geral, Optional codRubrica As Integer = 0) As String
    ' Returns "" for Indefinido and "1" for Geral; Ferias depends on the rubric code.
    Select Case tabelaRubrica
      Case TabRubrica.Indefinido : Return ""
      Case TabRubrica.Geral : Return "1"
      Case TabRubrica.Ferias
        ' With no rubric code, no lookup is made and the vacation table id is returned.
        If codRubrica = 0 Then
          Return "QrhFer"
        Else
          Dim rRubrica = MyApp.db.ExecuteScalar($"SELECT FeriasNatRubrica FROM Eventos WHERE Codigo = {codRubrica}")
          ' A missing Eventos row or a FeriasNatRubrica of zero or less falls back to the general
          ' table "1".
          If rRubrica IsNot Nothing AndAlso CInt(rRubrica) > 0 Then
            Return "QrhFer"
          Else
            Return "1"
          End If
        End If

    End Select
    ' Enum values not listed above return Nothing, which differs from the "" returned for
    ' Indefinido.
    Return Nothing
  End Function

  'Gera informações vinculadas a um registro para resgate posterior, sendo usado no persistimento e recuperação de mensagens
  Public Shared Function DescRegistro(codRubrica As Integer, nomeRubrica As String, item As ItemFiltro) As String
    ' Example: code 5, name "Salario" and a non-vacation table give "Rubrica: 005-Salario
    ' [Tabela='Geral', IniValid='…', Operação='…']"; ExtrairTabela later reads the Tabela='…' part
    ' back.
    Return $"Rubrica: {codRubrica:000}-{nomeRubrica}" & $" [Tabela='{If(item.TabRubrica = TabRubrica.Ferias, "Férias", "Geral")}', IniValid='{item.TabIniValid}', Operação='{item.TipoOperacao}']"
  End Function

  Public Shared Sub ExtrairTabela(descRegistroWelralix As String, ByRef tabelaRubrica As TabRubrica)
    ' A null or empty description yields Indefinido rather than Geral.
    If String.IsNullOrEmpty(descRegistroWelralix) Then
      tabelaRubrica = TabRubrica.Indefinido
      Return
    End If

    ' Any text other than "Férias" or "Geral", including no match, is treated as the general
    ' table.
    Select Case Edicao.ExtrairTexto(descRegistroWelralix, "Tabela='", "'")
      Case "Férias" : tabelaRubrica = TabRubrica.Ferias
      Case "Geral" : tabelaRubrica = TabRubrica.Geral
      Case Else
        tabelaRubrica = TabRubrica.Geral
    End Select
  End Sub

  ''' <summary>
  ''' True when the code equals any of the pension code fields in the current row of monitorCodigos;
  ''' CodPensaoSem is a separate case with the same result.
  ''' </summary>
  Public Shared Function IsPensaoAliment(codRubrica As Short, monitorCodigos As IRecordset) As Boolean
    Select Case codRubrica
      Case CShort(monitorCodigos.FieldVal("CodPensaoCom")), CShort(monitorCodigos.FieldVal("CodPensao2")),
           CShort(monitorCodigos.FieldVal("CodPensao3")), CShort(monitorCodigos.FieldVal("CodPensao4")),
           CShort(monitorCodigos.FieldVal("CodPensao5")), CShort(monitorCodigos.FieldVal("CodPensaoFerias")),
           CShort(monitorCodigos.FieldVal("CodPensao13Salario"))
        Return True

      Case CShort(monitorCodigos.FieldVal("CodPensaoSem"))
        Return True

      Case Else
        Return False
    End Select
  End Function

  ''' <summary>
  ''' Val reads only the leading number of the text, so "12abc" gives 12 and "" or "abc" give 0.
  ''' </summary>
  Public Shared Function CInc(codInc As Object) As Integer
    Return CInt(Val(CStr(codInc)))
  End Function

End Class


Friend MustInherit Class XmlEventoBase

  '----------------------------------------------------
  Protected mGuia As GuiaMensageriaEvento
  Protected MustOverride Function GerarXml() As Boolean
  '----------------------------------------------------

  Public Function GerarXml(guia As GuiaMensageriaEvento) As Boolean
    ' mGuia must be set before the subclass generator runs, since that generator reads all event
    ' state through it.
    mGuia = guia
    Return GerarXml()
  End Function

End Class
