Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada


    ''' <summary>
    ''' Rotinas para gerar o XML do evento S-2230 - Afastamento Temporário.
    ''' </summary>
    Friend Class Xml2230
        Inherits XmlEventoBase

        ''' <summary>
        ''' Rotina principal de geração do arquivo XML.<br/>
        ''' Retorna False caso ocorra algum erro.
        ''' </summary>
        Protected Overrides Function GerarXml() As Boolean

            ' An empty filter sets the user message and returns False before any lot manager is
            ' created.
            If mGuia.Filtro.Count = 0 Then
                mGuia.MsgRotinaCriacaoXml = "Nenhum afastamento para enviar."
                Return False
            Else
                ' One lot manager is created for the whole run, and every item's event is added to
                ' it.
                mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

                ' Aqui é uma exceção: o ID do registro indica o FuncionarioID
                ' E as datas do filtro identificam qual registro de afastamento será enviado 

                For Each itm In mGuia.Filtro
                    ' The first item that fails stops the loop. Events already added for earlier
                    ' items are not removed here.
                    If Not GerarRegistro(itm) Then Return False
                Next

                Return True
            End If

        End Function

        Private Function GerarRegistro(item As ItemFiltro) As Boolean

            Dim id As Integer = item.IdRegistroWelralix
            ' Per the comment above, IdRegistroWelralix holds the FuncionarioID. The dates in the
            ' item pick the leave record.
            Dim rec As AdoNetRecordset = db.ExecuteDataSet($"SELECT * FROM Funcionarios WHERE FuncionarioID = {id}", True, Nothing)

            ' A missing employee returns False, which ends the whole run.
            If rec.RecordCount = 0 Then Return False

            Dim codMotAfast As String
            ' The event is original by default. It becomes a substitution, carrying the earlier
            ' receipt number, only when the item is a retification.
            Dim indRetif As IndiceRetificacao = IndiceRetificacao.Original
            Dim nrRecibo As String = Nothing

            If item.Retificacao Then
                indRetif = IndiceRetificacao.Retificacao
                nrRecibo = item.NrReciboEvento
            End If

            ' A row matches on the start date or on the return date, so an item that carries only
            ' an end date still finds its leave. More than one row can match, and the fields below
            ' are read without choosing among them.
            Dim recH As AdoNetRecordset = db.ExecuteDataSet("SELECT * FROM HistAfastamentos" &
                $" WHERE FuncionarioID = {rec("FuncionarioID")}" &
                $" AND (Data = {DateToDBString(item.DataIniAfastamento)}" &
                $" OR DataRetorno = {DateToDBString(item.DataFimAfastamento)})", True, Nothing)

            ' With no matching leave row there is no reason code, so the item fails.
            If recH.RecordCount = 0 Then Return False

            codMotAfast = recH("codMotAfast")

            Dim recDoc As AdoNetRecordset = db.ExecuteDataSet($"SELECT * FROM FuncionarioDocumentos WHERE FuncionarioID = {id}", True, Nothing)

            ' Preencher objeto DbEvento
            ' ------------------------

            Dim dData As Date
            ' The period date is the start date when present, otherwise the end date. A
            ' return-only item is filed in the period of the return.
            If TemData(item.DataIniAfastamento) Then
                dData = item.DataIniAfastamento
            Else
                dData = item.DataFimAfastamento
            End If

            ' The DbEvento must exist before the event is built, because the event Id is taken
            ' from mGuia.DbEvento.IdEvento.
            mGuia.CriarDbEvento(item.IdRegistroWelralix, DescRegistro(rec, True, DescDatasAfast(item)), ConvDtPeriodo(dData), FolhaHelper.IndApuracao.Nenhum, 0)

            Dim codCateg As Short = rec("CategTrabalhadorEsocial")

            Dim evt As New S2230.eSocial

            evt.evtAfastTemp = New S2230.eSocialEvtAfastTemp
            evt.evtAfastTemp.Id = mGuia.DbEvento.IdEvento

            evt.evtAfastTemp.ideEvento = New S2230.T_ideEvento_trab
            With evt.evtAfastTemp.ideEvento
                .indRetif = indRetif
                .nrRecibo = nrRecibo
                .tpAmb = IdeEvento.Ambiente
                .procEmi = IdeEvento.ProcessoEmissao
                .verProc = IdeEvento.VersaoAplicativoEmissor
            End With

            evt.evtAfastTemp.ideEmpregador = New S2230.T_ideEmpregador
            With evt.evtAfastTemp.ideEmpregador
                .tpInsc = mGuia.Empregador.TipoInscricaoArquivo
                .nrInsc = mGuia.Empregador.NrInscricaoArquivo
            End With

            evt.evtAfastTemp.ideVinculo = New S2230.eSocialEvtAfastTempIdeVinculo
            With evt.evtAfastTemp.ideVinculo
                .cpfTrab = ConvStr(recDoc("CPF"))
                ' A linked worker is identified by registration number, and any other worker by
                ' category code. Never both.
                If TrabalhadorComVinculo(codCateg) Then
                    .matricula = MatriculaTrabalhador(rec)
                Else
                    .codCateg = CodCategArquivo(codCateg)
                End If
            End With

            evt.evtAfastTemp.infoAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamento
            With evt.evtAfastTemp.infoAfastamento
                ' The start group is sent only when a start date exists, and the end group only
                ' when an end date exists. One event may carry both.
                If TemData(item.DataIniAfastamento) Then

                    .iniAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamento
                    With .iniAfastamento
                        .dtIniAfast = item.DataIniAfastamento
                        .codMotAfast = ConvStr(codMotAfast)
                        .observacao = ConvStr(recH("Notas"))

                        ' Verificar a obrigação do grupo "<infoAfastamento><iniAfastamento><perAquis>"

                        Select Case codMotAfast

                            ' Only code "15" reaches the acquisition-period logic. The other cases
                            ' below add nothing.
                            Case "15"

                                ' "15 - Afastamento de empregada gestante por período superior a 30 dias transcorrido o salário-maternidade e/ou em licença-maternidade ou no qual seja requerido"

                                ' "<perAquis> - Preenchimento obrigatório se o <codMotAfast> for “15-Afastamento de empregada gestante por período superior a 30 dias transcorrido o salário-maternidade e/ou em licença-maternidade ou no qual seja requerido” ou “24-Afastamento para servir em organismo oficial internacional ou estrangeiro em funcão de cooperação financiada por entidade pertencente a país signatário de convênio com o Brasil destinado ao custeio de organismo e pessoal, com ônus para a origem” ou “22-Posse de Mandato Eletivo Municipal ou Comissão de Empregado de Governo Estadual ou Federal” e pelo menos um dos itens:"
                                ' "a) O <dtIniAfast> for menor ou igual a <concesPerAquis> + 731 dias; ou"
                                ' "b) Existir no sistema do empregador, férias do empregado iniciando exatamente na data informada na criação do evento no campo <dtIniAfast>"
                                ' "Caso alguma das condições acima seja atendida, então informar o período aquisitivo correspondente. Nos demais casos, o preenchimento é facultativo."

                                If item.DataIniAfastamento >= #7/19/2021# Then

                                    ' The period is looked up only for the categories listed. Any
                                    ' other category never gets perAquis.
                                    Dim exigePerAquis As Boolean
                                    Select Case codCateg
                                        Case 100 To 199, 301, 302, 303, 304, 306, 307, 309, 310, 312, 410, 401
                                            exigePerAquis = True
                                        Case Else
                                            exigePerAquis = False
                                    End Select

                                    If exigePerAquis Then

                                        ' O período aquisitivo é obtido no histórico de férias

                                        Dim recHistFer As AdoNetRecordset = db.ExecuteDataSet("SELECT * FROM HistFerias" &
                                        $" WHERE FuncionarioID = {id}" &
                                        $" AND ConcedInicial = {DateToDBString(item.DataIniAfastamento)}", True, Nothing)

                                        ' This matches a vacation that begins exactly on the leave
                                        ' start date, which is condition b of the rule quoted
                                        ' above.
                                        If recHistFer.RecordCount > 0 Then

                                            .perAquis = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamentoPerAquis

                                            .perAquis.dtInicio = recHistFer("RefInicial")

                                            ' dtFim is sent only when the period is not exactly
                                            ' one year long. For example, a start on 10 March
                                            ' gives a full period ending 9 March of the next year;
                                            ' if RefFinal equals that, dtFim is omitted.
                                            Dim pdDtLimite As Date = CDate(recHistFer("RefInicial"))
                                            pdDtLimite = pdDtLimite.AddYears(1)

                                            Dim pdDtFim As Date = CDate(recHistFer("RefFinal"))

                                            If pdDtLimite.AddDays(-1) <> pdDtFim Then
                                                .perAquis.dtFim = pdDtFim
                                                .perAquis.dtFimSpecified = True
                                            End If

                                        Else

                                            ' Se não há histórico, deve ter no cadastro do funcionário

                                            Dim recFerDB As AdoNetRecordset = db.ExecuteDataSet($"SELECT * FROM FuncionarioFerias WHERE FuncionarioID = {id}", True, Nothing)
                                            ' As a fallback, the employee's last vacation is used,
                                            ' but only if its start equals the leave start.
                                            ' Otherwise no perAquis is sent.
                                            If CDate(recFerDB("UltPerFerIni")) = item.DataIniAfastamento Then

                                                .perAquis = New S2230.eSocialEvtAfastTempInfoAfastamentoIniAfastamentoPerAquis

                                                .perAquis.dtInicio = recFerDB("UltPerFerAqIni")

                                                Dim pdDtLimite As Date = CDate(recFerDB("UltPerFerAqIni"))
                                                pdDtLimite = pdDtLimite.AddYears(1)

                                                Dim pdDtFim As Date = CDate(recFerDB("UltPerFerAqFim"))

                                                If pdDtLimite.AddDays(-1) <> pdDtFim Then
                                                    .perAquis.dtFim = pdDtFim
                                                    .perAquis.dtFimSpecified = True
                                                End If

                                            End If

                                        End If

                                    End If

                                End If

                            Case "14" ' Auxilio-doença por motivo de doença profissional
                            Case "24" ' Afastamento para servir em organismo oficial internacional
                            Case "22" ' Posse de Mandato Eletivo Municipal
                            Case Else
                        End Select
                    End With

                End If

                ' The end date closes the leave. It can be sent alone to end a leave reported
                ' earlier.
                If TemData(item.DataFimAfastamento) Then
                    .fimAfastamento = New S2230.eSocialEvtAfastTempInfoAfastamentoFimAfastamento
                    .fimAfastamento.dtTermAfast = item.DataFimAfastamento
                End If

            End With

            ' Preencher o gerenciador de lotes com o XML do evento
            '-----------------------------------------------------
            mGuia.GerenciadorLote.AdicionarEvento(evt, mGuia.DbEvento)
            ' Only after the event is in the lot does the caller move on to the next item.
            Return True

        End Function

    End Class
End Namespace
