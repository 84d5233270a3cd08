' Builds eSocial S-2230 temporary-absence events, one per entry of mGuia.Filtro, and adds each to
' the batch for non-periodic events. GerarXml checks the filter, creates the batch manager once
' and calls GerarRegistro for each item. GerarRegistro reads the employee, the matching absence
' history row and the employee documents. It then registers a database event through mGuia, fills
' the S2230 object from those rows and adds it to the batch. Processing stops at the first item
' that fails.
Imports eSocial.VersaoCompleta
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta
Imports Welralix

Namespace VersaoCompleta
    Friend Class Xml2230
        Inherits XmlEventoBase

        Protected Overrides Function GerarXml() As Boolean
            ' With an empty filter nothing is generated, and the message tells the caller why.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum afastamento para enviar."
                Return False
            End If

            ' The batch manager must exist before the loop because GerarRegistro adds every event
            ' to mGuia.GerenciadorLote.
            mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

            For Each item In mGuia.Filtro
                ' A failing item ends the whole run with False, and events already added for
                ' earlier items stay in the batch.
                If Not GerarRegistro(item) Then
                    Return False
                End If
            Next

            Return True
        End Function

        ' retorna False quando o afastamento é inválido
        Private Function GerarRegistro(item As ItemFiltro) As Boolean
            Dim idWelralix = item.IdRegistroWelralix
            Dim rsFunc = MyApp.db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {idWelralix}", True, Nothing)
            Dim ultMot As String = Nothing
            Dim TotalDiasGoza As Integer = 0
            ' An item whose id has no employee row is rejected.
            If rsFunc.RecordCount = 0 Then
                Return False
            End If

            Dim indice As IndiceRetificacao = IndiceRetificacao.Original
            Dim nrReciboEvento As String = Nothing
            ' A rectification carries the receipt number of the event it replaces, while an
            ' original leaves nrRecibo as Nothing.
            If item.Retificacao Then
                indice = IndiceRetificacao.Retificacao
                nrReciboEvento = item.NrReciboEvento
            End If

            ' The history row may match either the start date or the return date, so an item that
            ' has only an end date still finds its absence.
            Dim rsAfast = MyApp.db.ExecuteDataSet("SELECT * FROM HistAfastamentos" &
                                      $" WHERE FuncionarioID = {rsFunc("FuncionarioID")}" &
                                      $" AND (Data = {DbHelper.DateToDBString(item.DataIniAfastamento)}" &
                                      $" OR DataRetorno = {DbHelper.DateToDBString(item.DataFimAfastamento)})", True, Nothing)

            If rsAfast.RecordCount = 0 Then
                Return False
            End If

            Dim Cid As String = Nothing
            Dim NroDiasConcedidos As Integer = 0
            Dim nmEmit As String = Nothing
            Dim ideOC As Integer = 0
            Dim nrOc As String = Nothing
            Dim ufOC As String = Nothing
            ' The reason code decides both whether certificate data is loaded here and whether an
            ' infoAtestado block is written below.
            Dim mot As String = rsAfast("codMotAfast")

            If String.IsNullOrEmpty(ultMot) Then ultMot = mot

            ' Certificate fields are loaded only when there is a start date and the reason is 01,
            ' 03 or 35. For any other reason they stay Nothing or zero.
            If DataHora.TemData(item.DataIniAfastamento) Then
                If mot <> "01" AndAlso mot <> "03" AndAlso mot <> "35" Then
                    'Alterado em 05/02/19
                Else
                    NroDiasConcedidos = rsAfast("AtestadoDiasConcedidos")
                    Cid = rsAfast("CodCid")
                    NroDiasConcedidos = rsAfast("AtestadoDiasConcedidos")
                    nmEmit = rsAfast("AtestadoEmissorNome")
                    ideOC = rsAfast("AtestadoEmissorOc")
                    nrOc = rsAfast("AtestadoEmissorNrOc")
                    ufOC = rsAfast("AtestadoEmissorUfOc")

                    ' só juntar os afastamentos caso o motivo dos afastamentos seja o mesmo.
                    If mot = ultMot Then
                        TotalDiasGoza += NroDiasConcedidos
                    End If

                End If
            End If

            Dim rsFuncDocs = MyApp.db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {idWelralix}", True, Nothing)

            ' The event period comes from the start date when present, otherwise from the end
            ' date. For example, an item with only DataFimAfastamento is filed under that end
            ' date's period.
            Dim Data As DateTime
            If DataHora.TemData(item.DataIniAfastamento) Then
                Data = item.DataIniAfastamento
            Else
                ' nem sempre temos um retorno, mas temos o fim.
                Data = item.DataFimAfastamento
            End If

            ' This call must run before the XML is built because mGuia.DbEvento.IdEvento supplies
            ' evtAfastTemp.Id.
            mGuia.CriarDbEvento(item.IdRegistroWelralix,
                                FuncHelper.DescRegistro(rsFunc, True, FuncHelper.DescDatasAfast(item)),
                                Helpers.ConvDtPeriodo(Data),
                                FolhaHelper.IndApuracao.Nenhum,
                                0)

            Dim xml As New S2230.eSocial()
            xml.evtAfastTemp = New S2230.eSocialEvtAfastTemp()
            xml.evtAfastTemp.Id = mGuia.DbEvento.IdEvento
            xml.evtAfastTemp.ideEvento = New S2230.TIdeEveTrab()
            With xml.evtAfastTemp.ideEvento
                .indRetif = indice
                .nrRecibo = nrReciboEvento
                .tpAmb = IdeEvento.Ambiente
                .procEmi = IdeEvento.ProcessoEmissao
                .verProc = IdeEvento.VersaoAplicativoEmissor
            End With

            xml.evtAfastTemp.ideEmpregador = New S2230.TEmpregador()
            With xml.evtAfastTemp.ideEmpregador
                .tpInsc = mGuia.Empregador.TipoInscricaoArquivo
                .nrInsc = mGuia.Empregador.NrInscricaoArquivo
            End With

            xml.evtAfastTemp.ideVinculo = New S2230.eSocialEvtAfastTempIdeVinculo()
            With xml.evtAfastTemp.ideVinculo
                .cpfTrab = Helpers.ConvStr(rsFuncDocs("CPF"))
                .nisTrab = FuncHelper.NisTrabalhador(rsFunc, rsFuncDocs)
                ' Workers whose category counts as bonded are identified by matricula, and all
                ' others by category code, never both.
                If FuncHelper.TrabalhadorComVinculo(CShort(rsFunc("CategTrabalhadorEsocial"))) Then
                    .matricula = FuncHelper.MatriculaTrabalhador(rsFunc)
                Else
                    .codCateg = FuncHelper.CodCategArquivo(rsFunc("CategTrabalhadorEsocial"))
                End If
            End With

            xml.evtAfastTemp.infoAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamento()
            With xml.evtAfastTemp.infoAfastamento
                ' An event may carry a start block, an end block or both, and each is written only
                ' when its date is present.
                If DataHora.TemData(item.DataIniAfastamento) Then
                    .iniAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamento()
                    .iniAfastamento.dtIniAfast = item.DataIniAfastamento
                    .iniAfastamento.codMotAfast = Helpers.ConvStr(mot)
                    .iniAfastamento.observacao = Helpers.ConvStr(rsAfast("Notas"))

                    'Alterado em 05/02/19
                    If mot <> "01" AndAlso mot <> "03" AndAlso mot <> "35" Then
                    Else
                        'fim alterado 05/02/19 "02" tbem é excluido ???"

                        ' 03 Licença Médica
                        .iniAfastamento.infoAtestado = New List(Of S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestado)

                        ' Exactly one certificate is written per event, using the values loaded
                        ' earlier under the same reason-code condition.
                        Dim at = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestado()
                        at.codCID = Helpers.ConvStr(Cid)
                        at.qtdDiasAfast = NroDiasConcedidos
                        ' The issuer group is left out when no issuer name was recorded, even if
                        ' the other issuer fields hold values.
                        If Not String.IsNullOrEmpty(nmEmit) Then
                            at.emitente = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamentoInfoAtestadoEmitente
                            at.emitente.nmEmit = nmEmit
                            at.emitente.ideOC = ideOC
                            at.emitente.nrOc = nrOc
                            at.emitente.ufOC = ufOC
                        End If

                        .iniAfastamento.infoAtestado.Add(at)
                    End If

                End If

                If DataHora.TemData(item.DataFimAfastamento) Then
                    .fimAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamentoFimAfastamento
                    .fimAfastamento.dtTermAfast = item.DataFimAfastamento
                End If

            End With

            ' Adding to the batch is the last step, so an item that returned False earlier never
            ' reaches the batch.
            mGuia.GerenciadorLote.AdicionarEvento(xml, mGuia.DbEvento)

            Return True
        End Function

    End Class
End Namespace
