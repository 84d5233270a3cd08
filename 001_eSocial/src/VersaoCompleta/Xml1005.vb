' Builds eSocial S-1005 table events, one for each establishment or construction site in
' mGuia.Filtro, and hands each one to the batch manager of mGuia. GerarXml checks the filter and
' creates the batch manager for table events. It then calls GerarRegistro for each item, and the
' first item that returns False ends the whole run with False. GerarRegistro reads one database
' row, registers the event through mGuia.CriarDbEvento, fills the S1005 object tree for an
' inclusão, alteração or exclusão, and queues it with GerenciadorLote.AdicionarEvento. The batch
' manager must exist before any GerarRegistro call, and CriarDbEvento must run before
' mGuia.DbEvento is read.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta
Imports Welralix.Sped.Esocial.Helpers

Namespace VersaoCompleta
Class Xml1005
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean
        ' An empty filter sets a message for the caller and returns Nothing, which the Boolean
        ' function turns into False, without creating a batch manager.
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum estabelecimento/obra para enviar."
            Return Nothing
        End If

        ' Cria o gerenciador de Lotes
        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosTabela)

        ' Percorre itens selecionados no filtro
        Dim Item As ItemFiltro
        ' Items are processed in filter order; a False from GerarRegistro returns at once, so
        ' later items get no event.
        For Each Item In mGuia.Filtro
            ' Gera o registro
            If Not Me.GerarRegistro(Item) Then Return Nothing
        Next

        Return True
    End Function

    ''' <summary>
    ''' SubTabelaWelralix = 1 reads a company from Empresas. Any other value reads a department,
    ''' taking the builder and payroll-relief flags from the representative company.
    ''' </summary>
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim sql As String
        ' Only the company query selects TpInscEstab and NrInscEstab; the department query leaves
        ' them out, so the fallback below always runs for departments.
        If item.SubTabelaWelralix = 1 Then
            sql = "SELECT Empresa AS Codigo, Nome, TipoIdent, Identificacao AS NrInscricao, TpInscEstab, NrInscEstab, TipoLotacaoTrib, CNAE AS CnaePrep, IndAcTrab AS AliqRat," &
                    " IndFAP AS Fap, TipoCaepf, TipoControlePonto, TipoContrAprendiz, TipoConstrutora, TipoDesoneracao FROM Empresas" &
                    $" WHERE Empresa = {item.IdRegistroWelralix}"
        Else
            ' Departamentos and Empresas are linked only through the two WHERE filters, so the
            ' department columns come paired with TipoConstrutora and TipoDesoneracao of
            ' mGuia.CodEmpresaRepresentante.
            sql = "SELECT d.CodDepto AS Codigo, d.Nome, d.TipoIdent, d.Ident AS NrInscricao, d.TipoLotacaoTrib, d.CnaePrep, d.AliqRat, d.Fap," &
                    " d.TipoCaepf, d.TipoControlePonto, d.TipoContrAprendiz, e.TipoConstrutora, e.TipoDesoneracao, d.NrInscrContratante" &
                    " FROM Departamentos AS d, Empresas AS e" &
                    $" WHERE d.CodDepto = {item.IdRegistroWelralix}" &
                    $" AND e.Empresa = {mGuia.CodEmpresaRepresentante}"
        End If
        Dim rs As IRecordset
        rs = MyApp.db.ExecuteDataSet(sql, True, Nothing)

        ' When no row exists for the code, the function returns Nothing (False), and GerarXml
        ' stops before the remaining items.
        If rs.RecordCount = 0 Then
            Return Nothing
        Else
            ' Cria Registro de GuiaEventoESocial
            Dim nomeTabela As String
            Dim idRegistro As String
            If item.SubTabelaWelralix = 1 Then
                nomeTabela = "Empresa"
                ' Company codes are zero-padded to at least three digits, e.g. 7 becomes 007 and
                ' 1234 stays 1234; departments use FormatarDepto instead.
                idRegistro = String.Format("{0:000}", rs.FieldVal("Codigo"))
            Else
                nomeTabela = "Departamento"
                idRegistro = FormatarDepto(rs.FieldVal("Codigo"), False)
            End If
            ' This must run before the XML is built, because it sets mGuia.DbEvento, whose
            ' IdEvento becomes the event Id and which is passed again to AdicionarEvento.
            mGuia.CriarDbEvento(rs.FieldVal("Codigo"), TabHelper.DescRegistro(nomeTabela, idRegistro, rs.FieldVal("Nome"), item, Nothing), item.TabIniValid, 0, item.SubTabelaWelralix)

            ' Cria o arquivo XML
            Dim o As New S1005.eSocial

            o.evtTabEstab = New S1005.eSocialEvtTabEstab

            ' ########################################################################
            ' #
            ' # Identificação do evento S-1005
            ' #
            ' ########################################################################
            o.evtTabEstab.Id = mGuia.DbEvento.IdEvento
            o.evtTabEstab.ideEvento = New S1005.TIdeCadastro
            o.evtTabEstab.ideEvento.tpAmb = IdeEvento.Ambiente
            o.evtTabEstab.ideEvento.procEmi = IdeEvento.ProcessoEmissao
            o.evtTabEstab.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor


            ' ########################################################################
            ' #
            ' # Identificação do Empregador
            ' #
            ' ########################################################################
            o.evtTabEstab.ideEmpregador = New S1005.TEmpregador
            o.evtTabEstab.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            o.evtTabEstab.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo


            ' ########################################################################
            ' #
            ' # Informações do Estabelecimento
            ' #
            ' ########################################################################
            o.evtTabEstab.infoEstab = New S1005.eSocialEvtTabEstabInfoEstab
            ' These defaults stay in place for departments, whose query returns no establishment
            ' inscription.
            Dim tpInscEstab As SByte = 0
            Dim nrInscEstab As String = Nothing
            If item.SubTabelaWelralix = 1 Then
                tpInscEstab = rs.FieldVal("TpInscEstab")
                nrInscEstab = ConvStr(rs.FieldVal("NrInscEstab"))
            End If
            ' With no establishment inscription, the row's own identification is used: TipoIdent
            ' 1, 2 and 3 map to tpInsc 1, 4 and 3. For example, a department with TipoIdent 2 is
            ' sent as tpInsc 4 with NrInscricao. Any other TipoIdent keeps the earlier tpInscEstab
            ' (0 for a department), while nrInsc still takes NrInscricao.
            If String.IsNullOrEmpty(nrInscEstab) Then
                Select Case CInt(rs.FieldVal("TipoIdent"))
                    Case 1 : tpInscEstab = 1  ' CNPJ
                    Case 2 : tpInscEstab = 4  ' CNO
                    Case 3 : tpInscEstab = 3  ' CAEPF
                End Select
                nrInscEstab = ConvStr(rs.FieldVal("NrInscricao"))
            End If

            ' --------------------------------
            ' Inclusão
            ' --------------------------------
            If item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão Then

                Dim Inc As New S1005.eSocialEvtTabEstabInfoEstabInclusao
                ' infoEstab.Item holds a single operation object; if TipoOperacao matches none of
                ' the three branches, it stays unset and the event is still queued.
                o.evtTabEstab.infoEstab.Item = Inc

                ' Identificação
                Inc.ideEstab = New S1005.TIdeEstab
                Inc.ideEstab.tpInsc = tpInscEstab
                Inc.ideEstab.nrInsc = nrInscEstab
                Inc.ideEstab.iniValid = item.TabIniValid

                ' Dados complementares
                Inc.dadosEstab = New S1005.TDadosEstab
                Inc.dadosEstab.cnaePrep = ConvStr(rs.FieldVal("CnaePrep"))
                Inc.dadosEstab.aliqGilrat = New S1005.TDadosEstabAliqGilrat
                Inc.dadosEstab.aliqGilrat.aliqRat = CSng(rs.FieldVal("AliqRat")).ToString
                ' When the employer inscription type is 2, fap and aliqRatAjust are left out.
                ' Otherwise both are set and their Specified flags are raised, which the
                ' serializer needs in order to emit these value fields. aliqRatAjust is AliqRat
                ' times Fap passed through ConvDec with 4, e.g. AliqRat 2 and Fap 0.5 multiply to
                ' 1.
                If mGuia.Empregador.TipoInscricaoArquivo <> 2 Then
                    Inc.dadosEstab.aliqGilrat.fap = ConvDec(CSng(rs.FieldVal("Fap")), 4)
                    Inc.dadosEstab.aliqGilrat.fapSpecified = True
                    Inc.dadosEstab.aliqGilrat.aliqRatAjust = ConvDec(CSng(rs.FieldVal("AliqRat")) * CSng(rs.FieldVal("Fap")), 4)
                    Inc.dadosEstab.aliqGilrat.aliqRatAjustSpecified = True
                End If

                ' The CAEPF block tests the final tpInsc, so it also appears when the fallback
                ' mapped TipoIdent 3 to tpInsc 3.
                If Inc.ideEstab.tpInsc = 3 Then
                    Inc.dadosEstab.infoCaepf = New S1005.TDadosEstabInfoCaepf
                    Inc.dadosEstab.infoCaepf.tpCaepf = rs.FieldVal("TipoCaepf")
                End If

                ' infoObra is built only when TipoConstrutora is 1 and tpInsc is 4;
                ' indSubstPatrObra is 2 when TipoDesoneracao is 0 and 1 for any other value.
                If CByte(rs.FieldVal("TipoConstrutora")) = 1 AndAlso tpInscEstab = 4 Then
                    Inc.dadosEstab.infoObra = New S1005.TDadosEstabInfoObra
                    If CInt(rs.FieldVal("TipoDesoneracao")) = 0 Then
                        Inc.dadosEstab.infoObra.indSubstPatrObra = 2
                    Else
                        Inc.dadosEstab.infoObra.indSubstPatrObra = 1
                    End If
                End If

                ' Folha de pontos e Aprendizes
                Inc.dadosEstab.infoTrab = New S1005.TDadosEstabInfoTrab
                ' regPt is always sent with its Specified flag raised, and the apprentice block is
                ' always created from TipoContrAprendiz.
                Inc.dadosEstab.infoTrab.regPt = rs.FieldVal("TipoControlePonto")
                Inc.dadosEstab.infoTrab.regPtSpecified = True
                Inc.dadosEstab.infoTrab.infoApr = New S1005.TDadosEstabInfoTrabInfoApr
                Inc.dadosEstab.infoTrab.infoApr.contApr = rs.FieldVal("TipoContrAprendiz")


                ' --------------------------------
                ' Alteração
                ' --------------------------------
            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Alteração Then

                ' The alteração branch repeats the inclusão mapping field for field, so an edit to
                ' one has to be copied to the other to keep both messages alike.
                Dim Alt As New S1005.eSocialEvtTabEstabInfoEstabAlteracao
                o.evtTabEstab.infoEstab.Item = Alt

                ' Identificação
                Alt.ideEstab = New S1005.TIdeEstab
                Alt.ideEstab.tpInsc = tpInscEstab
                Alt.ideEstab.nrInsc = nrInscEstab
                Alt.ideEstab.iniValid = item.TabIniValid

                ' Dados complementares
                Alt.dadosEstab = New S1005.TDadosEstab
                Alt.dadosEstab.cnaePrep = ConvStr(rs.FieldVal("CnaePrep"))
                Alt.dadosEstab.aliqGilrat = New S1005.TDadosEstabAliqGilrat
                Alt.dadosEstab.aliqGilrat.aliqRat = CSng(rs.FieldVal("AliqRat")).ToString
                If mGuia.Empregador.TipoInscricaoArquivo <> 2 Then
                    Alt.dadosEstab.aliqGilrat.fap = ConvDec(CSng(rs.FieldVal("Fap")), 4)
                    Alt.dadosEstab.aliqGilrat.fapSpecified = True
                    Alt.dadosEstab.aliqGilrat.aliqRatAjust = ConvDec(CSng(rs.FieldVal("AliqRat")) * CSng(rs.FieldVal("Fap")), 4)
                    Alt.dadosEstab.aliqGilrat.aliqRatAjustSpecified = True
                End If

                If Alt.ideEstab.tpInsc = 3 Then
                    Alt.dadosEstab.infoCaepf = New S1005.TDadosEstabInfoCaepf
                    Alt.dadosEstab.infoCaepf.tpCaepf = rs.FieldVal("TipoCaepf")
                End If

                If CByte(rs.FieldVal("TipoConstrutora")) = 1 AndAlso tpInscEstab = 4 Then
                    Alt.dadosEstab.infoObra = New S1005.TDadosEstabInfoObra
                    If CInt(rs.FieldVal("TipoDesoneracao")) = 0 Then
                        Alt.dadosEstab.infoObra.indSubstPatrObra = 2
                    Else
                        Alt.dadosEstab.infoObra.indSubstPatrObra = 1
                    End If
                End If

                ' Folha de pontos e Aprendizes
                Alt.dadosEstab.infoTrab = New S1005.TDadosEstabInfoTrab
                Alt.dadosEstab.infoTrab.regPt = rs.FieldVal("TipoControlePonto")
                Alt.dadosEstab.infoTrab.regPtSpecified = True
                Alt.dadosEstab.infoTrab.infoApr = New S1005.TDadosEstabInfoTrabInfoApr
                Alt.dadosEstab.infoTrab.infoApr.contApr = rs.FieldVal("TipoContrAprendiz")


                ' --------------------------------
                ' Exclusão
                ' --------------------------------
            ElseIf item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão Then

                ' An exclusão carries only the identification (type, number and iniValid) and no
                ' dadosEstab.
                Dim Exc As New S1005.eSocialEvtTabEstabInfoEstabExclusao
                o.evtTabEstab.infoEstab.Item = Exc

                ' Identificação
                Exc.ideEstab = New S1005.TIdeEstab
                Exc.ideEstab.tpInsc = tpInscEstab
                Exc.ideEstab.nrInsc = nrInscEstab
                Exc.ideEstab.iniValid = item.TabIniValid

            End If

            ' Queues the finished object with its database event; returning True lets GerarXml go
            ' on to the next item.
            mGuia.GerenciadorLote.AdicionarEvento(o, mGuia.DbEvento)
            Return True
        End If
    End Function

End Class
End Namespace
