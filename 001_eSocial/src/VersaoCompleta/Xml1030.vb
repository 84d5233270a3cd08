' Turns each selected Cargos row into an S1030 job table event and queues it in one table-event
' lote. GerarXml rejects an empty filter with a message, creates the lote, then calls
' GerarRegistro for each filter item in order and stops at the first False; items before it are
' already queued. GerarRegistro reads the row, creates the DbEvento whose Id the event reuses, and
' fills inclusion, alteration or exclusion content according to item.TipoOperacao.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml1030
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean

        If (mGuia.Filtro.Count = 0) Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum cargo para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

        For Each itemFiltro In mGuia.Filtro
            If (Not GerarRegistro(itemFiltro)) Then Return False
        Next

        Return True

    End Function


    Private Function GerarRegistro(item As ItemFiltro) As Boolean

        Dim rst As IRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Cargos " &
            "WHERE Cargo = " & item.IdRegistroWelralix, True, Nothing)

        ' A missing row returns False before any DbEvento is created, which stops GerarXml at this
        ' item.
        If (rst.RecordCount = 0) Then Return False

        ' The description pads the code to four digits, so Cargo 7 appears as "0007", while
        ' codCargo below is sent unpadded as "7".
        mGuia.CriarDbEvento(
            CInt(rst.FieldVal("Cargo")),
            TabHelper.DescRegistro(
                "Cargo",
                String.Format("{0:0000}", rst.FieldVal("Cargo")),
                CStr(rst.FieldVal("Descricao")), item, Nothing),
            item.TabIniValid, Nothing, 0)

        Dim eSocial1030 As S1030.eSocial
        eSocial1030 = New Welralix.Sped.Esocial.VersaoCompleta.S1030.eSocial
        eSocial1030.evtTabCargo = New S1030.eSocialEvtTabCargo
        eSocial1030.evtTabCargo.Id = mGuia.DbEvento.IdEvento
        eSocial1030.evtTabCargo.ideEvento = New S1030.TIdeCadastro
        eSocial1030.evtTabCargo.ideEvento.tpAmb = IdeEvento.Ambiente
        eSocial1030.evtTabCargo.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        eSocial1030.evtTabCargo.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        eSocial1030.evtTabCargo.ideEmpregador = New S1030.TEmpregador
        eSocial1030.evtTabCargo.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        eSocial1030.evtTabCargo.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        eSocial1030.evtTabCargo.infoCargo = New S1030.eSocialEvtTabCargoInfoCargo

        ' Inclusão and Alteração fill the same fields into different container types. Exclusão
        ' sends only the code and iniValid.
        If (item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão) Then

            Dim interno As New S1030.eSocialEvtTabCargoInfoCargoInclusao
            eSocial1030.evtTabCargo.infoCargo.Item = interno

            interno.ideCargo = New S1030.TideCargo
            interno.ideCargo.codCargo = CInt(rst.FieldVal("Cargo")).ToString
            ' iniValid is item.TabIniValid, the same value passed to CriarDbEvento, so the event
            ' and its database record share the start of validity.
            interno.ideCargo.iniValid = item.TabIniValid
            interno.dadosCargo = New S1030.TDadosCargo
            interno.dadosCargo.nmCargo = Helpers.ConvStr(rst.FieldVal("Descricao"))
            interno.dadosCargo.codCBO = Helpers.ConvStr(rst.FieldVal("CBO"))

        ElseIf (item.TipoOperacao = XmlTipoOperacaoEvento.Alteração) Then

            Dim interno As New S1030.eSocialEvtTabCargoInfoCargoAlteracao
            eSocial1030.evtTabCargo.infoCargo.Item = interno

            interno.ideCargo = New S1030.TideCargo
            interno.ideCargo.codCargo = CInt(rst.FieldVal("Cargo")).ToString
            interno.ideCargo.iniValid = item.TabIniValid
            interno.dadosCargo = New S1030.TDadosCargo
            interno.dadosCargo.nmCargo = Helpers.ConvStr(rst.FieldVal("Descricao"))
            interno.dadosCargo.codCBO = Helpers.ConvStr(rst.FieldVal("CBO"))

        ElseIf (item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão) Then

            Dim interno As New S1030.eSocialEvtTabCargoInfoCargoExclusao
            eSocial1030.evtTabCargo.infoCargo.Item = interno

            interno.ideCargo = New S1030.TideCargo
            interno.ideCargo.codCargo = CInt(rst.FieldVal("Cargo")).ToString
            interno.ideCargo.iniValid = item.TabIniValid

        End If

        mGuia.GerenciadorLote.AdicionarEvento(eSocial1030, mGuia.DbEvento)

        Return True

    End Function


End Class
End Namespace
