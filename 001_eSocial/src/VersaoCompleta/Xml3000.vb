' Builds exclusion events (S3000 schema classes) that cancel previously sent events, one per
' filter item that carries a receipt number. GerarXml captures the event type being excluded from
' mGuia.TipoEvento, then switches that property to S3000 before generating, so each GerarRegistro
' call gets the excluded type as a parameter. GerarRegistro decides whether the excluded event
' concerns a worker and loads employee data if so. It adds worker and payroll identification
' blocks depending on the excluded type.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports S3000 = Welralix.Sped.Esocial.VersaoCompleta.S3000

Namespace VersaoCompleta
Friend Class Xml3000
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum evento para excluir."
            Return False
        End If

        ' This must be read before TipoEvento is overwritten below. After that point, mGuia
        ' reports S3000, not the type being excluded.
        Dim tipoEventoParaExcluir As EsocialTipoEvento
        tipoEventoParaExcluir = mGuia.TipoEvento

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

        mGuia.TipoEvento = EsocialTipoEvento.S3000
        ' Items without a receipt or without an employee row are skipped silently, so this returns
        ' True even if nothing was added.
        For Each item As ItemFiltro In mGuia.Filtro
            GerarRegistro(item, tipoEventoParaExcluir)
        Next

        Return True
    End Function

    Private Sub GerarRegistro(item As ItemFiltro, tipoEventoParaExcluir As EsocialTipoEvento)
        If String.IsNullOrEmpty(item.NrReciboEvento) Then
            Return
        End If

        Dim trabalhador As Boolean
        Select Case tipoEventoParaExcluir
            ' Worker events are the S1200 to S1210 range of the enum and every value from
            ' InicioNaoPeriodicos up. Every other type is treated as employer-level.
            Case EsocialTipoEvento.S1200 To EsocialTipoEvento.S1210, Is >= EsocialTipoEvento.InicioNaoPeriodicos
                trabalhador = True
            Case Else
                trabalhador = False
        End Select

        Dim dr, drDoc As IRecordset
        Dim FuncionarioID As Integer
        If trabalhador Then
            FuncionarioID = item.IdRegistroWelralix
            dr = db.ExecuteDataSet("SELECT * FROM Funcionarios WHERE FuncionarioID = " & CStr(FuncionarioID), True, Nothing)
            If dr.RecordCount = 0 Then
                Return
            End If
            drDoc = db.ExecuteDataSet("SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = " & CStr(FuncionarioID), True, Nothing)
        End If

        Dim tipoEvento As String
        tipoEvento = Eventos.ObterNome(tipoEventoParaExcluir)

        Dim sc As String
        sc = String.Format(" -> Exclusão de evento: {0}", tipoEvento)
        If trabalhador Then
            ' Unlike the other generators, the record is keyed by the item's message-event id, and
            ' the description gets the " -> Exclusão de evento" suffix. The period is the current
            ' competence, not the excluded event's period.
            mGuia.CriarDbEvento(item.IdEsocialMsgEvento, FuncHelper.DescRegistro(dr, True, sc), ConvDtPeriodo(MyApp.Competencia.Data), FolhaHelper.IndApuracao.Nenhum, 0)
        Else
            mGuia.CriarDbEvento(item.IdEsocialMsgEvento, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual) & sc, ConvDtPeriodo(MyApp.Competencia.Data), FolhaHelper.IndApuracao.Nenhum, 0)
        End If

        Dim esoc As New S3000.eSocial
        esoc.evtExclusao = New S3000.eSocialEvtExclusao
        esoc.evtExclusao.Id = mGuia.DbEvento.IdEvento
        esoc.evtExclusao.ideEvento = New S3000.eSocialEvtExclusaoIdeEvento
        esoc.evtExclusao.ideEvento.tpAmb = IdeEvento.Ambiente
        esoc.evtExclusao.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        esoc.evtExclusao.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        esoc.evtExclusao.ideEmpregador = New S3000.TEmpregador
        esoc.evtExclusao.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        esoc.evtExclusao.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
        esoc.evtExclusao.infoExclusao = New S3000.eSocialEvtExclusaoInfoExclusao
        esoc.evtExclusao.infoExclusao.tpEvento = tipoEvento
        esoc.evtExclusao.infoExclusao.nrRecEvt = item.NrReciboEvento

        If trabalhador Then
            esoc.evtExclusao.infoExclusao.ideTrabalhador = New S3000.eSocialEvtExclusaoInfoExclusaoIdeTrabalhador
            esoc.evtExclusao.infoExclusao.ideTrabalhador.cpfTrab = ConvStr(drDoc.FieldVal("CPF"))
            ' NIS is left out when the excluded type is S1210 or InicioNaoPeriodicos. Example:
            ' excluding an S1210 gives trabalhador True, a CPF from the documents row and no
            ' nisTrab.
            If tipoEventoParaExcluir <> EsocialTipoEvento.S1210 AndAlso tipoEventoParaExcluir <> EsocialTipoEvento.InicioNaoPeriodicos Then
                esoc.evtExclusao.infoExclusao.ideTrabalhador.nisTrab = FuncHelper.NisTrabalhador(dr, drDoc)
            End If
        End If

        Select Case tipoEventoParaExcluir
            ' Events in the S1200 to S1280 range and S1300 also carry the apuration indicator and
            ' period, recomputed from RotinaAnual rather than taken from the excluded event.
            Case EsocialTipoEvento.S1200 To EsocialTipoEvento.S1280, EsocialTipoEvento.S1300
                Dim indApuracao As FolhaHelper.IndApuracao
                indApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)

                esoc.evtExclusao.infoExclusao.ideFolhaPagto = New S3000.eSocialEvtExclusaoInfoExclusaoIdeFolhaPagto
                esoc.evtExclusao.infoExclusao.ideFolhaPagto.indApuracao = CType(indApuracao, S3000.TIndApuracao)
                esoc.evtExclusao.infoExclusao.ideFolhaPagto.perApur = FolhaHelper.PeriodoApuracao(indApuracao)
        End Select

        mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)
    End Sub
End Class
End Namespace
