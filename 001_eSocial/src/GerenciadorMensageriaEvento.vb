' Drives the transmission of eSocial events. For each requested event type it builds and validates
' the XML through Guia, sends each resulting batch to the government service, polls for the
' processing result, and then writes follow-up updates to the database. Progress is reported by
' raising AtualizarProgresso with one shared args object whose Etapa changes at each step, and
' listeners may set Cancelar on it to stop the run. Cancellation is also cooperative through
' CancelarProcesso, which sets a flag that is checked between steps. PrepararProcessar must pass
' the certificate check before anything is sent.
Imports System.Threading
Imports eSocial.XmlUtils
Imports Welralix.DAL.Models
Imports Welralix.Sped
Imports Welralix.Sped.Esocial
Imports RetornoEvento = Welralix.Sped.Esocial.RetornoEvento
Imports RetornoProcessamentoLote = Welralix.Sped.Esocial.RetornoProcessamentoLote

Friend Class GerenciadorMensageriaEvento
    ''' <summary>
    ''' Shared state for the whole run: the current event type, the record filter, the batch manager
    ''' and the XML creation messages, all read by the steps below.
    ''' </summary>
    Public ReadOnly Guia As GuiaMensageriaEvento
    ''' <summary>
    ''' Set by CancelarProcesso and checked before the XML and batch steps. Only PrepararProcessar
    ''' clears it, at the start of each run.
    ''' </summary>
    Private _processoCancelado As Boolean
    Private _taskScheduler As TaskScheduler = TaskScheduler.FromCurrentSynchronizationContext
    Public Sub New(empregador As EmpregadorEmpresas)
        Guia = New GuiaMensageriaEvento(empregador)
    End Sub


