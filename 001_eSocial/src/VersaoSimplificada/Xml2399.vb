' Builds one eSocial S2399 termination event for each employee in mGuia.Filtro and adds it to a
' batch of non-periodic events. GerarRegistro loads the employee and related rows into the module
' fields, creates the database event, and fills the identification, worker and termination blocks,
' including any alimony found on the termination sheet. VerbasResc then adds payment
' demonstratives through PagamentosEfetuados, Pagamento and PagamentoDetalhes, plus other-employer
' data when there are multiple bonds. Those helpers read state that GerarRegistro has already set
' (mFunc, mMonC, mHistRescisao, mEvt), so they only work when called after it for the same item.
Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada
Imports S2399 = Welralix.Sped.Esocial.VersaoSimplificada.S2399

Namespace VersaoSimplificada

''' <summary>
''' The fields below hold per-item state. Each GerarRegistro call overwrites them, and the
''' Verbas/Pagamento subs read them.
''' </summary>
Friend Class Xml2399
    Inherits XmlEventoBase

#Region " Atributos "
    '
    Private mFuncId As Integer
    Private mFunc As IRecordset
    Private mEmpr As IRecordset
    ''' <summary>
    ''' Payroll lines of the termination sheet for the termination month, joined with event
    ''' metadata. They are scanned first for alimony and then reused as the termination
    ''' demonstrative.
    ''' </summary>
    Private mHistRescisao As IRecordset
    Private mFuncDocs As IRecordset
    ''' <summary>
    ''' Configured codes (vacation, 13th proportional, FGTS variants) are read from the current row
    ''' of this table, which is never moved.
    ''' </summary>
    Private mMonC As IRecordset
    '
    Private mDeveInformarVerbasRescisorias As Boolean
    '
    Private mEvt As S2399.eSocial
    '
#End Region

    ''' <summary>
    ''' The batch manager must exist before any item is generated, because GerarRegistro adds each
    ''' finished event to mGuia.GerenciadorLote. An empty filter returns False with a message and
    ''' creates no batch.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
        '
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum desligamento para enviar."
            Return False
        End If
        '
        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)
        '
        For Each item As ItemFiltro In mGuia.Filtro
            ' The first item that fails stops generation. Events added to the batch for earlier
            ' items stay there.
            If Not GerarRegistro(item) Then
                '
                Return False
                '
            End If
            '
        Next
        '
        Return True
        '
    End Function

    Private Function GerarRegistro(
            ByVal item As ItemFiltro
        ) As Boolean
        '
        mFuncId = item.IdRegistroWelralix
        '
        mFunc = db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
        ' Every later query and field reads this row (DataRescisao, Empresa, category), so a
        ' missing employee is the only case that makes the item return False.
        If mFunc.RecordCount = 0 Then
            Return False
        End If
        '
        mHistRescisao = db.ExecuteDataSet(
            "SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.FeriasNatRubrica, " &
            "e.CodIncidContrPrevid FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
            String.Format(" WHERE h.FuncionarioID = {0}", mFuncId) &
            String.Format(" AND {0}", DbHelper.AnoMesToDbString("h.DataCalculo", DataHora.AnoMes(CDate(mFunc.FieldVal("DataRescisao"))), "=")) &
            String.Format(" AND h.TipoFolha = {0}", CInt(TipoFolha.Rescisao)) &
            " ORDER BY h.Codigo",
            True,
            Nothing
        )
        '
        mDeveInformarVerbasRescisorias = FolhaHelper.DeveInformarVerbasRescisorias(
            mFuncId,
            CShort(mFunc.FieldVal("CategTrabalhadorEsocial")),
            CStr(mFunc.FieldVal("CodMotDeslig")),
            CDate(mFunc.FieldVal("DataRescisao"))
        )
        '
        mFuncDocs = db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
        ' Only the tax classification is needed; it later decides whether infoSimples is written.
        mEmpr = db.ExecuteDataSet(String.Format("SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {0}", mFunc.FieldVal("Empresa")), True, Nothing)
        mMonC = db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)
        '
        Dim indRetif As IndiceRetificacao = IndiceRetificacao.Original
        Dim nrRecibo As String = Nothing
        If item.Retificacao Then
            indRetif = IndiceRetificacao.Retificacao
            nrRecibo = item.NrReciboEvento
        End If
        '
        mGuia.CriarDbEvento(
            item.IdRegistroWelralix,
            FuncHelper.DescRegistro(mFunc, True, FuncHelper.DescRetif(indRetif)),
            Helpers.ConvDtPeriodo(CDate(mFunc.FieldVal("DataRescisao"))),
            0,
            0
        )
        '
        mEvt = New S2399.eSocial

        ' A fresh event object is built for every item, replacing the previous item's mEvt.
        mEvt.evtTSVTermino = New S2399.eSocialEvtTSVTermino

        ' The Id comes from the database event created just above, so CriarDbEvento must run
        ' before this.
        mEvt.evtTSVTermino.Id = mGuia.DbEvento.IdEvento

        mEvt.evtTSVTermino.ideEvento = New S2399.T_ideEvento_trab_indGuia
        mEvt.evtTSVTermino.ideEvento.indRetif = CSByte(indRetif)
        mEvt.evtTSVTermino.ideEvento.nrRecibo = nrRecibo
        mEvt.evtTSVTermino.ideEvento.tpAmb = IdeEvento.Ambiente
        mEvt.evtTSVTermino.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        mEvt.evtTSVTermino.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

        mEvt.evtTSVTermino.ideEmpregador = New S2399.T_ideEmpregador
        mEvt.evtTSVTermino.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        mEvt.evtTSVTermino.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        mEvt.evtTSVTermino.ideTrabSemVinculo = New S2399.T_ideTrabSemVinculo
        ' The CPF comes from the current row of the documents recordset.
        mEvt.evtTSVTermino.ideTrabSemVinculo.cpfTrab = Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))
        '
        If FuncHelper.TrabalhadorComVinculo(CShort(mFunc.FieldVal("CategTrabalhadorEsocial"))) OrElse
            Not String.IsNullOrEmpty(CStr(mFunc.FieldVal("MatriculaEsocial"))) Then
            '
            mEvt.evtTSVTermino.ideTrabSemVinculo.matricula = FuncHelper.MatriculaTrabalhador(mFunc)
            '
        Else
            '
            mEvt.evtTSVTermino.ideTrabSemVinculo.codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))
            '
        End If
        '
        mEvt.evtTSVTermino.infoTSVTermino = New S2399.eSocialEvtTSVTerminoInfoTSVTermino
        mEvt.evtTSVTermino.infoTSVTermino.dtTerm = CDate(mFunc.FieldVal("DataRescisao"))

        ' Category 721 gets an empty mtvDesligTSV; other categories leave it unset.
        Select Case CInt(mFunc.FieldVal("CategTrabalhadorEsocial"))
            Case 721
                mEvt.evtTSVTermino.infoTSVTermino.mtvDesligTSV = ""
        End Select

        Select Case CInt(mFunc.FieldVal("CategTrabalhadorEsocial"))
            ' For categories 201, 202 and 721, pensAlim starts at 0. It becomes 2 with vrAlim when
            ' an alimony code appears on the termination sheet. Other categories leave both unset.
            Case 201, 202, 721

                mEvt.evtTSVTermino.infoTSVTermino.pensAlim = 0

                ' Rewinds so the scan always starts at the first termination line.
                mHistRescisao.MoveFirst()
                While Not mHistRescisao.EOF
                    '
                    If RubricasHelper.IsPensaoAliment(
                        CShort(mHistRescisao.FieldVal("Codigo")), mMonC
                    ) Then
                        '
                        mEvt.evtTSVTermino.infoTSVTermino.pensAlim = 2
                        '
                        mEvt.evtTSVTermino.infoTSVTermino.vrAlim =
                            Helpers.ConvDec(CDec(mHistRescisao.FieldVal("Valor")), 2)

                        ' The Specified flag makes the serializer emit vrAlim. Only the first
                        ' alimony line found is reported, because the loop exits there.
                        mEvt.evtTSVTermino.infoTSVTermino.vrAlimSpecified = True
                        '
                        Exit While
                        '
                    End If
                    '
                    mHistRescisao.MoveNext()
                End While

        End Select
        '
        VerbasResc()
        ' The event joins the batch only after the verbas block is complete.
        mGuia.GerenciadorLote.AdicionarEvento(mEvt, mGuia.DbEvento)
        '
        Return True
        '
    End Function

    ''' <summary>
    ''' Does nothing when FolhaHelper judged that termination payments need not be reported.
    ''' Otherwise it collects the demonstratives and, for multiple bonds, lists the other employers.
    ''' </summary>
    Private Sub VerbasResc()
        '
        If Not mDeveInformarVerbasRescisorias Then
            '
            Return
            '
        End If
        '
        mEvt.evtTSVTermino.infoTSVTermino.verbasResc = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc
        '
        PagamentosEfetuados()

        ' If no payroll sheet produced a demonstrative, the whole verbasResc block is removed so
        ' it is not written empty.
        If mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev.Count = 0 Then

            mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev = Nothing
            mEvt.evtTSVTermino.infoTSVTermino.verbasResc = Nothing

            Return
        End If

        ' Multiple-bond data is added only when at least one demonstrative exists, since the code
        ' returns above otherwise.
        If FuncHelper.TemMultiplosVinculos(CStr(mFunc.FieldVal("Ocorrencia"))) Then

            mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV = New S2399.T_infoMV
            mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.indMV = CSByte(mFunc.FieldVal("IndicadorMultiplosVinculos"))

            ' One remunOutrEmpr entry is added per row, in order of inscription type and number. A
            ' freshly loaded recordset needs no MoveFirst.
            Dim rstMV As AdoNetRecordset = db.ExecuteDataSet(
                String.Format("SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {0} ORDER BY TpInscricao, NrInscricao", mFuncId),
                True,
                Nothing
            )

            mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.remunOutrEmpr = New List(Of S2399.T_infoMVRemunOutrEmpr)

            While Not rstMV.EOF
                Dim item As New S2399.T_infoMVRemunOutrEmpr
                '
                item.tpInsc = CSByte(rstMV("TpInscricao"))
                item.nrInsc = Helpers.ConvStr(rstMV("NrInscricao"))
                item.codCateg = FuncHelper.CodCategArquivo(rstMV("CodCategTrab"))
                ' The remuneration is rounded to 2 decimals by ConvDec.
                item.vlrRemunOE = Helpers.ConvDec(CDec(rstMV("ValorRemuneracao")), 2)

                mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.remunOutrEmpr.Add(item)

                rstMV.MoveNext()
            End While

        End If
        '
    End Sub
    '
    Private Sub PagamentosEfetuados()
        '
        mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev)
        '
        For tpFolha As TipoFolha = TipoFolha.Sal13Parcela1 To TipoFolha.Sal13Sal  'Demais pagamentos
            '
            PagamentoHistorico(tpFolha)
            '
        Next tpFolha
        'Ferias
        Dim ferias As AdoNetRecordset = db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioFerias WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
        ' Demonstratives are appended in a fixed order: each payroll type from Sal13Parcela1 to
        ' Sal13Sal for the current competence, then vacation, then the termination sheet. Vacation
        ' is included only when its last payment falls in the competence month, and its lines are
        ' then selected by the vacation start date's year-month. Only the current
        ' FuncionarioFerias row is read.
        If DataHora.AnoMes(CDate(ferias("UltPerFerPagto"))) = MyApp.Competencia.AnoMes Then
            '
            PagamentoHistorico(TipoFolha.Ferias, CDate(ferias("UltPerFerIni")))
            '
        End If
        'Rescisao
        If mHistRescisao.RecordCount > 0 Then
            '
            Pagamento(TipoFolha.Rescisao, mHistRescisao)
            '
        End If
        '
    End Sub
    '
    Private Sub PagamentoHistorico(
        ByVal tpFolha As TipoFolha,
        Optional ByVal dtCalculo As Date = #1/1/1900#
    )
        '
        Dim anoMes As Integer
        ' When TemData accepts dtCalculo, its year-month selects the history lines. Otherwise, as
        ' with the default argument, the competence's year-month is used.
        If DataHora.TemData(dtCalculo) Then
            '
            anoMes = DataHora.AnoMes(dtCalculo)
            '
        Else
            '
            anoMes = MyApp.Competencia.AnoMes
            '
        End If
        '
        'verifica se existe pagamento
        Dim rst As AdoNetRecordset = db.ExecuteDataSet(
            "SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.FeriasNatRubrica, " &
            "e.CodIncidContrPrevid FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
            String.Format(" WHERE h.FuncionarioID = {0}", mFuncId) &
            String.Format(" AND {0}", DbHelper.AnoMesToDbString("h.DataCalculo", anoMes, "=")) &
            String.Format(" AND h.TipoFolha = {0}", CInt(tpFolha)) &
            " ORDER BY h.Codigo",
            True,
            Nothing
        )
        ' With no lines there is nothing to report. An advance sheet is also skipped unless it
        ' contains code 295.
        If rst.RecordCount = 0 Then
            Return
        End If
        'Se for adiantameto, ver se tem pagto de salario
        If tpFolha = TipoFolha.Adiantamento AndAlso
            Not rst.FindFirst(String.Format("Codigo = {0}", 295)) Then
            '
            Return
            '
        End If
        'Verifica a origem do evento
        Dim tabRub As TabRubrica = TabRubrica.Geral
        ' A vacation sheet uses the vacation rubric table only when the configured CodFerias code
        ' is among its lines. The table choice changes where PagamentoDetalhes reads the nature
        ' from.
        If tpFolha = TipoFolha.Ferias Then
            If rst.FindFirst(String.Format("Codigo = {0}", CShort(mMonC.FieldVal("CodFerias")))) Then
                tabRub = TabRubrica.Ferias
            End If
        End If
        'Lança o pagamento
        Pagamento(tpFolha, rst, tabRub)
        '
    End Sub
    '
    Private Sub Pagamento(
            ByVal tpFolha As TipoFolha,
            ByVal folha As IRecordset,
            Optional ByVal tabelaRubrica As TabRubrica = TabRubrica.Geral
        )
        '
        Dim dmDev As New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev
        '
        dmDev.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, Nothing)
        '
        PagamentoDetalhes(dmDev, folha, tabelaRubrica)
        '
        If dmDev.ideEstabLot Is Nothing Then
            ' PagamentoDetalhes sets ideEstabLot to Nothing when no line qualified, so empty
            ' demonstratives are dropped here instead of being added to dmDev.
            dmDev = Nothing
            Exit Sub
        End If
        '
        mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev.Add(dmDev)
        '
    End Sub
    '
    Private Sub PagamentoDetalhes(
            ByVal dmDev As S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev,
            ByVal folha As IRecordset,
            Optional ByVal tabelaRubrica As TabRubrica = TabRubrica.Geral
        )
        '
        dmDev.ideEstabLot = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot)
        ' Every demonstrative gets a single establishment/lotation item. Its values come from the
        ' employee's company and department through FolhaHelper.IdeEstabLot.
        Dim item As New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot
        Dim tpInsc As SByte
        Dim nrInsc, codLotacao As String
        Dim empresa As Short
        Dim codCc As Integer
        '
        empresa = CShort(mFunc.FieldVal("Empresa"))
        codCc = CInt(mFunc.FieldVal("CodDepto"))
        '
        FolhaHelper.IdeEstabLot(empresa, codCc, tpInsc, nrInsc, codLotacao)
        '
        item.tpInsc = tpInsc
        item.nrInsc = nrInsc
        item.codLotacao = codLotacao
        '
        item.detVerbas = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas)

        ' Rewinds because the termination recordset may already have been scanned for alimony.
        folha.MoveFirst()
        '
        While Not folha.EOF
            Dim codEvt As Integer = CInt(folha.FieldVal("Codigo"))
            ' Zero or negative values are never reported.
            Dim valor As Decimal = CDec(folha.FieldVal("Valor"))
            '
            If valor <= 0 Then GoTo LOOP_NEXT
            '
            'Pensao alimenticia nao é rubrica de pagto
            If RubricasHelper.IsPensaoAliment(CShort(codEvt), mMonC) Then GoTo LOOP_NEXT
            '
            Dim natRubrica As Integer
            Dim codIncid As Integer
            '
            Select Case codEvt

                ' The first matching Case wins. Code 1 is dropped. Code 307 hits its own empty
                ' Case before "Is >= 270", so it is kept, while a code like 300 is dropped.
                Case 1

                    GoTo LOOP_NEXT

                Case 307

                Case Is >= 270

                    GoTo LOOP_NEXT

                ' Configured FGTS codes are dropped here, but only those below 270; higher ones
                ' were already skipped by the previous Case.
                Case CShort(mMonC.FieldVal("CodFGTSResc")), CShort(mMonC.FieldVal("CodFGTSAnt")), CShort(mMonC.FieldVal("CodFGTS13Sal")), CShort(mMonC.FieldVal("CodFGTS40Resc"))

                    GoTo LOOP_NEXT

            End Select
            '
            If tabelaRubrica = TabRubrica.Ferias AndAlso CInt(folha.FieldVal("FeriasNatRubrica")) > 0 Then
                '
                natRubrica = CInt(folha.FieldVal("FeriasNatRubrica"))
                ' With the vacation table and a nonzero vacation nature, the incidence is forced
                ' to 0, so the incidence filter below never drops these lines.
                codIncid = 0
                '
            Else
                '
                natRubrica = CInt(folha.FieldVal("NatRubrica"))
                ' Otherwise the general nature is used, and the incidence code is converted by
                ' CInc.
                codIncid = RubricasHelper.CInc(folha.FieldVal("CodIncidContrPrevid"))
                '
            End If
            '
            Select Case codIncid

                ' Lines with incidence 25, 26 or 51 are dropped.
                Case 25, 26, 51
                    '
                    GoTo LOOP_NEXT

            End Select
            '
            Select Case natRubrica

                ' Lines with nature 1801 or 9220 are dropped.
                Case 1801, 9220

                    GoTo LOOP_NEXT

            End Select
            '
            If codEvt = CShort(mMonC.FieldVal("Cod13Prop")) Then
                '
                Dim bm As Object = folha.Bookmark

                ' The 13th proportional value is reduced by the code 307 line on the same sheet.
                ' For example, 1000 minus 400 reports 600, while 1000 minus 1200 gives -200 and
                ' the line is skipped. The 307 line is still reported on its own.
                If folha.FindFirst(String.Format("Codigo = {0}", CStr(307))) Then 'Procura adianto para deduzir dos 13os
                    '
                    valor = valor - CDec(folha.FieldVal("Valor"))
                    '
                End If
                ' FindFirst moves the cursor, so the saved bookmark restores the position and the
                ' loop continues from the current line.
                folha.Bookmark = bm
                'Continue se valor positivo
                If valor <= 0 Then GoTo LOOP_NEXT
                '
            End If
            '
            Dim detVerbas As New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas
            '
            detVerbas.codRubr = codEvt.ToString()
            ' The rubric code is the event code as text, and the table identifier depends on the
            ' table chosen for the sheet.
            detVerbas.ideTabRubr = RubricasHelper.IdeTabRubr(tabelaRubrica, codEvt)
            'Quantidade
            If CSng(folha.FieldVal("Unidades")) > 0 Then
                '
                detVerbas.qtdRubr = FuncHelper.ConvUnidadesParaDecimal(
                    CInt(folha.FieldVal("TipoEvento")),
                    CInt(mFunc.FieldVal("TipoSalario")),
                    CSng(folha.FieldVal("Unidades"))
                )
                ' A quantity is written only when Unidades is positive. It is converted using the
                ' event type and the employee's salary type.
                detVerbas.qtdRubrSpecified = True
                '
            End If
            '
            detVerbas.vrRubr = Helpers.ConvDec(valor, 2)
            '
            If DataHora.AnoMes(CDate(mFunc.FieldVal("DataRescisao"))) >= 202107 Then

                ' For terminations in year-month 202107 or later, indApurIR is written as 0.
                ' Earlier terminations omit it.
                detVerbas.indApurIR = 0
                detVerbas.indApurIRSpecified = True

            End If

            item.detVerbas.Add(detVerbas)
            '
LOOP_NEXT:  folha.MoveNext()
            '
        End While
        '
        If item.detVerbas.Count = 0 Then
            '
            item = Nothing
            '
            dmDev.ideEstabLot = Nothing
            ' With no qualifying lines, ideEstabLot becomes Nothing, which tells Pagamento to
            ' discard the demonstrative.
            Exit Sub
            '
        End If
        '
        If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then

            ' infoSimples is added only when the employer's classification is exactly "03", using
            ' the employee's substitution indicator.
            item.infoSimples = New S2399.T_infoSimples
            item.infoSimples.indSimples = CSByte(mFunc.FieldVal("IndSimplesContribSubst"))

        End If

        '
        dmDev.ideEstabLot.Add(item)
        '
    End Sub


End Class

End Namespace
