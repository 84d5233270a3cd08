' Builds S3000 exclusion events, one for each filter item, to exclude events of the type the guide
' held before the call. GerarXml checks the filter and saves that original type. It then switches
' the guide to S3000 with a periodic-events batch manager and calls GerarRegistro for each item.
' GerarRegistro decides whether the excluded event belongs to a worker and registers a database
' event through the guide. It then fills the exclusion XML and adds it to the batch paired with
' that database event.
Imports Welralix.DAL
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada.S3000

Namespace VersaoSimplificada
    Friend Class Xml3000
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            ' With an empty filter, the message is set and False is returned before any batch
            ' manager is created.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum evento para excluir."
                Return False
            End If

            ' The type must be read here, because the next lines overwrite it with S3000; it
            ' identifies the events being excluded.
            Dim tipo = mGuia.TipoEvento

            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)
            mGuia.TipoEvento = EsocialTipoEvento.S3000

            ' An item that GerarRegistro skips adds nothing to the batch but does not stop the
            ' loop.
            For Each item As ItemFiltro In mGuia.Filtro
                GerarRegistro(item, tipo)
            Next

            Return True
        End Function

        Private Sub GerarRegistro(item As ItemFiltro, tipoEventoParaExcluir As EsocialTipoEvento)
            ' Para eventos excluidos em modificações anteriores a 3000, o registro pode ter
            ' sido excluido por um login de sistema, neste caso não teremos o número do
            ' recibo ou mesmo o registro de evento excluido, não devendo gerar xml de exclusão.
            If String.IsNullOrEmpty(item.NrReciboEvento) Then Return

            Dim deTrabalhador As Boolean
            Dim funcRs As IRecordset
            Dim docsRs As IRecordset
            Dim idFunc As Int32

            ' This relies on the enum's numeric order: types from InicioPeriodicos through S1210,
            ' or S2190 and above, count as worker events; any type strictly between S1210 and
            ' S2190 does not.
            Select Case tipoEventoParaExcluir
                Case EsocialTipoEvento.InicioPeriodicos To EsocialTipoEvento.S1210,
                    Is >= EsocialTipoEvento.S2190 ' Exclusão de eventos não periódicos
                    deTrabalhador = True
                Case Else
                    deTrabalhador = False
            End Select

            If deTrabalhador Then
                idFunc = item.IdRegistroWelralix
                funcRs = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {idFunc}", True, Nothing)
                ' When the employee id is not found, the item is dropped before any database event
                ' or XML is created.
                If funcRs.RecordCount = 0 Then Return

                docsRs = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {idFunc}", True, Nothing)
            End If

            Dim nomeEvento = Eventos.ObterNome(tipoEventoParaExcluir)
            Dim obs = $" -> Exclusão de evento: {nomeEvento}"
            ' Worker events get a description built from the employee row; other events get one
            ' from the guide and the item's annual-routine flag, each with the exclusion note
            ' appended.
            If deTrabalhador Then
                mGuia.CriarDbEvento(item.IdEsocialMsgEvento, FuncHelper.DescRegistro(funcRs, True, obs), ConvDtPeriodo(MyApp.Competencia.Data), FolhaHelper.IndApuracao.Nenhum, 0)
            Else
                mGuia.CriarDbEvento(item.IdEsocialMsgEvento, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual) & obs, ConvDtPeriodo(MyApp.Competencia.Data), FolhaHelper.IndApuracao.Nenhum, 0)
            End If

            Dim xml = New Welralix.Sped.Esocial.VersaoSimplificada.S3000.eSocial
            xml.evtExclusao = New eSocialEvtExclusao
            ' The Id comes from the database event that CriarDbEvento just created, so that call
            ' must come first.
            xml.evtExclusao.Id = mGuia.DbEvento.IdEvento
            xml.evtExclusao.ideEvento = New T_ideEvento_exclusao
            xml.evtExclusao.ideEvento.tpAmb = IdeEvento.Ambiente
            xml.evtExclusao.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            xml.evtExclusao.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
            xml.evtExclusao.ideEmpregador = New T_ideEmpregador_exclusao
            xml.evtExclusao.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            xml.evtExclusao.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
            xml.evtExclusao.infoExclusao = New eSocialEvtExclusaoInfoExclusao
            xml.evtExclusao.infoExclusao.tpEvento = nomeEvento
            xml.evtExclusao.infoExclusao.nrRecEvt = item.NrReciboEvento
            If deTrabalhador Then
                xml.evtExclusao.infoExclusao.ideTrabalhador = New eSocialEvtExclusaoInfoExclusaoIdeTrabalhador
                ' The CPF is read from the documents recordset loaded earlier for the same
                ' employee id.
                xml.evtExclusao.infoExclusao.ideTrabalhador.cpfTrab = ConvStr(docsRs.FieldVal("CPF"))
            End If

            Select Case tipoEventoParaExcluir
                ' The payroll identification group is added only for types InicioPeriodicos
                ' through S1280, and for S1300.
                Case EsocialTipoEvento.InicioPeriodicos To EsocialTipoEvento.S1280, EsocialTipoEvento.S1300
                    Dim ind = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)

                    xml.evtExclusao.infoExclusao.ideFolhaPagto = New eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto
                    Select Case tipoEventoParaExcluir
                        Case EsocialTipoEvento.InicioPeriodicos, EsocialTipoEvento.S1202, EsocialTipoEvento.S1207,
                            EsocialTipoEvento.S1280, EsocialTipoEvento.S1300
                            ' For the other types in the range, indApuracaoSpecified stays False,
                            ' so XmlSerializer omits indApuracao.
                            xml.evtExclusao.infoExclusao.ideFolhaPagto.indApuracao = CSByte(ind)
                            xml.evtExclusao.infoExclusao.ideFolhaPagto.indApuracaoSpecified = True
                    End Select
                    ' perApur is derived from the same indicator used for indApuracao.
                    xml.evtExclusao.infoExclusao.ideFolhaPagto.perApur = FolhaHelper.PeriodoApuracao(ind)
            End Select

            mGuia.GerenciadorLote.AdicionarEvento(xml, mGuia.DbEvento)
        End Sub
    End Class
End Namespace