#Region "Processamento de eventos"
    Public ReadOnly Property ProcessoCancelado As Boolean
        Get
            Return _processoCancelado
        End Get
    End Property
    Public Sub CancelarProcesso()
        _processoCancelado = True
    End Sub

    ''' <summary>
    ''' Processes the event types in list order. Stops at the first event whose full processing
    ''' returns False, or when the custom filter dialog is dismissed.
    ''' </summary>
    Public Sub ProcessarEventos(
        eventos As List(Of EsocialTipoEvento),
        exclusao As Boolean,
        Optional rotinaAnual As Boolean = False,
        Optional versaoSimplificada As Boolean = False,
        Optional filtroPersonalizavel As Boolean = False)
        ' If the certificate check fails, the method returns without raising any progress stage.
        If Not PrepararProcessar() Then Exit Sub


        ' One args object serves every event of the run. LoteNumero is only ever incremented, so
        ' it keeps counting across events.
        Dim e As New GerenciadorMensageriaEventArgs
        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosIniciando)

        Guia.EnvioPersonalizado = filtroPersonalizavel

        e.EventosTotal = eventos.Count

        For i = 0 To eventos.Count - 1
            e.EventoNumero = i + 1

            ' Switches Guia to the next event type before the filter and the XML builder read it.
            Guia.NovoEvento(eventos(i))

            Dim registroRemovido As Boolean
            If Not FiltroXml.FiltrarEvento(Guia, exclusao, rotinaAnual, filtroPersonalizavel) Then registroRemovido = True

            ' S1299 never shows the custom filter dialog. Dismissing the dialog ends the loop, but
            ' the completion stage below is still raised.
            If filtroPersonalizavel AndAlso eventos(i) <> EsocialTipoEvento.S1299 Then
                Dim frmFiltro As New FiltroPersonalizavelForm
                If Not frmFiltro.ExibirDialogo(Guia) Then Exit For

                ' Replaces Guia.Filtro with only the items the user ticked, so the XML is built
                ' just for those records.
                Guia.Filtro = Guia.FiltroPersonalizavel.Where(Function(item) item.Selecionado).Select(Function(item) DirectCast(item, ItemFiltro)).ToList
            End If

            ' A True result moves on to the next event type. A False result abandons the remaining
            ' ones.
            If Not ProcessarEventoCompleto(e, versaoSimplificada) Then Exit For
        Next

        ' Raised even after an early Exit For, so listeners always receive a final stage.
        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCompletou)
    End Sub

    Public Sub ProcessarEventosAsync(eventos As List(Of EsocialTipoEvento))
    End Sub

    ''' <summary>
    ''' Returns True to let the caller continue with the next event type, and False to stop the run.
    ''' It builds the XML, sends each batch, and then polls for each batch's result.
    ''' </summary>
    Private Function ProcessarEventoCompleto(e As GerenciadorMensageriaEventArgs, versaoSimplificada As Boolean) As Boolean
        ArmazenarNomeEvento(e)
        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoIniciando)

        '----------------------------------
        '--- Criação e validação do XML ---
        '----------------------------------

        Dim xmlObj As XmlEventoBase = Eventos.ObterObjetoCriacaoXml(e.TipoEvento, versaoSimplificada)
        ' The event type has no XML builder, so it is reported as ignored and the whole run stops.
        If xmlObj Is Nothing Then
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoIgnorado)
            Return False
        End If

        If _processoCancelado Then
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
            Return False
        End If

        DispararEvento(e, EtapasProcessoMensageria.CriacaoDoLoteIniciando)

        'Criar e validar o Xml do evento(s)
        If Not xmlObj.GerarXml(Guia) Then
            e.MsgRotinaCriacaoXml = Guia.MsgRotinaCriacaoXml
            DispararEvento(e, EtapasProcessoMensageria.CriacaoDoLoteFalhou)
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoIgnorado)
            ' A failed XML build stops the run only when a record filter is active. Example: with
            ' Filtro.Count = 0 it returns True and the next event type is processed.
            Return If(Guia.Filtro.Count = 0, True, False)
        End If

        'pular envio sem eventos (algum Xml da Ficha de Funcionário ou do Lote não passou na validação)
        If e.TipoEvento <> EsocialTipoEvento.S1000Remover AndAlso Guia.GerenciadorLote.Lotes.Count = 1 AndAlso Guia.GerenciadorLote.Lotes(0).DbEventos.Count = 0 Then
            ' A single batch holding no events means every record failed validation. Nothing is
            ' sent and the run continues. S1000Remover is exempt from this check.
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoIgnorado)
            Return True
        End If

        DispararEvento(e, EtapasProcessoMensageria.CriacaoDoLoteCompletou)

        '-----------------------------------------
        '--- Envio do lote ao eSocial do Governo ---
        '-----------------------------------------

        For Each eLote As LoteEventos In Guia.GerenciadorLote.Lotes

            ' The counter and the current batch are stored on the shared args so that progress
            ' handlers can show which batch is active.
            e.LoteNumero += 1
            e.Lote = eLote

            If _processoCancelado Then
                DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                Return False
            End If

            ' If a send fails and a listener set Cancelar during the failure stages, the run
            ' stops. Otherwise this batch is skipped, including its status query.
            If Not ProcessarEnvioLote(e) Then
                If e.Cancelar Then
                    DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                    Return False
                Else
                    Continue For
                End If
            End If

            If _processoCancelado Then
                DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                Return False
            End If


            '-----------------------------------------
            '--- Consulta do lote ao eSocial do Governo ---
            '-----------------------------------------
            If Not ProcessarConsultaLote(e) Then
                ' A failed query without Cancelar simply moves on to the next batch.
                If e.Cancelar Then
                    DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                    Return False
                End If
            End If
        Next

        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoCompletou)
        Return True

    End Function

#Region "Consulta"
    ''' <summary>
    ''' Re-queries the batches already held by Guia.GerenciadorLote without sending anything. The
    ''' stage names use Guia's current event type.
    ''' </summary>
    Public Function ProcessarEventoConsulta() As Boolean
        If Not PrepararProcessar() Then Return False

        Dim e As New GerenciadorMensageriaEventArgs
        ArmazenarNomeEvento(e)
        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoIniciando)

        '--- Download dos eventos
        For Each eLote As LoteEventos In Guia.GerenciadorLote.Lotes

            e.LoteNumero += 1
            e.Lote = eLote

            If _processoCancelado Then
                DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                Return False
            End If


            '-----------------------------------------
            '--- Consulta do lote ao eSocial do Governo ---
            '-----------------------------------------
            If Not ProcessarConsultaLote(e) Then
                If e.Cancelar Then
                    DispararEvento(e, EtapasProcessoMensageria.ProcessoEventosCancelado)
                    Return False
                Else
                    Continue For
                End If
            End If
        Next

        DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoCompletou)
        Return True
    End Function
