' Builds one termination event per filtered employee and hands each one to the batch manager for
' non-periodic events. GerarXml walks the filter, and GerarRegistro loads that employee's records
' into shared fields and fills the event tree. It then calls VerbasResc, which goes through
' PagamentosEfetuados and Pagamento into PagamentoDetalhes or PagamentoAnteriorDetalhes to add the
' payment demonstratives. These helpers read the fields GerarRegistro loaded, so they only work
' after it has run for the current item. Each new item overwrites those fields.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml2299
    Inherits XmlEventoBase

    ''' <summary>
    ''' Per-employee state is loaded by GerarRegistro and read by the payment helpers. The next item
    ''' overwrites it, so it is valid only while one event is being built.
    ''' </summary>
    Private mFuncId As Integer
    Private mFunc As IRecordset
    Private mEmpr As IRecordset
    Private mHistRescisao As IRecordset
    Private mFuncDocs As IRecordset
    Private mEvtos As IRecordset
    Private mMonC As IRecordset
    ''' <summary>
    ''' Set by GerarRegistro from the dismissal code and the termination month. When False,
    ''' VerbasResc returns at once and no verbasResc group is emitted.
    ''' </summary>
    Private mDeveInformarVerbasRescisorias As Boolean
    ''' <summary>
    ''' Set by VerbasResc and read by PagamentosEfetuados to decide whether a dissidio demonstrative
    ''' is added after the rescission one.
    ''' </summary>
    Private mTemDissidioNoMes As Boolean
    
    ''' <summary>
    ''' Root object of the event being built. GerarRegistro replaces it for every item before
    ''' passing it to the batch manager.
    ''' </summary>
    Private mEvt As S2299.eSocial

    ''' <summary>
    ''' An empty filter sets the message and returns False before any batch manager exists.
    ''' Otherwise items are processed in filter order, and the first failing item stops the loop
    ''' while earlier events stay added.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum desligamento para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)
        For Each item As ItemFiltro In mGuia.Filtro
            If Not GerarRegistro(item) Then Return False
        Next

        Return True
    End Function

    ''' <summary>
    ''' Returns False when the employee row is missing, or when verbas are required but the
    ''' termination month has no rescission payroll rows.
    ''' </summary>
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        mFuncId = item.IdRegistroWelralix
        mFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {mFuncId}", True)
        If mFunc.RecordCount = 0 Then Return False

        ' Val of the code's text gives 0 for non-numeric content, and 0 is not in the list, so
        ' such rows keep verbas required.
        Dim rMotDeslig As Double = Val(CStr(mFunc.FieldVal("CodMotDeslig")))
        If rMotDeslig = 11 OrElse rMotDeslig = 12 OrElse rMotDeslig = 13 OrElse rMotDeslig = 25 OrElse rMotDeslig = 28 OrElse rMotDeslig = 29 OrElse rMotDeslig = 30 OrElse rMotDeslig = 34 OrElse rMotDeslig = 36 Then
            mDeveInformarVerbasRescisorias = False
        Else
            mDeveInformarVerbasRescisorias = True
        End If

        ' The comparison is on year-month only. A termination in the same month the employer
        ' started periodic events still keeps verbas required, while any earlier month disables
        ' them whatever the code.
        If DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) < DataHora.AnoMes(mGuia.Empregador.DtInicioEsocialPeriodicos) Then
            mDeveInformarVerbasRescisorias = False
        End If

        ' Rescission payroll rows for the termination month are joined with Eventos to carry type,
        ' nature and IRRF incidence, ordered by code. The same recordset feeds the pension scan,
        ' the intermittent days, the rescission demonstrative and the dissidio demonstrative.
        mHistRescisao = MyApp.db.ExecuteDataSet($"SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.CodIncidIrrf FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
                                   $" WHERE h.FuncionarioID = {mFuncId}" &
                                   $" AND {DbHelper.AnoMesToDbString("h.DataCalculo", DataHora.AnoMes(mFunc.FieldVal("DataRescisao")), "=")}" &
                                   $" AND h.TipoFolha = {CInt(TipoFolha.Rescisao)}" &
                                   $" ORDER BY h.Codigo", True)
        ' Zero rows are accepted only when verbas will not be reported.
        If mHistRescisao.RecordCount = 0 AndAlso mDeveInformarVerbasRescisorias Then Return False

        mFuncDocs = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {mFuncId}", True)
        mEmpr = MyApp.db.ExecuteDataSet($"SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True)
        ' mMonC is read only at its current row for the configured rubric codes (saldo, IRRF,
        ' FGTS, 13th and others). mEvtos is searched by code wherever an event's Tipo or Indice is
        ' needed.
        mEvtos = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True)
        mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True)

        ' The receipt number is filled only for retifications. Original events keep nrRecibo as
        ' Nothing.
        Dim indRetif As IndiceRetificacao = IndiceRetificacao.Original
        Dim nrReciboEvento As String = Nothing
        If item.Retificacao Then
            indRetif = IndiceRetificacao.Retificacao
            nrReciboEvento = item.NrReciboEvento
        End If

        ' CriarDbEvento must run before the event Id is assigned, because the Id is read from
        ' mGuia.DbEvento.
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True, FuncHelper.DescRetif(indRetif)), Helpers.ConvDtPeriodo(mFunc.FieldVal("DataRescisao")), 0, 0)

        mEvt = New S2299.eSocial
        mEvt.evtDeslig = New S2299.eSocialEvtDeslig
        mEvt.evtDeslig.Id = mGuia.DbEvento.IdEvento
        mEvt.evtDeslig.ideEvento = New S2299.TIdeEveTrab
        mEvt.evtDeslig.ideEvento.indRetif = indRetif
        mEvt.evtDeslig.ideEvento.nrRecibo = nrReciboEvento
        mEvt.evtDeslig.ideEvento.tpAmb = IdeEvento.Ambiente
        mEvt.evtDeslig.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        mEvt.evtDeslig.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        mEvt.evtDeslig.ideEmpregador = New S2299.TEmpregador
        mEvt.evtDeslig.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        mEvt.evtDeslig.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
        mEvt.evtDeslig.ideVinculo = New S2299.TIdeVinculoNisObrig
        mEvt.evtDeslig.ideVinculo.cpfTrab = Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))
        mEvt.evtDeslig.ideVinculo.nisTrab = FuncHelper.NisTrabalhador(mFunc, mFuncDocs)
        mEvt.evtDeslig.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
        mEvt.evtDeslig.infoDeslig = New S2299.eSocialEvtDesligInfoDeslig
        mEvt.evtDeslig.infoDeslig.mtvDeslig = Helpers.ConvStr(mFunc.FieldVal("CodMotDeslig"))
        mEvt.evtDeslig.infoDeslig.dtDeslig = mFunc.FieldVal("DataRescisao")
        Dim codMot As Integer = Val(mEvt.evtDeslig.infoDeslig.mtvDeslig)
        ' indPagtoAPI is true only when a notice date exists, is on or after the termination date,
        ' and the numeric code is 2 or 3. Only then is the projected end date filled and marked as
        ' specified.
        If DataHora.TemData(mFunc.FieldVal("DataAvisoPrevio")) AndAlso CDate(mFunc.FieldVal("DataAvisoPrevio")) >= CDate(mFunc.FieldVal("DataRescisao")) AndAlso (codMot = 2 OrElse codMot = 3) Then
            mEvt.evtDeslig.infoDeslig.indPagtoAPI = Helpers.ConvBool(True)
            mEvt.evtDeslig.infoDeslig.dtProjFimAPI = mFunc.FieldVal("DataAvPrevIndenizProjetado")
            mEvt.evtDeslig.infoDeslig.dtProjFimAPISpecified = True
        Else
            mEvt.evtDeslig.infoDeslig.indPagtoAPI = Helpers.ConvBool(False)
        End If
        ' pensAlim stays 0 unless a termination row is a pension rubric. The first match sets 2
        ' with its value and ends the scan, so any later pension row is not used. The cursor is
        ' left on that row, but the helpers below reposition it with MoveFirst or FindFirst.
        mEvt.evtDeslig.infoDeslig.pensAlim = 0
        mHistRescisao.MoveFirst()
        Do While Not mHistRescisao.EOF
            If RubricasHelper.IsPensaoAliment(mHistRescisao.FieldVal("Codigo"), mMonC) Then
                mEvt.evtDeslig.infoDeslig.pensAlim = 2
                mEvt.evtDeslig.infoDeslig.vrAlim = Helpers.ConvDec(mHistRescisao.FieldVal("Valor"), 2)
                mEvt.evtDeslig.infoDeslig.vrAlimSpecified = True
                Exit Do
            End If
            mHistRescisao.MoveNext()
        Loop

        ' The match is on the field's text, so only the exact string "10" adds the death
        ' certificate number.
        Select Case CStr(mFunc.FieldVal("CodMotDeslig"))
            Case "10"
                mEvt.evtDeslig.infoDeslig.nrCertObito = Helpers.ConvStr(mFunc.FieldVal("NrCertidaoObito"))
        End Select

        mEvt.evtDeslig.infoDeslig.indCumprParc = mFunc.FieldVal("CumprimentoAvisoPrevio")

        ' For category 111, the intermittent days need the configured saldo code in both the
        ' termination rows and Eventos. The second FindFirst positions mEvtos so its Tipo can be
        ' read. If either search fails, qtdDiasInterm stays unspecified.
        If CShort(mFunc.FieldVal("CategTrabalhadorEsocial")) = 111 Then
            If mHistRescisao.FindFirst($"Codigo = {mMonC.FieldVal("CodSaldoSal")}") AndAlso mEvtos.FindFirst($"Codigo = {mMonC.FieldVal("CodSaldoSal")}") Then
                mEvt.evtDeslig.infoDeslig.qtdDiasInterm = FuncHelper.ConvUnidadesParaDias(mFunc.FieldVal("TipoSalario"), mFunc.FieldVal("HorasMes"), mEvtos.FieldVal("Tipo"), mHistRescisao.FieldVal("Unidades"))
                mEvt.evtDeslig.infoDeslig.qtdDiasIntermSpecified = True
            End If
        End If

        ' For these codes the succession group is always created with tpInscSuc 1. The CNPJ comes
        ' from the latest 'S' transfer, and when no transfer exists cnpjSucessora stays Nothing
        ' while the group is still emitted.
        Select Case CStr(mFunc.FieldVal("CodMotDeslig"))
            Case "11", "12", "13", "25", "28", "29", "30"
                Dim emprSuccessoraCnpj As String = Nothing

                Dim dt As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistTransferencias" &
                                                                    $" WHERE FuncionarioID = {mFuncId}" &
                                                                    " AND TipoTransf = 'S'" &
                                                                    " ORDER BY DtTransf DESC", True)
                If dt.RecordCount > 0 Then
                    emprSuccessoraCnpj = dt("NrInscricaoExterno")
                End If
                mEvt.evtDeslig.infoDeslig.sucessaoVinc = New S2299.eSocialEvtDesligInfoDesligSucessaoVinc
                mEvt.evtDeslig.infoDeslig.sucessaoVinc.tpInscSuc = 1
                mEvt.evtDeslig.infoDeslig.sucessaoVinc.cnpjSucessora = emprSuccessoraCnpj
        End Select

        ' Must run after the recordsets above are loaded, since every payment helper reads them.
        VerbasResc()

        mGuia.GerenciadorLote.AdicionarEvento(mEvt, mGuia.DbEvento)

        Return True
    End Function

    ''' <summary>
    ''' Creates verbasResc, lets PagamentosEfetuados add demonstratives, then either drops the whole
    ''' group when none was added or adds infoMV for employees with multiple links.
    ''' </summary>
    Private Sub VerbasResc()
        If Not mDeveInformarVerbasRescisorias Then Return

        mEvt.evtDeslig.infoDeslig.verbasResc = New S2299.eSocialEvtDesligInfoDesligVerbasResc

        ' True only when the dissidio option is on and the agreement's year-month equals the
        ' current competence.
        mTemDissidioNoMes = Opções.Dissidio.TemDissidio AndAlso DataHora.AnoMes(Opções.Dissidio.DtAcordoColetivo) = MyApp.Competencia.AnoMes

        PagamentosEfetuados()
        ' Both the list and the group are cleared so that an empty verbasResc is not serialized.
        If mEvt.evtDeslig.infoDeslig.verbasResc.dmDev.Count = 0 Then
            mEvt.evtDeslig.infoDeslig.verbasResc.dmDev = Nothing
            mEvt.evtDeslig.infoDeslig.verbasResc = Nothing
        Else
            If FuncHelper.TemMultiplosVinculos(mFunc.FieldVal("Ocorrencia")) Then
                mEvt.evtDeslig.infoDeslig.verbasResc.infoMV = New S2299.eSocialEvtDesligInfoDesligVerbasRescInfoMV
                mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.indMV = mFunc.FieldVal("IndicadorMultiplosVinculos")

                ' Each other-employer row, ordered by inscription type and number, becomes one
                ' remunOutrEmpr entry. No rows leaves an empty list.
                Dim outrosv As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {mFuncId} ORDER BY TpInscricao, NrInscricao", True)

                mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.remunOutrEmpr = New List(Of S2299.TRemunOutrasEmpresas)
                Dim remun As S2299.TRemunOutrasEmpresas
                Do While Not outrosv.EOF
                    remun = New S2299.TRemunOutrasEmpresas
                    remun.tpInsc = outrosv("TpInscricao")
                    remun.nrInsc = Helpers.ConvStr(outrosv("NrInscricao"))
                    remun.codCateg = FuncHelper.CodCategArquivo(outrosv("CodCategTrab"))
                    remun.vlrRemunOE = Helpers.ConvDec(outrosv("ValorRemuneracao"), 2)
                    mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.remunOutrEmpr.Add(remun)
                    outrosv.MoveNext()
                Loop
            End If
        End If
    End Sub

    ''' <summary>
    ''' The 13th-salary payrolls are queried for the current competence, not the termination month,
    ''' and each non-empty one becomes a demonstrative. The rescission demonstrative is always
    ''' attempted next, then the dissidio one when flagged. This order is the order of dmDev.
    ''' </summary>
    Private Sub PagamentosEfetuados()
        mEvt.evtDeslig.infoDeslig.verbasResc.dmDev = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev)

        Dim tp As TipoFolha
        ' Iterates every TipoFolha value numerically between the two bounds, inclusive.
        For tp = TipoFolha.Sal13Parcela1 To TipoFolha.Sal13Parcela3
            Dim hist As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.CodIncidIrrf FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
                                       $" WHERE h.FuncionarioID = {mFuncId}" &
                                       $" AND {DbHelper.AnoMesToDbString("h.DataCalculo", MyApp.Competencia.AnoMes, "=")}" &
                                       $" AND h.TipoFolha = {CInt(tp)}" &
                                       " ORDER BY h.Codigo", True)
            If hist.RecordCount = 0 Then
                Continue For
            Else
                If tp = TipoFolha.Adiantamento AndAlso Not hist.FindFirst($"Codigo = {295}") Then
                    Continue For
                End If
                Pagamento(tp, hist)
            End If
        Next

        tp = TipoFolha.Rescisao
        Pagamento(tp, mHistRescisao)

        If mTemDissidioNoMes Then
            tp = TipoFolha.Dissidio
            ' The dissidio demonstrative reuses the rescission rows. PagamentoAnteriorDetalhes
            ' keeps only the codes configured as dissidio rubrics.
            Pagamento(tp, mHistRescisao)
        End If
    End Sub

    ''' <summary>
    ''' Identifies the demonstrative by payroll type and routes dissidio to the earlier-period
    ''' builder and all other types to the current-period one. Both builders reset their list to
    ''' Nothing when nothing survives, so a demonstrative with neither group is discarded.
    ''' </summary>
    Private Sub Pagamento(tpFolha As TipoFolha, folha As IRecordset)
        Dim dmDev As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev
        dmDev.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, Nothing)
        Select Case tpFolha
            Case TipoFolha.Dissidio
                PagamentoAnteriorDetalhes(dmDev, tpFolha, folha)
            Case Else
                PagamentoDetalhes(dmDev, folha)
        End Select

        If dmDev.infoPerApur Is Nothing AndAlso dmDev.infoPerAnt Is Nothing Then
            dmDev = Nothing
        Else
            mEvt.evtDeslig.infoDeslig.verbasResc.dmDev.Add(dmDev)
        End If
    End Sub

    ''' <summary>
    ''' Builds a single establishment/lotação entry from the employee's company and department. Each
    ''' payroll row that passes the filters below becomes one detVerbas.
    ''' </summary>
    Private Sub PagamentoDetalhes(dmDev As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev, folha As IRecordset)
        dmDev.infoPerApur = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLot)
        Dim ideLot As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLot

        Dim tpInsc As SByte
        Dim nrInsc As String = Nothing
        Dim codLotacao As String = Nothing

        FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)
        ideLot.tpInsc = tpInsc
        ideLot.nrInsc = nrInsc
        ideLot.codLotacao = codLotacao

        ideLot.detVerbas = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotDetVerbas)

        folha.MoveFirst()
        Do While Not folha.EOF
            Dim codRubrica As Integer = folha.FieldVal("Codigo")
            Dim valor As Decimal = folha.FieldVal("Valor")
            ' Zero and negative values are never reported.
            If valor <= 0 Then
                GoTo ProximoRegistro
            End If

            If RubricasHelper.IsPensaoAliment(codRubrica, mMonC) Then
                GoTo ProximoRegistro
            End If

            ' The first matching Case wins. Code 1 is skipped. Code 307 hits its own empty Case
            ' and is kept despite being at least 270. Every other code of 270 or more is skipped.
            ' Below that, the IRRF and FGTS codes configured in mMonC are skipped.
            Select Case codRubrica
                Case 1
                    GoTo ProximoRegistro
                Case 307
                Case Is >= 270
                    GoTo ProximoRegistro
                Case 162, CShort(mMonC.FieldVal("CodIRRFAdiant")), CShort(mMonC.FieldVal("CodIRRF13")), CShort(mMonC.FieldVal("CodIRRFFer")), CShort(mMonC.FieldVal("CodIRRFPrevPriv")), CShort(mMonC.FieldVal("CodIRPL"))
                    GoTo ProximoRegistro
                Case CShort(mMonC.FieldVal("CodFGTSResc")), CShort(mMonC.FieldVal("CodFGTSAnt")), CShort(mMonC.FieldVal("CodFGTS13Sal")), CShort(mMonC.FieldVal("CodFGTS40Resc"))
                    GoTo ProximoRegistro
            End Select

            ' Rows whose IRRF incidence falls in these codes are not reported.
            Select Case RubricasHelper.CInc(folha.FieldVal("CodIncidIrrf"))
                Case 31 To 35, 51 To 55, 81, 82, 83
                    GoTo ProximoRegistro
            End Select

            ' The proportional 13th is reported net of row 307. For example, 1000 minus 300
            ' reports 700, while 1000 minus 1200 gives -200 and is skipped. The bookmark is
            ' restored because FindFirst moves the cursor, and MoveNext must continue from this
            ' row.
            If codRubrica = CShort(mMonC.FieldVal("Cod13Prop")) Then
                Dim bkmarkp13 = folha.Bookmark
                If folha.FindFirst($"Codigo = {307}") Then
                    valor -= folha.FieldVal("Valor")
                End If
                folha.Bookmark = bkmarkp13
                If valor <= 0 Then
                    GoTo ProximoRegistro
                End If
            End If

            Dim ide As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotDetVerbas
            ide.codRubr = codRubrica.ToString
            ide.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
            ' A quantity is reported only when Unidades is positive. It is converted using the
            ' event type and the employee's salary type.
            If CSng(folha.FieldVal("Unidades")) > 0 Then
                ide.qtdRubr = FuncHelper.ConvUnidadesParaDecimal(folha.FieldVal("TipoEvento"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"))
                ide.qtdRubrSpecified = True
            End If
            ide.vrRubr = Helpers.ConvDec(valor, 2)

            ideLot.detVerbas.Add(ide)
ProximoRegistro:
            folha.MoveNext()
        Loop

        ' When no row survived, infoPerApur goes back to Nothing so Pagamento discards the
        ' demonstrative, and the lotação extras below are not built.
        If ideLot.detVerbas.Count = 0 Then
            ideLot = Nothing
            dmDev.infoPerApur = Nothing
            Return
        End If

        ' Health-plan data is added only when the benefits database flag is set and a positive row
        ' with nature 9219 exists. Each plan found for the competence date becomes one entry.
        ' Dependents are listed only when the list is non-empty, and a Nothing list counts as
        ' none.
        If MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then   'Planos saude coletivo
            If folha.FindFirst("NatRubrica = 9219") AndAlso CDec(folha.FieldVal("Valor")) > 0 Then
                Dim planos = FuncOperadoraPlanoSaude.ObterPlanos(mFuncId, MyApp.Competencia.Data)
                If planos.Count > 0 Then
                    ideLot.infoSaudeColet = New List(Of S2299.TSaudeColDetOper)
                    For Each plano In planos
                        Dim op = New S2299.TSaudeColDetOper
                        op.cnpjOper = plano.CnpjOperadora
                        op.regANS = plano.RegistroAns
                        op.vrPgTit = Helpers.ConvDec(plano.ValorTitular, 2)
                        If plano.Dependentes?.Count > 0 Then
                            op.detPlano = New List(Of S2299.TSaudeColDetOperDetPlano)
                            For Each depe In plano.Dependentes
                                Dim det = New S2299.TSaudeColDetOperDetPlano
                                det.tpDep = depe.Tipo
                                det.cpfDep = depe.Cpf
                                det.nmDep = depe.Nome
                                det.dtNascto = depe.DtNascimento
                                det.vlrPgDep = Helpers.ConvDec(depe.Valor, 2)

                                op.detPlano.Add(det)
                            Next
                        End If
                        ideLot.infoSaudeColet.Add(op)
                    Next
                End If
            End If
        End If

        ' infoAgNocivo is always filled from Ocorrencia. infoSimples is added only when the
        ' employer's tax classification is "03".
        ideLot.infoAgNocivo = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoAgNocivo
        ideLot.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))
        If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
            ideLot.infoSimples = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeEstabLotInfoSimples
            ideLot.infoSimples.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
        End If

        dmDev.infoPerApur.Add(ideLot)
    End Sub

    ''' <summary>
    ''' Builds infoPerAnt as one agreement holding one period with one lotação. It returns without
    ''' creating it when the union month is outside 1 to 12 or the type is not dissidio. dtm is day
    ''' 1 of the union's month in the competence year; for example, month 5 gives the first day of
    ''' month 5 of that year.
    ''' </summary>
    Private Sub PagamentoAnteriorDetalhes(ByRef dmDev As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev, tpFolha As TipoFolha, folha As IRecordset) 
        Dim dtm As Date 'data do pagamento
        If tpFolha = TipoFolha.Dissidio Then 
            Dim sind As String = Nothing 
            Dim mes As SByte 
            FuncHelper.ObterInfoSind(mFunc.FieldVal("Sindicato"), mFunc.FieldVal("Empresa"), sind, mes) 
            ' Returning here leaves infoPerAnt as Nothing, so Pagamento drops the demonstrative.
            If mes < 1 OrElse mes > 12 Then Return 
            dtm = New Date(MyApp.Competencia.Ano, mes, 1) 
        End If

        ' Only dissidio maps to agreement type "A". Any other payroll type returns before the
        ' group exists.
        Dim tpAcConv As String = Nothing
        Select Case tpFolha
            Case TipoFolha.Dissidio
                tpAcConv = "A"
            Case Else
                Return
        End Select

        dmDev.infoPerAnt = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC)
        Dim ideADC As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC
        ideADC.dtAcConv = Opções.Dissidio.DtAcordoColetivo
        ideADC.tpAcConv = tpAcConv
        ideADC.compAcConv = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
        ideADC.dtEfAcConv = dtm
        ideADC.dsc = "Acordo Coletivo"

        ideADC.idePeriodo = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo)
        Dim idePeriodo = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo
        idePeriodo.perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)

        idePeriodo.ideEstabLot = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLot)
        Dim ideLot = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLot

        Dim tpInsc As SByte
        Dim nrInsc As String = Nothing
        Dim codLotacao As String = Nothing

        FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)
        ideLot.tpInsc = tpInsc
        ideLot.nrInsc = nrInsc
        ideLot.codLotacao = codLotacao

        ideLot.detVerbas = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotDetVerbas)

        folha.MoveFirst()
        Do While Not folha.EOF
            Dim codRubrica As Integer = folha.FieldVal("Codigo")

            Dim tipoFechamento = 0
            Dim codRubPrincFech = 0

            If tpFolha = TipoFolha.Dissidio Then
                ' Only rows whose code matches a configured dissidio month entry are reported. All
                ' other rescission rows are passed over.
                Dim dissidio = Opções.Dissidio.Meses.Find(Function(m) m.CodRubrica = codRubrica)
                If dissidio Is Nothing Then
                    GoTo ProximoRegistro
                Else
                    tipoFechamento = dissidio.Mes
                    codRubPrincFech = dissidio.CodRubrica
                End If
            End If

            ' Positions mEvtos on this row's code so ApurarQuantidade reads that event's Tipo and
            ' Indice.
            mEvtos.FindFirst($"Codigo = {codRubrica}")
            Dim ide As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotDetVerbas
            ide.codRubr = codRubrica
            ide.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)

            Dim qtd As Single = 0
            Dim fat As Single = 0
            ' The quantity is reported only when ApurarQuantidade returns True. The factor is
            ' added only when it is positive.
            If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"), qtd, fat) Then
                ide.qtdRubr = Helpers.ConvDec(qtd, 2)
                ide.qtdRubrSpecified = True
                If fat > 0 Then
                    ide.fatorRubr = Helpers.ConvDec(fat, 2)
                    ide.fatorRubrSpecified = True
                End If
            End If
            ' Unlike PagamentoDetalhes, values are reported without a positivity filter.
            ide.vrRubr = Helpers.ConvDec(folha.FieldVal("Valor"), 2)
            ideLot.detVerbas.Add(ide)
ProximoRegistro:
            folha.MoveNext()
        Loop

        ' With no matching rows, infoPerAnt goes back to Nothing and Pagamento discards the
        ' demonstrative.
        If ideLot.detVerbas.Count = 0 Then
            dmDev.infoPerAnt = Nothing
            Return
        End If

        ideLot.infoAgNocivo = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoAgNocivo
        ideLot.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))
        If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
            ideLot.infoSimples = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodoIdeEstabLotInfoSimples
            ideLot.infoSimples.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
        End If

        ' Entries are attached from the inside out: lotação into period, period into agreement,
        ' agreement into the demonstrative.
        idePeriodo.ideEstabLot.Add(ideLot)
        ideADC.idePeriodo.Add(idePeriodo)
        dmDev.infoPerAnt.Add(ideADC)
    End Sub

End Class
End Namespace
