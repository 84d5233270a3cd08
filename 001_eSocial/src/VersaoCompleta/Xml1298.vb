' Builds the reopening event for periodic events (S1298 schema classes) for the first filtered
' employer and adds it to a periodic-events lot. The flow matches the other periodic generators:
' validate the filter, create the lot, create the database event record, then copy its IdEvento
' into the XML before queuing both.
Imports Welralix.Sped.Esocial
Imports S1298 = Welralix.Sped.Esocial.VersaoCompleta.S1298

Namespace VersaoCompleta
Friend Class Xml1298
    Inherits XmlEventoBase
    Public Sub New()
    End Sub

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum empregador para reabrir."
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

        ' The database record is stored with IndApuracao.Nenhum, while the XML below still carries
        ' the indicator derived from RotinaAnual. Both use the same competencia string.
        mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), competencia, FolhaHelper.IndApuracao.Nenhum, 0)

        Dim esoc As New S1298.eSocial
        esoc.evtReabreEvPer = New S1298.eSocialEvtReabreEvPer
        esoc.evtReabreEvPer.Id = mGuia.DbEvento.IdEvento
        esoc.evtReabreEvPer.ideEvento = New S1298.eSocialEvtReabreEvPerIdeEvento
        esoc.evtReabreEvPer.ideEvento.indApuracao = CType(indApuracao, S1298.TIndApuracao)
        esoc.evtReabreEvPer.ideEvento.perApur = competencia
        esoc.evtReabreEvPer.ideEvento.tpAmb = IdeEvento.Ambiente
        esoc.evtReabreEvPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        esoc.evtReabreEvPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        ' No responsible-person block is added here, whatever the inscription type.
        esoc.evtReabreEvPer.ideEmpregador = New S1298.TEmpregador
        esoc.evtReabreEvPer.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        esoc.evtReabreEvPer.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        mGuia.GerenciadorLote.AdicionarEvento(esoc, mGuia.DbEvento)

        Return True
    End Function
End Class
End Namespace
