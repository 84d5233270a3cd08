' Builds the closing event for periodic events (S1299 schema classes) for the first filtered
' employer. Before filling the XML, it checks the message-event table for events of this
' environment, company and period that already have a receipt, and turns those results into the
' infoFech flags. When the send is personalised, a dialog receives the flags and can stop
' generation. The finished XML and its database record are then added to a periodic-events lot.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports S1299 = Welralix.Sped.Esocial.VersaoCompleta.S1299

Namespace VersaoCompleta
Friend Class Xml1299
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum empregador para fechar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

        Return GerarRegistro(mGuia.Filtro(0))
    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim indApuracao As FolhaHelper.IndApuracao
        indApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)

        Dim competencia As String
        competencia = FolhaHelper.PeriodoApuracao(indApuracao)

        ' This runs before the receipt queries and the dialog, so it has already happened by the
        ' time the dialog makes GerarRegistro return False.
        mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), competencia, indApuracao, 0)

        ' This is a template. The inner String.Format calls fill in environment, company and
        ' period, and the trailing "{0}" is left for the event-type list. For example,
        ' String.Format(sqlRecibosEnviados, "1210") ends with "TipoEvento IN (1210)". Only rows with a
        ' non-empty NrRecibo count as sent.
        Dim sqlRecibosEnviados As String = String.Concat( _
            "SELECT TOP 1 Id FROM EsocialMsgEventos",
            String.Format(" WHERE Ambiente = {0}", IdeEvento.Ambiente),
            String.Format(" AND CodEmpresa = {0}", mGuia.CodEmpresaRepresentante),
            String.Format(" AND Competencia = {0}", DbHelper.FormatDBString(competencia)),
            " AND Len(NrRecibo) > 0 AND TipoEvento IN ({0})")
        Dim dr As Object
        ' Remuneration counts as sent if any of 1200, 2299 or 2399 has a receipt. The code treats
        ' a Nothing result as meaning no such event was found.
        dr = db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1200, 2299, 2399"))
        Dim temRemun As Boolean = dr IsNot Nothing
        Dim temPgtos As Boolean
        ' These three flags are not queried and start as False.
        Dim temAqProd As Boolean = False
        Dim temComProd As Boolean = False
        Dim temContratAvNP As Boolean = False

        ' Annual routines skip the 1210 query and report no payments.
        If item.RotinaAnual Then
            temPgtos = False
        Else
            dr = db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1210"))
            temPgtos = dr IsNot Nothing
        End If

        dr = db.ExecuteScalar(String.Format(sqlRecibosEnviados, "1280"))
        Dim temInfoComplPer As Boolean = dr IsNot Nothing

        ' With EnvioPersonalizado, the S1299Personalizado dialog receives the six flags. If
        ' ExibirDialogo returns False, no event is added to the lot.
        If mGuia.EnvioPersonalizado Then
            Dim d As New S1299Personalizado
            If Not d.ExibirDialogo(temRemun, temPgtos, temAqProd, temComProd, temContratAvNP, temInfoComplPer) Then
                Return False
            End If
        End If

        Dim esoc As New S1299.eSocial
        esoc.evtFechaEvPer = New S1299.eSocialEvtFechaEvPer
        esoc.evtFechaEvPer.Id = mGuia.DbEvento.IdEvento
        esoc.evtFechaEvPer.ideEvento = New S1299.eSocialEvtFechaEvPerIdeEvento
        esoc.evtFechaEvPer.ideEvento.indApuracao = CType(indApuracao, S1299.TIndApuracao)
        esoc.evtFechaEvPer.ideEvento.perApur = competencia
        esoc.evtFechaEvPer.ideEvento.tpAmb = IdeEvento.Ambiente
        esoc.evtFechaEvPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        esoc.evtFechaEvPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        esoc.evtFechaEvPer.ideEmpregador = New S1299.TEmpregador
        esoc.evtFechaEvPer.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        esoc.evtFechaEvPer.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        ' CPF employers also get the responsible-person block from the representative company's
        ' Empresas row, as in the contingency-totalization generator.
        If mGuia.Empregador.TipoInscricao = TiposInscricao.CPF Then
            Dim sql As String = "SELECT Contato, CPFContato, DDD, Telefone, Email FROM Empresas" &
                String.Format(" WHERE Empresa = {0}", mGuia.CodEmpresaRepresentante)
            Using dr2 As AdoNetRecordset = db.ExecuteDataSet(sql, True, Nothing)
                esoc.evtFechaEvPer.ideRespInf = New S1299.eSocialEvtFechaEvPerIdeRespInf
                esoc.evtFechaEvPer.ideRespInf.nmResp = ConvStr(dr2("Contato"))
                esoc.evtFechaEvPer.ideRespInf.cpfResp = FiltrarNumeros(CStr(dr2("CPFContato")))
                esoc.evtFechaEvPer.ideRespInf.telefone = Telefone(CStr(dr2("DDD")), CStr(dr2("Telefone")))
                esoc.evtFechaEvPer.ideRespInf.email = ConvStr(dr2("Email"))
            End Using
        End If

        esoc.evtFechaEvPer.infoFech = New S1299.eSocialEvtFechaEvPerInfoFech
        esoc.evtFechaEvPer.infoFech.evtRemun = ConvBool(temRemun)
        esoc.evtFechaEvPer.infoFech.evtPgtos = ConvBool(temPgtos)
        esoc.evtFechaEvPer.infoFech.evtAqProd = ConvBool(temAqProd)
        esoc.evtFechaEvPer.infoFech.evtComProd = ConvBool(temComProd)
        esoc.evtFechaEvPer.infoFech.evtContratAvNP = ConvBool(temContratAvNP)
        esoc.evtFechaEvPer.infoFech.evtInfoComplPer = ConvBool(temInfoComplPer)
        ' compSemMovto is filled only when neither remuneration nor payments were found. Example:
        ' an annual routine with no 1200, 2299 or 2399 receipt leaves temRemun False and temPgtos
        ' False, so the period of MyApp.Competencia.Data is written as the no-movement competence.
        If Not (temRemun Or temPgtos) Then
            esoc.evtFechaEvPer.infoFech.compSemMovto = ConvDtPeriodo(MyApp.Competencia.Data)
        End If

        mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)

        Return True
    End Function
End Class
End Namespace
