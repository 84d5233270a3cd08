' Builds one rubric-table event for each selected filter item and appends it to a shared batch.
' GerarXml rejects an empty filter, creates the table-event batch manager and calls GerarRegistro
' for each item, stopping at the first failure. GerarRegistro reads the rubric row and the
' representative company's CalcularPIS flag, then picks either the vacation set or the regular set
' of nature and incidence codes. It registers a database event record and fills an inclusion,
' alteration or exclusion payload keyed by code, table identifier and start of validity.
Imports Welralix.Sped.Esocial.Helpers

Namespace VersaoSimplificada
  Friend Class Xml1010 : Inherits XmlEventoBase
    Public Sub New()
      ' Parte I
      ' Tabela de Rubricas
    End Sub

    ''' <summary>
    ''' An empty filter sets a message and returns False. The batch manager is created before any
    ''' GerarRegistro call adds events to it.
    ''' </summary>
    Protected Overrides Function GerarXml() As Boolean
      ' evento: tabRubrica

      If mGuia.Filtro.Count = 0 Then
        mGuia.MsgRotinaCriacaoXml = "Nenhuma rubrica para enviar."
        Return False
      End If

      mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

      For Each item As ItemFiltro In mGuia.Filtro
        If Not GerarRegistro(item) Then Return False
      Next
      Return True
    End Function

    ''' <summary>
    ''' Returns False when no rubric has the item's code, which ends the caller's loop.
    ''' </summary>
    Private Function GerarRegistro(ByVal item As ItemFiltro) As Boolean
      Dim rs As IRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Eventos" _
                                                   + " WHERE Codigo = " & item.IdRegistroWelralix, True, Nothing)
      If rs.RecordCount = 0 Then Return False
      ' The representative company's CalcularPIS value decides whether the PIS/PASEP incidence
      ' code is sent at all.
      Dim EnviarCodRubrica As Boolean = CBool(MyApp.db.ExecuteScalar("SELECT CalcularPIS FROM EmpresaMesCorrente" _
                                                             + String.Format(" WHERE Empresa = {0}", mGuia.CodEmpresaRepresentante)))

      Dim TipoRubrica As SByte = CType(rs.FieldVal("TipoRubrica"), SByte)

      Dim evt1010 As Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocial

      Dim CodRubrica As Integer = CInt(rs.FieldVal("Codigo"))
      Dim Rubrica As String = CodRubrica.ToString()
      ' The table identifier depends on both the item's rubric table and the rubric code.
      Dim ideTabRubr As String = RubricasHelper.IdeTabRubr(item.TabRubrica, CodRubrica)

      ' Registered before the XML is built because mGuia.DbEvento supplies the event Id. The
      ' subtable argument is 0 here.
      mGuia.CriarDbEvento(CInt(rs.FieldVal("Codigo")) _
                        , RubricasHelper.DescRegistro(CodRubrica, CStr(rs.FieldVal("Nome")), item) _
                        , item.TabIniValid _
                        , FolhaHelper.IndApuracao.Nenhum _
                        , 0)

      evt1010 = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocial

      evt1010.evtTabRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocialEvtTabRubrica
      evt1010.evtTabRubrica.Id = mGuia.DbEvento.IdEvento

      evt1010.evtTabRubrica.ideEvento = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_ideEvento_evtTab
      evt1010.evtTabRubrica.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
      evt1010.evtTabRubrica.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
      evt1010.evtTabRubrica.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor

      evt1010.evtTabRubrica.ideEmpregador = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_ideEmpregador
      evt1010.evtTabRubrica.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
      evt1010.evtTabRubrica.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

      evt1010.evtTabRubrica.infoRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocialEvtTabRubricaInfoRubrica

      Dim CodNatRubrica As String
      Dim CodIncidIrRf As String
      Dim CodIncidContribPrev As String
      Dim CodIncidFgts As String
      Dim CodRubricaPisPasep As String

      ' Vacation rubrics use their own nature and IRRF columns and force the social security, FGTS
      ' and PIS codes to "00". Other rubrics read every code from its own column.
      If item.TabRubrica = TabRubrica.Ferias Then
        CodNatRubrica = CInt(rs.FieldVal("FeriasNatRubrica")).ToString()
        ' "{0:00}" pads to two digits, so 9 becomes "09" and 11 stays "11". The nature code is not
        ' padded.
        CodIncidIrRf = String.Format("{0:00}", rs.FieldVal("FeriasCodIncidIrrf"))
        CodIncidContribPrev = "00"
        CodIncidFgts = "00"

        CodRubricaPisPasep = "00"
      Else
        CodNatRubrica = CInt(rs.FieldVal("NatRubrica")).ToString()
        CodIncidIrRf = String.Format("{0:00}", rs.FieldVal("CodIncidIrrf"))
        CodIncidContribPrev = String.Format("{0:00}", rs.FieldVal("CodIncidContrPrevid"))
        CodIncidFgts = String.Format("{0:00}", rs.FieldVal("CodIncidFgts"))

        CodRubricaPisPasep = String.Format("{0:00}", rs.FieldVal("CodRubrica"))
      End If

      ' When the flag is off, the PIS code is cleared even for vacation rubrics, so codIncPisPasep
      ' is left Nothing in the payload.
      If Not EnviarCodRubrica Then
        CodRubricaPisPasep = Nothing
      End If

      ' Inclusion and alteration fill identical fields, while exclusion sends only the rubric key.
      ' If the operation type matches none of the three, infoRubrica.Item stays unset and the
      ' event is still queued.
      If item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão Then
        Dim itemInclusao As New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocialEvtTabRubricaInfoRubricaInclusao()
        evt1010.evtTabRubrica.infoRubrica.Item = itemInclusao

        itemInclusao.ideRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_ideRubrica
        ' The code is sent as unpadded integer text, e.g. 1005 becomes "1005".
        itemInclusao.ideRubrica.codRubr = Rubrica
        itemInclusao.ideRubrica.ideTabRubr = ideTabRubr
        itemInclusao.ideRubrica.iniValid = item.TabIniValid

        itemInclusao.dadosRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_dadosRubrica
        itemInclusao.dadosRubrica.dscRubr = ConvStr(rs.FieldVal("Nome"))
        itemInclusao.dadosRubrica.natRubr = CodNatRubrica
        itemInclusao.dadosRubrica.tpRubr = TipoRubrica
        itemInclusao.dadosRubrica.codIncCP = CodIncidContribPrev
        itemInclusao.dadosRubrica.codIncIRRF = CodIncidIrRf
        itemInclusao.dadosRubrica.codIncFGTS = CodIncidFgts
        itemInclusao.dadosRubrica.codIncPisPasep = CodRubricaPisPasep

      ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Alteração Then
        Dim itemAlteracao As New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocialEvtTabRubricaInfoRubricaAlteracao()
        evt1010.evtTabRubrica.infoRubrica.Item = itemAlteracao

        itemAlteracao.ideRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_ideRubrica
        itemAlteracao.ideRubrica.codRubr = Rubrica
        itemAlteracao.ideRubrica.ideTabRubr = ideTabRubr
        itemAlteracao.ideRubrica.iniValid = item.TabIniValid

        itemAlteracao.dadosRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_dadosRubrica
        itemAlteracao.dadosRubrica.dscRubr = ConvStr(rs.FieldVal("Nome"))
        itemAlteracao.dadosRubrica.natRubr = CodNatRubrica
        itemAlteracao.dadosRubrica.tpRubr = TipoRubrica
        itemAlteracao.dadosRubrica.codIncCP = CodIncidContribPrev
        itemAlteracao.dadosRubrica.codIncIRRF = CodIncidIrRf
        itemAlteracao.dadosRubrica.codIncFGTS = CodIncidFgts
        itemAlteracao.dadosRubrica.codIncPisPasep = CodRubricaPisPasep

      ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão Then
        Dim itemExclusao As New Welralix.Sped.Esocial.VersaoSimplificada.S1010.eSocialEvtTabRubricaInfoRubricaExclusao()
        evt1010.evtTabRubrica.infoRubrica.Item = itemExclusao

        itemExclusao.ideRubrica = New Welralix.Sped.Esocial.VersaoSimplificada.S1010.T_ideRubrica
        itemExclusao.ideRubrica.codRubr = Rubrica
        itemExclusao.ideRubrica.ideTabRubr = ideTabRubr
        itemExclusao.ideRubrica.iniValid = item.TabIniValid
      End If

      ' The event is queued with the DbEvento created for this item.
      mGuia.GerenciadorLote.AdicionarEvento(evt1010, mGuia.DbEvento)

      Return True
    End Function
  End Class
End Namespace
