' Builds the termination event for workers without an employment bond for each filtered item and
' adds it to a batch of non-periodic events. GerarRegistro loads the employee, the
' termination-month rescission history, documents, the employer's tax classification and the code
' monitor into fields. VerbasResc, PagamentosEfetuados, Pagamento and PagamentoDetalhes then read
' those fields and mEvt, so they depend on GerarRegistro having filled them for the current item.
' Severance data is added only when the termination is on or after the employer's periodic start
' date and rescission rows exist, and the whole group is dropped when no demonstrative keeps any
' rubric.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml2399
	Inherits XmlEventoBase

	''' <summary>
	''' Per-item state, overwritten by GerarRegistro for each filter item; the helper subs read
	''' these fields instead of taking parameters.
	''' </summary>
	Private mFuncId As Integer
	Private mFunc As IRecordset
    Private mEmpr As IRecordset
    Private mHistRescisao As IRecordset
	Private mFuncDocs As IRecordset
	Private mMonC As IRecordset
	Private mDeveInformarVerbasRescisorias As Boolean

	Private mEvt As S2399.eSocial

	Public Sub New()
	End Sub

	Protected Overrides Function GerarXml() As Boolean
		' An empty filter only sets the message and returns False, before any batch manager is
		' created.
		If Me.mGuia.Filtro.Count = 0 Then
			Me.mGuia.MsgRotinaCriacaoXml = "Nenhum desligamento para enviar."
			Return False
		End If

        Me.mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosNaoPeriodicos)
		For Each item As ItemFiltro In Me.mGuia.Filtro
			' Processing stops at the first item whose employee row is missing; earlier items are
			' already in the batch.
			If Me.GerarRegistro(item) = False Then Return False
		Next

		Return True
	End Function

	Private Function GerarRegistro(item As ItemFiltro) As Boolean
		mFuncId = item.IdRegistroWelralix
		mFunc = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
		If mFunc.RecordCount = 0 Then Return False

		' Rescission payroll rows whose calculation date falls in the termination date's
		' year-month, joined to the event table for the type, nature and IRRF incidence used
		' later; ordered by code. They feed the alimony scan and become the last demonstrative.
		mHistRescisao = MyApp.db.ExecuteDataSet(
                $"SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.CodIncidIrrf FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
                $" WHERE h.FuncionarioID = {mFuncId}" &
                $" AND {DbHelper.AnoMesToDbString("h.DataCalculo", DataHora.AnoMes(CDate(mFunc.FieldVal("DataRescisao"))), "=")}" &
                $" AND h.TipoFolha = {CInt(TipoFolha.Rescisao)}" &
                $" ORDER BY h.Codigo", True, Nothing)

        ' Terminations before the employer's periodic start never report severance amounts; later
        ' ones do so only when rescission rows exist.
        If CDate(mFunc.FieldVal("DataRescisao")) < mGuia.Empregador.DtInicioEsocialPeriodicos Then
            mDeveInformarVerbasRescisorias = False
        Else
            mDeveInformarVerbasRescisorias = mHistRescisao.RecordCount > 0
        End If

        mFuncDocs = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", mFuncId), True, Nothing)

		' Only ClassificacaoTrib is read, later to decide whether infoSimples is filled.
		mEmpr = MyApp.db.ExecuteDataSet($"SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {mFunc.FieldVal("Empresa")}", True, Nothing)
		' The monitor row supplies the configured rubric codes (IRRF, FGTS, proportional 13th)
		' that PagamentoDetalhes compares against, and is passed to IsPensaoAliment.
		mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

		' Verifica se é retificação
		Dim Retif As IndiceRetificacao = IndiceRetificacao.Original
		Dim NrRec As String = Nothing
		' A rectification carries the item's receipt number; otherwise NrRec stays Nothing.
		If item.Retificacao Then
			Retif = IndiceRetificacao.Retificacao
			NrRec = item.NrReciboEvento
		End If

		' This must precede building mEvt, because the event Id is read from mGuia.DbEvento.
		Me.mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True, FuncHelper.DescRetif(Retif)), Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(CDate(mFunc.FieldVal("DataRescisao"))), Nothing, 0)


		mEvt = New S2399.eSocial()

		mEvt.evtTSVTermino = New S2399.eSocialEvtTSVTermino()
		mEvt.evtTSVTermino.Id = Me.mGuia.DbEvento.IdEvento
		mEvt.evtTSVTermino.ideEvento = New S2399.TIdeEveTrab()
		mEvt.evtTSVTermino.ideEvento.indRetif = Retif
		mEvt.evtTSVTermino.ideEvento.nrRecibo = NrRec
		mEvt.evtTSVTermino.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
		mEvt.evtTSVTermino.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
		mEvt.evtTSVTermino.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor
		mEvt.evtTSVTermino.ideEmpregador = New S2399.TEmpregador()
		mEvt.evtTSVTermino.ideEmpregador.tpInsc = Me.mGuia.Empregador.TipoInscricaoArquivo
		mEvt.evtTSVTermino.ideEmpregador.nrInsc = Me.mGuia.Empregador.NrInscricaoArquivo
		mEvt.evtTSVTermino.ideTrabSemVinculo = New S2399.eSocialEvtTSVTerminoIdeTrabSemVinculo()
		mEvt.evtTSVTermino.ideTrabSemVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))
		mEvt.evtTSVTermino.ideTrabSemVinculo.nisTrab = FuncHelper.NisTrabalhador(mFunc, mFuncDocs)
		mEvt.evtTSVTermino.ideTrabSemVinculo.codCateg = FuncHelper.CodCategArquivo(mFunc.FieldVal("CategTrabalhadorEsocial"))

		'--- infoTSVTermino ----------------------------------------------------------------------------------------
		' médico_residente  ==> Informar a data de término do programa de residência médica
		' médico_bolsista   ==> Informar a data de término do programa de bolsa de estágio e a data de desligamento
		' estagiário        ==> Informar a data de término do estágio
		' aprendiz          ==> Informar a data de término do contrato de aprendizagem
		' diretor_não_empregado ==> Informar a data de encerramento do mandato
		' autônomo, cooperado, dirigente_sindical  ==> Informar a data de encerramento da prestação de serviços ou a data de desligamento.
		mEvt.evtTSVTermino.infoTSVTermino = New S2399.eSocialEvtTSVTerminoInfoTSVTermino()
		' Same DataRescisao that selected the month of the rescission history.
		mEvt.evtTSVTermino.infoTSVTermino.dtTerm = mFunc.FieldVal("DataRescisao")
		' Only category 721 gets mtvDesligTSV set, and only to an empty string; other categories
		' leave it unset.
		If CInt(mFunc.FieldVal("CategTrabalhadorEsocial")) = 721 Then
			' +++++ Já está documentado pra informar um mtvDesligTSV aqui, porém na tabela 19 que ele cita não há o tipo (813 - Desligamento voluntário com justa causa) 
			' que seria o correto para a demissão com justa causa. Mas deixar isso em branco está OK.
			mEvt.evtTSVTermino.infoTSVTermino.mtvDesligTSV = "" ' Não deve informar nada aqui
		End If
        Select Case CInt(mFunc.FieldVal("CategTrabalhadorEsocial"))
            Case 201, 202, 721 ' Servidor publico, empregado comissionado ou diretor não empregado
				' pensAlim starts at 0; the scan runs in code order and the first alimony rubric
				' sets 2 with its value, so any later alimony rows are not summed.
				mEvt.evtTSVTermino.infoTSVTermino.pensAlim = 0 ' Sem pensão alimenticia
				mHistRescisao.MoveFirst()
				While Not mHistRescisao.EOF
					If RubricasHelper.IsPensaoAliment(mHistRescisao.FieldVal("Codigo"), mMonC) Then
						mEvt.evtTSVTermino.infoTSVTermino.pensAlim = 2 'Tem pensão e paga pela empresa 
						mEvt.evtTSVTermino.infoTSVTermino.vrAlim = Welralix.Sped.Esocial.Helpers.ConvDec(mHistRescisao.FieldVal("Valor"), 2)
						mEvt.evtTSVTermino.infoTSVTermino.vrAlimSpecified = True
						Exit While
					End If

					mHistRescisao.MoveNext()
				End While
		End Select

		' Verbas resciatrias devidas até a rescisão
		VerbasResc()

		' The event is queued only after VerbasResc has filled or dropped the severance group.
		mGuia.GerenciadorLote.AdicionarEvento(mEvt, mGuia.DbEvento)
		Return True
	End Function

	Private Sub VerbasResc()
		' Leaves verbasResc Nothing, so the group is omitted from the event.
		If Me.mDeveInformarVerbasRescisorias = False Then Return


        mEvt.evtTSVTermino.infoTSVTermino.verbasResc = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasResc()

		Me.PagamentosEfetuados()
		' When every demonstrative was discarded, both the list and the group are cleared so no
		' empty verbasResc is emitted.
		If mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev.Count = 0 Then
			mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev = Nothing
			mEvt.evtTSVTermino.infoTSVTermino.verbasResc = Nothing
			Return
		End If

		' infoMV is built only when the Ocorrencia value signals multiple bonds; each
		' other-employer row becomes one remunOutrEmpr entry, and with no rows the list stays
		' empty.
		If FuncHelper.TemMultiplosVinculos(mFunc.FieldVal("Ocorrencia")) Then
			mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescInfoMV()
			mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.indMV = mFunc.FieldVal("IndicadorMultiplosVinculos")

			Dim rsOutras As AdoNetRecordset
			rsOutras = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {mFuncId} ORDER BY TpInscricao, NrInscricao", True, Nothing)
			mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.remunOutrEmpr = New List(Of S2399.TRemunOutrasEmpresas)
			While Not rsOutras.EOF
				Dim Outra = New S2399.TRemunOutrasEmpresas()
				Outra.tpInsc = rsOutras("TpInscricao")
				Outra.nrInsc = Welralix.Sped.Esocial.Helpers.ConvStr(rsOutras("NrInscricao"))
				Outra.codCateg = FuncHelper.CodCategArquivo(rsOutras("CodCategTrab"))
				Outra.vlrRemunOE = Welralix.Sped.Esocial.Helpers.ConvDec(rsOutras("ValorRemuneracao"), 2)
				mEvt.evtTSVTermino.infoTSVTermino.verbasResc.infoMV.remunOutrEmpr.Add(Outra)
				rsOutras.MoveNext()
			End While
		End If
	End Sub

	Private Sub PagamentosEfetuados()
		' Demonstratives are appended in enum order from Sal13Parcela1 to FolhaComplementar, each
		' queried for the current competence month rather than the termination month; the
		' rescission history is appended last.
		mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev)

		' Pagamentos
		Dim Folha As AdoNetRecordset
		Dim TipoFol As TipoFolha
		For TipoFol = TipoFolha.Sal13Parcela1 To TipoFolha.FolhaComplementar
			Folha = MyApp.db.ExecuteDataSet(
                $"SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.CodIncidIrrf FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
                $" WHERE h.FuncionarioID = {mFuncId}" &
                $" AND {DbHelper.AnoMesToDbString("h.DataCalculo", MyApp.Competencia.AnoMes, "=")}" &
                $" AND h.TipoFolha = {CInt(TipoFol)}" &
                $" ORDER BY h.Codigo", True, Nothing)

			' Payroll types without rows produce no demonstrative.
			If Folha.RecordCount = 0 Then Continue For

			' FindFirst moves the cursor, which is harmless because PagamentoDetalhes rewinds with
			' MoveFirst.
			If TipoFol = TipoFolha.Adiantamento AndAlso Not Folha.FindFirst($"Codigo = {295}") Then
                Continue For
                ' Só pode ser informado o adiantamento se ele tiver o código 295
                ' Adiantamento 13º que são incluídos pelo Welralix Servidor não tem esse código e portanto não entram aqui
            End If

            Me.Pagamento(TipoFol, Folha)
		Next

		' The rescission history becomes its own demonstrative whenever it has rows.
		If mHistRescisao.RecordCount > 0 Then
			TipoFol = TipoFolha.Rescisao
			Me.Pagamento(TipoFol, mHistRescisao)
		End If
	End Sub

	Private Sub Pagamento(tpFolha As TipoFolha, folha As IRecordset)
		Dim Item = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev()
		Item.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, Nothing)
		Me.PagamentoDetalhes(Item, folha)
        ' PagamentoDetalhes leaves ideEstabLot Nothing when no rubric qualified; such a
        ' demonstrative is dropped.
        If Item.ideEstabLot Is Nothing Then
            Item = Nothing
        Else
            mEvt.evtTSVTermino.infoTSVTermino.verbasResc.dmDev.Add(Item)
        End If
	End Sub

	Private Sub PagamentoDetalhes(dmDev As S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDev, folha As IRecordset)
		dmDev.ideEstabLot = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot)
        Dim ideEstLot = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLot()
        Dim TpInsc As SByte
        Dim NrInsc As String = Nothing
        Dim CodLot As String = Nothing
		' Establishment and lotação come back through output parameters from the employee's
		' company and department; each demonstrative gets at most one ideEstabLot.
		FolhaHelper.IdeEstabLot(CShort(mFunc.FieldVal("Empresa")), CInt(mFunc.FieldVal("CodDepto")), TpInsc, NrInsc, CodLot)
		ideEstLot.tpInsc = TpInsc
		ideEstLot.nrInsc = NrInsc
		ideEstLot.codLotacao = CodLot

		ideEstLot.detVerbas = New List(Of S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas)
        ' Rewinds because the alimony scan or FindFirst may have left the cursor elsewhere.
        folha.MoveFirst()
		While Not folha.EOF
			Dim codRubr As Integer = CInt(folha.FieldVal("Codigo"))
			Dim vlr As Decimal = folha.FieldVal("Valor")
			' Zero or negative values are never reported.
			If vlr <= 0 Then
                folha.MoveNext()
                Continue While
			End If


            ' Exceções:
            ' 1 - salário
            ' 307 - adiantamento 13
            ' Pensão alimentícia
            ' Códigos das rubricas da folha de pagamento
            If RubricasHelper.IsPensaoAliment(codRubr, mMonC) Then
                folha.MoveNext()
                Continue While
			End If

			' Cases are tested in order, so 307 matches its empty case and is kept instead of
			' falling into the >= 270 exclusion; e.g. code 280 is skipped while 307 is reported.
			' Monitor codes below 270 need listing explicitly.
			Select Case codRubr
				Case 1
					' salário
					folha.MoveNext()
                    Continue While

				Case 307

				Case Is >= 270, 162, CShort(mMonC.FieldVal("CodIRRFAdiant")), CShort(mMonC.FieldVal("CodIRRF13")), CShort(mMonC.FieldVal("CodIRRFFer")), CShort(mMonC.FieldVal("CodIRRFPrevPriv")), CShort(mMonC.FieldVal("CodIRPL"))
					' previdências, IRRF, pensao alimenticia
					folha.MoveNext()
                    Continue While

                Case CShort(mMonC.FieldVal("CodFGTSResc")), CShort(mMonC.FieldVal("CodFGTSAnt")), CShort(mMonC.FieldVal("CodFGTS13Sal")), CShort(mMonC.FieldVal("CodFGTS40Resc"))
                    ' FGTS
					folha.MoveNext()
                    Continue While
                Case Else
			End Select

			' Desconsiderar eventos que não são informados pela incidencia
			Select Case RubricasHelper.CInc(folha.FieldVal("CodIncidIrrf"))
				' Rows with an IRRF incidence in these ranges are skipped whatever their code.
				Case 31 To 35, 51 To 55, 81 To 83
					folha.MoveNext()
                    Continue While
				Case Else
            End Select

            ' 13 salário proporcional.
            If codRubr = CShort(mMonC.FieldVal("Cod13Prop")) Then
				' The bookmark restores the cursor after FindFirst, otherwise MoveNext would
				' continue from the 307 row. E.g. proportional 13th 1000 with a 307 row of 400
				' reports 600; with 1000 it reaches 0 and is skipped.
				Dim BmkFolha As Object = folha.Bookmark
                If folha.FindFirst($"Codigo = {307}") Then
                    vlr -= CDec(folha.FieldVal("Valor")) ' Redutor do adiant. de 13o
                End If
                folha.Bookmark = BmkFolha

				If vlr <= 0 Then
					folha.MoveNext()
					Continue While
				End If
			End If

			Dim itemDetalhe = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotDetVerbas()
			itemDetalhe.codRubr = codRubr.ToString()


			' Every rubric is tied to the general rubric table with identifier 0.
			itemDetalhe.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
            ' Quantity is sent only for positive units, converted by event type and the employee's
            ' salary type.
            If CSng(folha.FieldVal("Unidades")) > 0 Then
                itemDetalhe.qtdRubr = FuncHelper.ConvUnidadesParaDecimal(folha.FieldVal("TipoEvento"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"))
                itemDetalhe.qtdRubrSpecified = True
            End If

            itemDetalhe.vrRubr = Welralix.Sped.Esocial.Helpers.ConvDec(vlr, 2)

			ideEstLot.detVerbas.Add(itemDetalhe)

			folha.MoveNext()
		End While

        ' With no surviving rubric the lotação list is cleared, which makes Pagamento discard the
        ' demonstrative.
        If ideEstLot.detVerbas.Count = 0 Then
            ideEstLot = Nothing
            dmDev.ideEstabLot = Nothing
            Return
        End If

        ' Informações de infoSaudeColet
        If Not MainShared.gclsBancoDados(MainShared.ESistemasWelralix.qiBeneficios) Then GoTo DepoisInfoSaude
        If Not folha.FindFirst("NatRubrica = 9219") Then GoTo DepoisInfoSaude
        If CDec(folha.FieldVal("Valor")) <= 0D Then GoTo DepoisInfoSaude

        Dim lstPlanosSaude = FuncOperadoraPlanoSaude.ObterPlanos(mFuncId, MyApp.Competencia.Data)
        If lstPlanosSaude.Count = 0 Then GoTo DepoisInfoSaude

        ideEstLot.infoSaudeColet = New List(Of S2399.TSaudeColDetOper)
        For Each plano In lstPlanosSaude
            Dim infoPlano = New S2399.TSaudeColDetOper()
            infoPlano.cnpjOper = plano.CnpjOperadora
            infoPlano.regANS = plano.RegistroAns
            infoPlano.vrPgTit = Welralix.Sped.Esocial.Helpers.ConvDec(plano.ValorTitular, 2)

            ' With Dependentes Nothing the comparison yields Nothing, treated as false, so
            ' detPlano stays unset.
            If plano.Dependentes?.Count > 0 Then
                infoPlano.detPlano = New List(Of S2399.TSaudeColDetOperDetPlano)
                For Each depPlano As FuncOperadoraPlanoSaude.FuncDependentePlano In plano.Dependentes
                    Dim infoDep = New S2399.TSaudeColDetOperDetPlano()
                    infoDep.tpDep = depPlano.Tipo
                    infoDep.cpfDep = depPlano.Cpf
                    infoDep.nmDep = depPlano.Nome
                    infoDep.dtNascto = depPlano.DtNascimento
                    infoDep.vlrPgDep = Welralix.Sped.Esocial.Helpers.ConvDec(depPlano.Valor, 2)
                    infoPlano.detPlano.Add(infoDep)
                Next
            End If

            ideEstLot.infoSaudeColet.Add(infoPlano)
        Next
DepoisInfoSaude:

        ' Informações de agente nocivo
        ' Atualmente, apenas os códigos 731, 734 e 738 informam agente nocivo
        Select Case CInt(mFunc.FieldVal("CategTrabalhadorEsocial"))
			Case 731, 734, 738
				ideEstLot.infoAgNocivo = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoAgNocivo()
				' Exposure degree comes from the same Ocorrencia value used for the multiple-bond
				' check.
				ideEstLot.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))
		End Select

		' infoSimples
        If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
            ideEstLot.infoSimples = New S2399.eSocialEvtTSVTerminoInfoTSVTerminoVerbasRescDmDevIdeEstabLotInfoSimples()
            ideEstLot.infoSimples.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
        End If

		' Added only after all optional groups are set, keeping a single ideEstabLot per
		' demonstrative.
		dmDev.ideEstabLot.Add(ideEstLot)
	End Sub
End Class
End Namespace
