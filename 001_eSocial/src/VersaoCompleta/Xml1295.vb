' Builds the totalization-request event for contingency payment (S1295 schema classes) for a
' single employer and queues it for sending. GerarXml checks that the filter has an entry, opens a
' periodic-events lot and hands only the first filter item to GerarRegistro. GerarRegistro must
' create the database event record before filling the XML, because the event Id is read back from
' mGuia.DbEvento. It then adds the XML and that record to the lot together.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports S1295 = Welralix.Sped.Esocial.VersaoCompleta.S1295

Namespace VersaoCompleta
Friend Class Xml1295
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    ''' <summary>
    ''' When there is nothing to process, this returns False and puts a message in
    ''' MsgRotinaCriacaoXml. Filter items after the first are not read.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum empregador para solicitar totalização para pagamento em contingência."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

        Return GerarRegistro(mGuia.Filtro(0))
    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim indApuracao As FolhaHelper.IndApuracao
        ' The annual-routine flag decides the apuration indicator, and that indicator decides the
        ' period string written to both the database record and perApur.
        indApuracao = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)

        Dim competencia As String
        competencia = FolhaHelper.PeriodoApuracao(indApuracao)

        mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), competencia, indApuracao, 0)

        Dim esoc As New S1295.eSocial
        esoc.evtTotConting = New S1295.eSocialEvtTotConting
        esoc.evtTotConting.Id = mGuia.DbEvento.IdEvento
        esoc.evtTotConting.ideEvento = New S1295.eSocialEvtTotContingIdeEvento
        esoc.evtTotConting.ideEvento.indApuracao = CType(indApuracao, S1295.TIndApuracao)
        esoc.evtTotConting.ideEvento.perApur = competencia
        esoc.evtTotConting.ideEvento.tpAmb = IdeEvento.Ambiente
        esoc.evtTotConting.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        esoc.evtTotConting.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

        esoc.evtTotConting.ideEmpregador = New S1295.TEmpregador
        esoc.evtTotConting.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        esoc.evtTotConting.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        ' Only employers registered by CPF get the responsible-person block, filled from the
        ' contact columns of the representative company's Empresas row.
        If mGuia.Empregador.TipoInscricao = TiposInscricao.CPF Then
            Dim sql As String = "SELECT Contato, CPFContato, DDD, Telefone, Email FROM Empresas" &
                String.Format(" WHERE Empresa = {0}", mGuia.CodEmpresaRepresentante)
            Using dr As AdoNetRecordset = db.ExecuteDataSet(sql, True, Nothing)
                esoc.evtTotConting.ideRespInf = New S1295.eSocialEvtTotContingIdeRespInf
                esoc.evtTotConting.ideRespInf.nmResp = ConvStr(dr("Contato"))
                esoc.evtTotConting.ideRespInf.cpfResp = FiltrarNumeros(CStr(dr("CPFContato")))
                esoc.evtTotConting.ideRespInf.telefone = Telefone(CStr(dr("DDD")), CStr(dr("Telefone")))
                esoc.evtTotConting.ideRespInf.email = ConvStr(dr("Email"))
            End Using
        End If

        mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)

        Return True
    End Function
End Class
End Namespace
