' Builds the eSocial S-1200 remuneration event for each worker in the guide's filter and adds it
' to the periodic-events batch. GerarXml walks the filter, and GerarRegistro fills the event
' header and worker identification for one item. It then reloads the worker tables for each linked
' employment and appends one demonstrative per payroll sheet through PagamentosEfetuados and
' Pagamento. Current-month items are grouped by establishment and lotação in
' PagamentoDetalhesLotacao, and retroactive items are built by PagamentoAnteriorDetalhes. The
' shared m-fields carry the loaded recordsets between calls, so CarregarTabelasFunc must run
' before anything reads mFunc, and RubricaDeveEntrar must run before mEvtos columns are read for a
' pay code.
Imports Welralix.DAL.Models
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
    Friend Class Xml1200
        Inherits XmlEventoBase

        ''' <summary>
        ''' Id of the worker whose recordsets are currently loaded. CarregarTabelasFunc compares
        ''' against it to skip reloading the same worker.
        ''' </summary>
        Private mFuncId As Integer
        ''' <summary>
        ''' Employments of the same worker, filled by
        ''' FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador. Each entry's FuncId produces its
        ''' own demonstratives inside the one event.
        ''' </summary>
        Private mVinculosTrabalhador As List(Of VinculoTrabalhador)
        ''' <summary>
        ''' True when more than one employment was found. Only then is the registration number put
        ''' into the demonstrative identifier.
        ''' </summary>
        Private mMultiploVinculoInterno As Boolean
        ''' <summary>
        ''' Stays 0 for a single employment. It is passed to FolhaHelper.IdentificacaoDemonstrativo
        ''' so the demonstratives of different employments get distinct ids.
        ''' </summary>
        Private mMatriculaNoDemonstrativo As Integer

        ''' <summary>
        ''' Worker row, read for category, activity, department, company and other fields throughout
        ''' the generation.
        ''' </summary>
        Private mFunc As IRecordset
        ''' <summary>
        ''' Worker documents row, read for the CPF and the NIS.
        ''' </summary>
        Private mFuncDocs As IRecordset
        ''' <summary>
        ''' Current-month items of the worker (Codigo, Valor, Unidades) built by
        ''' CarregarTabelasFunc. Pagamento uses them for the Folha and RescisaoComplementar sheets.
        ''' </summary>
        Private mFuncF As IRecordset
        ''' <summary>
        ''' Holds only the company's ClassificacaoTrib. The value "03" switches on indSimples in
        ''' both current and retroactive blocks.
        ''' </summary>
        Private mEmpr As IRecordset
        ''' <summary>
        ''' All Eventos rows ordered by code. Other methods read the row where the last FindFirst
        ''' left it, mainly the one in RubricaDeveEntrar.
        ''' </summary>
        Private mEvtos As IRecordset
        Private mMonC As IRecordset
        ''' <summary>
        ''' True when the collective-agreement option is on and the agreement date falls in the
        ''' current competence month. It is set once per record before the demonstratives are built.
        ''' </summary>
        Private mTemDissidioNoMes As Boolean

        ''' <summary>
        ''' Monthly or annual calculation period, taken from the filter item. It decides which
        ''' sheets PagamentosEfetuados sends.
        ''' </summary>
        Private mindApuracao As FolhaHelper.IndApuracao
        ''' <summary>
        ''' Event being assembled for the current record. Pagamento appends each non-empty
        ''' demonstrative to its dmDev list.
        ''' </summary>
        Private mEvt As S1200.eSocial

        ''' <summary>
        ''' Returns False with a message when the filter is empty. The first record that fails stops
        ''' the loop and leaves later items unprocessed.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
                Return False
            End If

            ' The batch manager must exist before the loop, because GerarRegistro adds its events
            ' to mGuia.GerenciadorLote.
            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

            For Each it As ItemFiltro In mGuia.Filtro
                If Not GerarRegistro(it) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Items with id 0 are skipped and still count as success. A worker row that cannot be
        ''' loaded returns False and aborts the whole generation.
        ''' </summary>
        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            If item.IdRegistroWelralix = 0 Then Return True

            If Not CarregarTabelasFunc(item.IdRegistroWelralix) Then Return False

            FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador(mFunc, mFuncDocs, mGuia.Filtro, mVinculosTrabalhador)
            mMultiploVinculoInterno = mVinculosTrabalhador.Count > 1
            mMatriculaNoDemonstrativo = 0

            ' Eventos is reloaded for every record, so the FindFirst positioning from a previous
            ' worker does not carry over.
            mEvtos = db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)
            mMonC = db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

            ' The receipt number is filled only for a retification; an original event keeps it as
            ' Nothing.
            Dim indRetificacao = IndiceRetificacao.Original
            Dim nrReciboRetificado As String = Nothing
            If item.Retificacao Then
                indRetificacao = IndiceRetificacao.Retificacao
                nrReciboRetificado = item.NrReciboEvento
            End If

            mindApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
            Dim perApur = FolhaHelper.PeriodoApuracao(mindApuracao)
            ' CriarDbEvento must run before the event id is read below, because evtRemun.Id comes
            ' from mGuia.DbEvento.
            mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(mindApuracao, True) & FuncHelper.DescRetif(indRetificacao)), perApur, mindApuracao, 0)

            Dim eventosMultiplos As New List(Of EsocialMsgEvento)

            mEvt = New S1200.eSocial
            mEvt.evtRemun = New S1200.eSocialEvtRemun
            mEvt.evtRemun.Id = mGuia.DbEvento.IdEvento
            mEvt.evtRemun.ideEvento = New S1200.eSocialEvtRemunIdeEvento
            mEvt.evtRemun.ideEvento.indRetif = indRetificacao
            mEvt.evtRemun.ideEvento.nrRecibo = nrReciboRetificado
            mEvt.evtRemun.ideEvento.indApuracao = mindApuracao
            mEvt.evtRemun.ideEvento.perApur = perApur      '"2013-01"
            mEvt.evtRemun.ideEvento.tpAmb = IdeEvento.Ambiente
            mEvt.evtRemun.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            mEvt.evtRemun.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
            mEvt.evtRemun.ideEmpregador = New S1200.TEmpregador
            mEvt.evtRemun.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            mEvt.evtRemun.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
            mEvt.evtRemun.ideTrabalhador = New S1200.eSocialEvtRemunIdeTrabalhador
            mEvt.evtRemun.ideTrabalhador.cpfTrab = ConvStr(mFuncDocs.FieldVal("CPF"))
            mEvt.evtRemun.ideTrabalhador.nisTrab = FuncHelper.NisTrabalhador(mFunc, mFuncDocs)

            ' Multiple-employment data comes from other-employer rows ordered by inscription type
            ' and number. Each remuneration value is rounded to 2 decimals.
            If FuncHelper.TemMultiplosVinculos(mFunc.FieldVal("Ocorrencia")) Then
                mEvt.evtRemun.ideTrabalhador.infoMV = New S1200.eSocialEvtRemunIdeTrabalhadorInfoMV
                mEvt.evtRemun.ideTrabalhador.infoMV.indMV = mFunc.FieldVal("IndicadorMultiplosVinculos")
                Dim r = db.ExecuteDataSet($"SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {mFuncId}" _
                                          & " ORDER BY TpInscricao, NrInscricao", True, Nothing)
                mEvt.evtRemun.ideTrabalhador.infoMV.remunOutrEmpr = New List(Of S1200.TRemunOutrasEmpresas)
                While Not r.EOF
                    Dim [rem] As New S1200.TRemunOutrasEmpresas
                    [rem].tpInsc = r("TpInscricao")
                    [rem].nrInsc = ConvStr(r("NrInscricao"))
                    [rem].codCateg = FuncHelper.CodCategArquivo(r("CodCategTrab"))
                    [rem].vlrRemunOE = ConvDec(r("ValorRemuneracao"), 2)
                    mEvt.evtRemun.ideTrabalhador.infoMV.remunOutrEmpr.Add([rem])

                    r.MoveNext()
                End While
            End If

            ' For category 111, the number of days needs code 2 both in the month items (its
            ' units) and in Eventos (its Tipo). If either is missing, infoInterm is sent without
            ' qtdDiasInterm.
            If CShort(mFunc.FieldVal("CategTrabalhadorEsocial")) = 111 Then
                mEvt.evtRemun.ideTrabalhador.infoInterm = New S1200.eSocialEvtRemunIdeTrabalhadorInfoInterm
                If mFuncF.FindFirst($"Codigo = {CStr(2)}") AndAlso mEvtos.FindFirst($"Codigo = {CStr(2)}") Then
                    mEvt.evtRemun.ideTrabalhador.infoInterm.qtdDiasInterm = FuncHelper.ConvUnidadesParaDias(mFunc.FieldVal("TipoSalario"), mFunc.FieldVal("HorasMes"), mEvtos.FieldVal("Tipo"), mFuncF.FieldVal("Unidades"))
                End If
            End If

            mTemDissidioNoMes = Opções.Dissidio.TemDissidio AndAlso AnoMes(Opções.Dissidio.DtAcordoColetivo) = MyApp.Competencia.AnoMes

            mEvt.evtRemun.dmDev = New List(Of S1200.eSocialEvtRemunDmDev)

            ' Each employment reloads the shared recordsets, while the header, CPF and infoMV
            ' above keep the data of the first worker loaded. For the same id as the filter item,
            ' CarregarTabelasFunc returns at once.
            For Each dm In mVinculosTrabalhador
                CarregarTabelasFunc(dm.FuncId)

                If mMultiploVinculoInterno Then
                    mMatriculaNoDemonstrativo = mFunc.FieldVal("Matricula")
                End If

                ' One duplicated database event per employment is collected, and the whole list is
                ' registered together with the single XML event.
                eventosMultiplos.Add(mGuia.DuplicarDbEvento(mFuncId, FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(mindApuracao, True) & FuncHelper.DescRetif(indRetificacao))))

                PagamentosEfetuados()
            Next

            ' A worker without any demonstrative adds no event to the batch, and this still
            ' returns True.
            If mEvt.evtRemun.dmDev.Count = 0 Then Return True

            mGuia.GerenciadorLote.AdicionarEventoMultiplos(mEvt, eventosMultiplos)

            Return True
        End Function

        ''' <summary>
        ''' In monthly mode the historic 13th-salary installments 1 to 5 come first, then the
        ''' current sheet, then the complementary termination when the activity is RescCompl. In
        ''' annual mode only the historic Sal13 sheet is sent. This order is also the order of the
        ''' dmDev list.
        ''' </summary>
        Private Sub PagamentosEfetuados()
            If mindApuracao <> FolhaHelper.IndApuracao.Anual Then
                For tpFolha = TipoFolha.Sal13Parcela1 To TipoFolha.Sal13Parcela5
                    PagamentoHistorico(tpFolha)
                Next
            End If

            If mindApuracao = FolhaHelper.IndApuracao.Anual Then
                PagamentoHistorico(TipoFolha.Sal13)
            Else
                Pagamento(TipoFolha.Folha, mFuncF)

                If mFunc.FieldVal("Atividade") = Atividade.RescCompl Then Pagamento(TipoFolha.RescisaoComplementar, mFuncF)
            End If
        End Sub

        ''' <summary>
        ''' Reads the historic items of one sheet type for the worker in the competence month,
        ''' ordered by code. With no rows nothing is sent.
        ''' </summary>
        Private Sub PagamentoHistorico(tpFolha As TipoFolha)
            Dim [rem] = db.ExecuteDataSet("SELECT Codigo, Valor, Unidades FROM HistFolha" _
                      & $" WHERE FuncionarioID = {mFuncId}" _
                      & $" AND {DbHelper.AnoMesToDbString("DataCalculo", MyApp.Competencia.AnoMes, "=")}" _
                      & $" AND TipoFolha = {CInt(tpFolha)} ORDER BY Codigo", True, Nothing)

            If [rem].RecordCount = 0 Then Exit Sub
            ' An Adiantamento sheet is sent only when code 295 is among its items.
            If tpFolha = TipoFolha.Adiantamento AndAlso Not [rem].FindFirst($"Codigo = {295}") Then Exit Sub

            Pagamento(tpFolha, [rem])
        End Sub

        ''' <summary>
        ''' Builds one demonstrative from a sheet. It is appended to the event only if it ends with
        ''' a current-period or a retroactive block.
        ''' </summary>
        Private Sub Pagamento(tpFolha As TipoFolha, folha As IRecordset)
            Dim dmDev As New S1200.eSocialEvtRemunDmDev

            dmDev.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, mMatriculaNoDemonstrativo)

            dmDev.codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))

            Select Case tpFolha
                ' A complementary termination goes only to the retroactive block (infoPerAnt),
                ' using the same month items as the regular sheet.
                Case TipoFolha.RescisaoComplementar
                    PagamentoAnteriorDetalhes(dmDev, tpFolha, folha)
                Case Else
                    ' While the worker is in complementary-termination activity, the other sheets
                    ' produce no demonstrative. Only the RescisaoComplementar call sends data.
                    If mFunc.FieldVal("Atividade") = Atividade.RescCompl Then
                        dmDev = Nothing
                        Exit Sub
                    End If

                    PagamentoDetalhes(dmDev, tpFolha, folha)

                    ' With an agreement in the month, the regular sheet also gets a retroactive
                    ' block built from the same items. Those items are left out of the current
                    ' block by PagamentoDetalhesLotacao.
                    If tpFolha = TipoFolha.Folha AndAlso mTemDissidioNoMes Then
                        PagamentoAnteriorDetalhes(dmDev, TipoFolha.Dissidio, folha)
                    End If
            End Select

            ' PagamentoAnteriorDetalhes can set dmDev to Nothing through its ByRef parameter.
            If dmDev Is Nothing Then Exit Sub

            If ((dmDev.infoPerApur Is Nothing OrElse dmDev.infoPerApur.Count = 0) _
                AndAlso (dmDev.infoPerAnt Is Nothing OrElse dmDev.infoPerAnt.Count = 0)) Then Exit Sub

            mEvt.evtRemun.dmDev.Add(dmDev)
        End Sub

        ''' <summary>
        ''' Splits the current-month items by lotação. When the service-taker module is enabled and
        ''' the sheet is Folha, items come from TomLancamentos grouped by department. Otherwise the
        ''' given sheet goes whole to the worker's own department.
        ''' </summary>
        Private Sub PagamentoDetalhes(ByRef dmDev As S1200.eSocialEvtRemunDmDev, tpFolha As TipoFolha, folha As IRecordset)
            ' Este procedimento processa os lançamentos mês-corrente

            dmDev.infoPerApur = New List(Of S1200.eSocialEvtRemunDmDevIdeEstabLot)

            Dim rTL As IRecordset = Nothing
            Dim bTomador As Boolean = False
            ' rTL stays Nothing unless the module applies. bTomador stays False in that case, so
            ' rTL is never read.
            If tpFolha = TipoFolha.Folha AndAlso gclsBancoDados(ESistemasWelralix.qiTomador) Then
                rTL = db.ExecuteDataSet("SELECT CodDepto" _
                                        & " FROM TomLancamentos" _
                                        & $" WHERE FuncionarioID = {mFuncId}" _
                                        & $" AND {DbHelper.AnoMesToDbString("DataCalculo", MyApp.Competencia.AnoMes, "=")}" _
                                        & " GROUP BY CodDepto ORDER BY CodDepto", True, Nothing)
                bTomador = rTL.RecordCount > 0
            End If

            If bTomador Then
                Do Until rTL.EOF
                    Dim rTom As AdoNetRecordset = db.ExecuteDataSet("SELECT * FROM TomLancamentos" _
                                                                          & $" WHERE FuncionarioID = {mFuncId}" _
                                                                          & $" AND {DbHelper.AnoMesToDbString("DataCalculo", MyApp.Competencia.AnoMes, "=")}" _
                                                                          & $" AND CodDepto = {rTL.FieldVal("CodDepto")}" _
                                                                          & $" ORDER BY Codigo", True, Nothing)

                    ' All rows of rTom share the department taken from rTL, so reading CodDepto
                    ' from its first row gives that department.
                    PagamentoDetalhesLotacao(dmDev, rTom("CodDepto"), rTom)

                    rTL.MoveNext()
                Loop

                ' The remaining standing items not launched for any service taker this month go to
                ' the worker's department. This query reads only FuncionarioFolha, not the
                ' FuncionarioLancamentos rows that mFuncF also contains.
                Dim rFunc As AdoNetRecordset = db.ExecuteDataSet("SELECT ff.* FROM FuncionarioFolha AS ff" _
                                              & $" WHERE ff.FuncionarioID = {mFuncId}" _
                                              & " AND ff.Codigo NOT IN (SELECT tl.Codigo " _
                                              & " FROM TomLancamentos AS tl " _
                                              & $" WHERE tl.FuncionarioID = ff.FuncionarioID" _
                                              & $"  AND {DbHelper.AnoMesToDbString("tl.DataCalculo", MyApp.Competencia.AnoMes, "=")}" _
                                              & "  GROUP BY tl.Codigo) ORDER BY ff.Codigo", True, Nothing)
                If rFunc.RecordCount > 0 Then
                    PagamentoDetalhesLotacao(dmDev, mFunc.FieldVal("CodDepto"), rFunc)
                End If
            Else
                PagamentoDetalhesLotacao(dmDev, mFunc.FieldVal("CodDepto"), folha)
            End If
        End Sub

        ''' <summary>
        ''' Adds the accepted items of one sheet to the lotação that the company and department
        ''' resolve to. Two departments that resolve to the same inscription and lotação share one
        ''' remunPerApur, the first in the list.
        ''' </summary>
        Private Sub PagamentoDetalhesLotacao(ByRef dmDev As S1200.eSocialEvtRemunDmDev, codDepto As Integer, folha As IRecordset)
            Dim tpInsc As SByte
            Dim nrInsc As String = Nothing
            Dim codLotacao As String = Nothing

            FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), codDepto, tpInsc, nrInsc, codLotacao)

            ' The match needs tpInsc, nrInsc and codLotacao all equal.
            Dim lot = dmDev.infoPerApur.Find(Function(x) x.tpInsc = tpInsc And x.nrInsc = nrInsc And x.codLotacao = codLotacao)

            Dim criouLot As Boolean
            Dim remunPerApur As S1200.eSocialEvtRemunDmDevIdeEstabLotRemunPerApur

            ' A new lot is only attached at the end, and only when at least one item was accepted.
            ' A lotação with no items never enters infoPerApur.
            If lot Is Nothing Then
                criouLot = True
                lot = New S1200.eSocialEvtRemunDmDevIdeEstabLot
                lot.tpInsc = tpInsc
                lot.nrInsc = nrInsc
                lot.codLotacao = codLotacao
                lot.remunPerApur = New List(Of S1200.eSocialEvtRemunDmDevIdeEstabLotRemunPerApur)

                remunPerApur = New S1200.eSocialEvtRemunDmDevIdeEstabLotRemunPerApur
                ' The list capacity is the sheet's record count, the most items it can hold.
                remunPerApur.itensRemun = New List(Of S1200.TItemRemuneracao)(folha.RecordCount)
            Else
                remunPerApur = lot.remunPerApur(0)
            End If

            ' The registration number is filled only for categories with an employment bond.
            If FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) Then
                remunPerApur.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
            End If

            If mEmpr.FieldVal("ClassificacaoTrib") = "03" Then
                remunPerApur.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
                remunPerApur.indSimplesSpecified = True
            End If

            ' Set when any accepted item's Eventos row has NatRubrica 9219. That column is read
            ' from the row RubricaDeveEntrar just positioned with FindFirst.
            Dim temBaseFgts As Boolean

            ' The recordset may already have been traversed, for example mFuncF by the
            ' intermittent lookup or by an earlier sheet, so the scan restarts from the first row.
            folha.MoveFirst()
            Do Until folha.EOF
                Dim codRubrica As Integer = folha.FieldVal("Codigo")

                Dim valorRubrica = ConvDec(folha.FieldVal("Valor"), 2)

                ' The current item count is passed so that code 293 is accepted only as the first
                ' item of this block.
                If Not RubricaDeveEntrar(codRubrica, valorRubrica, remunPerApur.itensRemun.Count) Then
                    GoTo proximo
                End If

                If mEvtos.FieldVal("NatRubrica") = 9219 Then
                    temBaseFgts = True
                End If

                Dim itemRem As S1200.TItemRemuneracao
                Dim Qtd, Fat As Single

                ' Esta rotina de dissídio é provisória. Está considerando um conceito diferente do que está em sua descrição no manual:
                ' este tem valor e valor retroativo relativos ao mês do dissídio, e será enviado no S-2299; aqueles são relativos ao
                ' acordo, e devem ser enviados no S-1200

                If mTemDissidioNoMes Then
                    ' With an agreement in the month, every code listed in the agreement months is
                    ' left out here. These codes are sent in the retroactive block instead.
                    Dim meses = Opções.Dissidio.Meses
                    Dim diss = meses.Find(Function(m) m.CodRubrica = codRubrica)
                    If diss IsNot Nothing Then GoTo proximo
                End If

                ' Somente para o funcionário que tiver faltas, desconta-as do valor de 13 antecipação quando do Sald13 e envia o valor resultante
                ' Só pode ocorrer no último mês do ano.
                If codRubrica = 5 Then ' 13 antecipado
                    ' Code 5 is reduced by code 307 of the same sheet, for example 1000.00 minus
                    ' 150.00 gives 850.00. The bookmark returns the cursor to code 5 so the loop
                    ' continues from there. The positive check in RubricaDeveEntrar ran before
                    ' this subtraction.
                    Dim rBookmark = folha.Bookmark

                    ' devoluções
                    If folha.FindFirst($"Codigo = {CStr(307)}") Then
                        valorRubrica = ConvDec(valorRubrica - folha.FieldVal("Valor"), 2)
                    End If

                    folha.Bookmark = rBookmark
                End If

                itemRem = New S1200.TItemRemuneracao
                Qtd = 0.0
                Fat = 0.0
                itemRem.codRubr = codRubrica
                itemRem.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                ' ApurarQuantidade decides from the event type, index, salary type and units
                ' whether a quantity applies. The factor is written only when it is above zero.
                If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"), Qtd, Fat) Then
                    itemRem.qtdRubr = ConvDec(Qtd, 2)
                    itemRem.qtdRubrSpecified = True
                    If Fat > 0 Then
                        itemRem.fatorRubr = ConvDec(Fat, 2)
                        itemRem.fatorRubrSpecified = True
                    End If
                End If

                itemRem.vrRubr = valorRubrica
                remunPerApur.itensRemun.Add(itemRem)

proximo:
                folha.MoveNext()
            Loop

            ' With no items accepted, a newly created lot is discarded and an existing one is left
            ' as it was.
            If remunPerApur.itensRemun.Count = 0 Then Exit Sub

            ' Items appended to an existing lot come after its earlier ones, so the whole list is
            ' re-sorted by code.
            If Not criouLot Then
                remunPerApur.itensRemun.Sort(Function(x, y) CInt(x.codRubr).CompareTo(CInt(y.codRubr)))
            End If

            ' Health-plan data is added only when a qualifying FGTS-base item was accepted.
            If temBaseFgts Then
                PerApur_InfoSaudeColet(remunPerApur)
            End If

            ' Exposure to harmful agents is sent for categories 101 to 399 and for 731, 734 and
            ' 738. The retroactive block sends it only for 101 to 399.
            Select Case CShort(mFunc.FieldVal("CategTrabalhadorEsocial"))
                Case 101 To 399, 731, 734, 738
                    remunPerApur.infoAgNocivo = New S1200.eSocialEvtRemunDmDevIdeEstabLotRemunPerApurInfoAgNocivo
                    remunPerApur.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))
            End Select

            If criouLot Then
                lot.remunPerApur.Add(remunPerApur)
                dmDev.infoPerApur.Add(lot)
            End If
        End Sub

        ''' <summary>
        ''' Requires the benefits module and at least one plan of the worker on the competence date.
        ''' It adds one operator entry per plan, with the holder's value and, when present, one
        ''' entry per dependent.
        ''' </summary>
        Private Sub PerApur_InfoSaudeColet(remunPerApur As S1200.eSocialEvtRemunDmDevIdeEstabLotRemunPerApur)
            If Not gclsBancoDados(ESistemasWelralix.qiBeneficios) Then Exit Sub

            Dim planos = FuncOperadoraPlanoSaude.ObterPlanos(mFuncId, MyApp.Competencia.Data)
            If planos.Count = 0 Then Exit Sub

            remunPerApur.infoSaudeColet = New List(Of S1200.TSaudeColDetOper)

            For Each plano In planos
                Dim detOper As New S1200.TSaudeColDetOper

                detOper.cnpjOper = plano.CnpjOperadora
                detOper.regANS = plano.RegistroAns
                detOper.vrPgTit = ConvDec(plano.ValorTitular, 2)

                ' When Dependentes is Nothing, the null-propagating comparison yields Nothing,
                ' which If treats as False, so no detPlano list is created.
                If plano.Dependentes?.Count > 0 Then
                    detOper.detPlano = New List(Of S1200.TSaudeColDetOperDetPlano)

                    For Each dependente In plano.Dependentes
                        Dim detPlano As New S1200.TSaudeColDetOperDetPlano
                        detPlano.tpDep = dependente.Tipo
                        detPlano.cpfDep = dependente.Cpf
                        detPlano.nmDep = dependente.Nome
                        detPlano.dtNascto = dependente.DtNascimento
                        detPlano.vlrPgDep = ConvDec(dependente.Valor, 2)
                        detOper.detPlano.Add(detPlano)
                    Next
                End If

                remunPerApur.infoSaudeColet.Add(detOper)
            Next

        End Sub

        Private Sub PagamentoAnteriorDetalhes(ByRef dmDev As S1200.eSocialEvtRemunDmDev,
                                              tpFolha As TipoFolha,
                                              folha As IRecordset)
            ' Este procedimento processa os lançamentos a competência retroativos
            ' Dos lançamentos, somente o valor será considerado
            ' Total dos lançamentos retroativos à competência referências constante nos dos arquivos S-3000

            Dim dataEfeitoAcordo As Date
            ' For an agreement, the effect date is the first day of the union's month in the
            ' competence year, for example month 5 gives the 1st of May. A month outside 1 to 12
            ' leaves dmDev untouched.
            If tpFolha = TipoFolha.Dissidio Then
                Dim sind As String = Nothing
                Dim mes As SByte
                FuncHelper.ObterInfoSind(mFunc.FieldVal("Sindicato"), mFunc.FieldVal("Empresa"), sind, mes)
                If mes < 1 OrElse mes > 12 Then Exit Sub
                dataEfeitoAcordo = New Date(MyApp.Competencia.Ano, mes, 1)
            End If

            ' Agreement type "F" marks the complementary termination and "C" the collective
            ' agreement. Any other sheet type adds nothing.
            Dim tpConv As String = Nothing
            Select Case tpFolha
                Case TipoFolha.RescisaoComplementar
                    tpConv = "F"
                Case TipoFolha.Dissidio
                    tpConv = "C"
                Case Else
                    Exit Sub
            End Select

            dmDev.infoPerAnt = New List(Of S1200.eSocialEvtRemunDmDevIdeADC)
            Dim adc = New S1200.eSocialEvtRemunDmDevIdeADC

            If tpFolha = TipoFolha.Dissidio Then
                adc.dtAcConv = Opções.Dissidio.DtAcordoColetivo
                adc.dtAcConvSpecified = True
            End If

            adc.tpAcConv = tpConv
            If tpFolha = TipoFolha.Dissidio Then
                adc.compAcConv = ConvDtPeriodo(MyApp.Competencia.Data)
                adc.dtEfAcConv = dataEfeitoAcordo
                adc.dtEfAcConvSpecified = True
                adc.dsc = "Acordo Coletivo"
            Else
                adc.dsc = "Rescisão Complementar"
            End If
            adc.remunSuc = "N"

            ' A complementary termination has one period, the termination date. An agreement has
            ' one first-of-month date per distinct month in its list, so entries (code 10, month
            ' 3), (code 20, month 3) and (code 10, month 4) give March and April.
            Dim meses As List(Of Date)
            If tpFolha = TipoFolha.RescisaoComplementar Then
                meses = New List(Of Date)({mFunc.FieldVal("DataRescisao")})
            Else
                meses = Opções.Dissidio.Meses.Select(Function(mes) New Date(MyApp.Competencia.Ano, mes.Mes, 1)).Distinct().ToList()
            End If

            adc.idePeriodo = New List(Of S1200.eSocialEvtRemunDmDevIdeADCIdePeriodo)

            ' Each period gets one establishment and lotação, taken from the worker's own
            ' department rather than from service-taker launches.
            For Each mes In meses
                Dim tpInsc As SByte
                Dim nrInsc As String = Nothing
                Dim codLotacao As String = Nothing

                Dim dtdiss = New S1200.eSocialEvtRemunDmDevIdeADCIdePeriodo(), ideestabdiss As S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot

                dtdiss.perRef = ConvDtPeriodo(mes)
                dtdiss.ideEstabLot = New List(Of S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot)

                ideestabdiss = New S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLot()
                FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)
                ideestabdiss.tpInsc = tpInsc
                ideestabdiss.nrInsc = nrInsc
                ideestabdiss.codLotacao = codLotacao
                ideestabdiss.remunPerAnt = New List(Of S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt)

                Dim remdiss = New S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAnt()

                If FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) Then
                    remdiss.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
                End If

                If mEmpr.FieldVal("ClassificacaoTrib") = "03" Then
                    remdiss.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
                    remdiss.indSimplesSpecified = True
                End If

                remdiss.itensRemun = New List(Of S1200.TItemRemuneracao)(folha.RecordCount)

                ' The same sheet is scanned once per period, so the cursor goes back to the first
                ' row each time.
                folha.MoveFirst()

                Do Until folha.EOF
                    Dim codRubrica As Integer = folha.FieldVal("Codigo")

                    Dim valorRubrica = ConvDec(folha.FieldVal("Valor"), 2)

                    If Not RubricaDeveEntrar(codRubrica, valorRubrica, remdiss.itensRemun.Count) Then
                        GoTo proximo
                    End If

                    Dim itemRemdiss As S1200.TItemRemuneracao
                    Dim dissQtd, dissFat As Single

                    ' Rubrica retroativamente afetada por dissídio
                    If tpFolha = TipoFolha.Dissidio Then
                        Dim meses2 = Opções.Dissidio.Meses
                        ' For an agreement, a code enters a period only if it is listed for that
                        ' exact month. The other Eventos checks were already done by
                        ' RubricaDeveEntrar.
                        Dim diss = meses2.Find(Function(m) m.CodRubrica = codRubrica And m.Mes = mes.Month)
                        If diss Is Nothing Then GoTo proximo
                    End If

                    itemRemdiss = New S1200.TItemRemuneracao
                    dissQtd = 0.0
                    dissFat = 0.0
                    itemRemdiss.codRubr = codRubrica
                    itemRemdiss.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)

                    If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"), dissQtd, dissFat) Then
                        itemRemdiss.qtdRubr = ConvDec(dissQtd, 2)
                        itemRemdiss.qtdRubrSpecified = True
                        If dissFat > 0 Then
                            itemRemdiss.fatorRubr = ConvDec(dissFat, 2)
                            itemRemdiss.fatorRubrSpecified = True
                        End If
                    End If

                    ' The raw value is used here. The code-5 deduction of the current block does
                    ' not apply to retroactive items.
                    itemRemdiss.vrRubr = ConvDec(folha.FieldVal("Valor"), 2)

                    remdiss.itensRemun.Add(itemRemdiss)

