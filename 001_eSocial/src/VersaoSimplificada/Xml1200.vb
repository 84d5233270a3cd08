' Builds a simplified-layout eSocial remuneration event (evtRemun) for each employee in the
' guide's filter and queues it in a periodic-events batch. GerarXml walks the filter.
' GerarRegistro fills the event header and worker block, then loops over the worker's links with
' the same employer. For each link it reloads the shared m-fields through CarregarTabelasFunc and
' calls PagamentosEfetuados, which picks the payroll kinds to report. Pagamento turns each kind
' into one dmDev: current-period items come from PagamentoDetalhes and PagamentoDetalhesLotacao,
' prior-period items from PagamentoAnteriorDetalhes, and RubricaDeveEntrar filters every rubric.
' Because all of these read the same module fields, a link's tables must be loaded before its
' payments are built.
Imports Welralix.Sped.Esocial.VersaoSimplificada.S1200
Imports Welralix.Sped.Esocial.Helpers

Namespace VersaoSimplificada

''' <summary>
''' Builds one evtRemun per selected employee. All of the worker's links with the same employer go
''' into one event, with one demonstrative per payment type and link, and each event is added to the
''' periodic-events batch.
''' </summary>
Friend Class Xml1200
    Inherits XmlEventoBase

    ''' <summary>
    ''' Id of the employee whose rows are currently held in mFunc, mFuncDocs, mFuncF and mEmpr;
    ''' CarregarTabelasFunc compares against it to skip reloading.
    ''' </summary>
    Private mFuncId As Integer
    ''' <summary>
    ''' Links of the current worker with the same employer, filled by FuncHelper in GerarRegistro
    ''' and walked one by one to build demonstratives.
    ''' </summary>
    Private mVinculosTrabalhador As List(Of VinculoTrabalhador)
    Private mMultiploVinculoInterno As Boolean
    ''' <summary>
    ''' Matricula passed to FolhaHelper.IdentificacaoDemonstrativo; stays Nothing unless the worker
    ''' has more than one link in this employer.
    ''' </summary>
    Private mMatriculaNoDemonstrativo As String
    Private mFunc As IRecordset
    Private mFuncDocs As IRecordset
    ''' <summary>
    ''' Monthly payroll rows of the current link (Codigo, Valor, Unidades), used for the regular and
    ''' complementary-rescission demonstratives.
    ''' </summary>
    Private mFuncF As IRecordset
    Private mEmpr As IRecordset
    ''' <summary>
    ''' Rubric register, reloaded per employee; RubricaDeveEntrar leaves it positioned on the row of
    ''' the rubric being tested, and the item builders then read Tipo, Indice and NatRubrica from
    ''' that row.
    ''' </summary>
    Private mEvtos As IRecordset
    ''' <summary>
    ''' Read only for the CodFerias rubric code that selects the vacation rubric table in
    ''' PagamentoHistorico.
    ''' </summary>
    Private mMonC As IRecordset
    ''' <summary>
    ''' When True, rubrics configured in the dissídio months are removed from current-period items
    ''' and reported instead under infoPerAnt of the monthly demonstrative.
    ''' </summary>
    Private mTemDissidioNoMes As Boolean
    Private mindApuracao As FolhaHelper.IndApuracao
    ''' <summary>
    ''' Event under construction for the current employee; every Pagamento call that produces items
    ''' appends its dmDev here.
    ''' </summary>
    Private mEvt As Welralix.Sped.Esocial.VersaoSimplificada.S1200.eSocial

    ''' <summary>
    ''' Stops at the first employee whose record fails, so later employees in the filter are not
    ''' processed; an empty filter fails with a message for the user.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
            Return False
        End If

        ' The batch manager has to exist before GerarRegistro runs, because each finished event is
        ' added to it.
        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosPeriodicos)

        For Each itemFiltro In mGuia.Filtro

            If Not GerarRegistro(itemFiltro) Then Return False

        Next

        Return True

    End Function

    ''' <summary>
    ''' A filter item with id zero counts as success with nothing produced; False comes only from
    ''' CarregarTabelasFunc not finding the employee.
    ''' </summary>
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim indRetif As Welralix.Sped.Esocial.IndiceRetificacao
        Dim nrReciboEvento As String
        Dim perApur As String
        Dim evtDuplicado As List(Of Welralix.DAL.Models.EsocialMsgEvento)
        If item.IdRegistroWelralix = 0 Then
            Return True
        End If
        If Not CarregarTabelasFunc(item.IdRegistroWelralix) Then
            Return False
        End If

        ' After this call mVinculosTrabalhador holds the links to report together, and its count
        ' decides whether demonstratives carry the matricula.
        FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador(mFunc, mFuncDocs, mGuia.Filtro, mVinculosTrabalhador)
        mMultiploVinculoInterno = (mVinculosTrabalhador.Count > 1)
        ' Reset per employee so a matricula from the previous employee cannot leak into this
        ' event's demonstrative ids.
        mMatriculaNoDemonstrativo = Nothing

        ' Both registers are read again for each employee, which also resets any position left on
        ' mEvtos by earlier rubric lookups.
        mEvtos = db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)
        mMonC = db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

        ' Original by default; a retification switches the index and carries the receipt number of
        ' the event being corrected.
        indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
        nrReciboEvento = Nothing
        If item.Retificacao Then
            indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Retificacao
            nrReciboEvento = item.NrReciboEvento
        End If

        mindApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
        perApur = FolhaHelper.PeriodoApuracao(mindApuracao)
        ' The database event created here supplies the Id assigned to evtRemun just below, so this
        ' call must come first.
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True,
            $"{FolhaHelper.DescApur(mindApuracao, True)}{FuncHelper.DescRetif(indRetif)}"), perApur, mindApuracao, 0)
        ' Collects one duplicated database event per link; they go to the batch together with the
        ' single XML event.
        evtDuplicado = New List(Of Welralix.DAL.Models.EsocialMsgEvento)

        mEvt = New Welralix.Sped.Esocial.VersaoSimplificada.S1200.eSocial()
        mEvt.evtRemun = New eSocialEvtRemun
        mEvt.evtRemun.Id = mGuia.DbEvento.IdEvento
        mEvt.evtRemun.ideEvento = New T_ideEvento_folha
        mEvt.evtRemun.ideEvento.indRetif = indRetif
        mEvt.evtRemun.ideEvento.nrRecibo = nrReciboEvento
        mEvt.evtRemun.ideEvento.indApuracao = mindApuracao
        mEvt.evtRemun.ideEvento.perApur = perApur
        mEvt.evtRemun.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
        mEvt.evtRemun.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
        mEvt.evtRemun.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

        mEvt.evtRemun.ideEmpregador = New T_ideEmpregador
        mEvt.evtRemun.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        mEvt.evtRemun.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        mEvt.evtRemun.ideTrabalhador = New eSocialEvtRemunIdeTrabalhador
        mEvt.evtRemun.ideTrabalhador.cpfTrab = ConvStr(mFuncDocs.FieldVal("CPF"))

        ' Gerar informações sobre o trabalhador em outras empresas nos casos
        ' em que o trabalhador possui múltiplos vínculos.
        If FuncHelper.TemMultiplosVinculos(mFunc.FieldVal("Ocorrencia")) Then
            mEvt.evtRemun.ideTrabalhador.infoMV = New eSocialEvtRemunIdeTrabalhadorInfoMV
            mEvt.evtRemun.ideTrabalhador.infoMV.indMV = mFunc.FieldVal("IndicadorMultiplosVinculos")

            ' One remunOutrEmpr per row in inscription order; when the worker has no rows the list
            ' stays empty but infoMV is still created.
            Dim rsFOE As AdoNetRecordset = db.ExecuteDataSet(
                         $"SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {mFuncId}" &
                         " ORDER BY TpInscricao, NrInscricao", True, Nothing)

            mEvt.evtRemun.ideTrabalhador.infoMV.remunOutrEmpr = New List(Of eSocialEvtRemunIdeTrabalhadorInfoMVRemunOutrEmpr)
            While Not rsFOE.EOF

                Dim remunOutrEmpr = New eSocialEvtRemunIdeTrabalhadorInfoMVRemunOutrEmpr
                remunOutrEmpr.tpInsc = rsFOE("TpInscricao")
                remunOutrEmpr.nrInsc = ConvStr(rsFOE("NrInscricao"))
                remunOutrEmpr.codCateg = FuncHelper.CodCategArquivo(rsFOE("CodCategTrab"))
                remunOutrEmpr.vlrRemunOE = ConvDec(rsFOE("ValorRemuneracao"), 2)

                mEvt.evtRemun.ideTrabalhador.infoMV.remunOutrEmpr.Add(remunOutrEmpr)
                rsFOE.MoveNext()

            End While
        End If

        ' Dissídio counts for this month only when the option is on and the agreement date falls
        ' in the current competence month.
        mTemDissidioNoMes = Opções.Dissidio.TemDissidio AndAlso
            DataHora.AnoMes(Opções.Dissidio.DtAcordoColetivo) = MyApp.Competencia.AnoMes

        mEvt.evtRemun.dmDev = New List(Of eSocialEvtRemunDmDev)

        ' Each pass reloads the link's tables, so every demonstrative added inside
        ' PagamentosEfetuados reads the data of that link.
        For Each vinculo In mVinculosTrabalhador

            CarregarTabelasFunc(vinculo.FuncId)
            If mMultiploVinculoInterno Then
                ' With several links, the link's matricula goes into each demonstrative id built
                ' for it, keeping the demonstratives of different links apart inside the one
                ' event.
                mMatriculaNoDemonstrativo = FuncHelper.MatriculaTrabalhador(mFunc)
            End If
            evtDuplicado.Add(mGuia.DuplicarDbEvento(mFuncId,
                FuncHelper.DescRegistro(mFunc, True,
                $"{FolhaHelper.DescApur(mindApuracao, True)}{FuncHelper.DescRetif(indRetif)}")))
            PagamentosEfetuados()

        Next

        ' A worker with no demonstrative is skipped without failing the run, and nothing reaches
        ' the batch for them.
        If mEvt.evtRemun.dmDev.Count = 0 Then Return True

        ' Trabalhador intermitente com remuneração no período: informar os dias trabalhados.
        If CShort(mFunc.FieldVal("CategTrabalhadorEsocial")) = 111 AndAlso
           mEvt.evtRemun.dmDev.Find(Function(dm) dm.infoPerApur IsNot Nothing AndAlso dm.infoPerApur.Count > 0) IsNot Nothing Then

            ' mFunc and mFuncId here belong to the last link loaded in the loop above, so both the
            ' category test and the day list come from that link.
            mEvt.evtRemun.ideTrabalhador.infoInterm = New List(Of T_infoInterm)
            Dim dias = FuncHelper.DiasTrabIntermitente(mFuncId)
            Array.ForEach(dias, Sub(dia) mEvt.evtRemun.ideTrabalhador.infoInterm.Add(
                                    New T_infoInterm() With {.dia = dia}))

        End If

        ' The one event is queued with all duplicated database events, one per link.
        mGuia.GerenciadorLote.AdicionarEventoMultiplos(mEvt, evtDuplicado)

        Return True

    End Function

    ''' <summary>
    ''' Chooses the demonstratives in a fixed order: annual runs report only the 13th salary;
    ''' otherwise the complementary rescission, the six 13th-salary installments, vacation, and then
    ''' either the rescission or the monthly payroll, never both.
    ''' </summary>
    Private Sub PagamentosEfetuados()
        Dim dtFerias As Date
        Dim tpFolha As TipoFolha

        ' Returning here keeps the annual event free of monthly, vacation and rescission
        ' demonstratives.
        If mindApuracao = FolhaHelper.IndApuracao.Anual Then
            ' 2023-02-21 cod. |13| apenas na anual
            PagamentoHistorico(TipoFolha.Sal13)
            Return
        End If

        ' Esses afastamentos usam apenas a folha mensal, mesmo para rescisão
        If CInt(mFunc.FieldVal("Atividade")) = Atividade.RescCompl Then Pagamento(TipoFolha.RescisaoComplementar, mFuncF)

        ' A partir da rotina 2063, o código |31| foi desmembrado em parcelas.
        For tpFolha = TipoFolha.Sal13Parcela1 To TipoFolha.Sal13Parcela6
            ' Each installment type is queried on its own, and each produces its own demonstrative
            ' when it has items.
            PagamentoHistorico(tpFolha)
        Next

        ' dtFerias starts as Nothing. PagamentoHistorico uses it as the month only when
        ' DataHora.TemData accepts it, otherwise the current competence.
        If FolhaHelper.FuncTemDemonstrativoFeriasNoMes(mFuncId, dtFerias, #1/1/1900#) Then PagamentoHistorico(TipoFolha.Ferias, dtFerias)

        ' A worker dismissed in this competence gets the rescission history and returns, so the
        ' monthly payroll demonstrative is not also sent.
        If CInt(mFunc.FieldVal("Atividade")) = Atividade.Desligado AndAlso DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) = MyApp.Competencia.AnoMes Then
            PagamentoHistorico(TipoFolha.Rescisao)
            Return
        End If

        ' Paga somente as rubricas em mFuncF, pois todo o histórico já foi
        ' lançado em outros blocos.
        Pagamento(TipoFolha.Folha, mFuncF)

    End Sub

    ''' <summary>
    ''' Reads one payroll kind from HistFolha for a single month and hands it to Pagamento; with no
    ''' rows nothing is built.
    ''' </summary>
    Private Sub PagamentoHistorico(tpFolha As TipoFolha, Optional dtCalculo As Date = #1/1/1900#)
        Dim anoMes As Integer
        Dim rsHistFolha As AdoNetRecordset
        Dim tabelaRubrica As TabRubrica

        ' O histórico de férias na Folha Mensal é gravado com a competência posterior
        ' à do pagamento (a UI exibe a competência de referência).
        If DataHora.TemData(dtCalculo) Then
            anoMes = DataHora.AnoMes(dtCalculo)
        Else
            anoMes = MyApp.Competencia.AnoMes
        End If

        ' Rows are ordered by Codigo, so items are added in code order and need no sort later when
        ' the lotação is new.
        rsHistFolha = db.ExecuteDataSet(
            "SELECT Codigo, Valor, Unidades FROM HistFolha" &
            $" WHERE FuncionarioID = {mFuncId}" &
            $" AND {DbHelper.AnoMesToDbString("DataCalculo", anoMes, "=")}" &
            $" AND TipoFolha = {CInt(tpFolha)}" &
            " ORDER BY Codigo", True, Nothing)
        ' No history for this kind and month means no demonstrative.
        If rsHistFolha.RecordCount = 0 Then Return

        ' A implementação do campo |indPagtoAntecipado| é informal.
        If tpFolha = TipoFolha.Adiantamento AndAlso Not rsHistFolha.FindFirst($"Codigo = {295}") Then Return

        ' The rubric table applies to the whole demonstrative: if the vacation history contains
        ' the CodFerias rubric, every item of it is tagged with the vacation table.
        tabelaRubrica = TabRubrica.Geral
        If tpFolha = TipoFolha.Ferias Then
            If rsHistFolha.FindFirst($"Codigo = {CShort(mMonC.FieldVal("CodFerias"))}") Then
                tabelaRubrica = TabRubrica.Ferias
            End If
        End If

        Pagamento(tpFolha, rsHistFolha, tabelaRubrica)

    End Sub

    ''' <summary>
    ''' Builds one dmDev for a payroll kind and appends it to the event only if it ended up with
    ''' current-period or prior-period items.
    ''' </summary>
    Private Sub Pagamento(tpFolha As TipoFolha, folha As IRecordset, Optional tabelaRubrica As TabRubrica = TabRubrica.Geral)
        Dim dmDev As New eSocialEvtRemunDmDev

        ' The demonstrative id depends on the payroll kind and, with several links, on the
        ' matricula, so each kind of each link gets its own id.
        dmDev.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, mMatriculaNoDemonstrativo)
        dmDev.codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))

        Select Case tpFolha

            ' A complementary rescission is reported only as prior-period pay, under infoPerAnt.
            Case TipoFolha.RescisaoComplementar
                PagamentoAnteriorDetalhes(dmDev, tpFolha, folha)

            Case Else
                ' A worker in complementary rescission gets no other demonstrative: every other
                ' kind is dropped here, even after its history was read.
                If CInt(mFunc.FieldVal("Atividade")) = Atividade.RescCompl Then
                    Return
                End If

                PagamentoDetalhes(dmDev, tpFolha, folha, tabelaRubrica)
                ' With dissídio in the month, the same monthly rows also feed infoPerAnt; the
                ' rubrics moved there were skipped in the current-period items.
                If tpFolha = TipoFolha.Folha AndAlso mTemDissidioNoMes Then
                    PagamentoAnteriorDetalhes(dmDev, TipoFolha.Dissidio, folha)
                End If

        End Select

        If dmDev Is Nothing Then Return
        ' A demonstrative with neither current nor prior items is discarded instead of being sent
        ' empty.
        If (dmDev.infoPerApur Is Nothing OrElse dmDev.infoPerApur.Count = 0) AndAlso
           (dmDev.infoPerAnt Is Nothing OrElse dmDev.infoPerAnt.Count = 0) Then
            Return
        End If

        mEvt.evtRemun.dmDev.Add(dmDev)

    End Sub

    ''' <summary>
    ''' Fills dmDev.infoPerApur, split by lotação when the monthly payroll has service-taker entries
    ''' in this competence, otherwise under the department from the employee record.
    ''' </summary>
    Private Sub PagamentoDetalhes(ByRef dmDev As eSocialEvtRemunDmDev,
                                  tpFolha As TipoFolha,
                                  folha As IRecordset,
                                  Optional tabelaRubrica As TabRubrica = TabRubrica.Geral)
        Dim rsLcto As IRecordset = Nothing
        Dim temLancamentosTomador As Boolean = False
        Dim rsLctoDepto As AdoNetRecordset


        ' A new list each call, so infoPerApur holds only the lotações filled below.
        dmDev.infoPerApur = New List(Of eSocialEvtRemunDmDevIdeEstabLot)

        ' Verificar as lotações dos lançamentos da tomadora no mês.
        If tpFolha = TipoFolha.Folha AndAlso MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiTomador) Then

            ' The service-taker query runs only for the monthly payroll and only when that
            ' module's database is in use; GROUP BY gives one row per department.
            rsLcto = db.ExecuteDataSet($"SELECT CodDepto FROM TomLancamentos" &
                $" WHERE FuncionarioID = {mFuncId}" &
                $" AND {DbHelper.AnoMesToDbString("DataCalculo", MyApp.Competencia.AnoMes, "=")}" &
                " GROUP BY CodDepto" &
                " ORDER BY CodDepto", True, Nothing)

            temLancamentosTomador = (rsLcto.RecordCount > 0)

        End If

        ' Sem tomadora ou sem lançamentos na tomadora, seguir como antes,
        ' gerando apenas um período infoPerApur com o código e lotação do FuncionarioGFIP.
        If Not temLancamentosTomador Then
            ' Without service-taker entries, the rows passed in as folha are used as they are.
            PagamentoDetalhesLotacao(dmDev, mFunc.FieldVal("CodDepto"), folha, tabelaRubrica)


        Else
            ' In this branch the items come from TomLancamentos, one query per department, and
            ' from the query below, not from the folha rows passed in.
            Do Until rsLcto.EOF

                rsLctoDepto = db.ExecuteDataSet(
                    "SELECT * FROM TomLancamentos" &
                    $" WHERE FuncionarioID = {mFuncId}" &
                    $" AND {DbHelper.AnoMesToDbString("DataCalculo", MyApp.Competencia.AnoMes, "=")}" &
                    $" AND CodDepto = {rsLcto.FieldVal("CodDepto")}" &
                    " ORDER BY Codigo", True, Nothing)

                ' Departments that map to the same establishment and lotação are merged into one
                ' ideEstabLot by PagamentoDetalhesLotacao.
                PagamentoDetalhesLotacao(dmDev, rsLctoDepto("CodDepto"), rsLctoDepto, tabelaRubrica)

                rsLcto.MoveNext()

            Loop

            ' Lançar as rubricas não tomadas em FuncionarioFolha no departamento
            ' do cadastro do funcionário.

            ' Lançamentos em FuncionarioFolha não listados em TomLancamentos
            Dim rsLctoOutros = db.ExecuteDataSet(
                "SELECT ff.* FROM FuncionarioFolha AS ff" &
                $" WHERE ff.FuncionarioID = {mFuncId}" &
                $" AND ff.Codigo NOT IN (SELECT tl.Codigo " &
                $" FROM TomLancamentos AS tl " &
                $" WHERE tl.FuncionarioID = ff.FuncionarioID" &
                $"  AND {DbHelper.AnoMesToDbString("tl.DataCalculo", MyApp.Competencia.AnoMes, "=")}" &
                $"  GROUP BY tl.Codigo)" &
                " ORDER BY ff.Codigo", True, Nothing)
            ' FuncionarioFolha rubrics with no service-taker entry this month fall under the
            ' employee's own department, possibly merging with an ideEstabLot already filled
            ' above.
            If rsLctoOutros.RecordCount > 0 Then PagamentoDetalhesLotacao(dmDev, mFunc.FieldVal("CodDepto"), rsLctoOutros, tabelaRubrica)

        End If

    End Sub

    ''' <summary>
    ''' Adds the items of one recordset to the ideEstabLot for a department, creating it or reusing
    ''' an existing one that has the same inscription type, number and lotação code.
    ''' </summary>
    Private Sub PagamentoDetalhesLotacao(ByRef dmDev As eSocialEvtRemunDmDev, codDepto As Integer, folha As IRecordset,
                                         Optional tabelaRubrica As TabRubrica = TabRubrica.Geral)
        Dim criarItensRemunPerApur As Boolean
        Dim remunPerApur As eSocialEvtRemunDmDevIdeEstabLotRemunPerApur

        Dim tpInsc As SByte
        Dim nrInsc As String = Nothing
        Dim codLotacao As String = Nothing
        ' Fim de variáveis envolvidas no desmembramento por departamento

        ' Classificações seguirão CodDepto do FuncionarioGFIP para todos os lançamentos,
        ' embora o Tomador possa causar variação de classificações dentro de um DM-DEV/infoPerApur.
        ' Se essa variação tiver que ser tratada um dia, verificar qual a lógica mais adequada,
        ' pois não há um demonstrativo para o caso.
        FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), codDepto, tpInsc, nrInsc, codLotacao)

        ' Reuse happens when two calls resolve to the same tpInsc, nrInsc and codLotacao; then
        ' items are appended to the first remunPerApur already there.
        Dim ideEstabLot As eSocialEvtRemunDmDevIdeEstabLot =
            dmDev.infoPerApur.Find(Function(lot) lot.tpInsc = tpInsc And lot.nrInsc = nrInsc And lot.codLotacao = codLotacao)

        ' A new ideEstabLot is attached to dmDev only at the end and only if it received items, so
        ' an empty lotação never appears.
        If ideEstabLot Is Nothing Then
            criarItensRemunPerApur = True
            ideEstabLot = New eSocialEvtRemunDmDevIdeEstabLot
            ideEstabLot.tpInsc = tpInsc
            ideEstabLot.nrInsc = nrInsc
            ideEstabLot.codLotacao = codLotacao
            ideEstabLot.remunPerApur = New List(Of eSocialEvtRemunDmDevIdeEstabLotRemunPerApur)

            remunPerApur = New eSocialEvtRemunDmDevIdeEstabLotRemunPerApur
            remunPerApur.itensRemun = New List(Of T_itensRemun_descFolha)(folha.RecordCount)
        Else
            remunPerApur = ideEstabLot.remunPerApur(0)
        End If

        ' Esses grupos de campos não são de preenchimento obrigatório a partir de um
        ' determinado layout, por isso condiciona-se a algumas categorias de trabalhador.
        If FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) OrElse
           Not String.IsNullOrEmpty(mFunc.FieldVal("MatriculaEsocial")) Then
            ' The matricula goes in for workers with an employment link, or for any worker that
            ' has an eSocial matricula recorded.
            remunPerApur.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
        End If

        ' Only employers whose tax classification is "03" report indSimples; the Specified flag
        ' tells XmlSerializer to emit the field.
        If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
            remunPerApur.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
            remunPerApur.indSimplesSpecified = True
        End If

        ' Rewinds because the same recordset may already have been read to the end by an earlier
        ' call, as mFuncF is for the dissídio path.
        If folha.RecordCount > 0 Then folha.MoveFirst()

        Dim temBaseFgts As Boolean

        Do Until folha.EOF

            Dim codigo As Integer = CInt(folha.FieldVal("Codigo"))
            Dim valorRubrica As Decimal = ConvDec(CDec(folha.FieldVal("Valor")), 2)

            ' Besides filtering, this call positions mEvtos on the rubric's row, which the lines
            ' below read; moving the test would make them read another rubric.
            If Not RubricaDeveEntrar(codigo, valorRubrica, remunPerApur.itensRemun.Count) Then
                folha.MoveNext()
                Continue Do

            End If

            If CShort(mEvtos.FieldVal("NatRubrica")) = 9219 Then
                temBaseFgts = True
            End If

            ' Rubrics configured for dissídio are left out of the current period because
            ' PagamentoAnteriorDetalhes reports them in the prior periods.
            If mTemDissidioNoMes AndAlso Opções.Dissidio.Meses.Find(Function(m) m.CodRubrica = codigo) IsNot Nothing Then
                folha.MoveNext()
                Continue Do
            End If

            ' Da rubrica 5 desconta-se o valor lançado na rubrica 307
            If codigo = 5 Then
                ' The bookmark is restored so the loop resumes from rubric 5's row after searching
                ' for 307. Example: 5 valued 1000.00 and 307 valued 150.00 sends 850.00 for rubric
                ' 5.
                Dim oldBk = folha.Bookmark
                If folha.FindFirst($"Codigo = {307}") Then
                    valorRubrica = ConvDec(valorRubrica - CDec(folha.FieldVal("Valor")), 2)
                End If
                folha.Bookmark = oldBk

            End If

            ' Rubricas com valor zero devem ser desconsideradas.
            If valorRubrica = 0 Then
                ' The value can reach zero only through the subtraction above, since
                ' RubricaDeveEntrar already rejected non-positive values.
                folha.MoveNext()
                Continue Do
            End If

            Dim itensRemun As New T_itensRemun_descFolha
            Dim quantidade As Single = 0
            Dim fator As Single = 0
            itensRemun.codRubr = codigo
            itensRemun.ideTabRubr = RubricasHelper.IdeTabRubr(tabelaRubrica, codigo)

            ' ApurarQuantidade returns quantity and factor through its arguments; each is set, and
            ' flagged as Specified, only when positive.
            If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"),
                                            folha.FieldVal("Unidades"), quantidade, fator) Then
                If quantidade > 0 Then
                    itensRemun.qtdRubr = ConvDec(quantidade, 2)
                    itensRemun.qtdRubrSpecified = True
                End If
                If fator > 0 Then
                    itensRemun.fatorRubr = ConvDec(fator, 2)
                    itensRemun.fatorRubrSpecified = True
                End If
            End If

            itensRemun.vrRubr = valorRubrica


            ' Se a data de calculo for posterior a esta resolução, apurar o imposto de
            ' renda no e-social.
            If MyApp.Competencia.AnoMes >= 202107 Then

                ' Resolução 101/2021
                '
                ' https://www.in.gov.br/en/web/dou/-/resolucao-n-101-de-1-de-abril-de-2021-311019867
                '
                itensRemun.indApurIR = InYesNo.No
                itensRemun.indApurIRSpecified = True

            End If

            remunPerApur.itensRemun.Add(itensRemun)

            folha.MoveNext()

        Loop

        ' Leaves without attaching anything if no rubric passed the filters, even when a new
        ' ideEstabLot was prepared.
        If remunPerApur.itensRemun.Count = 0 Then Return

        If Not criarItensRemunPerApur Then
            ' Items appended to a reused remunPerApur come from a second recordset, so the list is
            ' sorted again by rubric code.
            remunPerApur.itensRemun.Sort(Function(x, y) CInt(x.codRubr).CompareTo(CInt(y.codRubr)))
        End If

        Select Case CShort(mFunc.FieldVal("CategTrabalhadorEsocial"))

            ' infoAgNocivo is filled for categories 101 to 399 and for 731, 734 and 738, with the
            ' exposure grade derived from the employee's Ocorrencia.
            Case 101 To 399, 731, 734, 738
                remunPerApur.infoAgNocivo = New T_infoAgNocivo
                remunPerApur.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))

        End Select


        If criarItensRemunPerApur Then
            ideEstabLot.remunPerApur.Add(remunPerApur)
            dmDev.infoPerApur.Add(ideEstabLot)
        End If

    End Sub

    ''' <summary>É usado para pagamentos devidos e pagos em meses anteriores
    ''' que deveriam ter sido considerados em meses anteriores, mas foram
    ''' considerados em meses posteriores aos que correspondiam.
    ''' 
    ''' <example>Por exemplo: o dissídio de 2018 causou diferença de salários em fevereiro
    ''' e março de 2019, e o pagamento foi efetuado, nesses meses, sem que percebessem
    ''' as diferenças daqueles meses de 2018. As diferenças só foram corrigidas em abril de 2019.
    ''' 
    ''' <para>Uma rescisão complementar também causa, por lógica ou vontade do usuário,
    ''' pagamentos efetuados em meses anteriores, que não podem ser tratados pelos pagamentos feitos
    ''' nos meses seguintes.</para></example>
    ''' 
    ''' </summary>
    Private Sub PagamentoAnteriorDetalhes(ByRef dmDev As eSocialEvtRemunDmDev, tpFolha As TipoFolha, folha As IRecordset)
        ' These values are assigned to tpAcConv below, one for dissídio and one for complementary
        ' rescission.
        Const ACORDO = 2
        Const RESCISAO_COMPLEMENTAR = 5

        Dim mesApurAcordo As Date
        Dim tpAcConv As TS_tpAcConv
        Dim ideADC As eSocialEvtRemunDmDevIdeADC
        Dim listaPeriodos As List(Of Date)

        If tpFolha = TipoFolha.Dissidio Then
            Dim sindicato As String = Nothing
            Dim mesDissidio As SByte
            FuncHelper.ObterInfoSind(mFunc.FieldVal("Sindicato"), mFunc.FieldVal("Empresa"), sindicato, mesDissidio)
            ' Without a union month between 1 and 12 the dissídio gets no infoPerAnt, and
            ' Pagamento then keeps the demonstrative only if it has current-period items.
            If mesDissidio < 1 OrElse mesDissidio > 12 Then Return

            mesApurAcordo = New Date(MyApp.Competencia.Ano, mesDissidio, 1)

        End If

        ' Only dissídio and complementary rescission build prior-period data; any other kind
        ' returns with dmDev unchanged.
        Select Case tpFolha

            Case TipoFolha.RescisaoComplementar
                tpAcConv = RESCISAO_COMPLEMENTAR

            Case TipoFolha.Dissidio
                tpAcConv = ACORDO

            Case Else
                Return

        End Select

        ' infoPerAnt is replaced, not appended, so each demonstrative holds at most one ideADC.
        dmDev.infoPerAnt = New List(Of eSocialEvtRemunDmDevIdeADC)
        ideADC = New eSocialEvtRemunDmDevIdeADC
        If tpFolha = TipoFolha.Dissidio Then
            ideADC.dtAcConv = Opções.Dissidio.DtAcordoColetivo
            ideADC.dtAcConvSpecified = True
        End If
        ideADC.tpAcConv = tpAcConv
        If tpFolha = TipoFolha.Dissidio Then
            ideADC.dsc = "Acordo Coletivo"
        Else
            ideADC.dsc = "Rescisão Complementar"
        End If
        ideADC.remunSuc = TS_sim_nao.Sim
        If tpFolha = TipoFolha.RescisaoComplementar Then
            listaPeriodos = New List(Of Date)({CDate(mFunc.FieldVal("DataRescisao"))})
        Else
            ' One period per distinct configured month, on the first day of that month in the
            ' competence year. Example: entries for months 2, 2 and 3 give two periods, one for
            ' month 2 and one for month 3. A complementary rescission has the single period of the
            ' rescission date.
            listaPeriodos = Opções.
                Dissidio.Meses.
                Select(Function(mes) New Date(MyApp.Competencia.Ano, mes.Mes, 1)).
                Distinct.ToList
        End If
        ideADC.idePeriodo = New List(Of eSocialEvtRemunDmDevIdeADCIdePeriodo)

        ' Each period gets one ideEstabLot from the employee's own department, with the same
        ' matricula and indSimples rules as the current-period items.
        For Each periodo In listaPeriodos
            Dim idePeriodo As New eSocialEvtRemunDmDevIdeADCIdePeriodo
            idePeriodo.perRef = ConvDtPeriodo(periodo)
            idePeriodo.ideEstabLot = New List(Of eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot)

            Dim ideEstabLot As New eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot
            ' Identificação da lotação tributária. Em geral a lotação do
            ' cadastro do funcionário.
            Dim tpInsc As SByte
            Dim nrInsc As String = Nothing
            Dim codLotacao As String = Nothing
            FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)
            ideEstabLot.tpInsc = tpInsc
            ideEstabLot.nrInsc = nrInsc
            ideEstabLot.codLotacao = codLotacao

            ' Detalhes de remuneração
            ideEstabLot.remunPerAnt = New List(Of eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt)
            Dim remunPerAnt As New eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt
            If FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) OrElse
               Not String.IsNullOrEmpty(mFunc.FieldVal("MatriculaEsocial")) Then
                remunPerAnt.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
            End If

            If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
                remunPerAnt.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
                remunPerAnt.indSimplesSpecified = True
            End If

            remunPerAnt.itensRemun = New List(Of T_itensRemun)(folha.RecordCount)

            ' Rewinds for every period, because the previous period read the recordset to the end.
            folha.MoveFirst()
            Do Until folha.EOF

                Dim codigo As Integer = CInt(folha.FieldVal("Codigo"))
                Dim valorRubrica As Decimal = ConvDec(CDec(folha.FieldVal("Valor")), 2)

                If Not RubricaDeveEntrar(codigo, valorRubrica, remunPerAnt.itensRemun.Count) Then
                    folha.MoveNext()
                    Continue Do

                End If

                ' No dissídio, a rubrica só é informada nos meses configurados para ela.
                If tpFolha = TipoFolha.Dissidio AndAlso Opções.Dissidio.Meses.Find(Function(m) m.CodRubrica = codigo And m.Mes = periodo.Month) Is Nothing Then
                    folha.MoveNext()
                    Continue Do

                End If

                Dim itensRemun As New T_itensRemun
                Dim quantidade As Single = 0
                Dim fator As Single = 0
                itensRemun.codRubr = codigo
                ' Items here are always tagged with the general rubric table, whatever table the
                ' current-period items used.
                itensRemun.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)

                If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"),
                   folha.FieldVal("Unidades"), quantidade, fator) Then
                    If quantidade > 0 Then
                        itensRemun.qtdRubr = ConvDec(quantidade, 2)
                        itensRemun.qtdRubrSpecified = True
                    End If
                    If fator > 0 Then
                        itensRemun.fatorRubr = ConvDec(fator, 2)
                        itensRemun.fatorRubrSpecified = True
                    End If
                End If

                ' The value is taken straight from the row; the rubric 5 and 307 netting of the
                ' current period is not applied here.
                itensRemun.vrRubr = ConvDec(CDec(folha.FieldVal("Valor")), 2)

                ' Se a data de calculo for posterior a esta resolução, apurar o imposto de
                ' renda no e-social.
                If MyApp.Competencia.AnoMes >= 202107 Then

                    ' Resolução 101/2021
                    '
                    ' https://www.in.gov.br/en/web/dou/-/resolucao-n-101-de-1-de-abril-de-2021-311019867
                    '
                    itensRemun.indApurIR = InYesNo.No
                    itensRemun.indApurIRSpecified = True

                End If

                remunPerAnt.itensRemun.Add(itensRemun)
                folha.MoveNext()

            Loop

            ' A period without items is skipped; the periods already filled are kept.
            If remunPerAnt.itensRemun.Count = 0 Then
                Continue For
            End If

            Select Case CShort(mFunc.FieldVal("CategTrabalhadorEsocial"))

                ' Here only categories 101 to 399 get infoAgNocivo.
                Case 101 To 399
                    remunPerAnt.infoAgNocivo = New T_infoAgNocivo
                    remunPerAnt.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))

            End Select

            ideEstabLot.remunPerAnt.Add(remunPerAnt)
            idePeriodo.ideEstabLot.Add(ideEstabLot)
            ideADC.idePeriodo.Add(idePeriodo)

        Next

        ' No period with items: infoPerAnt is left as Nothing.
        If ideADC.idePeriodo.Count = 0 Then
            dmDev.infoPerAnt = Nothing
            Return
        End If

        dmDev.infoPerAnt.Add(ideADC)

    End Sub

    ''' <summary>
    ''' Loads every per-employee recordset into the module fields; returns True without reloading
    ''' when funcId is already loaded, and False only when no Funcionarios row exists.
    ''' </summary>
    Private Function CarregarTabelasFunc(funcId As Integer) As Boolean
        If mFuncId = funcId Then Return True

        mFuncId = funcId

        mFunc = db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {mFuncId}", True, Nothing)
        ' On this failure mFuncId has already changed while the other recordsets still hold the
        ' previous employee's rows.
        If mFunc.RecordCount = 0 Then Return False

        mFuncDocs = db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {mFuncId}", True, Nothing)
        mEmpr = db.ExecuteDataSet($"SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)

        ' When FuncDeveEnviar1200 rejects the employee, mFuncF is filtered on FuncionarioID 0
        ' rather than on this employee, with the same three columns. Otherwise it unites the
        ' payroll rows with this competence's entries whose events stay out of the calculation;
        ' UNION drops rows that match in all three columns.
        If Not FolhaHelper.FuncDeveEnviar1200(mFuncId, mFunc.FieldVal("Atividade"), mFunc.FieldVal("DataRescisao"),
                                              mFunc.FieldVal("CodMotDeslig"), mFunc.FieldVal("CategTrabalhadorEsocial")) Then
            mFuncF = db.ExecuteDataSet("SELECT ff.Codigo, ff.Valor, ff.Unidades FROM FuncionarioFolha AS ff WHERE ff.FuncionarioID = 0", True, Nothing)

        Else
            ' Monta recordset com a folha mensal e os lançamentos de desconto da competência
            ' cujos eventos não entram no cálculo.
            mFuncF = db.ExecuteDataSet(
                "SELECT ff.Codigo, ff.Valor, ff.Unidades FROM FuncionarioFolha AS ff" &
                $" WHERE ff.FuncionarioID = {mFuncId}" &
                " UNION" &
                " SELECT fl.Codigo, fl.Valor, fl.Unidades FROM FuncionarioLancamentos AS fl INNER JOIN Eventos AS e ON e.Codigo = fl.Codigo" &
                $" WHERE fl.FuncionarioID = {mFuncId}" &
                $" AND fl.DataCalculo = {DbHelper.DateToDBString(MyApp.Competencia.Data)}" &
                $" AND e.EntraCalc = {DbHelper.BooleanToDbString(False)}" &
                $" AND e.TipoRubrica IN ({3}, {4})" &
                " ORDER BY Codigo", True, Nothing)

        End If

        Return True

    End Function

    ''' <summary>Indica se a rubrica deve ser informada no demonstrativo.</summary>
    ''' <remarks>Rubricas com valor zero ou negativo não são enviadas.</remarks>
    Private Function RubricaDeveEntrar(codRubrica As Integer, valorRubrica As Decimal, itensRemunCount As Integer) As Boolean

        ' Zero and negative values never go out, and any rubric missing from the Eventos register
        ' is rejected.
        If valorRubrica <= 0 Then Return False

        ' A rubrica será ignorada se não estiver cadastrada
        If Not mEvtos.FindFirst($"Codigo = {codRubrica}") Then Return False

        ' Case order matters: 307 is matched before the rule for codes from 270 up, so 307 is
        ' exempt from it. Example: 300 with TipoRubrica 0 is rejected, while 307 with TipoRubrica
        ' 0 passes this step.
        Select Case codRubrica
            Case 1
                Return False

            ' Because rows arrive sorted by code, 293 gets in only when no lower-coded rubric was
            ' added to this remunPerApur first; items already in a reused lotação count as well.
            Case 293
                ' Base do FGTS: somente quando deve ser enviada e se ainda não houver
                ' outras rubricas no demonstrativo.
                If Not FolhaHelper.DeveEnviarBaseFgts(mFunc.FieldVal("Atividade"), mFunc.FieldVal("CodMotAfast")) Then
                    Return False
                ElseIf itensRemunCount > 0 Then
                    Return False
                End If


            Case 307
                ' Não se aplica a regra das rubricas a partir de 270.

            Case Is >= 270
                ' A partir do código 270, rubricas com TipoRubrica 0 não são enviadas.
                If CInt(mEvtos.FieldVal("TipoRubrica")) = 0 Then Return False

        End Select

        ' Incidence codes 25, 26 and 51 are rejected for workers whose category group is 7 or 9.
        Dim ind As Integer = RubricasHelper.CInc(mEvtos.FieldVal("CodIncidContrPrevid"))
        Select Case ind

            Case 25, 26, 51
                Select Case FuncHelper.GrupoCateg(mFunc.FieldVal("CategTrabalhadorEsocial"))
                    Case 7, 9
                        Return False
                End Select

        End Select

        ' Rubrics of nature 1801 or 9220 are never sent.
        Select Case CInt(mEvtos.FieldVal("NatRubrica"))

            Case 1801, 9220
                Return False

        End Select

        ' Returning True leaves mEvtos positioned on this rubric's row, which the callers read
        ' right after.
        Return True

    End Function

End Class

End Namespace
