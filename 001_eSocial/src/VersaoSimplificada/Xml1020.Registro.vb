Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada
  Partial Friend Class Xml1020

    ''' <summary>
    ''' One S-1020 event per item: a company (SubTabelaWelralix 1) or a department that is a
    ''' lotação, keyed by the same code as the payroll events' ideEstabLot (TabHelper.CodLotacao).
    ''' </summary>
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
      Dim rs As IRecordset = LerLotacao(mGuia, item)
      If rs Is Nothing Then Return False

      Dim evt As New S1020.eSocial
      evt.evtTabLotacao = New S1020.eSocialEvtTabLotacao With {
        .Id = mGuia.DbEvento.IdEvento,
        .ideEvento = New S1020.T_ideEvento_evtTab With {.tpAmb = IdeEvento.Ambiente, .procEmi = IdeEvento.ProcessoEmissao, .verProc = IdeEvento.VersaoAplicativoEmissor},
        .ideEmpregador = New S1020.T_ideEmpregador With {.tpInsc = mGuia.Empregador.TipoInscricaoArquivo, .nrInsc = mGuia.Empregador.NrInscricaoArquivo},
        .infoLotacao = New S1020.eSocialEvtTabLotacaoInfoLotacao}

      Dim ide As New S1020.T_ideLotacao With {.codLotacao = TabHelper.CodLotacao(item.SubTabelaWelralix = 1, rs("Codigo")), .iniValid = item.TabIniValid}
      Dim dados As New S1020.T_dadosLotacao With {.tpLotacao = ConvStr(rs("TipoLotacaoTrib")),
        .fpasLotacao = New S1020.T_dadosLotacaoFpasLotacao With {.fpas = ConvStr(rs("Fpas")), .codTercs = ConvStr(rs("CodTercs"))}}
      If dados.tpLotacao <> "01" Then
        dados.tpInsc = TipoInscricaoLotacao(rs)
        dados.tpInscSpecified = True
        dados.nrInsc = FiltrarNumeros(rs("NrInscricao"))
      End If

      Select Case item.TipoOperacao
        Case XmlTipoOperacaoEvento.Inclusão
          evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoInclusao With {.ideLotacao = ide, .dadosLotacao = dados}
        Case XmlTipoOperacaoEvento.Alteração
          evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoAlteracao With {.ideLotacao = ide, .dadosLotacao = dados}
        Case XmlTipoOperacaoEvento.Exclusão
          evt.evtTabLotacao.infoLotacao.Item = New S1020.eSocialEvtTabLotacaoInfoLotacaoExclusao With {.ideLotacao = ide}
      End Select

      mGuia.GerenciadorLote.AdicionarEvento(evt, mGuia.DbEvento)
      Return True
    End Function

    ''' <summary>
    ''' Reads the item's company or department under the same column names and creates its database
    ''' event; Nothing when the record no longer exists. Both layout versions use it.
    ''' </summary>
    Friend Shared Function LerLotacao(guia As GuiaMensageriaEvento, item As ItemFiltro) As IRecordset
      Dim empresa As Boolean = item.SubTabelaWelralix = 1
      Dim dt As DataTable = RelatoriosHelper.Consultar(If(empresa,
        "SELECT Empresa AS Codigo, Nome, TipoIdent, Identificacao AS NrInscricao, TipoLotacaoTrib, FPAS AS Fpas, CodTerc AS CodTercs FROM Empresas WHERE Empresa = ?",
        "SELECT CodDepto AS Codigo, Nome, TipoIdent, Ident AS NrInscricao, TipoLotacaoTrib, Fpas, CodTercs FROM Departamentos WHERE CodDepto = ?"),
        item.IdRegistroWelralix)
      If dt.Rows.Count = 0 Then Return Nothing

      Dim rs As IRecordset = MyApp.db.CreateIRecordset(dt)
      Dim codigo As String = If(empresa, String.Format("{0:000}", rs("Codigo")), FormatarDepto(CInt(rs("Codigo")), False))
      guia.CriarDbEvento(CInt(rs("Codigo")), TabHelper.DescRegistro(If(empresa, "Empresa", "Departamento"), codigo, CStr(rs("Nome")), item),
                         item.TabIniValid, FolhaHelper.IndApuracao.Nenhum, item.SubTabelaWelralix)
      Return rs
    End Function

    ''' <summary>
    ''' eSocial tpInsc of the lotação's own inscription, from TipoIdent as for establishments (1 CNPJ,
    ''' 2 CNO, 3 CAEPF). Only a lotação other than the employer's own activity (01) sends it.
    ''' </summary>
    Friend Shared Function TipoInscricaoLotacao(rs As IRecordset) As SByte
      Select Case CInt(rs("TipoIdent"))
        Case 1 : Return 1
        Case 2 : Return 4
        Case 3 : Return 3
      End Select
      Return 0
    End Function

  End Class
End Namespace
