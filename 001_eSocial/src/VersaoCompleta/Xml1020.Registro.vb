Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Partial Friend Class Xml1020

    ''' <summary>
    ''' Layout 2.5 form of the S-1020 event; the record is read as in VersaoSimplificada.Xml1020.
    ''' </summary>
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        ' LerLotacao also creates the DbEvento, so it must run before the event is built, because
        ' the event Id is taken from mGuia.DbEvento.IdEvento.
        Dim rs As IRecordset = VersaoSimplificada.Xml1020.LerLotacao(mGuia, item)
        ' A company or department no longer in the database adds no event.
        If rs Is Nothing Then Return False

        Dim evt As New S1020.eSocial
        evt.evtTabLotacao = New S1020.eSocialEvtTabLotacao With {
            .Id = mGuia.DbEvento.IdEvento,
            .ideEvento = New S1020.TIdeCadastro With {.tpAmb = IdeEvento.Ambiente, .procEmi = IdeEvento.ProcessoEmissao, .verProc = IdeEvento.VersaoAplicativoEmissor},
            .ideEmpregador = New S1020.TEmpregador With {.tpInsc = mGuia.Empregador.TipoInscricaoArquivo, .nrInsc = mGuia.Empregador.NrInscricaoArquivo},
            .infoLotacao = New S1020.eSocialEvtTabLotacaoInfoLotacao}

        ' The code is built by TabHelper.CodLotacao, the same way as for the payroll events, with
        ' SubTabelaWelralix 1 marking a company.
        Dim ide As New S1020.TIdeLotacao With {.codLotacao = TabHelper.CodLotacao(item.SubTabelaWelralix = 1, rs("Codigo")), .iniValid = item.TabIniValid}
        Dim dados As New S1020.TDadosLotacao With {.tpLotacao = ConvStr(rs("TipoLotacaoTrib")),
            .fpasLotacao = New S1020.TDadosLotacaoFpasLotacao With {.fpas = ConvStr(rs("Fpas")), .codTercs = ConvStr(rs("CodTercs"))}}
        ' Type 01 sends no inscription. Any other type adds tpInsc, with tpInscSpecified set so
        ' that it is written, and adds nrInsc from NrInscricao.
        If dados.tpLotacao <> "01" Then
            ' TipoIdent 1 gives 1, 2 gives 4, 3 gives 3, and any other value gives 0.
            dados.tpInsc = VersaoSimplificada.Xml1020.TipoInscricaoLotacao(rs)
            dados.tpInscSpecified = True
            dados.nrInsc = FiltrarNumeros(rs("NrInscricao"))
        End If

        Select Case item.TipoOperacao
            Case XmlTipoOperacaoEvento.Inclusão
                evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoInclusao With {.ideLotacao = ide, .dadosLotacao = dados}
            Case XmlTipoOperacaoEvento.Alteração
                evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoAlteracao With {.ideLotacao = ide, .dadosLotacao = dados}
            ' An exclusion carries only the identification, without dadosLotacao.
            Case XmlTipoOperacaoEvento.Exclusão
                evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoExclusao With {.ideLotacao = ide}
        End Select

        ' The event joins the batch together with the DbEvento that LerLotacao created.
        mGuia.GerenciadorLote.AdicionarEvento(evt, mGuia.DbEvento)
        Return True
    End Function

End Class
End Namespace
