' Builds one establishment-table event for each selected filter item and appends each event to a
' shared batch. GerarXml rejects an empty filter, creates the table-event batch manager, then
' calls GerarRegistro for every item and stops at the first one that returns False. GerarRegistro
' reads either a company row or a department row joined with the representative company. It
' registers a database event record through mGuia, fills the employer and establishment
' identification, and attaches inclusion, alteration or exclusion data according to the item's
' operation type.
Imports Welralix.Sped.Esocial.Helpers

Namespace VersaoSimplificada
  Friend Class Xml1005 : Inherits XmlEventoBase
    Public Sub New()
      ' Parte I
      ' Tabela de Estabelecimentos, Obras ou Unidades de Orgão Público
    End Sub

    ''' <summary>
    ''' Returns False with a message when nothing is selected. The batch manager must exist before
    ''' the loop because each GerarRegistro call adds its event to mGuia.GerenciadorLote. Items
    ''' handled before a failing one are not removed from the batch here.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
      ' evento: tabEstab

      If mGuia.Filtro.Count = 0 Then
        mGuia.MsgRotinaCriacaoXml = "Nenhum estabelecimento/obra para enviar."
        Return False
      End If

      mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

      For Each item As ItemFiltro In mGuia.Filtro
        If Not GerarRegistro(item) Then Return False
      Next
      Return True
    End Function

    ''' <summary>
    ''' Returns False only when the queried row is missing, and the caller then abandons the
    ''' remaining items.
    ''' </summary>
    Private Function GerarRegistro(ByVal item As ItemFiltro) As Boolean
      Dim rs As IRecordset

      ' A SubTabelaWelralix of 1 treats the item's id as a company code; any other value treats it
      ' as a department code.
      If item.SubTabelaWelralix = 1 Then
        rs = MyApp.db.ExecuteDataSet("SELECT Empresa AS Codigo, Nome, TipoIdent" _
                                   + ", Identificacao AS NrInscricao, TpInscEstab, NrInscEstab" _
                                   + ", TipoLotacaoTrib, CNAE AS CnaePrep, IndAcTrab AS AliqRat, IndFAP AS Fap" _
                                   + ", TipoCaepf, TipoControlePonto, TipoContrAprendiz" _
                                   + ", TipoConstrutora, TipoDesoneracao" _
                                   + " FROM Empresas" _
                                   + String.Format(" WHERE Empresa = {0}", item.IdRegistroWelralix), True, Nothing)
      Else
        ' The join is filtered on both keys, so TipoConstrutora and TipoDesoneracao come from the
        ' representative company and every other column comes from the department. This query has
        ' no TpInscEstab or NrInscEstab columns.
        rs = MyApp.db.ExecuteDataSet("SELECT d.CodDepto AS Codigo, d.Nome, d.TipoIdent, d.Ident AS NrInscricao" _
                                   + ", d.TipoLotacaoTrib, d.CnaePrep, d.AliqRat, d.Fap" _
                                   + ", d.TipoCaepf, d.TipoControlePonto, d.TipoContrAprendiz" _
                                   + ", e.TipoConstrutora, e.TipoDesoneracao, d.NrInscrContratante" _
                                   + " FROM Departamentos AS d, Empresas AS e" _
                                   + String.Format(" WHERE d.CodDepto = {0}", item.IdRegistroWelralix) _
                                   + String.Format(" AND e.Empresa = {0}", mGuia.CodEmpresaRepresentante), True, Nothing)
      End If

      If rs.RecordCount = 0 Then Return False

      Dim TipoRegistro As String
      Dim CodigoRegistro As String

      If item.SubTabelaWelralix = 1 Then
        TipoRegistro = "Empresa"
        ' Company codes are zero-padded to three digits for the description text, e.g. 7 becomes
        ' "007".
        CodigoRegistro = String.Format("{0:000}", rs.FieldVal("Codigo"))
      Else
        TipoRegistro = "Departamento"
        CodigoRegistro = FormatarDepto(CInt(rs.FieldVal("Codigo")), False)
      End If

      Dim evt1005 As Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocial

      ' CriarDbEvento must run before the event is built, because mGuia.DbEvento supplies the XML
      ' Id below and is passed again when the event joins the batch.
      mGuia.CriarDbEvento(CInt(rs.FieldVal("Codigo")) _
                        , TabHelper.DescRegistro(TipoRegistro, CodigoRegistro, CStr(rs.FieldVal("Nome")), item, Nothing) _
                        , item.TabIniValid _
                        , FolhaHelper.IndApuracao.Nenhum _
                        , item.SubTabelaWelralix)

      evt1005 = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocial

      evt1005.evtTabEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocialEvtTabEstab
      evt1005.evtTabEstab.Id = mGuia.DbEvento.IdEvento

      evt1005.evtTabEstab.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_ideEvento_evtTab_inicial
      evt1005.evtTabEstab.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
      evt1005.evtTabEstab.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
      evt1005.evtTabEstab.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

      evt1005.evtTabEstab.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_ideEmpregador
      evt1005.evtTabEstab.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
      evt1005.evtTabEstab.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

      evt1005.evtTabEstab.infoEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocialEvtTabEstabInfoEstab

      ' These are the starting values for departments; only companies read explicit establishment
      ' inscription columns.
      Dim TpInscEstab As SByte = 0
      Dim NrInscEstab As String = Nothing

      If item.SubTabelaWelralix = 1 Then
        TpInscEstab = CSByte(rs.FieldVal("TpInscEstab"))
        NrInscEstab = ConvStr(rs.FieldVal("NrInscEstab"))
      End If

      ' With no explicit establishment number, type and number fall back to the record's own
      ' identification. TipoIdent 1 gives 1, 2 gives 4 and 3 gives 3, while any other TipoIdent
      ' keeps the current type (0 for a department). For example, a department with TipoIdent 2
      ' gets tpInsc 4 and nrInsc from its Ident column. For a company, this path replaces the
      ' TpInscEstab column value whenever TipoIdent is 1 to 3.
      If String.IsNullOrEmpty(NrInscEstab) Then
        Select Case CInt(rs.FieldVal("TipoIdent"))
          Case 1
            TpInscEstab = 1
          Case 2
            TpInscEstab = 4
          Case 3
            TpInscEstab = 3
        End Select

        NrInscEstab = ConvStr(rs.FieldVal("NrInscricao"))
      End If

      ' Exactly one of three payloads is assigned to infoEstab.Item. If the operation type matches
      ' none of them, Item stays unset and the event is still added to the batch.
      If item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão Then
        Dim itemInclusao As New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocialEvtTabEstabInfoEstabInclusao()
        evt1005.evtTabEstab.infoEstab.Item = itemInclusao

        itemInclusao.ideEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_ideEstab
        itemInclusao.ideEstab.tpInsc = TpInscEstab
        itemInclusao.ideEstab.nrInsc = NrInscEstab
        itemInclusao.ideEstab.iniValid = item.TabIniValid

        itemInclusao.dadosEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstab
        itemInclusao.dadosEstab.cnaePrep = ConvStr(rs.FieldVal("CnaePrep"))

        itemInclusao.dadosEstab.aliqGilrat = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabAliqGilrat
        ' The rate is read as Single and converted to SByte, which rounds to a whole number, e.g.
        ' 2.0 becomes 2.
        itemInclusao.dadosEstab.aliqGilrat.aliqRat = CSByte(CSng(rs.FieldVal("AliqRat")))

        ' On inclusion, FAP is filled only when the employer's inscription type is not 2 and the
        ' item asks for it. fapSpecified stays False for a zero FAP.
        If mGuia.Empregador.TipoInscricaoArquivo <> 2 AndAlso item.Tab1005EnviarFap Then
          itemInclusao.dadosEstab.aliqGilrat.fap = ConvDec(CDec(CSng(rs.FieldVal("Fap"))), 4)
          itemInclusao.dadosEstab.aliqGilrat.fapSpecified = (itemInclusao.dadosEstab.aliqGilrat.fap > 0)
        End If

        ' CAEPF data is added only when the resolved establishment type is 3.
        If itemInclusao.ideEstab.tpInsc = 3 Then
          itemInclusao.dadosEstab.infoCaepf = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoCaepf
          itemInclusao.dadosEstab.infoCaepf.tpCaepf = CSByte(rs.FieldVal("TipoCaepf"))
        End If

        ' Construction data needs a company flagged with TipoConstrutora 1 and an establishment
        ' type of 4. TipoDesoneracao 0 maps to indSubstPatrObra 2, and any other value maps to 1.
        If CByte(rs.FieldVal("TipoConstrutora")) = 1 AndAlso TpInscEstab = 4 Then
          itemInclusao.dadosEstab.infoObra = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoObra
          If CInt(rs.FieldVal("TipoDesoneracao")) = 0 Then
            itemInclusao.dadosEstab.infoObra.indSubstPatrObra = 2
          Else
            itemInclusao.dadosEstab.infoObra.indSubstPatrObra = 1
          End If
        End If

        ' Created empty so that the infoTrab group exists in the event.
        itemInclusao.dadosEstab.infoTrab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoTrab

      ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Alteração Then
        Dim itemAlteracao As New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocialEvtTabEstabInfoEstabAlteracao()
        evt1005.evtTabEstab.infoEstab.Item = itemAlteracao

        itemAlteracao.ideEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_ideEstab
        itemAlteracao.ideEstab.tpInsc = TpInscEstab
        itemAlteracao.ideEstab.nrInsc = NrInscEstab
        itemAlteracao.ideEstab.iniValid = item.TabIniValid

        itemAlteracao.dadosEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstab
        itemAlteracao.dadosEstab.cnaePrep = ConvStr(rs.FieldVal("CnaePrep"))

        itemAlteracao.dadosEstab.aliqGilrat = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabAliqGilrat
        itemAlteracao.dadosEstab.aliqGilrat.aliqRat = CSByte(CSng(rs.FieldVal("AliqRat")))

        ' Unlike inclusion, alteration ignores Tab1005EnviarFap and always sets fapSpecified to
        ' True. A zero FAP is therefore still marked as specified whenever the employer type is
        ' not 2.
        If mGuia.Empregador.TipoInscricaoArquivo <> 2 Then
          itemAlteracao.dadosEstab.aliqGilrat.fap = ConvDec(CDec(CSng(rs.FieldVal("Fap"))), 4)
          itemAlteracao.dadosEstab.aliqGilrat.fapSpecified = True
        End If

        If itemAlteracao.ideEstab.tpInsc = 3 Then
          itemAlteracao.dadosEstab.infoCaepf = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoCaepf
          itemAlteracao.dadosEstab.infoCaepf.tpCaepf = CSByte(rs.FieldVal("TipoCaepf"))
        End If

        If CByte(rs.FieldVal("TipoConstrutora")) = 1 AndAlso TpInscEstab = 4 Then
          itemAlteracao.dadosEstab.infoObra = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoObra
          If CInt(rs.FieldVal("TipoDesoneracao")) = 0 Then
            itemAlteracao.dadosEstab.infoObra.indSubstPatrObra = 2
          Else
            itemAlteracao.dadosEstab.infoObra.indSubstPatrObra = 1
          End If
        End If

        itemAlteracao.dadosEstab.infoTrab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_dadosEstabInfoTrab

      ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão Then
        ' Exclusion carries only the establishment key and the start of validity.
        Dim itemExclusao As New Welralix.Sped.Esocial.VersaoSimplificada.S1005.eSocialEvtTabEstabInfoEstabExclusao()
        evt1005.evtTabEstab.infoEstab.Item = itemExclusao

        itemExclusao.ideEstab = New Welralix.Sped.Esocial.VersaoSimplificada.S1005.T_ideEstab
        itemExclusao.ideEstab.tpInsc = TpInscEstab
        itemExclusao.ideEstab.nrInsc = NrInscEstab
        itemExclusao.ideEstab.iniValid = item.TabIniValid
      End If

      ' The event is queued together with the DbEvento created earlier for this item.
      mGuia.GerenciadorLote.AdicionarEvento(evt1005, mGuia.DbEvento)

      Return True
    End Function
  End Class

End Namespace
