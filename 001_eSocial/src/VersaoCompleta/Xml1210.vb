Imports Welralix.DAL.Models
Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta.S1210
Imports S1210 = Welralix.Sped.Esocial.VersaoCompleta.S1210

Namespace VersaoCompleta
    ''' <summary>
    ''' Builds one payments event per worker in the filter. The payments of all that worker's links
    ''' at this employer are gathered into a single event.
    ''' </summary>
    Friend Class Xml1210
        Inherits XmlEventoBase

        ''' <summary>
        ''' Id of the worker whose tables are loaded. CarregarTabelasFunc compares against it to
        ''' skip a reload, and every HistFolha, FuncionarioFerias and BenPensao query in this class
        ''' filters by it.
        ''' </summary>
        Private mFuncId As Integer
        ''' <summary>
        ''' Links of the same worker at this employer, handed to
        ''' FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador for each item. GerarRegistro
        ''' walks it so that the payments of every link land in one event.
        ''' </summary>
        Private mVinculosTrabalhador As List(Of VinculoTrabalhador)
        Private mMultiploVinculoInterno As Boolean
        ''' <summary>
        ''' Matrícula passed to FolhaHelper.IdentificacaoDemonstrativo for every demonstrative
        ''' except termination. It is reset to 0 for each item and set per link only when the worker
        ''' has more than one link.
        ''' </summary>
        Private mMatriculaNoDemonstrativo As Integer

        ''' <summary>
        ''' Per-worker recordsets, all replaced together by CarregarTabelasFunc. mEmp and mEmpMes
        ''' are chosen by the worker's Empresa column, so they can change from one link to the next.
        ''' </summary>
        Private mFunc As IRecordset
        Private mFuncDocs As IRecordset
        Private mFuncF As IRecordset
        Private mEmp As IRecordset
        Private mEmpMes As IRecordset
        ''' <summary>
        ''' Shared tables reloaded for each item in GerarRegistro. mEvtos is repositioned with
        ''' FindFirst for each rubric to read its IRRF incidence, Tipo and Indice. mMon and mMonC
        ''' are read at the row they open on.
        ''' </summary>
        Private mEvtos As IRecordset
        Private mMon As IRecordset
        Private mMonC As IRecordset

        ''' <summary>
        ''' The event being built for the current worker. Each link's Pagamentos call, and the
        ''' detail builders below, append to its infoPgto list, and GerarRegistro decides from that
        ''' list whether to queue it.
        ''' </summary>
        Private mEvt As S1210.eSocial
        ''' <summary>
        ''' Regime flags recomputed on every worker load. mFuncRegimeCaixa is the company flag with
        ''' carriers taken out, and it is the one that decides whether a previous payroll is
        ''' reported.
        ''' </summary>
        Private mEmpresaRegimeCaixa As Boolean
        Private mFuncRegimeCaixa As Boolean
        Private mFuncCarreteiro As Boolean

        ''' <summary>
        ''' Carrier category codes. The string is compared with CategoriaTrabalhador and the integer
        ''' with CategTrabalhadorEsocial; a match on either marks the worker as a carrier.
        ''' </summary>
        Private Const mcCatTrab_TransAutonomoContribRem As String = "15"
        Private Const mcCatTrab_TransAutonomoEsocial As Integer = 712

        ''' <summary>
        ''' The batch manager is created once, and the first item that fails stops the run.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean
            ' An empty filter fails the whole run with a message instead of producing an empty
            ' batch.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum funcionário para enviar."
                Return False
            End If

            ' The batch manager has to exist before any GerarRegistro call reaches
            ' AdicionarEventoMultiplos.
            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

            For Each item As ItemFiltro In mGuia.Filtro
                If GerarRegistro(item) = False Then
                    Return False
                End If
            Next

            Return True
        End Function

        ''' <summary>
        ''' Builds and queues the event for one filter item. Returns False only when the item's
        ''' worker cannot be loaded. A worker with no payments returns True and adds nothing to the
        ''' batch.
        ''' </summary>
        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            Dim retificacao As IndiceRetificacao
            Dim nrRecibo As String
            Dim IndApur As FolhaHelper.IndApuracao
            Dim perApur As String
            Dim multipla As List(Of EsocialMsgEvento)

            ' An item with no record id is skipped without failing the run.
            If item.IdRegistroWelralix = 0 Then Return True
            ' The item's own worker is loaded first, because the multiple-link check and the
            ' description given to CriarDbEvento both read mFunc and mFuncDocs.
            If CarregarTabelasFunc(item.IdRegistroWelralix) = False Then Return False

            FuncHelper.VerificarMultiplosVinculosNoMesmoEmpregador(mFunc, mFuncDocs, mGuia.Filtro, mVinculosTrabalhador)
            ' With more than one link, each link's matrícula goes into its demonstrative ids; with
            ' a single link it stays 0.
            mMultiploVinculoInterno = mVinculosTrabalhador.Count > 1
            mMatriculaNoDemonstrativo = 0

            ' The three queries have no filter, so each item reads the whole Eventos, Monitor and
            ' MonitorCodigos tables again.
            mEvtos = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)
            mMon = MyApp.db.ExecuteDataSet("SELECT * FROM Monitor", True, Nothing)
            mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

            ' An item marked as a correction carries the receipt of the event it replaces.
            ' Otherwise the event is original and has no receipt.
            retificacao = IndiceRetificacao.Original
            nrRecibo = Nothing
            If item.Retificacao Then
                retificacao = IndiceRetificacao.Retificacao
                nrRecibo = item.NrReciboEvento
            End If

            ' The indicator is always monthly here. perApur is derived from it once and shared by
            ' the db record and the XML header, so both name the same period.
            IndApur = FolhaHelper.IndApuracao.Mensal
            perApur = FolhaHelper.PeriodoApuracao(IndApur)

            ' The db record is created first because its IdEvento becomes the XML Id a few lines
            ' below. Building mEvt before this call would leave that Id unset.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(IndApur, True) & FuncHelper.DescRetif(retificacao)),
                                perApur,
                                IndApur,
                                0)

            multipla = New List(Of EsocialMsgEvento)

            mEvt = New S1210.eSocial()
            mEvt.evtPgtos = New eSocialEvtPgtos()
            mEvt.evtPgtos.Id = mGuia.DbEvento.IdEvento

            mEvt.evtPgtos.ideEvento = New TIdeEveFopagMensal()
            mEvt.evtPgtos.ideEvento.indRetif = retificacao
            mEvt.evtPgtos.ideEvento.nrRecibo = nrRecibo
            mEvt.evtPgtos.ideEvento.indApuracao = IndApur
            mEvt.evtPgtos.ideEvento.perApur = perApur
            mEvt.evtPgtos.ideEvento.tpAmb = IdeEvento.Ambiente
            mEvt.evtPgtos.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            mEvt.evtPgtos.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

            mEvt.evtPgtos.ideEmpregador = New TEmpregador()
            mEvt.evtPgtos.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            mEvt.evtPgtos.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            mEvt.evtPgtos.ideBenef = New eSocialEvtPgtosIdeBenef()
            ' The CPF comes from the documents of the item's worker, loaded before the link loop,
            ' so it is the same for every link.
            mEvt.evtPgtos.ideBenef.cpfBenef = Welralix.Sped.Esocial.Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))

            ' The deduction is the per-dependant amount times the dependant count. Example: 200.00
            ' × 3 = 600.00.
            If CType(mFunc.FieldVal("DepIRRF"), Short) > 0 Then
                mEvt.evtPgtos.ideBenef.deps = New eSocialEvtPgtosIdeBenefDeps()
                ' DepIRRF is read from the item worker's row before any link is loaded, and the
                ' per-dependant amount from the current Monitor row. The product is rounded to 2
                ' places.
                mEvt.evtPgtos.ideBenef.deps.vrDedDep = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(mMon.FieldVal("DedDepTab1")) * CType(mFunc.FieldVal("DepIRRF"), Short), 2) ' - Vl.Deducao Dependentes
            End If

            ' Starts empty so IdeBenef_InfoPgto can Find and Add entries, and so the Count check
            ' after the loop can tell whether any link produced a payment.
            mEvt.evtPgtos.ideBenef.infoPgto = New List(Of eSocialEvtPgtosIdeBenefInfoPgto)()

            ' Each link reloads the worker tables and regime flags, so every later step reads the
            ' link being processed. All links feed the same mEvt.
            For Each vinc As VinculoTrabalhador In mVinculosTrabalhador
                ' When vinc.FuncId equals the id already loaded, the cached tables are kept and no
                ' query runs.
                CarregarTabelasFunc(vinc.FuncId)
                If mMultiploVinculoInterno Then mMatriculaNoDemonstrativo = mFunc.FieldVal("Matricula")
                ' One db record per link is duplicated from the record created above, with that
                ' link's description. The list travels with mEvt, so the single XML is tied to
                ' every link's record.
                multipla.Add(mGuia.DuplicarDbEvento(mFuncId, FuncHelper.DescRegistro(mFunc, True, FolhaHelper.DescApur(IndApur, True) & FuncHelper.DescRetif(retificacao))))
                Pagamentos()
            Next

            ' A worker with no payment at all gets no event in the batch.
            If mEvt.evtPgtos.ideBenef.infoPgto.Count = 0 Then Return True

            ' All links' records go with the one event, so a worker with two links yields one XML
            ' and two db records.
            mGuia.GerenciadorLote.AdicionarEventoMultiplos(mEvt, multipla)

            Return True
        End Function

        ''' <summary>
        ''' Adds every payment of the loaded link in the competência to mEvt in a fixed order:
        ''' previous payroll, termination, advance, PLR, 13th, complementary termination or payroll
        ''' paid at termination, vacation, and previous payroll before eSocial. The advance and PLR
        ''' blocks reuse the tipoPagto left by the termination block, so reordering the blocks
        ''' changes the payment types sent.
        ''' </summary>
        Private Sub Pagamentos()
            Dim dtAdmissao As Date
            Dim dt As Date
            Dim detalhePagto As IRecordset
            Dim tipoPagtoAnoAnterior As Boolean
            Dim tipoPagto As SByte
            Dim identDemonstrativo As String
            Dim perRef As String

            ' Pagto Anterior
            If mFuncRegimeCaixa AndAlso DataHora.AnoMes(mEmpMes.FieldVal("DtPagtoFolhaAnterior")) = MyApp.Competencia.AnoMes Then
                Dim tpContratado As SByte = 0
                Dim descAdmissao As String = Nothing
                Dim complAdmissao As String = Nothing
                ' Only dtAdmissao is used from this conversion; the other outputs are discarded.
                FuncHelper.ConvTipoAdmissao(mFunc.FieldVal("TipoAdmissao"), mFuncId, tpContratado, descAdmissao, complAdmissao, dtAdmissao)
                ' A worker admitted after the previous competência has no previous payroll to
                ' report.
                If DataHora.AnoMes(dtAdmissao) > MyApp.CompetenciaAnterior.AnoMes Then
                    tipoPagtoAnoAnterior = False
                Else
                    tipoPagtoAnoAnterior = True
                End If
            Else
                tipoPagtoAnoAnterior = False
            End If

            ' A termination in the previous competência always rules out both previous-payroll
            ' branches.
            If DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) = MyApp.CompetenciaAnterior.AnoMes Then tipoPagtoAnoAnterior = False

            ' Salários de Anos Anteriores
            If tipoPagtoAnoAnterior AndAlso DataHora.AnoMes(mEmpMes.FieldVal("DtPagtoFolhaAnterior")) > DataHora.AnoMes(mGuia.Empregador.DtInicioEsocialOficialPeriodicos) Then
                detalhePagto = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                     String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                     String.Format(" AND DataCalculo = {0}", DbHelper.DateToDBString(MyApp.CompetenciaAnterior.Data)) &
                                                     String.Format(" AND TipoFolha = {0}", CInt(TipoFolha.Folha)), True, Nothing)
                If detalhePagto.RecordCount > 0 Then
                    ' The payment date is capped at termination. perRef is the previous
                    ' competência, because that is the period the payroll belongs to.
                    dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagtoFolhaAnterior"))
                    tipoPagto = 1
                    identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Folha, mMatriculaNoDemonstrativo)
                    perRef = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.CompetenciaAnterior.Data)
                    IdeBenef_InfoPgto(detalhePagto, dt, tipoPagto, identDemonstrativo, perRef)

                    ' Looks at the first infoPgto and drops it when its first detail has zero net
                    ' and no rubrics.
                    Dim vrLiq As Decimal? = mEvt.evtPgtos.ideBenef.infoPgto?.FirstOrDefault()?.detPgtoFl?.FirstOrDefault()?.vrLiq
                    Dim qtdRetPgtoTot As Integer? = mEvt.evtPgtos.ideBenef.infoPgto?.FirstOrDefault()?.detPgtoFl?.FirstOrDefault()?.retPgtoTot?.Count

                    If (vrLiq.HasValue AndAlso vrLiq.GetValueOrDefault() = 0) AndAlso (qtdRetPgtoTot.HasValue AndAlso qtdRetPgtoTot.GetValueOrDefault() = 0) Then
                        mEvt.evtPgtos.ideBenef.infoPgto.RemoveAt(0)
                    End If
                End If
            End If

            ' Rescisão
            tipoPagto = 1
            ' dt is the termination date itself, which needs no cap. The HistFolha query matches
            ' any DataCalculo in that month rather than one exact date.
            If DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) = MyApp.Competencia.AnoMes Then
                dt = mFunc.FieldVal("DataRescisao")
                detalhePagto = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                     String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                     String.Format(" AND {0}", DbHelper.AnoMesToDbString("DataCalculo", DataHora.AnoMes(dt), "=")) &
                                                     String.Format(" AND TipoFolha = {0}", CInt(TipoFolha.Rescisao)), True, Nothing)
                If detalhePagto.RecordCount > 0 Then
                    ' The value stays in tipoPagto after this block. In a termination month, the
                    ' advance and PLR payments below are therefore also sent as type 2 or 3.
                    tipoPagto = If(FuncHelper.TrabalhadorComVinculo(mFunc.FieldVal("CategTrabalhadorEsocial")), 2, 3)
                    ' Termination demonstratives carry no matrícula and no perRef, unlike the
                    ' other payroll kinds.
                    identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Rescisao, Nothing)
                    IdeBenef_InfoPgto(detalhePagto, dt, tipoPagto, identDemonstrativo, Nothing)
                End If
            End If

            ' Adiantamento Salarial
            detalhePagto = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                   String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                   String.Format(" AND DataCalculo = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)) &
                                                   String.Format(" AND TipoFolha = {0}", CInt(TipoFolha.Adiantamento)), True, Nothing)
            ' With no advance rows nothing is sent. With rows, the advance is sent only when code
            ' 295, read as the net value, is present.
            If detalhePagto.RecordCount = 0 Then
                ' Verifica se deve enviar codigos 295
            ElseIf detalhePagto.FindFirst(String.Format("Codigo = {0}", 295)) Then
                ' The advance is paid on EmpresaMesCorrente's advance date, capped at termination.
                ' perRef is the current competência.
                dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagtoAdiantamento"))
                identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Adiantamento, mMatriculaNoDemonstrativo)
                perRef = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                IdeBenef_InfoPgto(detalhePagto, dt, tipoPagto, identDemonstrativo, perRef)
            End If

            ' PLR
            detalhePagto = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                   String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                   String.Format(" AND DataCalculo = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)) &
                                                   String.Format(" AND TipoFolha = {0}", CInt(TipoFolha.PLR)), True, Nothing)
            If detalhePagto.RecordCount > 0 Then
                ' PLR uses its own payment date from EmpresaMesCorrente, capped at termination,
                ' and the current competência as perRef.
                dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagtoPlr"))
                identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Plr, mMatriculaNoDemonstrativo)
                perRef = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                IdeBenef_InfoPgto(detalhePagto, dt, tipoPagto, identDemonstrativo, perRef)
                Dim detPagtoFl As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl
                ' Same zero-net check as the previous-payroll block, here against the last detail
                ' of the first entry. When it matches, the last entry is removed.
                detPagtoFl = mEvt.evtPgtos.ideBenef.infoPgto?.FirstOrDefault()?.detPgtoFl?.LastOrDefault()

                Dim vrLiq As Decimal?
                vrLiq = detPagtoFl?.vrLiq
                Dim qtdRetPgtoTot As Integer?
                qtdRetPgtoTot = detPagtoFl?.retPgtoTot?.Count
                If (vrLiq.HasValue AndAlso vrLiq.GetValueOrDefault() = 0) AndAlso (qtdRetPgtoTot.HasValue AndAlso qtdRetPgtoTot.GetValueOrDefault() = 0) Then
                    mEvt.evtPgtos.ideBenef.infoPgto.RemoveAt(mEvt.evtPgtos.ideBenef.infoPgto.Count - 1)
                End If
            End If

            ' Décimo Terceiro
            If MyApp.Competencia.Data.Month = 12 Then
                ' The 13th is looked up only in December, with rows dated the competência. It is
                ' always sent as type 1, even in a termination month, and its perRef is the year
                ' alone.
                detalhePagto = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                       String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                       String.Format(" AND DataCalculo = {0}", DbHelper.DateToDBString(MyApp.Competencia.Data)) &
                                                       String.Format(" AND TipoFolha = {0}", CInt(TipoFolha.Sal13)), True, Nothing)
                If detalhePagto.RecordCount > 0 Then
                    ' Paid on the date of the 13th's second instalment, capped at termination.
                    dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagto13Parc2"))
                    identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Sal13, mMatriculaNoDemonstrativo)
                    perRef = Welralix.Sped.Esocial.Helpers.ConvDtAno(MyApp.Competencia.Data)
                    IdeBenef_InfoPgto(detalhePagto, dt, 1, identDemonstrativo, perRef)
                End If
            End If

            ' Folha Caixa Rescisão?
            If CInt(mFunc.FieldVal("Atividade")) = Atividade.RescCompl Then
                ' Both branches take their rubrics from FuncionarioFolha (mFuncF) rather than
                ' HistFolha, and only when Monitor records TipoCalculoFeito as F.
                If CStr(mMon.FieldVal("TipoCalculoFeito")) = "F" Then
                    If mEmpresaRegimeCaixa Then
                        ' For cash-regime companies the date is the competência's last day. Unlike
                        ' the branch below, neither date here is capped at termination.
                        dt = MyApp.Competencia.DataUltimoDia
                    Else
                        dt = mEmpMes.FieldVal("DtPagtoFolha")
                    End If
                    tipoPagto = 1
                    identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.RescisaoComplementar, mMatriculaNoDemonstrativo)
                    perRef = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                    IdeBenef_InfoPgto(mFuncF, dt, tipoPagto, identDemonstrativo, perRef)
                End If
            ElseIf FolhaHelper.FuncDeveEnviar1200_v2_5(mFunc.FieldVal("Atividade"), mFunc.FieldVal("DataRescisao"), mFunc.FieldVal("CodMotDeslig")) AndAlso mFuncRegimeCaixa = False Then
                ' Folha Paga na Rescisão
                If CStr(mMon.FieldVal("TipoCalculoFeito")) = "F" Then
                    If mEmpresaRegimeCaixa Then
                        ' Cash-regime companies whose worker is a carrier land here, paid on the
                        ' competência's last day capped at termination.
                        dt = DtPagtoVerificandoDesligamento(MyApp.Competencia.DataUltimoDia)
                    Else
                        dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagtoFolha"))
                    End If
                    tipoPagto = 1
                    identDemonstrativo = FolhaHelper.IdentificacaoDemonstrativo(TipoFolha.Folha, mMatriculaNoDemonstrativo)
                    perRef = Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
                    IdeBenef_InfoPgto(mFuncF, dt, tipoPagto, identDemonstrativo, perRef)
                End If
            End If

            ' Férias
            Dim funcFer As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM FuncionarioFerias" &
                                                  String.Format(" WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
            ' Vacation is sent when the last vacation's payment month is the competência. Only the
            ' row the recordset opens on is read, and the recordset is passed on whole for
            ' InfoPgto_DetPgtoFer to load the vacation payroll from.
            If DataHora.AnoMes(funcFer("UltPerFerPagto")) = MyApp.Competencia.AnoMes Then
                dt = DtPagtoVerificandoDesligamento(funcFer("UltPerFerPagto"))
                ' Type 7 entries get no demonstrative id and no perRef.
                tipoPagto = 7
                IdeBenef_InfoPgto(funcFer, dt, tipoPagto, Nothing, Nothing)
            End If

            ' Pagamento Anterior
            If tipoPagtoAnoAnterior AndAlso DataHora.AnoMes(mEmpMes.FieldVal("DtPagtoFolhaAnterior")) = DataHora.AnoMes(mGuia.Empregador.DtInicioEsocialOficialPeriodicos) Then
                ' The join with Eventos gives each row its CodIncidIrrf, which InfoPgto_DetPgtoAnt
                ' sums by. Code 1 is left out by Codigo > 1.
                detalhePagto = MyApp.db.ExecuteDataSet("SELECT h.Codigo, h.Valor, e.CodIncidIrrf FROM HistFolha as h INNER JOIN Eventos as e ON h.Codigo = e.Codigo" &
                                                     String.Format(" WHERE h.FuncionarioID = {0}", mFuncId) &
                                                     String.Format(" AND h.TipoFolha = {0}", CInt(TipoFolha.Folha)) &
                                                     String.Format(" AND h.DataCalculo = {0}", DbHelper.DateToDBString(MyApp.CompetenciaAnterior.Data)) &
                                                     String.Format(" AND h.Codigo > {0}", 1), True, Nothing)
                If detalhePagto.RecordCount > 0 Then
                    dt = DtPagtoVerificandoDesligamento(mEmpMes.FieldVal("DtPagtoFolhaAnterior"))
                    ' Type 9 sends IRRF bases grouped by incidence instead of rubrics, with no
                    ' demonstrative id.
                    tipoPagto = 9
                    IdeBenef_InfoPgto(detalhePagto, dt, tipoPagto, Nothing, Nothing)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Finds or creates the infoPgto for this date and type and hands it to the detail builder
        ''' for that type. Pagamentos passes only types 1, 2, 3, 7 and 9, and the optional id and
        ''' period default to Nothing.
        ''' </summary>
        Private Sub IdeBenef_InfoPgto(detalhePagto As IRecordset, dtPgto As Date, tpPgto As SByte, Optional idDemonstrativo As String = Nothing, Optional periodoReferencia As String = Nothing)
            Dim infoPgto As eSocialEvtPgtosIdeBenefInfoPgto
            Dim infoPgtoAdicionado As Boolean

            ' Payments with the same date and type share one infoPgto, so several payroll kinds
            ' paid on the same day are merged into it.
            infoPgto = mEvt.evtPgtos.ideBenef.infoPgto.Find(Function(info) info.dtPgto = dtPgto And info.tpPgto = tpPgto)
            If infoPgto Is Nothing Then
                infoPgtoAdicionado = True

                infoPgto = New eSocialEvtPgtosIdeBenefInfoPgto()
                infoPgto.dtPgto = dtPgto
                infoPgto.tpPgto = tpPgto
                ' indResBr is set only when the entry is created; payments merged into an existing
                ' entry keep it.
                infoPgto.indResBr = Welralix.Sped.Esocial.Helpers.ConvBool(True)
            Else
                infoPgtoAdicionado = False
            End If

            ' Types 1 and 5, and types 2 and 3, build the same payroll detail with code 295 as the
            ' net. Any type not listed adds no detail, and therefore no new entry.
            Select Case tpPgto
                Case 1, 5
                    InfoPgto_DetPgtoFl(infoPgto, detalhePagto, idDemonstrativo, 295, periodoReferencia)
                Case 2, 3
                    InfoPgto_DetPgtoFl(infoPgto, detalhePagto, idDemonstrativo, 295, periodoReferencia)
                Case 6
                    InfoPgto_DetPgtoBenPr(infoPgto, detalhePagto, idDemonstrativo)
                Case 7
                    InfoPgto_DetPgtoFer(infoPgto, detalhePagto)
                Case 9
                    InfoPgto_DetPgtoAnt(infoPgto, detalhePagto)
            End Select

            ' An entry that already existed is in the list and is changed in place. A new entry is
            ' added only when a detail list was filled, so a call that found nothing leaves no
            ' empty entry.
            If infoPgtoAdicionado AndAlso infoPgto IsNot Nothing Then
                If infoPgto.detPgtoFl IsNot Nothing OrElse infoPgto.detPgtoFer IsNot Nothing OrElse infoPgto.detPgtoAnt IsNot Nothing Then
                    mEvt.evtPgtos.ideBenef.infoPgto.Add(infoPgto)
                End If
            End If
        End Sub

        ''' <summary>
        ''' Turns payroll rows into one detPgtoFl. Eligible rubrics under 270 become retPgtoTot
        ''' items, code codRubrLiquido gives vrLiq, and the detail is appended to
        ''' infoPgto.detPgtoFl, so merged payments give several details in one entry. The cursor
        ''' ends wherever the last FindFirst left it.
        ''' </summary>
        Private Sub InfoPgto_DetPgtoFl(ByRef infoPgto As eSocialEvtPgtosIdeBenefInfoPgto, folha As IRecordset, idDemonstrativo As String, codRubrLiquido As Integer, Optional periodoReferencia As String = Nothing)
            Dim retPgtoTot As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot
            Dim list As List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot)
            Dim vrLiq As Decimal
            Dim detPgtoFl As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl
            Dim valor As Decimal
            Dim processado As Boolean
            Dim codigo As Integer
            Dim pos As Object
            Dim qtd As Single
            Dim fator As Single
            Dim temPensaoAlim As Boolean
            Dim penAlim As PenAlimBenef
            Dim tpPenAlim As TPensaoAlim
            Dim beneficiarios As Queue(Of PenAlimBenef)

            ' The queue is local, so the rotation of alimony beneficiaries restarts for every
            ' detail built.
            beneficiarios = New Queue(Of PenAlimBenef)()

            list = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot)()
            ' MoveFirst is needed because the recordset may arrive already positioned, such as the
            ' advance rows searched for code 295 in Pagamentos.
            folha.MoveFirst()
            Do Until folha.EOF
                ' Somente verbas abaixo de 270, não enviamos verbas acima deste código.
                processado = False
                codigo = folha.FieldVal("Codigo")
                ' Code 1 and codes of 270 and up never become rubrics. Code 295 is still read
                ' afterwards as the net value.
                Select Case codigo
                    Case 1 ' VrAdicNoturno OK
                    Case Is < 270
                        ' Zero and negative values never become rubrics.
                        If CDec(folha.FieldVal("Valor")) > 0 Then
                            ' Positions mEvtos on this rubric. Its CodIncidIrrf, Tipo and Indice
                            ' are read below from that row.
                            mEvtos.FindFirst(String.Format("Codigo = {0}", codigo))
                            ' Only rubrics with these IRRF incidence codes are listed. Other
                            ' positive rubrics below 270 count only through vrLiq.
                            Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidIrrf"))
                                Case 31 To 35, 51 To 55, 81 To 83 ' Pensão correta, ajuste relatório para apresentar apenas Pensão
                                    processado = True
                                Case Else
                                    processado = False
                            End Select

                            If processado Then
                                ' The rubric value is rounded to 2 places before any code 5
                                ' adjustment.
                                valor = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(folha.FieldVal("Valor")), 2)
                                If codigo = 5 Then
                                    ' The bookmark keeps the outer loop's position, because
                                    ' FindFirst moves the cursor. Example: code 5 at 1,000.00 with
                                    ' code 307 at 150.00 sends 850.00.
                                    pos = folha.Bookmark
                                    If folha.FindFirst(String.Format("Codigo = {0}", CStr(307))) Then
                                        valor = Welralix.Sped.Esocial.Helpers.ConvDec(valor - CDec(folha.FieldVal("Valor")), 2)
                                    End If
                                    folha.Bookmark = pos
                                End If
                                retPgtoTot = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFlRetPgtoTot()
                                retPgtoTot.codRubr = CStr(codigo)
                                ' Every rubric is sent against the general rubric table with index
                                ' 0.
                                retPgtoTot.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                                ' Quantity and factor are worked out from the rubric's Tipo and
                                ' Indice, the worker's TipoSalario and the row's Unidades. Each is
                                ' sent only when positive.
                                If FolhaHelper.ApurarQuantidade(CByte(mEvtos.FieldVal("Tipo")), CSng(mEvtos.FieldVal("Indice")), CByte(mFunc.FieldVal("TipoSalario")), CSng(folha.FieldVal("Unidades")), qtd, fator) Then
                                    If qtd > 0 Then
                                        retPgtoTot.qtdRubr = Welralix.Sped.Esocial.Helpers.ConvDec(qtd, 2)
                                        retPgtoTot.qtdRubrSpecified = True
                                    End If
                                    If fator > 0 Then
                                        retPgtoTot.fatorRubr = Welralix.Sped.Esocial.Helpers.ConvDec(fator, 2)
                                        retPgtoTot.fatorRubrSpecified = True
                                    End If
                                End If
                                ' vrRubr carries the code 5 adjustment when it applied.
                                retPgtoTot.vrRubr = valor

                                ' Only incidences 51 to 55 mark alimony, although 31 to 35 and 81
                                ' to 83 also made the rubric eligible above.
                                Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidIrrf"))
                                    Case 51 To 55
                                        temPensaoAlim = True
                                    Case Else
                                        temPensaoAlim = False
                                End Select
                                ' Incidence 51 to 55 always gets a penAlim list. The list stays
                                ' empty when the benefits database is off or no beneficiary is
                                ' registered.
                                If temPensaoAlim Then
                                    retPgtoTot.penAlim = New List(Of TPensaoAlim)()
                                    If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then
                                        ' Beneficiaries are handed out in BenPensaoID order, one
                                        ' per alimony rubric, from a queue that lives only for
                                        ' this call. When the queue runs dry it is refilled. With
                                        ' two beneficiaries and three alimony rubrics, the third
                                        ' rubric goes to the first beneficiary again.
                                        penAlim = ObterBenefPenAlim(beneficiarios)
                                        If penAlim IsNot Nothing Then
                                            tpPenAlim = New TPensaoAlim()
                                            tpPenAlim.cpfBenef = Welralix.Sped.Esocial.Helpers.ConvStr(penAlim.Cpf)
                                            If DataHora.TemData(penAlim.Nascimento) Then
                                                tpPenAlim.dtNasctoBenef = penAlim.Nascimento
                                                tpPenAlim.dtNasctoBenefSpecified = True
                                            End If
                                            tpPenAlim.nmBenefic = Welralix.Sped.Esocial.Helpers.ConvStr(penAlim.Nome)
                                            ' The pension value is the row's own Valor, not the
                                            ' valor adjusted above for code 5.
                                            tpPenAlim.vlrPensao = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(folha.FieldVal("Valor")), 2)
                                            retPgtoTot.penAlim.Add(tpPenAlim)
                                        End If
                                    End If
                                End If

                                ' The rubric is listed whether or not a beneficiary was found.
                                list.Add(retPgtoTot)
                            End If
                        End If
                End Select

                folha.MoveNext()
            Loop

            vrLiq = 0
            ' The net is searched after the loop, so code 295 is read even though codes of 270 and
            ' up were skipped as rubrics. Without that row vrLiq stays 0.
            If folha.FindFirst(String.Format("Codigo = {0}", codRubrLiquido)) Then
                vrLiq = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(folha.FieldVal("Valor")), 2)
            End If

            ' No detail is added when there is no listed rubric and the net is zero.
            If list.Count = 0 And vrLiq = 0 Then Return

            detPgtoFl = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl()
            ' perRef is filled only for types 1 and 5, so termination payments go without it.
            If infoPgto.tpPgto = 1 OrElse infoPgto.tpPgto = 5 Then detPgtoFl.perRef = periodoReferencia
            detPgtoFl.ideDmDev = idDemonstrativo
            ' indPgtoTt is always S here.
            detPgtoFl.indPgtoTt = "S"
            detPgtoFl.vrLiq = vrLiq
            ' nrRecArq starts empty and is copied into the detail only when the termination
            ' event's status is Aceito.
            Dim nrRecArq As String = Nothing
            ' The receipt number is taken only when the worker's termination event has been
            ' accepted: S-2299 for type 2, S-2399 for type 3. Otherwise nrRecArq stays empty.
            If infoPgto.tpPgto = 2 Then
                If FiltroXml.StatusDoEvento(mGuia.CodEmpresaRepresentante, EsocialTipoEvento.S2299, mFuncId, nrRecArq, 0, gcdtmZero, Nothing, False, Nothing) = FiltroXml.StatusEventoEsocial.Aceito Then
                    detPgtoFl.nrRecArq = Welralix.Sped.Esocial.Helpers.ConvStr(nrRecArq)
                End If
            ElseIf infoPgto.tpPgto = 3 Then
                If FiltroXml.StatusDoEvento(mGuia.CodEmpresaRepresentante, EsocialTipoEvento.S2399, mFuncId, nrRecArq, 0, gcdtmZero, Nothing, False, Nothing) = FiltroXml.StatusEventoEsocial.Aceito Then
                    detPgtoFl.nrRecArq = Welralix.Sped.Esocial.Helpers.ConvStr(nrRecArq)
                End If
            End If
            detPgtoFl.retPgtoTot = list
            ' Payments merged into one entry add separate details to this list. Example: an
            ' advance and a PLR paid on the same day as type 1 give one infoPgto holding two
            ' detPgtoFl.
            If infoPgto.detPgtoFl Is Nothing Then
                infoPgto.detPgtoFl = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFl)()
            End If
            infoPgto.detPgtoFl.Add(detPgtoFl)
        End Sub

        Private Sub InfoPgto_DetPgtoBenPr(infoPgto As eSocialEvtPgtosIdeBenefInfoPgto, folha As IRecordset, ideDmDev As String)
        End Sub

        ''' <summary>
        ''' Uses the vacation payroll in HistFolha dated the first day of the vacation start month.
        ''' Without it, the rubrics and the net are rebuilt from the amounts stored in
        ''' FuncionarioFerias.
        ''' </summary>
        Private Sub InfoPgto_DetPgtoFer(infoPgto As eSocialEvtPgtosIdeBenefInfoPgto, funcFer As IRecordset)
            Dim detRubrFer As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer
            Dim lstDetRubrFer As List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer)
            Dim detPgtoFer As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFer
            Dim codigo As Integer
            Dim valor As Decimal
            Dim processado As Boolean
            Dim vrLiq As Decimal
            ' The vacation payroll is looked up on the first day of the month the vacation starts
            ' in, not the payment month.
            Dim dtFer As Date = DataHora.DiaUm(funcFer.FieldVal("UltPerFerIni"))
            Dim hist As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM HistFolha" &
                                                       String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                       String.Format(" AND DataCalculo = {0}", DbHelper.DateToDBString(dtFer)) &
                                                       String.Format(" And TipoFolha = {0}", CInt(TipoFolha.Ferias)), True, Nothing)
            Dim qtd As Single
            Dim fator As Single
            Dim temPensaoAlim As Boolean
            Dim penAlim As PenAlimBenef
            Dim tpPenAlim As TPensaoAlim
            Dim beneficiarios As Queue(Of PenAlimBenef)

            ' With a vacation payroll, vrLiq comes only from code 295 and stays 0 when that row is
            ' missing.
            If hist.RecordCount > 0 Then
                If hist.FindFirst(String.Format("Codigo = {0}", 295)) Then
                    vrLiq = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(hist("Valor")), 2)
                End If
            Else
                ' Fallback net is vacation + one third + abono + 13th − IRRF − INSS, each rounded
                ' to 2 places. Example: 3,000.00 + 1,000.00 + 0 + 0 − 250.00 − 330.00 = 3,420.00.
                valor = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerValFerias")), 2) + Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerVal1Terco")), 2) + Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerValAbono")), 2) + Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerVal13Sal")), 2) - Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerIRRFDesconto")), 2) - Welralix.Sped.Esocial.Helpers.ConvDec(CDec(funcFer.FieldVal("UltPerFerINSSDesconto")), 2)
                ' The sum of rounded parts is rounded once more to 2 places.
                vrLiq = Welralix.Sped.Esocial.Helpers.ConvDec(valor, 2)
            End If

            lstDetRubrFer = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer)()
            ' One queue serves the whole vacation detail, so beneficiaries rotate across its
            ' alimony rubrics.
            beneficiarios = New Queue(Of PenAlimBenef)()
            If hist.RecordCount > 0 Then
                hist.MoveFirst()
                Do Until hist.EOF
                    processado = False
                    temPensaoAlim = False
                    codigo = hist("Codigo")
                    valor = hist("Valor")
                    Select Case codigo
                        Case 1 ' VrAdicNoturno OK
                        Case Is < 270
                            If valor > 0 Then
                                ' Positions mEvtos on this rubric, as in the payroll path.
                                mEvtos.FindFirst(String.Format("Codigo = {0}", codigo))
                                Select Case RubricasHelper.CInc(mEvtos.FieldVal("CodIncidIrrf"))
                                    ' The vacation list of incidence codes differs from the
                                    ' payroll one, and only 53 carries alimony here.
                                    Case 0, 1, 9, 13, 33, 43, 46, 63, 75, 93
                                        processado = True
                                    Case 53 ' Pensão correta
                                        processado = True
                                        temPensaoAlim = True
                                    Case Else
                                        processado = False
                                End Select
                                If processado Then
                                    detRubrFer = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer()
                                    detRubrFer.codRubr = CStr(codigo)
                                    detRubrFer.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                                    ' Reset for each row, so a rubric whose quantity cannot be
                                    ' worked out does not carry the previous row's values.
                                    qtd = 0
                                    fator = 0
                                    ' Unlike the payroll path, qtdRubr is sent whenever
                                    ' ApurarQuantidade succeeds, even when it is zero.
                                    If FolhaHelper.ApurarQuantidade(CByte(mEvtos.FieldVal("Tipo")), CSng(mEvtos.FieldVal("Indice")), CByte(mFunc.FieldVal("TipoSalario")), CSng(hist("Unidades")), qtd, fator) Then
                                        detRubrFer.qtdRubr = Welralix.Sped.Esocial.Helpers.ConvDec(qtd, 2)
                                        detRubrFer.qtdRubrSpecified = True
                                        If fator > 0 Then
                                            detRubrFer.fatorRubr = Welralix.Sped.Esocial.Helpers.ConvDec(fator, 2)
                                            detRubrFer.fatorRubrSpecified = True
                                        End If
                                    End If
                                    ' Rounded to 2 places; the pension value below equals this
                                    ' rubric value.
                                    detRubrFer.vrRubr = Welralix.Sped.Esocial.Helpers.ConvDec(valor, 2)
                                    If temPensaoAlim Then
                                        detRubrFer.penAlim = New List(Of TPensaoAlim)()
                                        If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then
                                            penAlim = ObterBenefPenAlim(beneficiarios)
                                            If penAlim IsNot Nothing Then
                                                tpPenAlim = New TPensaoAlim()
                                                tpPenAlim.cpfBenef = Welralix.Sped.Esocial.Helpers.ConvStr(penAlim.Cpf)
                                                If DataHora.TemData(penAlim.Nascimento) Then
                                                    tpPenAlim.dtNasctoBenef = penAlim.Nascimento
                                                    tpPenAlim.dtNasctoBenefSpecified = True
                                                End If
                                                tpPenAlim.nmBenefic = Welralix.Sped.Esocial.Helpers.ConvStr(penAlim.Nome)
                                                tpPenAlim.vlrPensao = Welralix.Sped.Esocial.Helpers.ConvDec(CDec(hist("Valor")), 2)
                                                detRubrFer.penAlim.Add(tpPenAlim)
                                            End If
                                        End If
                                    End If
                                    lstDetRubrFer.Add(detRubrFer)
                                End If
                            End If
                    End Select
                    hist.MoveNext()
                Loop
            Else
                ' Without a vacation payroll, up to five rubrics are rebuilt: vacation, one third,
                ' abono, IRRF and INSS, each coded from MonitorCodigos. The 13th amount enters
                ' vrLiq above but gets no rubric here.
                Dim i As Integer

                For i = 1 To 5
                    valor = 0

                    Select Case i
                        Case 1
                            If CDec(funcFer.FieldVal("UltPerFerValFerias")) > 0 Then
                                ' The code is read from the current MonitorCodigos row, as are the
                                ' four below.
                                codigo = mMonC.FieldVal("CodFerias")
                                valor = CDec(funcFer.FieldVal("UltPerFerValFerias"))
                            End If
                        Case 2
                            If CDec(funcFer.FieldVal("UltPerFerVal1Terco")) > 0 Then
                                codigo = mMonC.FieldVal("CodFeriasTerco")
                                valor = CDec(funcFer.FieldVal("UltPerFerVal1Terco"))
                            End If
                        Case 3
                            If CDec(funcFer.FieldVal("UltPerFerValAbono")) > 0 Then
                                codigo = mMonC.FieldVal("CodAbonoPec")
                                valor = CDec(funcFer.FieldVal("UltPerFerValAbono"))
                            End If
                        Case 4
                            If CDec(funcFer.FieldVal("UltPerFerIRRFDesconto")) > 0 Then
                                codigo = mMonC.FieldVal("CodIRRFFer")
                                valor = CDec(funcFer.FieldVal("UltPerFerIRRFDesconto"))
                            End If
                        Case 5
                            If CDec(funcFer.FieldVal("UltPerFerINSSDesconto")) > 0 Then
                                codigo = mMonC.FieldVal("CodINSSFer")
                                valor = CDec(funcFer.FieldVal("UltPerFerINSSDesconto"))
                            End If
                    End Select

                    ' Amounts of zero or less are skipped, so a codigo left from an earlier pass
                    ' is never sent.
                    If valor = 0 Then Continue For

                    detRubrFer = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFerDetRubrFer()
                    detRubrFer.codRubr = CStr(codigo)
                    detRubrFer.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                    detRubrFer.vrRubr = Welralix.Sped.Esocial.Helpers.ConvDec(valor, 2)
                    lstDetRubrFer.Add(detRubrFer)
                Next
            End If

            ' Nothing is added when there is neither a rubric nor a net value.
            If lstDetRubrFer.Count = 0 And vrLiq = 0 Then Return

            detPgtoFer = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFer()

            ' Category and matrícula come from the loaded link, and the start date and day count
            ' from the vacation row.
            detPgtoFer.codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))
            detPgtoFer.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
            detPgtoFer.dtIniGoz = funcFer.FieldVal("UltPerFerIni")
            detPgtoFer.qtDias = funcFer.FieldVal("UltPerFerDias")
            detPgtoFer.vrLiq = vrLiq
            detPgtoFer.detRubrFer = lstDetRubrFer
            If infoPgto.detPgtoFer Is Nothing Then
                infoPgto.detPgtoFer = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoFer)()
            End If
            infoPgto.detPgtoFer.Add(detPgtoFer)
        End Sub

        ''' <summary>
        ''' Sums the previous-payroll rows into IRRF bases by incidence code and adds them, per
        ''' worker category, as a detPgtoAnt under infoPgto.
        ''' </summary>
        Private Sub InfoPgto_DetPgtoAnt(ByRef infoPgto As eSocialEvtPgtosIdeBenefInfoPgto, folha As IRecordset)
            Dim lstInfoPgtoAnt As List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt)
            Dim codigo As Integer
            Dim tpBase As Integer
            ' Indexed directly by the incidence code, so CInc has to yield 0 to 99. A code outside
            ' that range raises IndexOutOfRangeException.
            Dim bases(99) As Decimal
            Dim infoPgtoAnt As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt
            Dim detPgtoAnt As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAnt
            Dim codCateg As String

            lstInfoPgtoAnt = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt)()
            folha.MoveFirst()
            Do Until folha.EOF
                codigo = folha.FieldVal("Codigo")
                ' The incidence is read from the Eventos column joined into the same row.
                tpBase = RubricasHelper.CInc(folha.FieldVal("CodIncidIrrf"))
                Select Case tpBase
                    ' For bases 11 to 15, codes below 160 add and codes 160 and up subtract.
                    ' Example: code 10 at 2,000.00 and code 200 at 150.00, both with incidence 11,
                    ' give base 11 = 1,850.00.
                    Case 11 To 15
                        If codigo < 160 Then
                            bases(tpBase) = bases(tpBase) + CDec(folha.FieldVal("Valor"))
                        Else
                            bases(tpBase) = bases(tpBase) - CDec(folha.FieldVal("Valor"))
                        End If
                    Case Else
                        ' Other incidences always add, whatever the code.
                        bases(tpBase) = bases(tpBase) + CDec(folha.FieldVal("Valor"))
                End Select
                folha.MoveNext()
            Loop

            ' Only bases 11 to 95 with a positive total are sent; totals of zero or below are
            ' dropped.
            For tpBase = 11 To 95
                If bases(tpBase) > 0 Then
                    infoPgtoAnt = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt()
                    infoPgtoAnt.tpBcIRRF = CStr(tpBase)
                    infoPgtoAnt.vrBcIRRF = Welralix.Sped.Esocial.Helpers.ConvDec(bases(tpBase), 2)
                    lstInfoPgtoAnt.Add(infoPgtoAnt)
                End If
            Next

            If lstInfoPgtoAnt.Count = 0 Then Return

            ' Entries are merged by category. Example: two links of one category with base 11 at
            ' 1,000.00 and 500.00 give one detPgtoAnt with base 11 at 1,500.00, while different
            ' categories stay separate.
            detPgtoAnt = Nothing
            codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))
            If infoPgto.detPgtoAnt Is Nothing Then
                infoPgto.detPgtoAnt = New List(Of eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAnt)()
            Else
                detPgtoAnt = infoPgto.detPgtoAnt.Find(Function(pagtoAnt) pagtoAnt.codCateg = codCateg)
            End If
            If detPgtoAnt Is Nothing Then
                detPgtoAnt = New eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAnt()
                detPgtoAnt.codCateg = codCateg
                ' The new list is attached as built, so a later merge for the same category
                ' changes it in place.
                detPgtoAnt.infoPgtoAnt = lstInfoPgtoAnt
                infoPgto.detPgtoAnt.Add(detPgtoAnt)
            Else
                For Each novoAnt As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt In lstInfoPgtoAnt
                    Dim existenteAnt As eSocialEvtPgtosIdeBenefInfoPgtoDetPgtoAntInfoPgtoAnt = detPgtoAnt.infoPgtoAnt.Find(Function(ant) ant.tpBcIRRF = novoAnt.tpBcIRRF)
                    If existenteAnt Is Nothing Then
                        detPgtoAnt.infoPgtoAnt.Add(novoAnt)
                    Else
                        ' A base already present is added to rather than listed twice.
                        existenteAnt.vrBcIRRF = existenteAnt.vrBcIRRF + novoAnt.vrBcIRRF
                    End If
                Next
            End If
        End Sub

        ''' <summary>
        ''' One alimony beneficiary row from BenPensao.
        ''' </summary>
        Private Class PenAlimBenef
            ''' <summary>
            ''' Filled from CpfPensionista, NomePensionista and DtNascimento.
            ''' </summary>
            Public Property Cpf As String
            Public Property Nome As String
            Public Property Nascimento As Date
        End Class

        ''' <summary>
        ''' Loads the worker, documents, FuncionarioFolha, company and current-month company rows
        ''' for funcId, and sets the regime flags. Returns False only when Funcionarios has no row
        ''' for that id.
        ''' </summary>
        Private Function CarregarTabelasFunc(funcId As Integer) As Boolean
            ' Cached by id, so asking for the worker already loaded returns True without querying
            ' again.
            If mFuncId = funcId Then Return True

            ' Set before querying; every query below, and the later HistFolha, FuncionarioFerias
            ' and BenPensao queries, filter by it.
            mFuncId = funcId

            mFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {mFuncId}", True, Nothing)
            If mFunc.RecordCount = 0 Then Return False

            mFuncDocs = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {mFuncId}", True, Nothing)
            mFuncF = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioFolha WHERE FuncionarioID = {mFuncId} ORDER BY Codigo", True, Nothing)
            ' Company rows follow the worker's Empresa column, so links under different company
            ' codes read their own regime and payment dates.
            mEmp = MyApp.db.ExecuteDataSet($"SELECT * FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)
            mEmpMes = MyApp.db.ExecuteDataSet($"SELECT * FROM EmpresaMesCorrente WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)

            ' A carrier, by either category field, never counts as cash regime even when the
            ' company does.
            mFuncCarreteiro = CStr(mFunc.FieldVal("CategoriaTrabalhador")) = mcCatTrab_TransAutonomoContribRem OrElse CInt(mFunc.FieldVal("CategTrabalhadorEsocial")) = mcCatTrab_TransAutonomoEsocial
            mEmpresaRegimeCaixa = CBool(mEmp.FieldVal("RegCaixa"))
            ' Example: RegCaixa true and CategoriaTrabalhador 15 give mEmpresaRegimeCaixa True but
            ' mFuncRegimeCaixa False.
            mFuncRegimeCaixa = mEmpresaRegimeCaixa And mFuncCarreteiro = False

            Return True
        End Function

        ''' <summary>
        ''' Caps the payment date at the termination date, when one is set.
        ''' </summary>
        Private Function DtPagtoVerificandoDesligamento(dtPagto As Date) As Date
            Dim dtDesligamento As Date

            dtDesligamento = mFunc.FieldVal("DataRescisao")
            ' Example: a payment on day 10 of the next month after a termination on day 25 returns
            ' the termination date. With no termination date, or a payment on or before it,
            ' dtPagto comes back unchanged.
            If DataHora.TemData(dtDesligamento) AndAlso dtPagto > dtDesligamento Then Return dtDesligamento

            Return dtPagto
        End Function

        ''' <summary>
        ''' Fills the queue from BenPensao only when it is empty. Returns Nothing when the worker
        ''' has no beneficiary.
        ''' </summary>
        Private Function ObterBenefPenAlim(beneficiarios As Queue(Of PenAlimBenef)) As PenAlimBenef
            ' Refills from BenPensao in BenPensaoID order whenever the queue is empty, which makes
            ' the beneficiaries repeat in turn.
            If beneficiarios.Count = 0 Then
                Dim benefs As AdoNetRecordset

                benefs = MyApp.db.ExecuteDataSet("SELECT * FROM BenPensao" &
                                                 String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
                                                 " ORDER BY BenPensaoID", True, Nothing)
                If benefs.RecordCount = 0 Then Return Nothing

                Dim benef As PenAlimBenef
                Do Until benefs.EOF
                    benef = New PenAlimBenef()
                    benef.Cpf = benefs("CpfPensionista")
                    benef.Nome = benefs("NomePensionista")
                    ' Nascimento is checked later with DataHora.TemData before it is sent.
                    benef.Nascimento = benefs("DtNascimento")
                    beneficiarios.Enqueue(benef)
                    benefs.MoveNext()
                Loop
            End If
            Return beneficiarios.Dequeue()
        End Function

    End Class
End Namespace
