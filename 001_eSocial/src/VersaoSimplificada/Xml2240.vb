' Builds eSocial S-2240 events (environmental working conditions) for the items in mGuia.Filter,
' adding them to a non-periodic batch. GerarXml first creates the batch manager, then calls
' GerarRegistro once per filter item and stops at the first failure. For each item, GerarRegistro
' loads the employee and then picks one SstExpRisco row, either by its Id or by its start date. It
' then loads that row's harmful agents with their EPIs, and its responsible professionals, to fill
' the event tree. CriarDbEvento must run before the event Id is read from mGuia.DbEvento, and the
' finished event is handed to the batch manager together with that DbEvento.
Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada

    ''' <summary>
    ''' Rotinas para gerar o XML do evento S-2240 - Condições Ambientais do Trabalho.
    ''' </summary>
    Friend Class Xml2240
        Inherits XmlEventoBase

        ''' <summary>
        ''' Rotina principal de geração do arquivo XML.<br/>
        ''' Retorna False caso ocorra algum erro.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean

            ' An empty filter sets a message for the caller and returns False before any batch
            ' manager is created.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum registro de Condição Ambiental do Trabalho para enviar."
                Return False
            Else
                ' The batch manager has to exist before the loop, because GerarRegistro ends by
                ' adding its event to mGuia.GerenciadorLote.
                mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

                ' Aqui é uma exceção: o ID do registro indica o FuncionarioID
                ' E no filtro foi incluido outro identificador para identificar qual registro de SST será enviado 

                For Each itm In mGuia.Filtro
                    ' Any events from earlier items have already been added to the batch by the
                    ' time a later item fails.
                    If Not GerarRegistro(itm) Then Return False
                Next

                ' The result is True only when every filter item produced an event.
                Return True
            End If

        End Function

        ''' <summary>
        ''' Builds and queues one event. It returns False when the employee row or the selected
        ''' exposure row is missing. The document query is not checked, and its CPF feeds cpfTrab
        ''' directly.
        ''' </summary>
        Private Function GerarRegistro(item As ItemFiltro) As Boolean

            Dim id As Integer = item.IdRegistroWelralix
            Dim rec As AdoNetRecordset = db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {id}", True, Nothing)

            ' A missing employee makes GerarXml abort the whole run.
            If rec.RecordCount = 0 Then Return False

            Dim where As String
            ' When IdRegistroWelralix2 is zero, the exposure row is chosen by its start date.
            ' Otherwise it is chosen by its row Id.
            If item.IdRegistroWelralix2 = 0 Then
                ' In this branch, DataSst must match the row's DtInicioCondicao exactly. If
                ' several rows share that date, the first returned row is used.
                where = $"DtInicioCondicao = {DateToDBString(item.DataSst)}"
            Else
                where = $"Id = {CStr(item.IdRegistroWelralix2)}"
            End If

            Dim recSe As AdoNetRecordset = db.ExecuteDataSet("SELECT * FROM SstExpRisco" &
                $" WHERE FuncionarioID = {id}" &
                $" AND {where}", True, Nothing)

            ' The filter named a condition that does not exist for this employee, so generation
            ' fails.
            If recSe.RecordCount = 0 Then Return False

            Dim idSe As Integer = recSe("Id")

            Dim dtIniCondicao As Date = recSe("DtInicioCondicao")
            ' A start date earlier than the employer's SST start date is moved forward to that
            ' date. For example, a condition beginning a year before the employer's SST start is
            ' sent with the SST start date. The item's DataSst is also overwritten, so the
            ' DbEvento period and the description built at 303 use the adjusted date.
            If dtIniCondicao < mGuia.Empregador.DtInicioEsocialSst Then
                dtIniCondicao = mGuia.Empregador.DtInicioEsocialSst
                item.DataSst = dtIniCondicao
            End If

            ' Only the CPF column is read, and it is used for cpfTrab below.
            Dim recDoc As AdoNetRecordset = db.ExecuteDataSet($"SELECT CPF FROM FuncionarioDocumentos WHERE FuncionarioID = {id}", True, Nothing)

            ' Preencher objeto DbEvento
            ' ------------------------

            Dim indRetif As IndiceRetificacao = IndiceRetificacao.Original
            Dim nrRecibo As String = Nothing

            ' A rectification carries the receipt number of the event being corrected. An original
            ' event leaves nrRecibo as Nothing.
            If item.Retificacao Then
                indRetif = IndiceRetificacao.Retificacao
                nrRecibo = item.NrReciboEvento
            End If

            ' The DbEvento created here supplies the IdEvento read a few lines below and is passed
            ' to AdicionarEvento at the end. The period comes from DataSst, which may have been
            ' adjusted above.
            mGuia.CriarDbEvento(item.IdRegistroWelralix, DescRegistro(rec, True, DescDataSst(item)), ConvDtPeriodo(item.DataSst), FolhaHelper.IndApuracao.Nenhum, 0)

            Dim evt As New S2240.eSocial

            evt.evtExpRisco = New S2240.eSocialEvtExpRisco
            evt.evtExpRisco.Id = mGuia.DbEvento.IdEvento

            evt.evtExpRisco.ideEvento = New S2240.T_ideEvento_trab
            With evt.evtExpRisco.ideEvento
                .indRetif = indRetif
                .nrRecibo = nrRecibo
                .tpAmb = IdeEvento.Ambiente
                .procEmi = IdeEvento.ProcessoEmissao
                .verProc = IdeEvento.VersaoAplicativoEmissor
            End With

            evt.evtExpRisco.ideEmpregador = New S2240.T_ideEmpregador
            With evt.evtExpRisco.ideEmpregador
                .tpInsc = mGuia.Empregador.TipoInscricaoArquivo
                .nrInsc = mGuia.Empregador.NrInscricaoArquivo
            End With

            ' Unlike the category-based choice in the S-2230 builder, the registration number is
            ' set here for every employee.
            evt.evtExpRisco.ideVinculo = New S2240.T_ideVinculo_sst
            With evt.evtExpRisco.ideVinculo
                .cpfTrab = ConvStr(recDoc("CPF"))
                .matricula = MatriculaTrabalhador(rec)
            End With

            evt.evtExpRisco.infoExpRisco = New S2240.eSocialEvtExpRiscoInfoExpRisco
            With evt.evtExpRisco.infoExpRisco
                .dtIniCondicao = dtIniCondicao
                ' The environment group is built from the single selected exposure row, so the
                ' list holds exactly one entry.
                .infoAmb = New List(Of S2240.eSocialEvtExpRiscoInfoExpRiscoInfoAmb)
                Dim infoAmb As New S2240.eSocialEvtExpRiscoInfoExpRiscoInfoAmb
                infoAmb.localAmb = recSe("TpAmbiente")
                infoAmb.dscSetor = ConvStr(recSe("DescSetor"))
                infoAmb.tpInsc = recSe("TpInscAmbiente")
                infoAmb.nrInsc = ConvStr(recSe("NrInscAmbiente"))
                .infoAmb.Add(infoAmb)
                .infoAtiv = New S2240.eSocialEvtExpRiscoInfoExpRiscoInfoAtiv
                .infoAtiv.dscAtivDes = ConvStr(recSe("DescAtividadesDesempenhadas"))

                .agNoc = New List(Of S2240.eSocialEvtExpRiscoInfoExpRiscoAgNoc)
                ' Agents are ordered by code and then by Id, so the XML order is stable between
                ' runs.
                Dim recSeAgNoc As AdoNetRecordset = db.ExecuteDataSet("SELECT * FROM SstExpRiscoAgNoc" &
                    $" WHERE IdExpRisco = {idSe}" &
                    " ORDER BY CodAgenteNocivo, Id", True, Nothing)

                Do Until recSeAgNoc.EOF

                    Dim agNoc As New S2240.eSocialEvtExpRiscoInfoExpRiscoAgNoc
                    agNoc.codAgNoc = ConvStr(recSeAgNoc("CodAgenteNocivo"))
                    agNoc.dscAgNoc = ConvStr(recSeAgNoc("DescAgenteNocivo"))

                    ' Agent code 09.01.001 is sent with only its code and description. The
                    ' evaluation type, measurements and the whole EPC/EPI group are skipped for
                    ' it.
                    Dim naoAvaliado As Boolean = (agNoc.codAgNoc = "09.01.001")
                    If Not naoAvaliado Then

                        ' Agente nocivo diferente de 09.01.001
                        agNoc.tpAval = recSeAgNoc("TpAvaliacao")
                        agNoc.tpAvalSpecified = True

                        ' Intensity, unit and measurement technique are filled only when the
                        ' evaluation type is 1. Among the agents, the tolerance limit is sent only
                        ' for the two codes listed below.
                        If agNoc.tpAval = 1 Then

                            agNoc.intConc = ConvDec(recSeAgNoc("IntensidadeConcentracao"), 4)
                            agNoc.intConcSpecified = True

                            Select Case agNoc.codAgNoc
                                Case "01.18.001", "02.01.014"
                                    agNoc.limTol = ConvDec(recSeAgNoc("LimiteDeTolerancia"), 4)
                                    agNoc.limTolSpecified = True
                            End Select

                            agNoc.unMed = recSeAgNoc("UnidadeDeMedida")
                            agNoc.unMedSpecified = True

                            agNoc.tecMedicao = ConvStr(recSeAgNoc("TecnicaMedicao"))

                        End If

                        agNoc.epcEpi = New S2240.eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpi
                        agNoc.epcEpi.utilizEPC = recSeAgNoc("UtilizaEpc")

                        ' Efficacy of collective protection is sent only when utilizEPC is 2. Any
                        ' other value leaves eficEpc unspecified.
                        If agNoc.epcEpi.utilizEPC = 2 Then
                            agNoc.epcEpi.eficEpc = ConvBoolEnum(recSeAgNoc("EficaciaEpc"))
                            agNoc.epcEpi.eficEpcSpecified = True
                        End If

                        agNoc.epcEpi.utilizEPI = recSeAgNoc("UtilizaEpi")

                        If agNoc.epcEpi.utilizEPI = 2 Then
                            ' RN311: Este grupo (epi) deve ser preenchido com relação de CA, válido na data de preenchimento do PPP, no caso de EPI.
                            agNoc.epcEpi.eficEpi = ConvBoolEnum(recSeAgNoc("EficaciaEpi"))
                            agNoc.epcEpi.eficEpiSpecified = True
                        End If

                        ' The EPI rows are queried whatever utilizEPI holds. If matching rows
                        ' exist, they are added even when utilizEPI is not 2.
                        Dim recAgNocEpi As AdoNetRecordset = db.ExecuteDataSet(
                            "SELECT t.CertificadoAprovacao, t.DocumentoAvaliacao, t.DescricaoEpi" &
                            " FROM SstExpRiscoAgNocEpi AS e INNER JOIN PPPTabEpi AS t ON t.Id = e.IdEpi" &
                            $" WHERE e.IdExpRiscoAgNoc = {recSeAgNoc("Id")}" &
                            " ORDER BY e.Id", True, Nothing)

                        ' The list is created only when rows exist, so an agent without EPIs
                        ' leaves epi as Nothing.
                        If recAgNocEpi.RecordCount > 0 Then
                            agNoc.epcEpi.epi = New List(Of S2240.eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpi)
                        End If

                        Do Until recAgNocEpi.EOF

                            Dim epi As New S2240.eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpi
                            ' A non-zero approval certificate number takes precedence. For
                            ' example, certificate 12345 gives docAval "12345", while certificate
                            ' 0 falls back to the DocumentoAvaliacao text.
                            If CInt(recAgNocEpi("CertificadoAprovacao")) <> 0 Then
                                epi.docAval = CInt(recAgNocEpi("CertificadoAprovacao")).ToString
                            Else
                                epi.docAval = ConvStr(recAgNocEpi("DocumentoAvaliacao"))
                            End If
                            agNoc.epcEpi.epi.Add(epi)
                            recAgNocEpi.MoveNext()
                        Loop

                        ' The complementary EPI answers follow the same utilizEPI = 2 condition as
                        ' eficEpi above.
                        If agNoc.epcEpi.utilizEPI = 2 Then
                            agNoc.epcEpi.epiCompl = New S2240.eSocialEvtExpRiscoInfoExpRiscoAgNocEpcEpiEpiCompl
                            With agNoc.epcEpi.epiCompl
                                .medProtecao = ConvBoolEnum(recSeAgNoc("MedidasProtecao"))
                                .condFuncto = ConvBoolEnum(recSeAgNoc("CondicoesFuncionamento"))
                                .usoInint = ConvBoolEnum(recSeAgNoc("UsoIninterrupto"))
                                .przValid = ConvBoolEnum(recSeAgNoc("PrazoValidade"))
                                .periodicTroca = ConvBoolEnum(recSeAgNoc("PeriodicidadeTroca"))
                                .higienizacao = ConvBoolEnum(recSeAgNoc("Higienizacao"))
                            End With
                        End If

                    End If

                    ' Every agent row is added, including 09.01.001, which keeps only its code and
                    ' description.
                    .agNoc.Add(agNoc)

                    recSeAgNoc.MoveNext()

                Loop

                .respReg = New List(Of S2240.eSocialEvtExpRiscoInfoExpRiscoRespReg)
                Dim recSeRR As AdoNetRecordset = db.ExecuteDataSet(
                    "SELECT p.Cpf, p.IdeOc, p.DescOc, p.NrOc, p.UfOc" &
                    " FROM SstExpRiscoRespReg AS r INNER JOIN SstProfissionais AS p ON p.Id = r.IdProfissionalRespRegAmb" &
                    $" WHERE r.IdExpRisco = {idSe}" &
                    " ORDER BY r.Id", True, Nothing)

                Do Until recSeRR.EOF

                    Dim respReg As New S2240.eSocialEvtExpRiscoInfoExpRiscoRespReg
                    respReg.cpfResp = ConvStr(recSeRR("Cpf"))
                    ' ideOC is marked as specified only for positive values.
                    If CSByte(recSeRR("IdeOc")) > 0 Then
                        respReg.ideOC = recSeRR("IdeOc")
                        respReg.ideOCSpecified = True
                    End If
                    ' The free-text occupation description is filled only when ideOC is 9.
                    If respReg.ideOC = 9 Then respReg.dscOC = ConvStr(recSeRR("DescOc"))
                    respReg.nrOC = ConvStr(recSeRR("NrOc"))
                    ' The state is converted and marked as specified only when the column holds
                    ' text. An empty state leaves ufOC out.
                    If Not String.IsNullOrEmpty(CStr(recSeRR("UfOc"))) Then
                        respReg.ufOC = ConvUfEnum(CStr(recSeRR("UfOc")))
                        respReg.ufOCSpecified = True
                    End If

                    .respReg.Add(respReg)

                    recSeRR.MoveNext()

                Loop

                ' The observation group is created only when there is complementary observation
                ' text.
                If Not String.IsNullOrEmpty(CStr(recSe("ObsComplementares"))) Then
                    .obs = New S2240.eSocialEvtExpRiscoInfoExpRiscoObs
                    .obs.obsCompl = ConvStr(recSe("ObsComplementares"))
                End If

            End With

            ' Preencher o gerenciador de lotes com o XML do evento
            '-----------------------------------------------------
            mGuia.GerenciadorLote.AdicionarEvento(evt, mGuia.DbEvento)
            ' Reaching this point means the event was queued in the batch manager.
            Return True

        End Function

    End Class
End Namespace
