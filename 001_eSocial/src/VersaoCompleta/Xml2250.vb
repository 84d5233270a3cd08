' Builds one advance-notice event for each employee in the guide's filter and queues it in a batch
' of non-periodic events. GerarXml rejects an empty filter, creates the batch manager, then calls
' GerarRegistro per item and stops at the first failure. GerarRegistro reads the employee and
' document rows, registers a database event whose id becomes the event Id, fills the employer,
' worker and notice data, and adds the event to the batch.
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml2250
	Inherits XmlEventoBase

	Public Sub New()

	End Sub

	Protected Overrides Function GerarXml() As Boolean
		' An empty filter only sets the message and returns False, so no batch manager is created.
		If Me.mGuia.Filtro.Count = 0 Then
			Me.mGuia.MsgRotinaCriacaoXml = "Nenhum aviso prévio para enviar."
			Return False
		End If

		' The batch manager must exist before GerarRegistro runs, because each record ends by
		' adding its event to mGuia.GerenciadorLote.
		Me.mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosNaoPeriodicos)
		For Each item As ItemFiltro In Me.mGuia.Filtro
			' Items processed before a failing one have already been added to the batch.
			If Me.GerarRegistro(item) = False Then Return False
		Next

		Return True
	End Function

	Private Function GerarRegistro(item As ItemFiltro) As Boolean
		Dim IdWelralix As Integer = item.IdRegistroWelralix
		Dim RsFunc As AdoNetRecordset = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", IdWelralix), True, Nothing)
		' An unknown employee id returns False, which ends the whole loop in GerarXml.
		If RsFunc.RecordCount = 0 Then Return False

		Dim rsDocs = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", IdWelralix), True, Nothing)

		' This must run before the event is built, since its Id is read from mGuia.DbEvento; the
		' period comes from the notice date.
		Me.mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(RsFunc, True, Nothing), Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(CDate(RsFunc("DataAvisoPrevio"))), Nothing, 0)

		Dim Evt As New S2250.eSocial()

		Evt.evtAvPrevio = New S2250.eSocialEvtAvPrevio()
		Evt.evtAvPrevio.Id = Me.mGuia.DbEvento.IdEvento
		Evt.evtAvPrevio.ideEvento = New S2250.TIdeEveTrab()
		' indRetif is fixed to Original here; item.Retificacao is not consulted.
		Evt.evtAvPrevio.ideEvento.indRetif = Welralix.Sped.Esocial.IndiceRetificacao.Original
		Evt.evtAvPrevio.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
		Evt.evtAvPrevio.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
		Evt.evtAvPrevio.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor
		Evt.evtAvPrevio.ideEmpregador = New S2250.TEmpregador()
		Evt.evtAvPrevio.ideEmpregador.tpInsc = Me.mGuia.Empregador.TipoInscricaoArquivo
		Evt.evtAvPrevio.ideEmpregador.nrInsc = Me.mGuia.Empregador.NrInscricaoArquivo
		Evt.evtAvPrevio.ideVinculo = New S2250.TIdeVinculoNisObrig()
		Evt.evtAvPrevio.ideVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsDocs("CPF"))
		Evt.evtAvPrevio.ideVinculo.nisTrab = FuncHelper.NisTrabalhador(RsFunc, rsDocs)
		Evt.evtAvPrevio.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(RsFunc)

		Evt.evtAvPrevio.infoAvPrevio = New S2250.eSocialEvtAvPrevioInfoAvPrevio()
		Dim det2250 As New S2250.eSocialEvtAvPrevioInfoAvPrevioDetAvPrevio()
		det2250.dtAvPrv = CDate(RsFunc("DataAvisoPrevio"))
		' Without a termination date the expected dismissal is 30 days after the notice, e.g.
		' notice on 10 March gives 9 April.
		If DataHora.TemData(CDate(RsFunc("DataRescisao"))) Then
			det2250.dtPrevDeslig = CDate(RsFunc("DataRescisao"))
		Else
			det2250.dtPrevDeslig = DateAdd(DateInterval.Day, 30, CDate(RsFunc("DataAvisoPrevio")))
		End If

		det2250.tpAvPrevio = RsFunc("TipoAvisoPrevio")
		Evt.evtAvPrevio.infoAvPrevio.Item = det2250


		Me.mGuia.GerenciadorLote.AdicionarEvento(Evt, Me.mGuia.DbEvento)
		Return True
	End Function
End Class
End Namespace