#End Region

    ''' <summary>
    ''' Clears the cancellation flag and makes the main form the parent of certificate dialogs. It
    ''' checks the certificate for the employer's registration number, and on success uses the
    ''' employer certificate as the transmitter.
    ''' </summary>
    Private Function PrepararProcessar() As Boolean
        _processoCancelado = False

        'certificado digital
        GerenciadorCertificados.HandleJanelaPai = MyApp.MainForm.Handle
        If Not GerenciadorCertificados.ChecarEmpregador(Guia.Empregador.NrInscricaoArquivo) Then Return False
        GerenciadorCertificados.Transmissor = GerenciadorCertificados.Empregador
        Return True
    End Function

    Private Sub ArmazenarNomeEvento(e As GerenciadorMensageriaEventArgs)
        ' When the first filter item is an S-3000 exclusion, progress and file names report S3000
        ' instead of the type held by Guia.
        If Guia.Filtro.Count > 0 AndAlso Guia.Filtro(0).TipoOperacao = XmlTipoOperacaoEvento.ExclusãoS3000 Then
            e.TipoEvento = EsocialTipoEvento.S3000
        Else
            e.TipoEvento = Guia.TipoEvento
        End If
        e.NomeEvento = Eventos.ObterNome(e.TipoEvento)
    End Sub

    ''' <summary>
    ''' Handlers run synchronously inside RaiseEvent. That is why a handler can set e.Cancelar
    ''' before the caller inspects it right after the stage.
    ''' </summary>
    Private Sub DispararEvento(e As GerenciadorMensageriaEventArgs, etapa As EtapasProcessoMensageria)
        e.Etapa = etapa

        'forçar uma atualização do progresso
        RaiseEvent AtualizarProgresso(e)
    End Sub
#End Region

#Region "Rotinas de envio e arquivamento do lote"
    ''' <summary>
    ''' Sends the batch and saves both the sent XML and the reply XML to the output folder. Returns
    ''' False on any failure.
    ''' </summary>
    Private Function ProcessarEnvioLote(e As GerenciadorMensageriaEventArgs) As Boolean
        DispararEvento(e, EtapasProcessoMensageria.EnvioDoLoteIniciando)

        'Enviar o Xml ao serviço do eSocial
        Dim msgErro As String
        ' A transport or service failure is shown to the user together with the detail text
        ' returned by the batch.
        If Not e.Lote.EnviarLoteAoServico(msgErro) Then
            MsgBox("O serviço de ENVIO do eSocial do governo falhou." & Environment.NewLine & Environment.NewLine &
                   "Mais detalhes:" & Environment.NewLine & Environment.NewLine &
                   msgErro,
                   MsgBoxStyle.Exclamation)
            DispararEvento(e, EtapasProcessoMensageria.EnvioDoLoteFalhou)
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoFalhou)
            Return False
        End If


        'Validar o código de resposta
        Dim cod = e.Lote.CodRespostaEnvio
        ' Only reply codes 201 and 202 with a non-empty protocol count as accepted. Example: 301
        ' fails because 301 > 202. With no protocol to use, the files are named by code and tick
        ' count.
        If cod < 201 Or cod > 202 Or String.IsNullOrEmpty(e.Lote.ProtocoloEnvio) Then
            Dim nomeArquivo As String = $"{cod}_{DateTime.Now.Ticks}_{e.NomeEvento}"
            e.CaminhoXmlEnvio = MyApp.CombinarPastaSaida($"{nomeArquivo}_EnvioLote.xml")
            e.CaminhoXmlRetornoEnvio = MyApp.CombinarPastaSaida($"{nomeArquivo}_RetornoEnvioLote.xml")

            e.Lote.LoteEnvioXml.Save(e.CaminhoXmlEnvio)
            e.Lote.RetornoEnvioXml.Save(e.CaminhoXmlRetornoEnvio)

            DispararEvento(e, EtapasProcessoMensageria.EnvioDoLoteFalhou)
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoFalhou)
            Return False
        End If

        ' This is the same base name that ProcessarConsultaLote uses, so the send, reply and
        ' processing files of one batch share a prefix.
        Dim nomeArquivo2 As String = $"{e.Lote.ProtocoloEnvioResumido}_{e.NomeEvento}"
        e.CaminhoXmlEnvio = MyApp.CombinarPastaSaida($"{nomeArquivo2}_EnvioLote.xml")
        e.CaminhoXmlRetornoEnvio = MyApp.CombinarPastaSaida($"{nomeArquivo2}_RetornoEnvioLote.xml")

        e.Lote.LoteEnvioXml.Save(e.CaminhoXmlEnvio)
        e.Lote.RetornoEnvioXml.Save(e.CaminhoXmlRetornoEnvio)

        DispararEvento(e, EtapasProcessoMensageria.EnvioDoLoteCompletou)

        Return True
    End Function

    ''' <summary>
    ''' Polls the service until the batch leaves the pending state or 20 attempts pass. It then
    ''' counts successes and applies per-type database updates for rejected events.
    ''' </summary>
    Private Function ProcessarConsultaLote(e As GerenciadorMensageriaEventArgs) As Boolean

        DispararEvento(e, EtapasProcessoMensageria.ConsultaAoLoteIniciando)

        Dim nomeArquivo As String = $"{e.Lote.ProtocoloEnvioResumido}_{e.NomeEvento}"
        e.CaminhoXmlRetornoProcessamento = MyApp.CombinarPastaSaida($"{nomeArquivo}_RetornoProcessamento.xml")
        ' The batch itself also receives the path where its processing reply should be stored.
        e.Lote.CaminhoXmlRetornoProcessamento = e.CaminhoXmlRetornoProcessamento
        e.ConsultaTentativasTotal = 20

        Dim codProcessamento As Integer
        Dim msgErro As String
        Dim eventos As RetornoProcessamentoLote.eSocialRetornoProcessamentoLoteEventosRetornoEventosEvento()

        For i = 1 To e.ConsultaTentativasTotal

            e.ConsultaTentativaNumero = i

            If Not e.Lote.ConsultarLoteDoServico(msgErro) Then
                MsgBox("O serviço de CONSULTA do eSocial do governo falhou." & Environment.NewLine & Environment.NewLine &
                       "Mais detalhes:" & Environment.NewLine & Environment.NewLine &
                       msgErro,
                       MsgBoxStyle.Exclamation)
                DispararEvento(e, EtapasProcessoMensageria.ConsultaAoLoteFalhou)
                DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoFalhou)
                Return False
            End If


            codProcessamento = e.Lote.CodRespostaProcessamento
            ' Codes 101 and 301 mean the result is not ready yet. The thread sleeps for the
            ' estimated time, with a minimum of one second, before retrying. Example: an estimate
            ' of 0 sleeps 1000 ms, and an estimate of 30 sleeps 30000 ms.
            If codProcessamento = 101 Or codProcessamento = 301 Then
                e.ConsultaTempoEstimadoConclusaoEmSegundos = If(e.Lote.TempoEstimadoConclusaoProcessamentoEmSegundos = 0, 1, e.Lote.TempoEstimadoConclusaoProcessamentoEmSegundos)
                DispararEvento(e, EtapasProcessoMensageria.ConsultaAoLoteFalhouNovaTentativa)
                Thread.Sleep(e.ConsultaTempoEstimadoConclusaoEmSegundos * 1000)
                Continue For
            Else
                Exit For
            End If

        Next

        ' This also catches a batch still pending after the 20th attempt, because 101 and 301 fall
        ' outside 201–202.
        If codProcessamento < 201 Or codProcessamento > 202 Then
            DispararEvento(e, EtapasProcessoMensageria.ConsultaAoLoteFalhou)
            DispararEvento(e, EtapasProcessoMensageria.ProcessoEventoFalhou)
            Return False
        End If


        '----------------------------------------------------------------
        '--- Resposta OK
        '----------------------------------------------------------------

        DispararEvento(e, EtapasProcessoMensageria.ConsultaAoLoteCompletou)

        ' If any level of the reply is missing, the method returns False without raising a failure
        ' stage.
        eventos = e.Lote.RetornoProcessamento?.retornoProcessamentoLoteEventos?.retornoEventos?.evento
        If eventos Is Nothing Then Return False

        '----------------------------
        '--- Retorno com sucesso ---
        '----------------------------

        'guardar o total de registros
        e.ProcessamentoTotalEventos = eventos.Count

        e.ProcessamentoTotalEventosSucesso = 0


        ' An S1000Remover batch counts one success only when the first event's reply has code 401
        ' and its first occurrence has code 1012. Otherwise the success count stays at 0.
        If e.TipoEvento = EsocialTipoEvento.S1000Remover Then
            Dim s1000 As RetornoEvento.eSocial = Welralix.Sped.Xml.DeserializeFromXmlNode(Of RetornoEvento.eSocial)(eventos(0).retornoEvento)

            If s1000?.retornoEvento?.processamento?.cdResposta = 401 AndAlso s1000?.retornoEvento?.processamento?.ocorrencias?(0)?.codigo = 1012 Then
                e.ProcessamentoTotalEventosSucesso = 1
            End If
        Else
            ' For every other type, the success count is the number of returned events minus the
            ' rejected ones.
            e.ProcessamentoTotalEventosSucesso = e.ProcessamentoTotalEventos - e.Lote.RetornoEventosFalhos.Count
        End If


        '----------------------------
        '--- Retorno Não OK ---
        '----------------------------


        'Incluir o NR RECIBO nos funcionários que eventualmente já tiver cadastrado
        'Obs: ao não cadastrar o recibo o envio dos outros eventos podem travar
        If e.TipoEvento = EsocialTipoEvento.S2200 Or e.TipoEvento = EsocialTipoEvento.S2300 Then
            ' Any rejected S-2200 or S-2300 whose occurrences include code 106 has its employee's
            ' receipt field filled in.
            For Each item In e.Lote.RetornoEventosFalhos

                Dim ids = item.RetornoEvento?.retornoEvento?.processamento?.ocorrencias?.Select(Function(ocorrencia) ocorrencia.codigo)
                ' ids is Nothing when the reply has no occurrences. Contains then yields Nothing,
                ' which If treats as False.
                If ids?.Contains(106) Then AtualizarNrReciboFuncionarioJaCadastrado(item.DbEvento.IdRegistroWelralix)
            Next
        End If

        'Covid Portaria 12, de 18 de junho de 2020
        If e.TipoEvento = EsocialTipoEvento.S2206 Then

            'S-2206 enviado
            For Each item In e.Lote.DbEventos
                ' Only events that came back with a receipt are treated as sent.
                If String.IsNullOrEmpty(item.NrRecibo) Then Continue For
                CovidAtualizarHistCargosSalarios(item.IdRegistroWelralix)
            Next

            'eventos rejeitados
            For Each item In e.Lote.RetornoEventosFalhos
                Dim ids = item.RetornoEvento?.retornoEvento?.processamento?.ocorrencias?.Select(Function(ocorrencia) ocorrencia.codigo)
                ' Rejection code 106 still marks the history row as sent. Any other rejection
                ' marks it as failed.
                If ids?.Contains(106) Then
                    'erro: funcionário já existe
                    CovidAtualizarHistCargosSalarios(item.DbEvento.IdRegistroWelralix)
                Else
                    'outros erros
                    CovidAtualizarHistCargosSalarios(item.DbEvento.IdRegistroWelralix, True)
                End If
            Next
        End If

        'Afastamento já enviado
        If e.TipoEvento = EsocialTipoEvento.S2230 Then

            'eventos rejeitados
            For Each item In e.Lote.RetornoEventosFalhos
                Dim ids = item.RetornoEvento?.retornoEvento?.processamento?.ocorrencias?.Select(Function(ocorrencia) ocorrencia.codigo)
                ' A rejected S-2230 with code 106 marks the matching absence as already sent.
                If ids?.Contains(106) Then AtualizarAfastamentoJaEnviado(item)
            Next

        End If


        ' On a partial failure, a listener can set Cancelar to stop the run. Otherwise the method
        ' returns True either way.
        If e.ProcessamentoTotalEventosSucesso < e.ProcessamentoTotalEventos Then
            DispararEvento(e, EtapasProcessoMensageria.LoteProcessadoFalhas)
            If e.Cancelar Then Return False
        Else
            DispararEvento(e, EtapasProcessoMensageria.LoteProcessadoSucesso)
        End If

        Return True
    End Function

    ''' <summary>
    ''' Takes the most recent HistCargosSalarios row of the employee whose Motivo contains "2206
    ''' enviando". It rewrites that text to "2206 enviado", or to "2206 falhou" when falhou is set.
    ''' If no row matches, nothing changes.
    ''' </summary>
    Private Sub CovidAtualizarHistCargosSalarios(funcId As Integer, Optional falhou As Boolean = False)
        Dim rs = MyApp.db.ExecuteDataSet(
            "SELECT TOP 1 * FROM HistCargosSalarios" &
            $" WHERE FuncionarioID = {funcId}" &
            " AND Motivo ALike '%2206 enviando%' ORDER BY DataAlteracao DESC",
            False, "HistCargosSalariosID")
        If rs.EOF Then Exit Sub

        Dim sufixo As String = If(falhou, "falhou", "enviado")

        rs.Edit()
        rs("Motivo") = CStr(rs("Motivo")).Replace("2206 enviando", $"2206 {sufixo}")
        rs.Update(False)
    End Sub

    ''' <summary>
    ''' Only fills the receipt when the stored one has zero length, so an existing receipt is never
    ''' overwritten.
    ''' </summary>
    Private Sub AtualizarNrReciboFuncionarioJaCadastrado(funcId As Integer)
        MyApp.db.ExecuteNonQuery(
            "UPDATE Funcionarios SET NrReciboEsocial = '(dado ausente)'" &
            $" WHERE FuncionarioID = {funcId}" &
            " AND Len(NrReciboEsocial) = 0")
    End Sub

    ''' <summary>
    ''' Marks unsent absences of the employee, those with IdEsocialMsgEvento = 0, with -1. When
    ''' dates can be read from the event description, the update is narrowed by those dates.
    ''' </summary>
    Private Sub AtualizarAfastamentoJaEnviado(eventoFalho As RetornoEventoBundle)
        Dim funcId As Integer = eventoFalho.DbEvento.IdRegistroWelralix

        'extrair o ID do afastamento, senão dá erro com funcionário com 2 afastamentos no mesmo período
        Dim dataInicio As Date, dataFim As Date
        ' Both dates are filled ByRef from the event's description text.
        Call FuncHelper.ExtrairDatasAfast(eventoFalho.DbEvento.DescrRegistroWelralix, dataInicio, dataFim)


        Dim clausulaDataInicio As String
        Dim clausulaDataFim As String
        ' The start date takes precedence and the end date is used only when there is no start
        ' date. With neither, the clauses stay Nothing and every unsent absence of the employee is
        ' updated.
        If (DataHora.TemData(dataInicio)) Then
            clausulaDataInicio = $" AND Data = {DbHelper.DateToDBString(dataInicio)}"
        ElseIf DataHora.TemData(dataFim) Then
            clausulaDataFim = $" AND DataRetorno = {DbHelper.DateToDBString(dataFim)}"
        End If

        MyApp.db.ExecuteNonQuery(
            "UPDATE HistAfastamentos SET IdEsocialMsgEvento = -1" &
            $" WHERE FuncionarioID = {funcId}" &
            " AND IdEsocialMsgEvento = 0" &
            clausulaDataInicio &
            clausulaDataFim)
    End Sub

#End Region

#Region "Eventos"
    ''' <summary>
    ''' Progress callback. It receives the shared args object, whose Etapa tells which stage was
    ''' just reached.
    ''' </summary>
    Public Delegate Sub AtualizarProgressoEventHandler(e As GerenciadorMensageriaEventArgs)
    Public Event AtualizarProgresso As AtualizarProgressoEventHandler
#End Region

End Class
