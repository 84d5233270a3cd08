' Builds eSocial S-1010 rubric table events from rows of Eventos, one for each item in
' mGuia.Filtro, and queues them in the batch manager of mGuia. GerarXml checks the filter, creates
' the table-event batch manager and calls GerarRegistro for each item, stopping with False at the
' first failure. GerarRegistro loads the row by code, registers the event with CriarDbEvento,
' fills the S1010 tree for the requested operation and adds it to GerenciadorLote.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta
Imports Welralix.Sped.Esocial.Helpers

Namespace VersaoCompleta
Class Xml1010
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean
        ' An empty filter only sets the message and returns Nothing, which the Boolean function
        ' reads as False.
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma rubrica para enviar."
            Return Nothing
        End If

        ' Cria o gerenciador de Lotes
        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosTabela)

        ' Percorre itens selecionados no filtro
        Dim Item As ItemFiltro
        ' Items are handled in order; a False result ends the run before the remaining items.
        For Each Item In mGuia.Filtro
            ' Gera o registro
            If Not Me.GerarRegistro(Item) Then Return Nothing
        Next

        Return True
    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim sql As String
        sql = "SELECT * FROM Eventos WHERE Codigo = " & item.IdRegistroWelralix
        Dim rs As IRecordset
        rs = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        ' When no row matches, the function returns Nothing, which means False, and GerarXml then
        ' stops.
        If rs.RecordCount = 0 Then
            Return Nothing
        Else
            ' Cria Registro de GuiaEventoESocial
            mGuia.CriarDbEvento(rs.FieldVal("Codigo"), TabHelper.DescRegistro("Rubrica", String.Format("{0:000}", rs.FieldVal("Codigo")), rs.FieldVal("Nome"), item, Nothing), item.TabIniValid, 0, 0)

            ' Cria o arquivo XML
            Dim o As New S1010.eSocial

            ' The event Id comes from mGuia.DbEvento, which the CriarDbEvento call above sets, so
            ' that call has to stay ahead of this block. The description pads the code to three
            ' digits, e.g. 5 as 005.
            o.evtTabRubrica = New S1010.eSocialEvtTabRubrica

            ' ########################################################################
            ' #
            ' # Identificação do evento S-1010
            ' #
            ' ########################################################################
            o.evtTabRubrica.Id = mGuia.DbEvento.IdEvento
            o.evtTabRubrica.ideEvento = New S1010.TIdeCadastro
            o.evtTabRubrica.ideEvento.tpAmb = IdeEvento.Ambiente
            o.evtTabRubrica.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            o.evtTabRubrica.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor


            ' ########################################################################
            ' #
            ' # Identificação do Empregador
            ' #
            ' ########################################################################
            o.evtTabRubrica.ideEmpregador = New S1010.TEmpregador
            o.evtTabRubrica.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            o.evtTabRubrica.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo


            ' ########################################################################
            ' #
            ' # Informações da Rubrica
            ' #
            ' ########################################################################
            o.evtTabRubrica.infoRubrica = New S1010.eSocialEvtTabRubricaInfoRubrica
            ' TipoRubrica is read once before branching and used only by inclusão and alteração,
            ' because exclusão sends no dadosRubrica.
            Dim Tp As SByte = rs.FieldVal("TipoRubrica")

            ' --------------------------------
            ' Inclusão
            ' --------------------------------
            If item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão Then

                Dim Inc As New S1010.eSocialEvtTabRubricaInfoRubricaInclusao
                o.evtTabRubrica.infoRubrica.Item = Inc

                Inc.ideRubrica = New S1010.TIdeRubrica
                ' codRubr is the plain integer text with no padding, e.g. code 5 is sent as 5
                ' while the event description shows 005.
                Inc.ideRubrica.codRubr = CInt(rs.FieldVal("Codigo")).ToString
                ' The table identifier comes from RubricasHelper for TabRubrica.Geral and is the
                ' same in all three branches, so an alteração or exclusão names the rubric exactly
                ' as its inclusão did.
                Inc.ideRubrica.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                Inc.ideRubrica.iniValid = item.TabIniValid

                Inc.dadosRubrica = New S1010.TDadosRubrica
                Inc.dadosRubrica.dscRubr = ConvStr(rs.FieldVal("Nome"))
                Inc.dadosRubrica.natRubr = CInt(rs.FieldVal("NatRubrica")).ToString
                Inc.dadosRubrica.tpRubr = Tp
                ' Incidence codes are formatted to at least two digits, e.g. 1 becomes 01 and 11
                ' stays 11; codIncSIND is always 00.
                Inc.dadosRubrica.codIncCP = String.Format("{0:00}", rs.FieldVal("CodIncidContrPrevid"))
                Inc.dadosRubrica.codIncIRRF = String.Format("{0:00}", rs.FieldVal("CodIncidIrrf"))
                Inc.dadosRubrica.codIncFGTS = String.Format("{0:00}", rs.FieldVal("CodIncidFgts"))
                Inc.dadosRubrica.codIncSIND = "00"


                ' --------------------------------
                ' Alteração
                ' --------------------------------
            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Alteração Then

                ' The alteração branch mirrors the inclusão mapping field by field; keep the two
                ' in step when changing either one.
                Dim Alt As New S1010.eSocialEvtTabRubricaInfoRubricaAlteracao
                o.evtTabRubrica.infoRubrica.Item = Alt

                Alt.ideRubrica = New S1010.TIdeRubrica
                Alt.ideRubrica.codRubr = CInt(rs.FieldVal("Codigo")).ToString
                Alt.ideRubrica.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                Alt.ideRubrica.iniValid = item.TabIniValid

                Alt.dadosRubrica = New S1010.TDadosRubrica
                Alt.dadosRubrica.dscRubr = ConvStr(rs.FieldVal("Nome"))
                Alt.dadosRubrica.natRubr = CInt(rs.FieldVal("NatRubrica")).ToString
                Alt.dadosRubrica.tpRubr = Tp
                Alt.dadosRubrica.codIncCP = String.Format("{0:00}", rs.FieldVal("CodIncidContrPrevid"))
                Alt.dadosRubrica.codIncIRRF = String.Format("{0:00}", rs.FieldVal("CodIncidIrrf"))
                Alt.dadosRubrica.codIncFGTS = String.Format("{0:00}", rs.FieldVal("CodIncidFgts"))
                Alt.dadosRubrica.codIncSIND = "00"


                ' --------------------------------
                ' Exclusão
                ' --------------------------------
            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão Then

                ' An exclusão sends only ideRubrica: the code, the table identifier and iniValid.
                Dim Exc As New S1010.eSocialEvtTabRubricaInfoRubricaExclusao
                o.evtTabRubrica.infoRubrica.Item = Exc

                Exc.ideRubrica = New S1010.TIdeRubrica
                Exc.ideRubrica.codRubr = CInt(rs.FieldVal("Codigo")).ToString
                Exc.ideRubrica.ideTabRubr = RubricasHelper.IdeTabRubr(TabRubrica.Geral, 0)
                Exc.ideRubrica.iniValid = item.TabIniValid

            End If

            ' Queues the event with its database record, and True lets GerarXml move on. If
            ' TipoOperacao matched no branch, infoRubrica.Item is unset but the event is still
            ' queued.
            mGuia.GerenciadorLote.AdicionarEvento(o, mGuia.DbEvento)
            Return True
        End If
    End Function

    End Class
End Namespace
