Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada
	Friend Class Xml2299
		Inherits XmlEventoBase

		''' <summary>
		''' Per-employee state, overwritten by each GerarRegistro. VerbasResc and the payment
		''' methods read it, so they must run after it is loaded.
		''' </summary>
		Private mFuncId As Integer
		Private mFunc As IRecordset
		Private mEmpr As IRecordset
		Private mHistRescisao As IRecordset
		Private mFuncDocs As IRecordset
		Private mEvtos As IRecordset
		Private mMonC As IRecordset
		Private mDeveInformarVerbasRescisorias As Boolean
		Private mTemDissidioNoMes As Boolean
		Private mEvt As S2299.eSocial


		Protected Overrides Function GerarXml() As Boolean
			' With an empty filter no batch manager is created and the message explains the False
			' result.
			If mGuia.Filtro.Count = 0 Then
				mGuia.MsgRotinaCriacaoXml = "Nenhum desligamento para enviar."
				Return False
			End If

			mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

			For Each i In mGuia.Filtro
				' A False from any item stops the loop, so later items in the filter are not
				' generated.
				If Not GerarRegistro(i) Then
					Return False
				End If
			Next

			Return True
		End Function

		Private Function GerarRegistro(item As ItemFiltro) As Boolean
			Dim indRetif As IndiceRetificacao
			Dim nrReciboEvento As String

			mFuncId = item.IdRegistroWelralix

			'se estiver vazio, func foi apagado
			mFunc = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
			' No employee row means the record was deleted, which fails the item.
			If mFunc.RecordCount = 0 Then Return False

			'Se desligado ok prosseguir com o envio.
			mDeveInformarVerbasRescisorias = FolhaHelper.DeveInformarVerbasRescisorias(mFuncId, mFunc.FieldVal("CategTrabalhadorEsocial"), mFunc.FieldVal("CodMotDeslig"), mFunc.FieldVal("DataRescisao"))

			'Obter histórico de folha de rescisão
			mHistRescisao = MyApp.db.ExecuteDataSet("SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.FeriasNatRubrica FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
				 String.Format(" WHERE h.FuncionarioID = {0}", mFuncId) &
				 String.Format(" AND {0}", DbHelper.AnoMesToDbString("h.DataCalculo", DataHora.AnoMes(mFunc.FieldVal("DataRescisao")), "=")) &
				 String.Format(" AND h.TipoFolha = {0}", 6) &
				 " ORDER BY h.Codigo", True, Nothing)
			' A missing termination history fails the item only when severance payments must be
			' informed.
			If mHistRescisao.RecordCount = 0 AndAlso mDeveInformarVerbasRescisorias Then Return False

			mFuncDocs = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", mFuncId), True, Nothing)
			mEmpr = MyApp.db.ExecuteDataSet(String.Format("SELECT ClassificacaoTrib FROM Empresas WHERE Empresa = {0}", mFunc.FieldVal("Empresa")), True, Nothing)

			'Outros recordsets...
			mEvtos = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos ORDER BY Codigo", True, Nothing)
			mMonC = MyApp.db.ExecuteDataSet("SELECT * FROM MonitorCodigos", True, Nothing)

			'Guia
			indRetif = IndiceRetificacao.Original
			nrReciboEvento = Nothing

			If item.Retificacao Then
				indRetif = IndiceRetificacao.Retificacao
				' A rectification carries the receipt of the event it replaces.
				nrReciboEvento = item.NrReciboEvento
			End If

			mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(mFunc, True, FuncHelper.DescRetif(indRetif)),
						Helpers.ConvDtPeriodo(mFunc.FieldVal("DataRescisao")), 0, 0)

			mEvt = New S2299.eSocial
			mEvt.evtDeslig = New S2299.eSocialEvtDeslig
			' The event Id comes from DbEvento, so CriarDbEvento must run before this line.
			mEvt.evtDeslig.Id = mGuia.DbEvento.IdEvento

			'ideEvento
			mEvt.evtDeslig.ideEvento = New S2299.T_ideEvento_trab_indGuia
			mEvt.evtDeslig.ideEvento.indRetif = indRetif
			mEvt.evtDeslig.ideEvento.nrRecibo = nrReciboEvento
			mEvt.evtDeslig.ideEvento.tpAmb = IdeEvento.Ambiente
			mEvt.evtDeslig.ideEvento.procEmi = IdeEvento.ProcessoEmissao
			mEvt.evtDeslig.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

			'ideEmpregador
			mEvt.evtDeslig.ideEmpregador = New S2299.T_ideEmpregador
			mEvt.evtDeslig.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
			mEvt.evtDeslig.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

			'ideVinculo
			mEvt.evtDeslig.ideVinculo = New S2299.T_ideVinculo
			mEvt.evtDeslig.ideVinculo.cpfTrab = Helpers.ConvStr(mFuncDocs.FieldVal("CPF"))
			mEvt.evtDeslig.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(mFunc)

			mEvt.evtDeslig.infoDeslig = New S2299.eSocialEvtDesligInfoDeslig

			mEvt.evtDeslig.infoDeslig.mtvDeslig = Helpers.ConvStr(mFunc.FieldVal("CodMotDeslig"))
			mEvt.evtDeslig.infoDeslig.dtDeslig = mFunc.FieldVal("DataRescisao")

			'Aviso prévio
			If DataHora.TemData(mFunc.FieldVal("DataAvisoPrevio")) AndAlso CDate(mFunc.FieldVal("DataAvisoPrevio")) <= CDate(mFunc.FieldVal("DataRescisao")) Then
				mEvt.evtDeslig.infoDeslig.dtAvPrv = mFunc.FieldVal("DataAvisoPrevio")
				mEvt.evtDeslig.infoDeslig.dtAvPrvSpecified = True
			End If

			'Projeção do aviso prévio indenizado
			Dim codMot As Integer
			' Val returns 0 for a non-numeric motive, which fails the motive test below.
			codMot = Val(mEvt.evtDeslig.infoDeslig.mtvDeslig)

			' A notice date equal to the termination date passes both this test and the dtAvPrv
			' test above. This test also requires motive 2 or 3.
			If DataHora.TemData(mFunc.FieldVal("DataAvisoPrevio")) AndAlso CDate(mFunc.FieldVal("DataAvisoPrevio")) >= CDate(mFunc.FieldVal("DataRescisao")) AndAlso (codMot = 2 OrElse codMot = 3) Then
				mEvt.evtDeslig.infoDeslig.indPagtoAPI = Helpers.ConvBoolEnum(True)
				mEvt.evtDeslig.infoDeslig.dtProjFimAPI = mFunc.FieldVal("DataAvPrevIndenizProjetado")
				mEvt.evtDeslig.infoDeslig.dtProjFimAPISpecified = True
			Else
				mEvt.evtDeslig.infoDeslig.indPagtoAPI = Helpers.ConvBoolEnum(False)
			End If

			'Pensão alimentícia
			mEvt.evtDeslig.infoDeslig.pensAlim = 0
			mEvt.evtDeslig.infoDeslig.pensAlimSpecified = True

			' Scans from the first row and keeps only the first alimony rubric found. pensAlim
			' stays 0 unless one appears, and it is always emitted because pensAlimSpecified is
			' already True.
			mHistRescisao.MoveFirst()
			While Not mHistRescisao.EOF
				If RubricasHelper.IsPensaoAliment(mHistRescisao.FieldVal("Codigo"), mMonC) Then
					mEvt.evtDeslig.infoDeslig.pensAlim = 2
					mEvt.evtDeslig.infoDeslig.vrAlim = Helpers.ConvDec(mHistRescisao.FieldVal("Valor"), 2)
					mEvt.evtDeslig.infoDeslig.vrAlimSpecified = True
					Exit While
				End If
				mHistRescisao.MoveNext()
			End While

			'infoInterm - Informação de Trabalho Intermitente
			'Somente para a subcategoria 111 - Trabalhador intermitente
			If CShort(mFunc.FieldVal("CategTrabalhadorEsocial")) = 111 Then

				' The list is filled only for category 111, with one entry per worked day returned
				' by the helper.
				mEvt.evtDeslig.infoDeslig.infoInterm = New List(Of S2299.T_infoInterm)

				For Each bytDia In FuncHelper.DiasTrabIntermitente(mFuncId)
					mEvt.evtDeslig.infoDeslig.infoInterm.Add(New S2299.T_infoInterm With {.dia = bytDia})
				Next
			End If

			'sucessaoVinc
			'Se tem transferência com Tipo = S - Sucessão de Vínculo Laboral, no dia da data de transferência
			' e é dispensado sem justa causa ou outras situações em que é informado o motivo do desligamento
			' como Desligamento do vínculo com o empregador sucedido, preencher os dados do sucessor
			'11 - Término do Contrato de Trabalho – Involuntário – Iniciativa do Empregador
			'12 - Término do Contrato de Trabalho – Involuntário – Iniciativa do empregado
			'13 - Término de Contrato de Trabalho Temporário
			'28 - Desligamento do vínculo com o empregador sucedido
			'29 - Desligamento do vínculo readmitido
			'30 - Término de Contrato de Trabalho de estágio
			'37 - Término do Contrato de Trabalho Avulso
			Select Case CStr(mFunc.FieldVal("CodMotDeslig"))

				Case "11", "12", "13", "28", "29", "30", "37"
					Dim tpInsc As SByte
					Dim nrInsc As String = Nothing
					Dim rsTransf As AdoNetRecordset

					'Tpinsc/nrminsc
					rsTransf = MyApp.db.ExecuteDataSet("SELECT TOP 1 * FROM HistTransferencias" &
					 String.Format(" WHERE FuncionarioID = {0}", mFuncId) &
					 " AND TipoTransf = 'S'" &
					 " ORDER BY DtTransf DESC", True, Nothing)

					If rsTransf.RecordCount > 0 Then
						tpInsc = rsTransf("TipoInscricaoExterno")
						nrInsc = rsTransf("NrInscricaoExterno")
					End If

					mEvt.evtDeslig.infoDeslig.sucessaoVinc = New S2299.eSocialEvtDesligInfoDesligSucessaoVinc
					mEvt.evtDeslig.infoDeslig.sucessaoVinc.tpInsc = tpInsc
					mEvt.evtDeslig.infoDeslig.sucessaoVinc.nrInsc = nrInsc
			End Select

			'Campos finais
			VerbasResc()

			'Adicionar evento ao lote
			mGuia.GerenciadorLote.AdicionarEvento(mEvt, mGuia.DbEvento)

			Return True
		End Function

		Private Sub VerbasResc()
			' Without required severance payments the whole verbasResc block is left out.
			If Not mDeveInformarVerbasRescisorias Then Return

			mEvt.evtDeslig.infoDeslig.verbasResc = New S2299.eSocialEvtDesligInfoDesligVerbasResc

			'Verificar se discídios no mês, para pagamentos efetuados
			mTemDissidioNoMes = Opções.Dissidio.TemDissidio AndAlso DataHora.AnoMes(Opções.Dissidio.DtAcordoColetivo) = MyApp.Competencia.AnoMes

			'Pagamentos efetuados
			PagamentosEfetuados()

			' With no dmDev left, verbasResc is removed entirely and infoMV is never built.
			If mEvt.evtDeslig.infoDeslig.verbasResc.dmDev.Count = 0 Then
				mEvt.evtDeslig.infoDeslig.verbasResc.dmDev = Nothing
				mEvt.evtDeslig.infoDeslig.verbasResc = Nothing
				Return
			End If

			'Informação de Múltiplos Vínculos
			If FuncHelper.TemMultiplosVinculos(mFunc.FieldVal("Ocorrencia")) Then

				mEvt.evtDeslig.infoDeslig.verbasResc.infoMV = New S2299.T_infoMV
				mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.indMV = mFunc.FieldVal("IndicadorMultiplosVinculos")

				' Ordering by inscription keeps the remunOutrEmpr entries in a stable sequence.
				Dim rsMV As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioOutrasEmpresas WHERE FuncionarioID = {mFuncId} ORDER BY TpInscricao, NrInscricao", True, Nothing)
				mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.remunOutrEmpr = New List(Of S2299.T_infoMVRemunOutrEmpr)

				Dim remOutrEmp As S2299.T_infoMVRemunOutrEmpr

				While Not rsMV.EOF
					remOutrEmp = New S2299.T_infoMVRemunOutrEmpr
					remOutrEmp.tpInsc = rsMV("TpInscricao")
					remOutrEmp.nrInsc = Helpers.ConvStr(rsMV("NrInscricao"))
					remOutrEmp.codCateg = FuncHelper.CodCategArquivo(rsMV("CodCategTrab"))
					remOutrEmp.vlrRemunOE = Helpers.ConvDec(rsMV("ValorRemuneracao"), 2)

					mEvt.evtDeslig.infoDeslig.verbasResc.infoMV.remunOutrEmpr.Add(remOutrEmp)
					rsMV.MoveNext()
				End While
			End If
		End Sub


		Private Sub PagamentosEfetuados()
			mEvt.evtDeslig.infoDeslig.verbasResc.dmDev = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev)

			'Pagamentos de 13° salário
			For i As TipoFolha = TipoFolha.Sal13Parcela1 To 5
				PagamentoHistorico(i)
			Next

			'Pagamentos de ferias
			Dim rsFeriasFunc As AdoNetRecordset = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioFerias WHERE FuncionarioID = {mFuncId}", True, Nothing)
			' Vacations count only when their last payment falls in the current competence. The
			' history is then read for the month of UltPerFerIni, which can differ from the
			' payment month.
			If DataHora.AnoMes(rsFeriasFunc("UltPerFerPagto")) = MyApp.Competencia.AnoMes Then
				'Sim, houve pagamento de ferias, obter histórico e enviar dados.
				PagamentoHistorico(TipoFolha.Ferias, CDate(rsFeriasFunc("UltPerFerIni")))
			End If

			'Verbas rescisórias
			Pagamento(TipoFolha.Rescisao, mHistRescisao)

			'Dissídios
			If mTemDissidioNoMes Then
				Pagamento(TipoFolha.Dissidio, mHistRescisao, TabRubrica.Geral)
			End If
		End Sub

		Private Sub PagamentoHistorico(tpFolha As TipoFolha, Optional dtCalculo As Date = gcdtmZero)
			Dim rsHist As AdoNetRecordset
			Dim anoMes As Integer

			' With no date given, the competence month is queried.
			If DataHora.TemData(dtCalculo) Then anoMes = DataHora.AnoMes(dtCalculo) Else anoMes = MyApp.Competencia.AnoMes

			'Obter pagamentos do histórico de folha
			rsHist = MyApp.db.ExecuteDataSet("SELECT h.Codigo, h.Valor, h.Unidades, e.Tipo AS TipoEvento, e.NatRubrica, e.FeriasNatRubrica FROM HistFolha AS h INNER JOIN Eventos AS e ON e.Codigo = h.Codigo" &
					 String.Format(" WHERE h.FuncionarioID = {0}", mFuncId) &
					 String.Format(" AND {0}", DbHelper.AnoMesToDbString("h.DataCalculo", anoMes, "=")) &
					 String.Format(" AND h.TipoFolha = {0}", CInt(tpFolha)) &
					 " ORDER BY h.Codigo", True, Nothing)

			'Gozado em abril ou maio, verificar se houve pagamento de ferias antecipadas (código 295)
			If rsHist.RecordCount = 0 OrElse (tpFolha = TipoFolha.Adiantamento AndAlso Not rsHist.FindFirst("Codigo = 295")) Then Return

			'Identifica código do evento na tabela de rubricas do eSocial
			Dim tabRubr As TabRubrica = TabRubrica.Geral

			' The Ferias table is used only if the sheet holds the CodFerias rubric; otherwise
			' vacation rows are sent against the general table.
			If tpFolha = TipoFolha.Ferias AndAlso rsHist.FindFirst($"Codigo = {CShort(mMonC.FieldVal("CodFerias"))}") Then
				tabRubr = TabRubrica.Ferias
			End If

			Pagamento(tpFolha, rsHist, tabRubr)
		End Sub

		Private Sub Pagamento(tpFolha As TipoFolha, folha As IRecordset, Optional tabelaRubrica As TabRubrica = TabRubrica.Geral)
			Dim dmDev As New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev

			dmDev.ideDmDev = FolhaHelper.IdentificacaoDemonstrativo(tpFolha, Nothing)

			Select Case tpFolha
				Case TipoFolha.Dissidio
					PagamentoAnteriorDetalhes(dmDev, tpFolha, folha)
				Case Else
					PagamentoDetalhes(dmDev, folha, tabelaRubrica)
			End Select

			' Sheets whose rows were all filtered out, or a dissidio with an invalid month, leave
			' infoPerApur and infoPerAnt Nothing. They are dropped rather than sent as an empty dmDev.
			If dmDev.infoPerApur Is Nothing AndAlso dmDev.infoPerAnt Is Nothing Then
				dmDev = Nothing
			Else
				mEvt.evtDeslig.infoDeslig.verbasResc.dmDev.Add(dmDev)
			End If
		End Sub

		Private Sub PagamentoDetalhes(dmDev As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev, folha As IRecordset, Optional tabelaRubrica As TabRubrica = TabRubrica.Geral)
			Dim ideEstabLot As S2299.T_ideEstabLot
			Dim tpInsc As SByte
			Dim nrInsc As String = Nothing
			Dim codLotacao As String = Nothing
			Dim detVerbas As S2299.T_detVerbas_descFolha

			dmDev.infoPerApur = New List(Of S2299.T_ideEstabLot)
			ideEstabLot = New S2299.T_ideEstabLot

			FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)

			ideEstabLot.tpInsc = tpInsc
			ideEstabLot.nrInsc = nrInsc
			ideEstabLot.codLotacao = codLotacao

			ideEstabLot.detVerbas = New List(Of S2299.T_detVerbas_descFolha)

			folha.MoveFirst()
			While Not folha.EOF
				Dim codRubr As Integer = folha.FieldVal("Codigo")
				Dim valor As Decimal = folha.FieldVal("Valor")

				Dim natRubrica As Integer

				' Zero or negative values are never sent.
				If valor <= 0 Then GoTo NextRow

				'Pensão alimentícia não deve ser informado.
				If RubricasHelper.IsPensaoAliment(codRubr, mMonC) Then GoTo NextRow

				'Exceções, rubricas que não devem ser enviadas
				Select Case codRubr
					Case 1
						GoTo NextRow
					' Select Case takes the first match, so 307 has to stay above "Is >= 270" or
					' it would be excluded with the rest.
					Case 307
						'Deve ser enviada
					Case Is >= 270
						GoTo NextRow
					' Only reached by codes below 270 other than 1, so an FGTS code of 270 or more
					' is already skipped by the case above.
					Case CShort(mMonC.FieldVal("CodFGTSResc")), CShort(mMonC.FieldVal("CodFGTSAnt")), CShort(mMonC.FieldVal("CodFGTS13Sal")), CShort(mMonC.FieldVal("CodFGTS40Resc"))
						GoTo NextRow
				End Select


				' The vacation nature is used only for the Ferias table and only when it is
				' positive; otherwise the general nature applies.
				If tabelaRubrica = TabRubrica.Ferias AndAlso CInt(folha.FieldVal("FeriasNatRubrica")) > 0 Then
					natRubrica = folha.FieldVal("FeriasNatRubrica")
				Else
					natRubrica = folha.FieldVal("NatRubrica")
				End If

				' Não enviar código de natureza 1801 e 9220
				Select Case natRubrica
					Case 1801, 9220
						GoTo NextRow
				End Select

				'Em caso de desligamento antes de 15 de cada mês, com 13 salário pactuado no mês do desligamento
				'Enviar valor integral da rubrica 000013(menos desconto de 000307)
				If codRubr = CShort(mMonC.FieldVal("Cod13Prop")) Then
					' FindFirst moves the cursor. Restoring the bookmark lets MoveNext carry on
					' after the Cod13Prop row; without it the loop would resume after row 307 and
					' skip or repeat rows.
					Dim bookmark As Object = folha.Bookmark

					If folha.FindFirst("Codigo = 307") Then
						' For example, Cod13Prop 1000.00 with row 307 at 400.00 sends 600.00. If
						' 307 is 1000.00 or more, the row is dropped.
						valor -= CDec(folha.FieldVal("Valor"))
					End If

					folha.Bookmark = bookmark

					If valor <= 0 Then GoTo NextRow
				End If

				detVerbas = New S2299.T_detVerbas_descFolha
				detVerbas.codRubr = codRubr.ToString
				detVerbas.ideTabRubr = RubricasHelper.IdeTabRubr(tabelaRubrica, codRubr)

				If CSng(folha.FieldVal("Unidades")) > 0 Then
					detVerbas.qtdRubr = FuncHelper.ConvUnidadesParaDecimal(folha.FieldVal("TipoEvento"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"))
					detVerbas.qtdRubrSpecified = True
				End If

				detVerbas.vrRubr = Helpers.ConvDec(valor, 2)

				'Indicativo de IR
				If DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) >= 202107 Then
					' indApurIR is written only when the termination year-month is at least
					' 202107.
					detVerbas.indApurIR = 0
					detVerbas.indApurIRSpecified = True
				End If

				ideEstabLot.detVerbas.Add(detVerbas)

NextRow:
				folha.MoveNext()
			End While

			'Se não houver valores/verbas informados, não informar infoPerApur
			If ideEstabLot.detVerbas.Count = 0 Then
				ideEstabLot = Nothing
				dmDev.infoPerApur = Nothing
			Else
				'infoAgNocivo
				ideEstabLot.infoAgNocivo = New S2299.T_infoAgNocivo
				ideEstabLot.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))

				'infoSimples
				If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
					' infoSimples is added only for tax classification "03".
					ideEstabLot.infoSimples = New S2299.T_infoSimples
					ideEstabLot.infoSimples.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
				End If

				'Adicionar infoPerApur a dmdev
				dmDev.infoPerApur.Add(ideEstabLot)
			End If
		End Sub

		Private Sub PagamentoAnteriorDetalhes(ByRef dmDev As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDev, tpFolha As TipoFolha, folha As IRecordset)
			Dim mes As SByte
			Dim dtCalculo As Date
			Dim tpInsc As SByte
			Dim nrInsc As String = Nothing
			Dim codLotacao As String = Nothing
			Dim detVerbas As S2299.T_detVerbas
			Dim ideADC As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC
			Dim idePeriodo As S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo
			Dim ideEstabLot As S2299.T_ideEstabLot_infoPerAnt
			Dim nrInscDissidio As String
			Dim strTpAcConv As String

			'Obter data do cálculo
			If tpFolha = TipoFolha.Dissidio Then
				nrInscDissidio = Nothing
				FuncHelper.ObterInfoSind(mFunc.FieldVal("Sindicato"), mFunc.FieldVal("Empresa"), nrInscDissidio, mes)

				' A month outside 1 to 12 returns before infoPerAnt exists, so Pagamento drops
				' this dmDev.
				If mes < 1 OrElse mes > 12 Then Return

				dtCalculo = New Date(MyApp.Competencia.Ano, mes, 1)
			End If


			'Identificar se é dissidio ou acordo coletivo
			strTpAcConv = Nothing
			Select Case tpFolha
				Case TipoFolha.Dissidio
					strTpAcConv = "A"
				Case Else
					' Only Dissidio sheets build infoPerAnt; every other type returns here.
					Return
			End Select

			dmDev.infoPerAnt = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC)

			'Aqui tem dissídio
			ideADC = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADC

			ideADC.dtAcConv = Opções.Dissidio.DtAcordoColetivo
			ideADC.tpAcConv = strTpAcConv
			ideADC.dsc = "Acordo Coletivo"

			ideADC.idePeriodo = New List(Of S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo)
			idePeriodo = New S2299.eSocialEvtDesligInfoDesligVerbasRescDmDevIdeADCIdePeriodo

			idePeriodo.perRef = Helpers.ConvDtPeriodo(MyApp.Competencia.Data)
			idePeriodo.ideEstabLot = New List(Of S2299.T_ideEstabLot_infoPerAnt)
			ideEstabLot = New S2299.T_ideEstabLot_infoPerAnt

			FolhaHelper.IdeEstabLot(mFunc.FieldVal("Empresa"), mFunc.FieldVal("CodDepto"), tpInsc, nrInsc, codLotacao)

			ideEstabLot.tpInsc = tpInsc
			ideEstabLot.nrInsc = nrInsc
			ideEstabLot.codLotacao = codLotacao

			ideEstabLot.detVerbas = New List(Of S2299.T_detVerbas)

			folha.MoveFirst()

			'Enviar dados do acordo completo
			While Not folha.EOF
				Dim codigo As Integer = folha.FieldVal("Codigo")
				Dim mesDissidio As Integer = 0
				Dim codRubrica As Integer = 0
				Dim qtd As Single
				Dim fator As Single

				'Havendo dissídio, código da rubrica conforme mês de rescisão
				If tpFolha = TipoFolha.Dissidio Then
					Dim m As Opções.OpçõesDissidioMes = Opções.Dissidio.Meses.Find(Function(x) x.CodRubrica = codigo)

					' Rows whose code is not one of the configured dissidio rubrics are skipped.
					If m Is Nothing Then GoTo NextRow

					mesDissidio = m.Mes
					codRubrica = m.CodRubrica
				End If

				'Identificar código na tabela de rubricas
				mEvtos.FindFirst($"Codigo = {codigo}")

				'Adicionar rubrica ao detalhamento
				detVerbas = New S2299.T_detVerbas
				detVerbas.codRubr = codigo
				detVerbas.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)

				'qtdRubr
				'Informar a quantidade de horas, conforme tabela 06
				qtd = 0
				fator = 0

				If FolhaHelper.ApurarQuantidade(mEvtos.FieldVal("Tipo"), mEvtos.FieldVal("Indice"), mFunc.FieldVal("TipoSalario"), folha.FieldVal("Unidades"), qtd, fator) Then
					detVerbas.qtdRubr = Helpers.ConvDec(qtd, 2)
					detVerbas.qtdRubrSpecified = True

					' fatorRubr is written only for a positive factor, while qtdRubr depends only
					' on ApurarQuantidade.
					If fator > 0 Then
						detVerbas.fatorRubr = Helpers.ConvDec(fator, 2)
						detVerbas.fatorRubrSpecified = True
					End If
				End If

				detVerbas.vrRubr = Helpers.ConvDec(folha.FieldVal("Valor"), 2)

				'Indicativo de IR
				If DataHora.AnoMes(mFunc.FieldVal("DataRescisao")) >= 202107 Then
					detVerbas.indApurIR = 0
					detVerbas.indApurIRSpecified = True
				End If

				'Adicionar detalhamento ao detalhamento
				ideEstabLot.detVerbas.Add(detVerbas)
NextRow:
				folha.MoveNext()
			End While

			' No rubric of the agreement months in this sheet: the block is dropped, not sent empty.
			If ideEstabLot.detVerbas.Count = 0 Then
				dmDev.infoPerAnt = Nothing
				Return
			End If

			'infoAgNocivo
			ideEstabLot.infoAgNocivo = New S2299.T_infoAgNocivo
			ideEstabLot.infoAgNocivo.grauExp = FuncHelper.ConvGrauExposicaoAgenteNocivo(mFunc.FieldVal("Ocorrencia"))

			'infoSimples
			If CStr(mEmpr.FieldVal("ClassificacaoTrib")) = "03" Then
				ideEstabLot.infoSimples = New S2299.T_infoSimples
				ideEstabLot.infoSimples.indSimples = mFunc.FieldVal("IndSimplesContribSubst")
			End If

			'ideEstabLot
			idePeriodo.ideEstabLot.Add(ideEstabLot)

			'ideADC
			ideADC.idePeriodo.Add(idePeriodo)
			dmDev.infoPerAnt.Add(ideADC)
		End Sub
	End Class
End Namespace
