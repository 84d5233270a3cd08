' Turns each filter item into an eSocial S-2298 reinstatement event in one shared
' non-periodic-events batch. GerarXml rejects an empty filter, creates the batch once and stops at
' the first item that fails. GerarRegistro registers a database event and then builds the event
' from the employee record, so CriarDbEvento must run before the Id is read.
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada
''' <summary>
''' Builds one reinstatement (S-2298) event per filter item and adds them all to a single
''' non-periodic-events batch.
''' </summary>
Friend Class Xml2298
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma reintegração para enviar."
            Return False
        End If
        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosNaoPeriodicos)
        For Each item As ItemFiltro In mGuia.Filtro
            ' Any item whose employee is missing aborts the remaining items with False.
            If Not GerarRegistro(item) Then Return False
        Next
        Return True
    End Function

    Private Function GerarRegistro(ByVal item As ItemFiltro) As Boolean
        Dim idTRab As Integer = item.IdRegistroWelralix
        Dim rsTrab As AdoNetRecordset = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", idTRab), True, Nothing)
        ' Returns False without a message when the employee row is absent.
        If rsTrab.RecordCount = 0 Then Return False

        Dim rsDoc As AdoNetRecordset = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", idTRab), True, Nothing)

        ' The event period and both reinstatement dates below all come from the employee's
        ' DtReintegracao field, not from the filter item.
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(rsTrab, True, Nothing), Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(rsTrab("DtReintegracao")), FolhaHelper.IndApuracao.Nenhum, 0)

        Dim evtTrab As New S2298.eSocial
        evtTrab.evtReintegr = New S2298.eSocialEvtReintegr
        evtTrab.evtReintegr.Id = mGuia.DbEvento.IdEvento
        evtTrab.evtReintegr.ideEvento = New S2298.T_ideEvento_trab
        ' Always sent as an original event, so no receipt number is set, even for items marked as
        ' rectifications.
        evtTrab.evtReintegr.ideEvento.indRetif = S2298.TS_indRetificacao.Original
        evtTrab.evtReintegr.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
        evtTrab.evtReintegr.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
        evtTrab.evtReintegr.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor
        evtTrab.evtReintegr.ideEmpregador = New S2298.T_ideEmpregador
        evtTrab.evtReintegr.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        evtTrab.evtReintegr.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
        evtTrab.evtReintegr.ideVinculo = New S2298.T_ideVinculo
        evtTrab.evtReintegr.ideVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsDoc("CPF"))
        evtTrab.evtReintegr.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(rsTrab)
        evtTrab.evtReintegr.infoReintegr = New S2298.eSocialEvtReintegrInfoReintegr
        ' Every event gets the same fixed reinstatement type, and the effective return date and
        ' the effect date are identical.
        evtTrab.evtReintegr.infoReintegr.tpReint = S2298.TS_tpReintegr._9
        evtTrab.evtReintegr.infoReintegr.dtEfetRetorno = rsTrab("DtReintegracao")
        evtTrab.evtReintegr.infoReintegr.dtEfeito = rsTrab("DtReintegracao")

        mGuia.GerenciadorLote.AdicionarEvento(evtTrab, mGuia.DbEvento)

        Return True
    End Function

End Class
End Namespace