proximo:
                    folha.MoveNext()
                Loop

                ' A period with no items is skipped; the periods already filled are kept.
                If remdiss.itensRemun.Count = 0 Then Continue For

                Select Case CShort(mFunc.FieldVal("CategTrabalhadorEsocial"))
                    Case 101 To 399
                        remdiss.infoAgNocivo = New S1200.eSocialEvtRemunDmDevIdeADCIdePeriodoIdeEstabLotRemunPerAntInfoAgNocivo
                        remdiss.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))
                End Select

                ideestabdiss.remunPerAnt.Add(remdiss)
                dtdiss.ideEstabLot.Add(ideestabdiss)

                adc.idePeriodo.Add(dtdiss)
            Next

            ' No period with items drops the retroactive block. If there is no current-period data
            ' either, dmDev becomes Nothing through ByRef, and Pagamento then stops at its Nothing check.
            If adc.idePeriodo.Count = 0 Then
                If dmDev.infoPerApur Is Nothing OrElse dmDev.infoPerApur.Count = 0 Then
                    dmDev = Nothing
                Else
                    dmDev.infoPerAnt = Nothing
                End If
                Exit Sub
            End If

            ' infoPerAnt holds at most this one agreement block per demonstrative.
            dmDev.infoPerAnt.Add(adc)
        End Sub

        ''' <summary>
        ''' Loads the worker, documents, company and month-item recordsets once per worker id. It
        ''' returns False only when the worker row is missing.
        ''' </summary>
        Private Function CarregarTabelasFunc(funcId As Integer) As Boolean
            If mFuncId = funcId Then Return True

            mFuncId = funcId

            mFunc = db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {mFuncId}", True, Nothing)
            If mFunc.RecordCount = 0 Then Return False

            mFuncDocs = db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {mFuncId}", True, Nothing)

            mEmpr = db.ExecuteDataSet($"SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)

            ' When FuncDeveEnviar1200_v2_5 rejects the activity, termination date and reason,
            ' mFuncF is a query for FuncionarioID = 0 with the same three columns. The later code
            ' reads it the same way.
            If Not FolhaHelper.FuncDeveEnviar1200_v2_5(mFunc.FieldVal("Atividade"),
                                            mFunc.FieldVal("DataRescisao"),
                                            mFunc.FieldVal("CodMotDeslig")) Then
                mFuncF = db.ExecuteDataSet("SELECT ff.Codigo, ff.Valor, ff.Unidades" _
                                                 & " FROM FuncionarioFolha AS ff" _
                                                 & " WHERE ff.FuncionarioID = 0", True, Nothing)
            Else
                ' The standing items are joined with this month's launches of events that do not
                ' enter the calculation and are of the vacation or termination rubric type. UNION
                ' drops identical rows, and the ORDER BY applies to the combined result.
                mFuncF = db.ExecuteDataSet("SELECT ff.Codigo, ff.Valor, ff.Unidades" _
                                                 & " FROM FuncionarioFolha AS ff" _
                                                 & $" WHERE ff.FuncionarioID = {mFuncId}" _
                                                 & " UNION SELECT fl.Codigo, fl.Valor, fl.Unidades" _
                                                 & " FROM FuncionarioLancamentos AS fl" _
                                                 & " INNER JOIN Eventos AS e ON e.Codigo = fl.Codigo" _
                                                 & $" WHERE fl.FuncionarioID = {mFuncId}" _
                                                 & $" AND fl.DataCalculo = {DbHelper.DateToDBString(MyApp.Competencia.Data)}" _
                                                 & $" AND e.EntraCalc = {DbHelper.BooleanToDbString(False)}" _
                                                 & $" AND e.TipoRubrica IN ({CInt(TipoRubrica.trFerias)}, {CInt(TipoRubrica.trRescisao)})" _
                                                 & " ORDER BY Codigo", True, Nothing)
            End If

            Return True
        End Function

        ''' <summary>
        ''' Decides whether one pay code is sent. It leaves mEvtos on that code's Eventos row, which
        ''' callers then read for Tipo, Indice and NatRubrica.
        ''' </summary>
        Private Function RubricaDeveEntrar(codRubrica As Integer, valorRubrica As Decimal, itensRemunCount As Integer) As Boolean
            Select Case codRubrica
                ' Code 1 is never sent.
                Case 1
                    Return False

                ' Code 293 needs the FGTS base to be due for the activity and leave reason, and it
                ' is accepted only as the first item of its block. It is matched here before the
                ' Case Is >= 270 exclusion.
                Case 293
                    If Not FolhaHelper.DeveEnviarBaseFgts(mFunc.FieldVal("Atividade"), mFunc.FieldVal("CodMotAfast")) Then Return False
                    If itensRemunCount > 0 Then Return False
                ' Code 307 matches its own empty case before Case Is >= 270, so it escapes that
                ' exclusion and continues to the value and incidence checks.
                Case 307
                    ' Vai ser deduzida do valor transferido no campo 8

                Case Is >= 270
                    Return False

            End Select

            ' Zero or negative values are not sent.
            If valorRubrica <= 0 Then Return False

            ' A code without an Eventos row is not sent.
            If Not mEvtos.FindFirst($"Codigo = {codRubrica}") Then Return False

            ' Codes with social-security incidence 23, 24 or 61 are excluded. Incidences 25, 26
            ' and 51 are excluded only for workers in category groups 7 and 9.
            Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidContrPrevid"))
                Case 23, 24, 61
                    Return False
                Case 25, 26, 51
                    Select Case FuncHelper.GrupoCateg(mFunc.FieldVal("CategTrabalhadorEsocial"))
                        Case 7, 9
                            Return False
                    End Select
            End Select

            ' Codes with income-tax incidence in 31 to 35, 51 to 55 or 81 to 83 are excluded.
            Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidIrrf"))
                Case 31 To 35, 51 To 55, 81 To 83
                    Return False
            End Select

            Return True
        End Function
    End Class

End Namespace
