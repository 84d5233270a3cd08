' Builds the employer union contribution event (S1300 schema classes) for the representative
' company of the first filter item. GerarRegistro reads the company's employer union code, the
' union CNPJ and the contribution value. Any missing or non-positive data makes it return False,
' which GerarXml turns into the same "nothing to send" message used for an empty filter. Only when
' the data passes is the database event created and the XML queued in a periodic-events lot.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports S1300 = Welralix.Sped.Esocial.VersaoCompleta.S1300

Namespace VersaoCompleta
Friend Class Xml1300
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Não há contribuição sindical patronal para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

        ' A False here means the company data failed one of the checks in GerarRegistro, and the
        ' message is the same as for an empty filter.
        If Not GerarRegistro(mGuia.Filtro(0)) Then
            mGuia.MsgRotinaCriacaoXml = "Não há contribuição sindical patronal para enviar."
            Return False
        End If

        Return True
    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim sql As String = "SELECT e.SindicatoPatronal, s.Cnpj, e.SindicatoValorContrib" &
            " FROM Empresas AS e" &
            " LEFT JOIN Sindicatos AS s ON s.Codigo = e.SindicatoPatronal" &
            String.Format(" WHERE e.Empresa = {0}", mGuia.CodEmpresaRepresentante)
        ' The recordset stays open for the whole event build because the CNPJ and the value are
        ' read again when the contribution entry is filled.
        Using dr As AdoNetRecordset = db.ExecuteDataSet(sql, True, Nothing)
            If dr.RecordCount = 0 Then
                Return False
            Else
                ' Rejection order is: no row, union code 0, empty union CNPJ, then a value of zero
                ' or less.
                If CInt(dr("SindicatoPatronal")) = 0 Then
                    Return False
                ElseIf String.IsNullOrEmpty(CStr(dr("Cnpj"))) Then
                    Return False
                ElseIf CDec(dr("SindicatoValorContrib")) <= 0 Then
                    Return False
                End If
            End If

            Dim indApuracao As FolhaHelper.IndApuracao
            indApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)

            Dim competencia As String
            competencia = FolhaHelper.PeriodoApuracao(indApuracao)

            mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), competencia, indApuracao, 0)

            Dim esoc As New S1300.eSocial
            esoc.evtContrSindPatr = New S1300.eSocialEvtContrSindPatr
            esoc.evtContrSindPatr.Id = mGuia.DbEvento.IdEvento
            esoc.evtContrSindPatr.ideEvento = New S1300.eSocialEvtContrSindPatrIdeEvento
            ' indRetif is set to Normal here unconditionally.
            esoc.evtContrSindPatr.ideEvento.indRetif = S1300.eSocialEvtContrSindPatrIdeEventoIndRetif.Normal
            esoc.evtContrSindPatr.ideEvento.indApuracao = CType(indApuracao, S1300.TIndApuracao)
            esoc.evtContrSindPatr.ideEvento.perApur = competencia
            esoc.evtContrSindPatr.ideEvento.tpAmb = IdeEvento.Ambiente
            esoc.evtContrSindPatr.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            esoc.evtContrSindPatr.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

            esoc.evtContrSindPatr.ideEmpregador = New S1300.TEmpregador
            esoc.evtContrSindPatr.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            esoc.evtContrSindPatr.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

            ' Exactly one contribution entry is produced, typed as compulsory union contribution,
            ' with the value passed to ConvDec together with 2.
            esoc.evtContrSindPatr.contribSind = New List(Of S1300.eSocialEvtContrSindPatrContribSind)
            Dim contribSind As New S1300.eSocialEvtContrSindPatrContribSind
            contribSind.cnpjSindic = ConvStr(dr("Cnpj"))
            contribSind.tpContribSind = S1300.eSocialEvtContrSindPatrContribSindTpContribSind.ContribuicaoSindicalCompulsoria
            contribSind.vlrContribSind = ConvDec(CDec(dr("SindicatoValorContrib")), 2)
            esoc.evtContrSindPatr.contribSind.Add(contribSind)

            mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)

            Return True
        End Using
    End Function
End Class
End Namespace
