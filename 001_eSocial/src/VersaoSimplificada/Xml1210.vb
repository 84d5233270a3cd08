' Builds one S1210 payment event per filter item, gathering every contract the worker's CPF holds
' with the same employer into one shared mEvt. GerarXml drives GerarRegistro. For each contract,
' GerarRegistro calls CarregarTabelasFunc, then Pagamentos, then IrComplementar, and that order
' matters. Pagamentos, through ObterHistFolha and AdicionarDemonstrativoConsultado, fills
' mDemonstrativosConsultados, which the IR complement methods then filter and re-query. All
' helpers read the contract held in the m-prefixed fields, so they are only meaningful after
' CarregarTabelasFunc has loaded it. Blocks with equal keys are merged by adding their values, so
' several slips and contracts sum into one entry.
Imports Welralix.DAL.Models
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada.S1210
Imports S1210 = Welralix.Sped.Esocial.VersaoSimplificada.S1210

Namespace VersaoSimplificada
    ''' <summary>
    ''' Instance fields carry over between filter items. Only mMatriculaNoDemonstrativo,
    ''' mDemonstrativosConsultados and the rubric and monitor sets are reset for each item, and
    ''' mFuncId keeps the last loaded contract so CarregarTabelasFunc can skip reloading it.
    ''' </summary>
    Friend Class Xml1210

        Inherits XmlEventoBase

        ''' <summary>
        ''' Slips found for the current contract, in the order Pagamentos met them. ObterHistFolha
        ''' adds one whenever its query returns rows, AdicionarDemonstrativoConsultado adds the
        ''' live-payroll cases, and IdeBenef_InfoPgto writes the net value into the last entry. The
        ''' IR complement methods only look at slips listed here, so a slip that never lands in this
        ''' list gets no deductions, pension or health plan values.
        ''' </summary>
        Private mDemonstrativosConsultados As List(Of DemonstrativoConsultado)
        ''' <summary>
        ''' Cache key for CarregarTabelasFunc: when the requested id equals this value the record
        ''' sets are kept as they are. It starts at 0, and items with id 0 are skipped in
        ''' GerarRegistro, so the first real load always runs the queries.
        ''' </summary>
        Private mFuncId As Integer
        ''' <summary>
        ''' Contracts sharing the worker's CPF with the same employer, as set by FuncHelper in
        ''' GerarRegistro. The contract loop walks it in list order, and the previous-month payroll
        ''' branch of Pagamentos counts how many were admitted by the previous competence.
        ''' </summary>
        Private mVinculosTrabalhador As List(Of VinculoTrabalhador)
        ''' <summary>
        ''' True when more than one contract was found. Only then is mMatriculaNoDemonstrativo
        ''' filled per contract; otherwise it stays Nothing and demonstrativo ids carry no
        ''' matrícula.
        ''' </summary>
        Private mMultiploVinculoInterno As Boolean
        Private mMatriculaNoDemonstrativo As String
        ''' <summary>
        ''' Record sets of the contract currently loaded: the worker row, its documents, its live
        ''' payroll lines ordered by code, the company row, and the company's current-month row
        ''' holding the payment dates Pagamentos reads.
        ''' </summary>
        Private mFunc, mFuncDocs, mFuncF, mEmp, mEmpMes As IRecordset
        ''' <summary>
        ''' Rubric table loaded once per item. RubricaDeveEntrarNoS1200 moves its cursor with
        ''' FindFirst and then reads that row's fields, so its position changes with every rubric
        ''' checked.
        ''' </summary>
        Private mEvtos As IRecordset
        ''' <summary>
        ''' mMon supplies TipoCalculoFeito, which gates the current-month payroll and
        ''' supplementary-rescission blocks in Pagamentos.
        ''' </summary>
        Private mMon, mMonC As IRecordset
        ''' <summary>
        ''' Event for the current item; every contract's payment blocks and IR complement data are
        ''' appended to this one object before it is queued.
        ''' </summary>
        Private mEvt As S1210.eSocial
        ''' <summary>
        ''' Set in CarregarTabelasFunc. The worker's own cash-regime flag equals the company flag
        ''' unless the worker is a carreteiro, so a carreteiro in a cash-regime company has
        ''' mEmpresaRegimeCaixa True and mFuncRegimeCaixa False.
        ''' </summary>
        Private mEmpresaRegimeCaixa, mFuncRegimeCaixa, mFuncCarreteiro As Boolean

        ''' <summary>
        ''' A worker is a carreteiro when either the legacy category string equals this value or the
        ''' eSocial category number equals the next constant; either match is enough.
        ''' </summary>
        Private Const mcCatTrab_TransAutonomoContribRem As String = "15"
        Private Const mcCatTrab_TransAutonomoEsocial As Integer = 712

        ''' <summary>
        ''' Values written to infoPgto.tpPgto. Together with perRef and ideDmDev they form the key
        ''' IdeBenef_InfoPgto uses to decide whether a payment merges into an existing block.
        ''' </summary>
        Public Enum TipoPagamento As SByte
            S1200 = 1
            S2299 = 2
            S2399 = 3
            S1202 = 4
            S1207 = 5
        End Enum

        ''' <summary>
        ''' Returns False with a message when the filter is empty. Creates the periodic-events batch
        ''' manager before any record is built, and stops at the first item whose GerarRegistro
        ''' fails, leaving the items after it unprocessed.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean

            Dim item As ItemFiltro

            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
                Return False
            End If

            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)
            For Each item In mGuia.Filtro
                If Not GerarRegistro(item) Then
                    Return False
                End If
            Next

            Return True

        End Function

        ''' <summary>
        ''' Currently registered pensioner read from BenPensao. Used only when a slip has no pension
        ''' history for its date, and the even split reads only Cpf.
        ''' </summary>
        Private Class BeneficiarioPensao
            Public Property Cpf As String
            Public Property Nome As String
            Public Property Nascimento As Date
            Public Property CodEvento As Integer
            Public Property CodFerias As Integer
            Public Property Cod13 As Integer
        End Class

        ''' <summary>
        ''' Pensioner with per-competence amounts from BenHistPensao.
        ''' IrComplementar_CR_PensaoAlimenticia picks ValorSalario, Valor13 or ValorFerias by income
        ''' type.
        ''' </summary>
        Private Class BeneficiarioPensaoHist
            Public Property Cpf As String
            Public Property Nome As String
            Public Property ValorSalario As Decimal
            Public Property ValorFerias As Decimal
            Public Property Valor13 As Decimal
        End Class

        ''' <summary>
        ''' One slip Pagamentos consulted. Its calculation date and type let the IR methods re-query
        ''' pension and health plan lines for the same slip; Liquido is written afterwards by
        ''' IdeBenef_InfoPgto.
        ''' </summary>
        Private Class DemonstrativoConsultado
            Public Property DtCalculo As Date
            Public Property Tipo As TipoFolha
            Public Property Liquido As Decimal
        End Class

        ''' <summary>
        ''' Builds and queues one event for a filter item. Returns True without queueing when the id
        ''' is 0 or no contract produced a payment block, and False only when the item's own worker
        ''' row is missing. Example: a CPF with two contracts yields one mEvt whose infoPgto list
        ''' holds both contracts' blocks, queued with two duplicated database event records.
        ''' </summary>
        Private Function GerarRegistro(item As ItemFiltro) As Boolean

            Dim iRetif As IndiceRetificacao
            Dim numRecibo As String
            Dim ap As FolhaHelper.IndApuracao
            Dim perApur As String
            Dim listDbEvtos As List(Of EsocialMsgEvento)

            ' Id 0 has no worker row to load, so it is treated as nothing to send rather than as a
            ' failure.
            If item.IdRegistroWelralix = 0 Then
                Return True
            End If

            If Not CarregarTabelasFunc(item.IdRegistroWelralix) Then
                Return False
            End If

            ' Must run after the item's own tables are loaded, since it reads mFunc and mFuncDocs.
            ' The whole filter is passed so the contracts of the same CPF can be collected.
            FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador(mFunc, mFuncDocs, mGuia.Filtro, mVinculosTrabalhador)
            mMultiploVinculoInterno = mVinculosTrabalhador.Count > 1 'A checagem terá que ser feita também entre os registros do mesmo CPF, no XML completo, para detectar o múltiplo vínculo (interno + externo)
            mMatriculaNoDemonstrativo = Nothing

            ' Rubric and monitor tables are read once per item and shared by all of its contracts.
            mEvtos = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)
            mMon = MyApp.db.ExecuteDataSet("SELECT * FROM Monitor", True, Nothing)
            mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

            ' This is recreated per beneficiary and again per contract, holding that contract's slips.
            mDemonstrativosConsultados = New List(Of DemonstrativoConsultado)

            ' The retification flag and receipt number come from the filter item; an original
            ' event carries no receipt number.
            iRetif = IndiceRetificacao.Original
            numRecibo = Nothing
            If item.Retificacao Then
                iRetif = IndiceRetificacao.Retificacao
                numRecibo = item.NrReciboEvento
            End If

            ' Apuração is always monthly here. perApur and the database event built from it are
            ' shared by every contract of the item.
            ap = FolhaHelper.IndApuracao.Mensal
            perApur = FolhaHelper.PeriodoApuracao(ap)
            mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(ap, True) & FuncHelper.DescRetif(iRetif)), perApur, ap, 0)

            listDbEvtos = New List(Of EsocialMsgEvento)

            ' The event id is taken from the database event just created, so CriarDbEvento must
            ' run first.
            mEvt = New S1210.eSocial
            mEvt.evtPgtos = New S1210.eSocialEvtPgtos
            mEvt.evtPgtos.Id = mGuia.DbEvento.IdEvento

            mEvt.evtPgtos.ideEvento = New S1210.T_ideEvento_folha_mensal
            With mEvt.evtPgtos.ideEvento
                .indRetif = iRetif
                .nrRecibo = numRecibo
                .perApur = perApur
                .tpAmb = IdeEvento.Ambiente
                .procEmi = IdeEvento.ProcessoEmissao
                .verProc = IdeEvento.VersaoAplicativoEmissor
            End With

            mEvt.evtPgtos.ideEmpregador = New S1210.T_ideEmpregador
            With mEvt.evtPgtos.ideEmpregador
                .tpInsc = mGuia.Empregador.TipoInscricaoArquivo
                .nrInsc = mGuia.Empregador.NrInscricaoArquivo
            End With

            mEvt.evtPgtos.ideBenef = New S1210.eSocialEvtPgtosIdeBenef
            ' The CPF comes from the item's own worker documents, and every contract in the loop
            ' below reports under it.
            mEvt.evtPgtos.ideBenef.cpfBenef = Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))

            'Para gerar pagamentos para cada um dos Funcionários associados ao mesmo CPF:
            '   -> Efetuar essa iteração SEMPRE na mesma ordem de vínculos (pois é preciso preencher o campo "matrícula" no bloco de informações sobre pagamentos)
            mEvt.evtPgtos.ideBenef.infoPgto = New List(Of S1210.eSocialEvtPgtosIdeBenefInfoPgto)

            ' Tables are reloaded per contract, so mFunc, mFuncF and the company sets describe
            ' this contract until the next iteration. CarregarTabelasFunc skips the queries when
            ' the id is already loaded, which happens for the item's own contract.
            For Each vinculoTrabalhador In mVinculosTrabalhador

                Call CarregarTabelasFunc(vinculoTrabalhador.FuncId)
                If mMultiploVinculoInterno Then
                    ' The matrícula is recorded only when there is more than one internal
                    ' contract, so each contract's demonstrativo ids stay distinct and their
                    ' payments do not merge.
                    mMatriculaNoDemonstrativo = FuncHelper.MatriculaTrabalhador(mFunc)
                End If

                '01. Armazenar Id do Func (para cada vínculo) a ser enviado posteriormente
                listDbEvtos.Add(mGuia.DuplicarDbEvento(mFuncId, FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(ap, True) & FuncHelper.DescRetif(iRetif))))

                ' Reset so IrComplementar sees only this contract's slips; Pagamentos must run
                ' before IrComplementar to fill it.
                mDemonstrativosConsultados = New List(Of DemonstrativoConsultado)

                Pagamentos()

                IrComplementar()

            Next vinculoTrabalhador

            ' When no contract produced a payment block nothing is queued and the item still
            ' counts as success, so IR complement data gathered on its own is not sent.
            If mEvt.evtPgtos.ideBenef.infoPgto.Count = 0 Then
                Return True
            End If

            ' Queues the single event together with one database record per contract.
            mGuia.GerenciadorLote.AdicionarEventoMultiplos(mEvt, listDbEvtos)

            Return True

        End Function

        ''' <summary>
        ''' Appends the contract's payment blocks for the competence in a fixed order:
        ''' previous-month payroll for cash regime, advance, supplementary rescission or current
        ''' payroll, December 13th salary, rescission, vacation and PLR. Each source is checked on
        ''' its own, so one contract can yield several blocks. Most branches pass the payment date
        ''' through DtPagtoVerificandoDesligamento, which caps it at the rescission date.
        ''' </summary>
        Private Sub Pagamentos()

            Dim dtPgto As Date
            Dim tpPgtoRescisao As TipoPagamento
            Dim tpPgto As TipoPagamento
            Dim idDemonstrativo As String
            Dim perRef As String
            Dim foundOnS1200 As Boolean
            Dim foundOnS2299 As Boolean
            Dim dtRescisao, dtPagtoRescisao, dtFerIni, dtFerFim As Date
            Dim dt As IRecordset

            dtRescisao = CDate(mFunc.FieldVal("DataRescisao"))
            dtPagtoRescisao = CDate(mFunc.FieldVal("DataPagtoRescisao"))

            ' FolhaHelper decides from activity, rescission date, dismissal reason and category
            ' whether this contract still goes through S1200 this month.
            foundOnS1200 = FolhaHelper.FuncDeveEnviar1200(
                mFuncId,
                mFunc.FieldVal("Atividade"),
                dtRescisao,
                mFunc.FieldVal("CodMotDeslig"),
                mFunc.FieldVal("CategTrabalhadorEsocial"))
            ' True when the rescission falls in the competence month. The advance, vacation and
            ' PLR blocks then use the rescission payment type and drop the matrícula from their
            ' ids.
            foundOnS2299 = DataHora.AnoMes(dtRescisao) = MyApp.Competencia.AnoMes

            ' The rescission payment type is chosen only when the rescission or its payment falls
            ' in the competence; otherwise tpPgtoRescisao keeps its default 0, which matches no
            ' enum member. The rescission block below runs only when one of those dates is in the
            ' month, so it always finds a type already set. Example: a rescission from last month
            ' paid this month, for a contract not in S1200 whose worker has a vínculo, gives
            ' S2299.
            If foundOnS2299 OrElse DataHora.AnoMes(dtPagtoRescisao) = MyApp.Competencia.AnoMes Then
                If foundOnS1200 Then
                    tpPgtoRescisao = TipoPagamento.S1200
                ElseIf FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) Then
                    tpPgtoRescisao = TipoPagamento.S2299
                Else
                    tpPgtoRescisao = TipoPagamento.S2399
                End If
            End If

            Dim pagarFolhaMesAnterior, folhaComoRescisaoComplementar As Boolean

            ' Previous-month payroll is considered only for a cash-regime worker whose company
            ' paid the previous payroll within the current competence month.
            If mFuncRegimeCaixa AndAlso DataHora.AnoMes(CDate(mEmpMes.FieldVal("DtPagtoFolhaAnterior"))) = MyApp.Competencia.AnoMes Then

                Dim dtAdmelegibilidadeLegada As Date
                Dim tipoAdmissao As Object = mFunc.FieldVal("TipoAdmissao")
                Dim nrInsc As Integer = mFuncId
                Dim tipoAdmissaoEsocial As SByte = 0
                Dim matricula As String = Nothing
                Dim dtAdmissao3 As String = Nothing

                ' Called for its last output, the legacy admission eligibility date; the other
                ' arguments only receive values that are not used here.
                FuncHelper.ConvTipoAdmissao(tipoAdmissao, nrInsc, tipoAdmissaoEsocial, matricula, dtAdmissao3, dtAdmelegibilidadeLegada)

                ' A contract admitted after the previous competence had no previous-month payroll
                ' to pay.
                If DataHora.AnoMes(dtAdmelegibilidadeLegada) > MyApp.CompetenciaAnterior.AnoMes Then
                    pagarFolhaMesAnterior = False
                Else
                    pagarFolhaMesAnterior = True
                End If

            Else
                pagarFolhaMesAnterior = False
            End If

            ' Cleared again when the rescission fell in the previous competence, or when the
            ' previous payroll's payment month is not after the month periodic events officially
            ' started for this employer.
            If pagarFolhaMesAnterior Then
                If DataHora.AnoMes(dtRescisao) = MyApp.CompetenciaAnterior.AnoMes Then
                    pagarFolhaMesAnterior = False
                End If
                If DataHora.AnoMes(CDate(mEmpMes.FieldVal("DtPagtoFolhaAnterior"))) <= DataHora.AnoMes(mGuia.Empregador.DtInicioEsocialOficialPeriodicos) Then
                    pagarFolhaMesAnterior = False
                End If
            End If

            folhaComoRescisaoComplementar = False

            ' Supplementary-rescission handling covers contracts in RescCompl activity, and
            ' dismissed contracts whose supplementary rescission date falls in the month being
            ' composed. That month is the previous competence when last month's payroll is being
            ' paid, and the current one otherwise.
            If CInt(mFunc.FieldVal("Atividade")) = Atividade.RescCompl Then
                folhaComoRescisaoComplementar = True
            ElseIf CInt(mFunc.FieldVal("Atividade")) = Atividade.Desligado Then
                Dim qualMesComporHistorico As Integer
                If pagarFolhaMesAnterior Then
                    qualMesComporHistorico = MyApp.CompetenciaAnterior.AnoMes
                Else
                    qualMesComporHistorico = MyApp.Competencia.AnoMes
                End If
                If DataHora.AnoMes(CDate(mFunc.FieldVal("DataRescisaoComplementar"))) = qualMesComporHistorico Then
                    folhaComoRescisaoComplementar = True
                End If
            End If

            ' Uses the previous competence's history slip. When rows exist, ObterHistFolha
            ' registers it as a Folha slip for the IR methods.
            If pagarFolhaMesAnterior And Not folhaComoRescisaoComplementar Then
                dt = ObterHistFolha(MyApp.CompetenciaAnterior.Data, TipoFolha.Folha)
                If dt.RecordCount > 0 Then

                    dtPgto = DtPagtoVerificandoDesligamento(CDate(mEmpMes.FieldVal("DtPagtoFolhaAnterior")))
                    tpPgto = TipoPagamento.S1200

                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Folha, mMatriculaNoDemonstrativo)

                    ' With several contracts but only one admitted by the previous competence, the
                    ' slip belongs to a single contract, so its id drops the matrícula.
                    If mVinculosTrabalhador.Count > 1 Then
                        Dim vinculosJaAtivos As List(Of VinculoTrabalhador)

                        vinculosJaAtivos = mVinculosTrabalhador.FindAll(
                                Function(v As VinculoTrabalhador)
                                    Return DataHora.AnoMes(v.DtAdmissao) <= MyApp.CompetenciaAnterior.AnoMes
                                End Function)

                        If vinculosJaAtivos.Count = 1 Then
                            idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Folha, Nothing)
                        End If

                    End If

                    perRef = Helpers.ConvDtPeriodo(MyApp.CompetenciaAnterior.Data)
                    Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)

                End If
            End If

            'Adiantamento
            dt = ObterHistFolha(MyApp.Competencia.Data, TipoFolha.Adiantamento)
            If dt.RecordCount > 0 Then
                ' The advance block is produced only when the slip contains a code 295 line.
                If dt.FindFirst("Codigo = 295") Then

                    If Not foundOnS2299 Then
                        tpPgto = TipoPagamento.S1200
                        idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Adiantamento, mMatriculaNoDemonstrativo)
                    Else
                        tpPgto = tpPgtoRescisao
                        idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Adiantamento, Nothing)
                    End If
                    dtPgto = DtPagtoVerificandoDesligamento(CDate(mEmpMes.FieldVal("DtPagtoAdiantamento")))
                    perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                    Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)

                End If
            End If

            ' In the previous-month case the history slip is reused, and its payment date is the
            ' stored previous payroll date without the rescission cap.
            If folhaComoRescisaoComplementar Then

                If pagarFolhaMesAnterior Then
                    dt = ObterHistFolha(MyApp.CompetenciaAnterior.Data, TipoFolha.Folha)
                    dtPgto = CDate(mEmpMes.FieldVal("DtPagtoFolhaAnterior"))
                    perRef = Helpers.ConvDtPeriodo(MyApp.CompetenciaAnterior.Data)
                Else

                    ' The current-month case needs Monitor TipoCalculoFeito "F". A carreteiro in a
                    ' cash-regime company is paid on the last day of the competence; any other
                    ' worker on the company payroll date.
                    If CStr(mMon.FieldVal("TipoCalculoFeito")) = "F" Then

                        If mFuncCarreteiro AndAlso mEmpresaRegimeCaixa Then
                            dtPgto = MyApp.Competencia.DataUltimoDia
                        Else
                            dtPgto = CDate(mEmpMes.FieldVal("DtPagtoFolha"))
                        End If

                        ' Live payroll lines are used only when that date falls inside the
                        ' competence. Because they do not come through ObterHistFolha, the slip is
                        ' registered here by hand as a supplementary rescission.
                        If DataHora.AnoMes(dtPgto) = MyApp.Competencia.AnoMes Then
                            dt = mFuncF
                            AdicionarDemonstrativoConsultado(MyApp.Competencia.Data, TipoFolha.RescisaoComplementar)
                            perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                        Else
                            dt = Nothing
                        End If

                    Else
                        dt = Nothing
                    End If
                End If

                If dt IsNot Nothing AndAlso dt.RecordCount > 0 Then
                    tpPgto = TipoPagamento.S1200
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.RescisaoComplementar, mMatriculaNoDemonstrativo)      'Rescisão Complementar da própria competência
                    Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)
                End If

            ElseIf foundOnS1200 AndAlso tpPgtoRescisao <> TipoPagamento.S1200 Then

                ' Reached when the contract is in S1200 and its rescission type is not S1200,
                ' which includes the default 0 when no rescission falls in the month. It needs a
                ' worker outside cash regime and calculation type "F", and it reports the live
                ' payroll lines, registering them by hand as a Folha slip.
                If Not mFuncRegimeCaixa AndAlso CStr(mMon.FieldVal("TipoCalculoFeito")) = "F" Then
                    AdicionarDemonstrativoConsultado(MyApp.Competencia.Data, TipoFolha.Folha)

                    If mFuncCarreteiro AndAlso mEmpresaRegimeCaixa Then
                        dtPgto = DtPagtoVerificandoDesligamento(MyApp.Competencia.DataUltimoDia)
                    Else
                        dtPgto = DtPagtoVerificandoDesligamento(CDate(mEmpMes.FieldVal("DtPagtoFolha")))
                    End If

                    tpPgto = TipoPagamento.S1200          'Folha mensal
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Folha, mMatriculaNoDemonstrativo)
                    perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                    Call IdeBenef_InfoPgto(mFuncF, dtPgto, tpPgto, idDemonstrativo, perRef)
                End If

            End If

            ' The 13th salary block runs only in December, and its perRef is the year rather than
            ' the month.
            If MyApp.Competencia.Data.Month = 12 Then
                dt = ObterHistFolha(MyApp.Competencia.Data, TipoFolha.Sal13)
                If dt.RecordCount > 0 Then
                    dtPgto = DtPagtoVerificandoDesligamento(CDate(mEmpMes.FieldVal("DtPagto13Parc2")))
                    tpPgto = TipoPagamento.S1200
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Sal13, mMatriculaNoDemonstrativo)          '13o Salário
                    perRef = Helpers.ConvDtAno(MyApp.Competencia.Data)
                    Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)
                End If
            End If

            ' The rescission payment date falls back to the rescission date when no payment date
            ' is set; the block then runs only if the chosen date is in the competence.
            If DataHora.TemData(dtPagtoRescisao) Then
                dtPgto = dtPagtoRescisao
            Else
                dtPgto = dtRescisao
            End If

            'Rescisão
            If DataHora.AnoMes(dtPgto) = MyApp.Competencia.AnoMes Then

                ' History is looked up by the first day of the rescission month, so a slip
                ' calculated for an earlier month is still found when paid now. Its perRef is the
                ' rescission's own period, not the competence.
                dt = ObterHistFolha(DataHora.DiaUm(dtRescisao), TipoFolha.Rescisao)

                If dt.RecordCount > 0 Then

                    tpPgto = tpPgtoRescisao
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Rescisao, Nothing)
                    perRef = Helpers.ConvDtPeriodo(dtRescisao)
                    Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)

                End If
            End If

            'Férias
            If FolhaHelper.FuncTemDemonstrativoFeriasNoMes(mFuncId, dtFerIni, dtFerFim) Then

                ' FuncTemDemonstrativoFeriasNoMes fills the vacation start and end. The slip is
                ' looked up by the start date and paid on the end date, capped at rescission,
                ' while perRef is the competence.
                dt = ObterHistFolha(dtFerIni, TipoFolha.Ferias)
                If Not foundOnS2299 Then
                    tpPgto = TipoPagamento.S1200
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Ferias, mMatriculaNoDemonstrativo)
                Else
                    tpPgto = tpPgtoRescisao
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Ferias, Nothing)
                End If
                dtPgto = DtPagtoVerificandoDesligamento(dtFerFim)
                perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)

            End If

            'PLR
            dt = ObterHistFolha(MyApp.Competencia.Data, TipoFolha.Plr)
            ' PLR slips are registered with type Plr, which FiltrarDemonstrativosPorCR routes only
            ' to the PlanoPgto13 group.
            If dt.RecordCount > 0 Then

                If Not foundOnS2299 Then
                    tpPgto = TipoPagamento.S1200
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Plr, mMatriculaNoDemonstrativo)
                Else
                    tpPgto = tpPgtoRescisao
                    idDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Plr, Nothing)
                End If

                dtPgto = DtPagtoVerificandoDesligamento(CDate(mEmpMes.FieldVal("DtPagtoPlr")))
                perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                Call IdeBenef_InfoPgto(dt, dtPgto, tpPgto, idDemonstrativo, perRef)

            End If

        End Sub

        ''' <summary>
        ''' Turns one slip into a payment block or adds it to an existing one. The net value comes
        ''' from the code 295 line. A slip whose only line is a zero 295 is skipped, and a zero-net
        ''' S1200 slip is kept only when some line passes RubricaDeveEntrarNoS1200. A key reached
        ''' twice, with nets 1500.00 and then 800.00, ends as one block with vrLiq 2300.00 and the
        ''' later dtPgto.
        ''' </summary>
        Private Sub IdeBenef_InfoPgto(detalhePagto As IRecordset, dtPgto As Date, tpPgto As TipoPagamento, idDemonstrativo As String, periodoReferencia As String)

            Dim infoPgto As S1210.eSocialEvtPgtosIdeBenefInfoPgto
            Dim adicionado As Boolean

            If detalhePagto.RecordCount = 0 Then
                Exit Sub
            End If

            ' A Decimal set to Nothing is 0, so valorLiquido stays 0 when there is no code 295 line.
            Dim valorLiquido As Decimal = Nothing
            ' FindFirst leaves the cursor on the 295 line.
            If detalhePagto.FindFirst("Codigo = 295") Then
                valorLiquido = Helpers.ConvDec(CDec(detalhePagto.FieldVal("Valor")), 2)
                'Não há obrigatoriedade das empresas lançarem Adiantamento na folha antecipadamente.
                'Portanto, somente ignorar o beneficiário se o demonstrativo só tiver o adto com valor 0
                If valorLiquido = 0 AndAlso detalhePagto.RecordCount = 1 Then
                    Exit Sub
                End If
            End If

            ' Only S1200 payments need a qualifying rubric when the net is 0; other payment types
            ' are kept with a zero net.
            If valorLiquido = 0 AndAlso tpPgto = TipoPagamento.S1200 Then

                Dim beneficiarioComRubricasNatS1200 As Boolean = False

                ' The cursor is rewound because FindFirst above may have moved it away from the
                ' first line.
                detalhePagto.MoveFirst()
                While Not detalhePagto.EOF

                    If RubricaDeveEntrarNoS1200(CInt(detalhePagto.FieldVal("Codigo")), CDec(detalhePagto.FieldVal("Valor"))) Then
                        beneficiarioComRubricasNatS1200 = True
                        Exit While
                    End If

                    detalhePagto.MoveNext()
                End While

                'Não houve rubrica ao beneficiário permitindo a inclusão dele no S-1200,
                '   portanto não é preciso processar mais esse demonstrativo
                If Not beneficiarioComRubricasNatS1200 Then
                    Exit Sub
                End If

            End If

            adicionado = False

            ' Searching before creating makes repeated keys across slips or contracts accumulate
            ' instead of producing duplicate blocks.
            infoPgto = mEvt.evtPgtos.ideBenef.infoPgto.Find(
                Function(info As S1210.eSocialEvtPgtosIdeBenefInfoPgto)
                    Return info.tpPgto = tpPgto _
                        And info.perRef = periodoReferencia _
                        And info.ideDmDev = idDemonstrativo
                End Function)

            If infoPgto Is Nothing Then
                adicionado = True
                infoPgto = New S1210.eSocialEvtPgtosIdeBenefInfoPgto
                infoPgto.tpPgto = tpPgto
                infoPgto.perRef = periodoReferencia
                infoPgto.ideDmDev = idDemonstrativo
            End If

            infoPgto.dtPgto = dtPgto
            infoPgto.vrLiq += valorLiquido

            ' The slip just queried is normally the last one registered, so its Liquido receives
            ' this net; with an empty list nothing is recorded.
            If mDemonstrativosConsultados.Count > 0 Then
                mDemonstrativosConsultados.Last().Liquido = valorLiquido
            End If

            If adicionado AndAlso infoPgto IsNot Nothing Then
                mEvt.evtPgtos.ideBenef.infoPgto.Add(infoPgto)
            End If

        End Sub

        Private Sub InfoPgto_DetPgtoFl(
                ByRef infoPgto As S1210.eSocialEvtPgtosIdeBenefInfoPgto,
                folha As IRecordset, idDemonstrativo As String, codRubrLiquido As Integer,
                Optional periodoReferencia As String = Nothing)
        End Sub

        Private Sub InfoPgto_DetPgtoBenPr(
                infoPgto As S1210.eSocialEvtPgtosIdeBenefInfoPgto,
                folha As IRecordset, ideDmDev As String)
        End Sub

        Private Sub InfoPgto_DetPgtoFer(
            infoPgto As S1210.eSocialEvtPgtosIdeBenefInfoPgto, funcFer As IRecordset)
        End Sub

        Private Sub InfoPgto_DetPgtoAnt(ByRef infoPgto As S1210.eSocialEvtPgtosIdeBenefInfoPgto, folha As IRecordset)
        End Sub

        ''' <summary>
        ''' Fills the income-tax complement for the current contract, reusing the first existing
        ''' infoIRComplem so every contract of the CPF adds into one block. Dependents are gathered
        ''' first, then the CR entries for the contract's own code and for PlanoPgto13, then health
        ''' plans. A new block is attached only if it ends with CR entries or health plans, so
        ''' dependents alone do not keep it.
        ''' </summary>
        Private Sub IrComplementar()

            Dim infoIRComplem As S1210.eSocialEvtPgtosIdeBenefInfoIRComplem

            If mEvt.evtPgtos.ideBenef.infoIRComplem Is Nothing Then
                mEvt.evtPgtos.ideBenef.infoIRComplem = New List(Of S1210.eSocialEvtPgtosIdeBenefInfoIRComplem)
            End If

            If mEvt.evtPgtos.ideBenef.infoIRComplem.Count = 0 Then
                infoIRComplem = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplem
            Else
                infoIRComplem = mEvt.evtPgtos.ideBenef.infoIRComplem(0)
            End If

            IrComplementar_Dependentes(infoIRComplem)

            If infoIRComplem.infoIRCR Is Nothing Then
                infoIRComplem.infoIRCR = New List(Of eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR)
            End If

            ' Contracts with a vínculo use NaoRetido and the others SemVinculo. Both exclude PLR
            ' slips, which feed only the PlanoPgto13 entry.
            If FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")) Then
                IrComplementar_CR(infoIRComplem, TS_CR_IR.NaoRetido)
            Else
                IrComplementar_CR(infoIRComplem, TS_CR_IR.SemVinculo)
            End If

            IrComplementar_CR(infoIRComplem, TS_CR_IR.PlanoPgto13)

            IrComplementar_PlanoSaude(infoIRComplem)

            If Not ListasTemConteudo(infoIRComplem.infoIRCR, infoIRComplem.planSaude) Then
                infoIRComplem = Nothing
            Else
                If mEvt.evtPgtos.ideBenef.infoIRComplem.Count = 0 Then
                    mEvt.evtPgtos.ideBenef.infoIRComplem.Add(infoIRComplem)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Lists each dependent once per CPF across all contracts, skipping dependents for whom
        ''' CpfDependente returns no CPF. The birth date is set only when present, and the IRRF
        ''' fields only for IRRF dependents, with a description added when the converted type is
        ''' "99".
        ''' </summary>
        Private Sub IrComplementar_Dependentes(infoIRComplem As S1210.eSocialEvtPgtosIdeBenefInfoIRComplem)

            Dim dependentes As AdoNetRecordset

            dependentes = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDependentes WHERE FuncionarioID = {mFuncId}", True, Nothing)
            If dependentes.RecordCount = 0 Then
                Exit Sub
            End If

            If infoIRComplem.infoDep Is Nothing Then
                infoIRComplem.infoDep = New List(Of eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep)
            End If

            Dim infoDep As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep

            While Not dependentes.EOF

                Dim cpfDep As String = FuncHelper.CpfDependente(
                        CByte(dependentes.Item("TipoIdent")),
                        CStr(dependentes.Item("Identificacao")))

                infoDep = infoIRComplem.infoDep.Find(Function(info As eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep) info.cpfDep = cpfDep)

                If Not String.IsNullOrEmpty(cpfDep) AndAlso
                        infoDep Is Nothing Then

                    infoDep = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoDep
                    infoDep.cpfDep = cpfDep

                    If DataHora.TemData(CDate(dependentes.Item("Nascimento"))) Then
                        infoDep.dtNascto = CDate(dependentes.Item("Nascimento"))
                        infoDep.dtNasctoSpecified = True
                    End If

                    infoDep.nome = Helpers.ConvStr(dependentes.Item("Nome"))

                    If CBool(dependentes.Item("DependIRRF")) Then

                        infoDep.depIRRF = TS_depIRRF_IR.Sim
                        infoDep.depIRRFSpecified = True

                        infoDep.tpDep = FuncHelper.ConvTipoDependente(CByte(dependentes.Item("Tipo")))
                        If infoDep.tpDep = "99" Then
                            infoDep.descrDep = CStr(dependentes.Item("DescDependencia"))
                        End If

                    End If

                    infoIRComplem.infoDep.Add(infoDep)
                End If

                dependentes.MoveNext()

            End While

        End Sub

        ''' <summary>
        ''' Builds one CR entry for the given code from the slips FiltrarDemonstrativosPorCR
        ''' returns, and does nothing when no slip matches. An existing entry for the code is
        ''' reused; a new one is attached only when it gained dependent deductions or pension.
        ''' </summary>
        Private Sub IrComplementar_CR(infoIRComplem As S1210.eSocialEvtPgtosIdeBenefInfoIRComplem, codigoReceita As S1210.TS_CR_IR)

            Dim infoCR As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR
            Dim isAdd As Boolean

            Dim demonstrativosCR As List(Of DemonstrativoConsultado)
            demonstrativosCR = FiltrarDemonstrativosPorCR(codigoReceita)

            If demonstrativosCR.Count = 0 Then
                Exit Sub
            End If

            infoCR = infoIRComplem.infoIRCR.Find(Function(info As eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR) info.tpCR = codigoReceita)
            isAdd = infoCR Is Nothing
            If isAdd Then
                infoCR = New eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR
                infoCR.tpCR = codigoReceita
            End If

            IrComplementar_CR_Dependentes(infoCR)

            IrComplementar_CR_PensaoAlimenticia(infoCR)

            If ListasTemConteudo(infoCR.dedDepen, infoCR.penAlim) Then
                If isAdd Then
                    infoIRComplem.infoIRCR.Add(infoCR)
                End If
            End If

        End Sub

        ''' <summary>
        ''' Adds one deduction per IRRF dependent for each Folha, Sal13 or Ferias slip, with tpRend
        ''' 11, 12 and 13 respectively; other slip types are skipped. Example: two dependents, one
        ''' Folha and one Ferias slip, and a value of 100.00 give four entries of 100.00. A second
        ''' Folha slip raises the two tpRend 11 entries to 200.00.
        ''' </summary>
        Private Sub IrComplementar_CR_Dependentes(infoIRCR As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR)

            Dim dependentesIRRFCur As AdoNetRecordset
            Dim dedDependValor As Decimal
            Dim rsDedDep As AdoNetRecordset

            dependentesIRRFCur = MyApp.db.ExecuteDataSet(
                "SELECT TipoIdent, Identificacao FROM FuncionarioDependentes" &
                $" WHERE FuncionarioID = {mFuncId}" &
                " AND DependIRRF = True", True, Nothing)
            If dependentesIRRFCur.RecordCount = 0 Then
                Exit Sub
            End If

            rsDedDep = MyApp.db.ExecuteDataSet("SELECT DedDepTab1, DedDepTab2 FROM Monitor", True, Nothing)

            ' The deduction value is read from Monitor's first row: DedDepTab2 for cash-regime
            ' workers, DedDepTab1 otherwise.
            If mFuncRegimeCaixa Then
                dedDependValor = Helpers.ConvDec(CDec(rsDedDep.Item("DedDepTab2")), 2)
            Else 'Regime competência
                dedDependValor = Helpers.ConvDec(CDec(rsDedDep.Item("DedDepTab1")), 2)
            End If

            rsDedDep.CloseRecordset()

            If infoIRCR.dedDepen Is Nothing Then
                infoIRCR.dedDepen = New List(Of eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen)
            End If

            Dim dd As New eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen
            Dim dedIsAdd As Boolean

            Dim demonstrativos As List(Of DemonstrativoConsultado)
            demonstrativos = FiltrarDemonstrativosPorCR(infoIRCR.tpCR)

            For Each demonstrativo In demonstrativos

                Dim tipoRend As SByte = Nothing
                Select Case demonstrativo.Tipo
                    Case TipoFolha.Folha
                        tipoRend = 11
                    Case TipoFolha.Sal13
                        tipoRend = 12
                    Case TipoFolha.Ferias
                        tipoRend = 13
                End Select

                ' Nothing on an SByte is 0, so this skips slip types that have no mapping above.
                If tipoRend = Nothing Then
                    Continue For
                End If

                ' The dependent cursor is rewound for each slip because the inner loop leaves it
                ' at EOF.
                dependentesIRRFCur.MoveFirst()
                While Not dependentesIRRFCur.EOF

                    Dim cpfDep As String = FuncHelper.CpfDependente(
                        CByte(dependentesIRRFCur.Item("TipoIdent")),
                        CStr(dependentesIRRFCur.Item("Identificacao")))

                    dd = infoIRCR.dedDepen.Find(
                        Function(deducao As eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen)
                            Return deducao.tpRend = tipoRend And deducao.cpfDep = cpfDep
                        End Function)
                    dedIsAdd = dd Is Nothing

                    If dedIsAdd Then
                        dd = New eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRDedDepen
                        dd.tpRend = tipoRend
                        dd.cpfDep = cpfDep
                    End If

                    dd.vlrDedDep += dedDependValor

                    If dedIsAdd Then
                        infoIRCR.dedDepen.Add(dd)
                    End If

                    dependentesIRRFCur.MoveNext()
                End While
            Next

            ' An empty list is removed so ListasTemConteudo in IrComplementar_CR treats it as
            ' absent.
            If infoIRCR.dedDepen.Count = 0 Then
                infoIRCR.dedDepen = Nothing
            End If

        End Sub

        ''' <summary>
        ''' Adds pension deductions per slip when the benefits module is present. For each Folha,
        ''' Sal13, Ferias or Plr slip (tpRend 11 to 14), it uses the pension history for that slip's
        ''' date when any exists. Otherwise it splits the slip's pension rubric total evenly among
        ''' the currently registered pensioners.
        ''' </summary>
        Private Sub IrComplementar_CR_PensaoAlimenticia(infoIRCR As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR)

            If Not MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then
                Exit Sub
            End If

            If infoIRCR.penAlim Is Nothing Then
                infoIRCR.penAlim = New List(Of S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim)
            End If

            Dim beneficiariosHist As List(Of BeneficiarioPensaoHist)
            Dim beneficiarios As List(Of BeneficiarioPensao) = Nothing

            Dim penAliInfo As New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim
            Dim isAdd As Boolean

            Dim demonstrativos As List(Of DemonstrativoConsultado)
            demonstrativos = FiltrarDemonstrativosPorCR(infoIRCR.tpCR)

            For Each demonstrativo In demonstrativos

                Dim tipoRend As SByte = Nothing
                Select Case demonstrativo.Tipo
                    Case TipoFolha.Folha
                        tipoRend = 11
                    Case TipoFolha.Sal13
                        tipoRend = 12
                    Case TipoFolha.Ferias
                        tipoRend = 13
                    Case TipoFolha.Plr
                        tipoRend = 14
                End Select

                If tipoRend = Nothing Then
                    Continue For
                End If

                'Obter histórico da pensão alimentícia no mesmo mês
                Dim eventosPensao As IRecordset = ObterHistFolhaPensaoAlimenticia(demonstrativo.DtCalculo, demonstrativo.Tipo)

                'Obter histórico de beneficiários da pensão alimentícia para a data de processamento
                beneficiariosHist = ObterBeneficiariosPensaoHist(demonstrativo.DtCalculo)

                ' History path: the amount comes from the column for the income type, and tpRend
                ' 14 has no column, so it starts at 0. A zero amount falls back to the value on
                ' the row the pension rubric cursor is on, when that set has rows.
                If beneficiariosHist.Count > 0 Then

                    For Each beneficiario In beneficiariosHist

                        Dim valor As Decimal = Nothing

                        With beneficiario
                            Select Case tipoRend
                                Case 11
                                    valor = .ValorSalario
                                Case 12
                                    valor = .Valor13
                                Case 13
                                    valor = .ValorFerias
                            End Select
                        End With

                        If valor = Nothing AndAlso eventosPensao.RecordCount > 0 Then
                            valor = CDec(eventosPensao.FieldVal("Valor"))
                        End If
                        ' Only positive amounts create or add to an entry, keyed by tpRend and
                        ' pensioner CPF.
                        If valor > Nothing Then
                            penAliInfo = infoIRCR.penAlim.Find(
                                Function(pensao As eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim)
                                    Return pensao.tpRend = tipoRend And pensao.cpfDep = beneficiario.Cpf
                                End Function)
                            isAdd = penAliInfo Is Nothing
                            If isAdd Then
                                penAliInfo = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim
                                penAliInfo.tpRend = tipoRend
                                penAliInfo.cpfDep = Helpers.ConvStr(beneficiario.Cpf)
                            End If
                            penAliInfo.vlrDedPenAlim += Helpers.ConvDec(valor, 2)
                            If isAdd Then
                                infoIRCR.penAlim.Add(penAliInfo)
                            End If
                        End If

                    Next
                Else 'Utilizar os beneficiários de pensão cadastrados atualmente

                    ' Current pensioners are read at most once per call and reused for every slip
                    ' that needs them.
                    If beneficiarios Is Nothing Then
                        beneficiarios = ObterBeneficiariosPensao()
                    End If

                    If beneficiarios.Count = 0 Then
                        Continue For
                    End If
                    Dim valor As Decimal = 0

                    While Not eventosPensao.EOF

                        valor += CDec(eventosPensao.FieldVal("Valor"))
                        eventosPensao.MoveNext()

                    End While
                    ' Example: pension lines totalling 900.00 and three pensioners give 300.00
                    ' each; a zero total skips the slip.
                    Dim valorRateado As Decimal = valor / beneficiarios.Count
                    If valorRateado = Nothing Then
                        Continue For
                    End If

                    For Each beneficiario In beneficiarios

                        penAliInfo = infoIRCR.penAlim.Find(
                                    Function(pensao As eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim)
                                        Return pensao.tpRend = tipoRend And pensao.cpfDep = beneficiario.Cpf
                                    End Function)
                        isAdd = penAliInfo Is Nothing
                        If isAdd Then
                            penAliInfo = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCRPenAlim
                            penAliInfo.tpRend = tipoRend
                            penAliInfo.cpfDep = Helpers.ConvStr(beneficiario.Cpf)
                        End If
                        penAliInfo.vlrDedPenAlim += Helpers.ConvDec(valorRateado, 2)
                        If isAdd Then
                            infoIRCR.penAlim.Add(penAliInfo)
                        End If
                    Next

                End If

            Next

            ' An empty list is removed so the CR entry is judged only on what it actually holds.
            If infoIRCR.penAlim.Count = 0 Then
                infoIRCR.penAlim = Nothing
            End If

        End Sub

        Private Sub IrComplementar_CR_PrevidenciaComplementar(infoIRCR As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR)
        End Sub

        Private Sub IrComplementar_CR_Processos(infoIRCR As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemInfoIRCR)
        End Sub

        ''' <summary>
        ''' Adds health-plan amounts per operator for slips that had health-plan rubric lines. It
        ''' needs the benefits module, with a table version of at least "1007" compared as text.
        ''' Plans come from FuncOperadoraPlanoSaude at each slip's date, and entries match on
        ''' operator CNPJ plus ANS registry. Values add per slip, so a plan present in two
        ''' qualifying slips contributes its titular and dependent values twice.
        ''' </summary>
        Private Sub IrComplementar_PlanoSaude(infoIRComplem As S1210.eSocialEvtPgtosIdeBenefInfoIRComplem)

            If Not MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then
                Exit Sub
            End If
            If MainShared.gclsBancoDados.VersaoTabelasModulo(MainShared.ESistemasWelralix.qiBeneficios) < "1007" Then
                Exit Sub
            End If

            Dim iRCPlanSaude As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude
            Dim fIsNovaOperadora As Boolean

            If infoIRComplem.planSaude Is Nothing Then
                infoIRComplem.planSaude = New List(Of eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude)
            End If

            iRCPlanSaude = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude

            For Each demonstrativo In mDemonstrativosConsultados

                'Obter históricos para filtrar planos do func
                Dim eventosPlanoSaude As IRecordset
                eventosPlanoSaude = ObterHistFolhaPlanoSaude(demonstrativo.DtCalculo, demonstrativo.Tipo)
                If eventosPlanoSaude.RecordCount = 0 Then
                    Continue For
                End If

                'Obter planos do funcionário
                Dim planosFunc As List(Of FuncOperadoraPlanoSaude)
                planosFunc = FuncOperadoraPlanoSaude.ObterPlanos(mFuncId, demonstrativo.DtCalculo)
                If planosFunc.Count = 0 Then
                    Continue For
                End If

                For Each planoFunc In planosFunc

                    iRCPlanSaude = infoIRComplem.planSaude.Find(Function(p As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude)
                                                                    Return p.cnpjOper = planoFunc.CnpjOperadora And
                                                                        p.regANS = planoFunc.RegistroAns
                                                                End Function)
                    fIsNovaOperadora = iRCPlanSaude Is Nothing
                    If fIsNovaOperadora Then
                        iRCPlanSaude = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaude
                        iRCPlanSaude.cnpjOper = planoFunc.CnpjOperadora
                        iRCPlanSaude.regANS = planoFunc.RegistroAns
                    End If

                    iRCPlanSaude.vlrSaudeTit += Helpers.ConvDec(planoFunc.ValorTitular, 2)

                    If iRCPlanSaude.infoDepSau Is Nothing Then
                        iRCPlanSaude.infoDepSau = New List(Of eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau)
                    End If

                    If planoFunc.Dependentes?.Count > 0 Then

                        Dim infoDepSau As S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau
                        Dim isAdd As Boolean

                        For Each dep In planoFunc.Dependentes

                            ' A dependent is skipped only when both its value and the titular
                            ' value are zero.
                            If dep.Valor = 0 AndAlso planoFunc.ValorTitular = 0 Then
                                Continue For
                            End If

                            infoDepSau = iRCPlanSaude.infoDepSau.Find(Function(info As eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau) info.cpfDep = dep.Cpf)
                            isAdd = infoDepSau Is Nothing

                            If isAdd Then
                                infoDepSau = New S1210.eSocialEvtPgtosIdeBenefInfoIRComplemPlanSaudeInfoDepSau
                                infoDepSau.cpfDep = dep.Cpf
                            End If

                            infoDepSau.vlrSaudeDep += Helpers.ConvDec(dep.Valor, 2)

                            If isAdd Then
                                iRCPlanSaude.infoDepSau.Add(infoDepSau)
                            End If
                        Next

                    End If

                    ' A new operator entry is attached only with a positive titular value or at
                    ' least one dependent entry; an existing entry is already in the list and just
                    ' accumulates.
                    If planoFunc.ValorTitular > 0 OrElse iRCPlanSaude.infoDepSau.Count > 0 Then
                        If fIsNovaOperadora Then
                            infoIRComplem.planSaude.Add(iRCPlanSaude)
                        End If
                    End If
                Next
            Next

            If infoIRComplem.planSaude.Count = 0 Then
                infoIRComplem.planSaude = Nothing
            End If

        End Sub

        Private Sub IrComplementar_ReembolsoMedico()
        End Sub

        ''' <summary>
        ''' PlanoPgto13 takes only PLR slips, and any other code takes every slip except PLR, so
        ''' each slip feeds exactly one of the two CR groups.
        ''' </summary>
        Private Function FiltrarDemonstrativosPorCR(codigoReceita As S1210.TS_CR_IR) As List(Of DemonstrativoConsultado)

            If codigoReceita = TS_CR_IR.PlanoPgto13 Then
                Return mDemonstrativosConsultados.FindAll(
                    Function(demonstrativo As DemonstrativoConsultado)
                        Return demonstrativo.Tipo = TipoFolha.Plr
                    End Function)
            End If

            Return mDemonstrativosConsultados.FindAll(
                Function(demonstrativo As DemonstrativoConsultado)
                    Return demonstrativo.Tipo <> TipoFolha.Plr
                End Function)

        End Function

        ''' <summary>
        ''' Loads the contract's record sets and derives the carreteiro and cash-regime flags.
        ''' Returns True at once for the id already loaded, and False only when no worker row
        ''' exists.
        ''' </summary>
        Private Function CarregarTabelasFunc(funcId As Integer) As Boolean

            If mFuncId = funcId Then
                Return True
            End If

            mFuncId = funcId

            mFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {mFuncId}", True, Nothing)
            If mFunc.RecordCount = 0 Then
                Return False
            End If
            mFuncDocs = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {mFuncId}", True, Nothing)
            mFuncF = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioFolha WHERE FuncionarioID = {mFuncId} ORDER BY Codigo", True, Nothing)

            ' Company sets are keyed by the worker row's Empresa, so they can only be loaded after
            ' mFunc.
            mEmp = MyApp.db.ExecuteDataSet($"SELECT * FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)
            mEmpMes = MyApp.db.ExecuteDataSet($"SELECT * FROM EmpresaMesCorrente WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)

            mFuncCarreteiro =
                CStr(mFunc.FieldVal("CategoriaTrabalhador")) = mcCatTrab_TransAutonomoContribRem OrElse
                CInt(mFunc.FieldVal("CategTrabalhadorEsocial")) = mcCatTrab_TransAutonomoEsocial

            mEmpresaRegimeCaixa = CBool(mEmp.FieldVal("RegCaixa"))
            mFuncRegimeCaixa = mEmpresaRegimeCaixa And Not mFuncCarreteiro

            Return True

        End Function

        ''' <summary>
        ''' Caps a payment date at the rescission date when one is set. A date later than the
        ''' rescission becomes the rescission date; an earlier or equal date, or any date for a
        ''' contract with no rescission, is returned unchanged.
        ''' </summary>
        Private Function DtPagtoVerificandoDesligamento(dtPagto As Date) As Date

            Dim dtRescisao As Date

            dtRescisao = CDate(mFunc.FieldVal("DataRescisao"))

            If DataHora.TemData(dtRescisao) AndAlso dtPagto > dtRescisao Then
                Return dtRescisao
            Else
                Return dtPagto
            End If

        End Function

        Private Function ObterBenefPenAlim(beneficiarios As Queue(Of BeneficiarioPensao)) As BeneficiarioPensao
        End Function

        ''' <summary>
        ''' Pension history for the worker at that competence, joined to pensioner names and CPFs
        ''' and ordered by pensioner id. The list is empty when the benefits tables are older than
        ''' "1010" (compared as text) or no rows exist.
        ''' </summary>
        Private Function ObterBeneficiariosPensaoHist(dtCompetencia As Date) As List(Of BeneficiarioPensaoHist)

            Dim return_ As New List(Of BeneficiarioPensaoHist)

            If MainShared.gclsBancoDados.VersaoTabelasModulo(MainShared.ESistemasWelralix.qiBeneficios) < "1010" Then
                Return return_
            End If

            Dim funcBenSet As AdoNetRecordset

            funcBenSet = MyApp.db.ExecuteDataSet(
                "SELECT bp.BenPensaoID, bp.CpfPensionista, bp.NomePensionista, bhp.ValorSalario, bhp.ValorFerias, bhp.Valor13" &
                " FROM BenHistPensao AS bhp" &
                " INNER JOIN BenPensao AS bp ON bp.BenPensaoID = bhp.BenPensaoID" &
                $" WHERE bhp.FuncionarioID = {mFuncId}" &
                $" AND bhp.Competencia = {DbHelper.DateToDBString(dtCompetencia)}" &
                " ORDER BY bhp.BenPensaoID", True, Nothing)

            If funcBenSet.RecordCount = 0 Then
                Return return_
            End If

            Dim benef As BeneficiarioPensaoHist

            While Not funcBenSet.EOF

                benef = New BeneficiarioPensaoHist

                benef.Cpf = CStr(funcBenSet.Item("CpfPensionista"))
                benef.Nome = CStr(funcBenSet.Item("NomePensionista"))

                benef.ValorSalario = CDec(funcBenSet.Item("ValorSalario"))
                benef.ValorFerias = CDec(funcBenSet.Item("ValorFerias"))
                benef.Valor13 = CDec(funcBenSet.Item("Valor13"))

                return_.Add(benef)

                funcBenSet.MoveNext()

            End While

            Return return_

        End Function

        ''' <summary>
        ''' Current pensioners of the worker, ordered by id; an empty list when there are none.
        ''' </summary>
        Private Function ObterBeneficiariosPensao() As List(Of BeneficiarioPensao)

            Dim return_ As New List(Of BeneficiarioPensao)

            Dim funcBenSet As AdoNetRecordset

            funcBenSet = MyApp.db.ExecuteDataSet("SELECT * FROM BenPensao" &
                $" WHERE FuncionarioID = {mFuncId}" &
                " ORDER BY BenPensaoID", True, Nothing)

            If funcBenSet.RecordCount = 0 Then
                Return return_
            End If

            Dim benef As BeneficiarioPensao

            While Not funcBenSet.EOF

                benef = New BeneficiarioPensao

                benef.Cpf = CStr(funcBenSet.Item("CpfPensionista"))
                benef.Nome = CStr(funcBenSet.Item("NomePensionista"))

                benef.Nascimento = CDate(funcBenSet.Item("DtNascimento"))
                benef.CodEvento = CInt(funcBenSet.Item("CodEvento"))
                benef.CodFerias = CInt(funcBenSet.Item("CodFerias"))
                benef.Cod13 = CInt(funcBenSet.Item("Cod13"))

                return_.Add(benef)

                funcBenSet.MoveNext()

            End While

            Return return_

        End Function

        ''' <summary>
        ''' Registers a slip whose lines did not come through ObterHistFolha, so the IR complement
        ''' methods still see it.
        ''' </summary>
        Private Sub AdicionarDemonstrativoConsultado(dtCalculo As Date, tipo As TipoFolha)

            Dim demonstrativo As New DemonstrativoConsultado
            demonstrativo.DtCalculo = dtCalculo
            demonstrativo.Tipo = tipo
            mDemonstrativosConsultados.Add(demonstrativo)

        End Sub

        ''' <summary>
        ''' History lines for the contract, date and type, excluding code 1 lines. A non-empty
        ''' result also registers the slip, so each call changes what IrComplementar later
        ''' processes.
        ''' </summary>
        Private Function ObterHistFolha(dtCalculo As Date, tipo As TipoFolha) As IRecordset

            Dim return_ As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                       $" WHERE FuncionarioID = {mFuncId}" &
                       $" AND DataCalculo = {DbHelper.DateToDBString(dtCalculo)}" &
                       $" AND TipoFolha = {CInt(tipo)}" &
                       " AND Codigo <> 1", True, Nothing)

            If return_.RecordCount > 0 Then
                AdicionarDemonstrativoConsultado(dtCalculo, tipo)
            End If

            Return return_

        End Function

        ''' <summary>
        ''' For the current competence's Folha slip, the live payroll table is read with no date or
        ''' type filter; any other slip reads HistFolha by date and type. Only lines whose rubric
        ''' has NatRubrica 9213 are returned.
        ''' </summary>
        Private Function ObterHistFolhaPensaoAlimenticia(dtCalculo As Date, tipo As TipoFolha) As IRecordset

            Dim tabela, filtroHist As String

            'Obter Evento do mês competencia 
            If tipo = TipoFolha.Folha AndAlso DataHora.AnoMes(dtCalculo) = MyApp.Competencia.AnoMes Then
                tabela = "FuncionarioFolha"
                filtroHist = Nothing
            Else
                tabela = "HistFolha"
                filtroHist = $" AND f.DataCalculo = {DbHelper.DateToDBString(dtCalculo)}" &
                    $" AND f.TipoFolha = {CInt(tipo)}"
            End If

            Return MyApp.db.ExecuteDataSet("SELECT f.Codigo, f.Valor" &
                $" FROM {tabela} AS f INNER JOIN Eventos AS e" &
                " ON e.Codigo = f.Codigo" &
                $" WHERE f.FuncionarioID = {mFuncId}" &
                filtroHist &
                " AND e.NatRubrica = 9213", True, Nothing)

        End Function

        ''' <summary>
        ''' Uses the same table choice as the pension query and returns lines whose rubric has
        ''' NatRubrica 9219 or IRRF incidence 67 or 9067. The caller only checks whether any rows
        ''' exist.
        ''' </summary>
        Private Function ObterHistFolhaPlanoSaude(dtcalculo As Date, tipo As TipoFolha) As IRecordset

            Dim tabela, filtroHist As String

            'Obter Evento do mês competencia 
            If tipo = TipoFolha.Folha AndAlso DataHora.AnoMes(dtcalculo) = MyApp.Competencia.AnoMes Then
                tabela = "FuncionarioFolha"
                filtroHist = Nothing
            Else
                tabela = "HistFolha"
                filtroHist = $" AND f.DataCalculo = {DbHelper.DateToDBString(dtcalculo)}" &
                    $" AND f.TipoFolha = {CInt(tipo)}"
            End If

            Return MyApp.db.ExecuteDataSet("SELECT f.Codigo, f.Valor" &
                $" FROM {tabela} AS f INNER JOIN Eventos AS e" &
                " ON e.Codigo = f.Codigo" &
                $" WHERE f.FuncionarioID = {mFuncId}" &
                filtroHist &
                " AND (e.NatRubrica = 9219 OR e.CodIncidIrrf IN ('67', '9067'))", True, Nothing)

        End Function

        ''' <summary>
        ''' True when at least one list is non-null and non-empty; False when all are Nothing or
        ''' empty.
        ''' </summary>
        Private Function ListasTemConteudo(ParamArray listas As IList()) As Boolean

            For Each lst In listas
                If Not lst Is Nothing AndAlso lst.Count > 0 Then
                    Return True
                End If
            Next
            Return False

        End Function

        ''' <summary>
        ''' Decides whether one payroll line justifies a zero-net S1200 payment block. Non-positive
        ''' values and codes missing from Eventos are rejected, and FindFirst leaves mEvtos on the
        ''' rubric's row, which every field read below depends on.
        ''' </summary>
        Private Function RubricaDeveEntrarNoS1200(
                codRubrica As Integer, valorRubrica As Decimal) As Boolean

            If valorRubrica <= 0 Then
                Return False
            End If

            If Not mEvtos.FindFirst($"Codigo = {codRubrica}") Then
                Return False
            End If

            ' Cases are tested in order, so 293 and 307 are handled before the range case. 307
            ' always passes this step, while any other code from 270 up is rejected when
            ' TipoRubrica is 0.
            Select Case codRubrica

                Case 1
                    Return False

                Case 293
                    If Not FolhaHelper.DeveEnviarBaseFgts(mFunc.FieldVal("Atividade"), mFunc.FieldVal("CodMotAfast")) Then
                        Return False
                    End If

                Case 307
                    'Proventos

                Case Is >= 270
                    'Descontos 
                    If CInt(mEvtos.FieldVal("TipoRubrica")) = 0 Then
                        Return False
                    End If

            End Select

            ' Incidence 25, 26 or 51 is rejected for category groups 7 and 9.
            Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidContrPrevid"))
                Case 25, 26, 51

                    Select Case FuncHelper.GrupoCateg(mFunc.FieldVal("CategTrabalhadorEsocial"))
                        Case 7, 9
                            Return False
                    End Select

            End Select

            ' Rubrics with NatRubrica 1801 or 9220 never qualify, whatever passed above.
            Select Case CInt(mEvtos.FieldVal("NatRubrica"))
                Case 1801, 9220
                    Return False
            End Select

            Return True

        End Function

    End Class

End Namespace
