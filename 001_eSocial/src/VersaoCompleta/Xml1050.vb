' Turns each selected Horarios row into an S1050 work-schedule table event and queues it in one
' table-event lote, calling GerarRegistro for each filter item until one fails. GerarRegistro
' reads the schedule and its HorariosIntervalos rows and creates the DbEvento whose Id the event
' reuses. For inclusion or alteration it computes the workday with CalcularDuracaoComNoturno,
' which weights minutes falling in the night windows set by the three constants, and subtracts
' each break weighted the same way. Break durations themselves are reported unweighted through
' CalcularDuracao.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoCompleta

Namespace VersaoCompleta
Friend Class Xml1050 : Inherits XmlEventoBase

    ''' <summary>
    ''' Together the constants split a span, measured on the base day Date gives time-only values
    ''' and the day after, into four windows: night up to 05:00, day up to 22:00, night until 05:00
    ''' of the next day, then day again. A time past midnight must carry the next day to land in the
    ''' late night window.
    ''' </summary>
    Private Const _cFimHorarioNoturnoMesmoDia As Date = #12/30/1899 5:00:00 AM#
    Private Const _cIniHorarioNoturno As Date = #12/30/1899 10:00:00 PM# 'Marcar tudo do fim de um dia até _cFimHorarioNoturnoMesmoDia como horário noturno
    Private Const _cFimHorarioNoturno As Date = #12/31/1899 5:00:00 AM# 'Marcar tudo de ontem _cIniHorarioNoturno até hoje _cFimHorarioNoturno


    Protected Overrides Function GerarXml() As Boolean

        If (mGuia.Filtro.Count = 0) Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum horário para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosTabela)

        For Each itemFiltro In mGuia.Filtro
            If (Not GerarRegistro(itemFiltro)) Then Return False
        Next

        Return True

    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean

        Dim rst As IRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM Horarios " &
            "WHERE CodHorario = " & item.IdRegistroWelralix, True, Nothing)

        ' A missing row returns False before any DbEvento is created, which stops GerarXml at this
        ' item.
        If (rst.RecordCount = 0) Then Return False

        Dim Rst2 As IRecordset
        ' Breaks are read in NrIntervalo order, so horarioIntervalo lists them in that order. The
        ' query runs for every operation, including Exclusão.
        Rst2 = gclsBancoDados.BancoDados.ExecuteDataSet(
            "SELECT * FROM HorariosIntervalos WHERE CodHorario = " & CStr(rst.FieldVal("CodHorario")) & " ORDER BY NrIntervalo", True, Nothing)

        ' The description pads the code to three digits, so CodHorario 5 shows as "005" while
        ' codHorContrat is sent as "5".
        mGuia.CriarDbEvento(
            CInt(rst.FieldVal("CodHorario")),
            TabHelper.DescRegistro(
                "Horário",
                String.Format("{0:000}", rst.FieldVal("CodHorario")),
                CStr(rst.FieldVal("DescHorario")), item, Nothing),
            item.TabIniValid, Nothing, 0)

        Dim eSocial1050 As S1050.eSocial
        eSocial1050 = New Welralix.Sped.Esocial.VersaoCompleta.S1050.eSocial
        eSocial1050.evtTabHorTur = New S1050.eSocialEvtTabHorTur
        eSocial1050.evtTabHorTur.Id = mGuia.DbEvento.IdEvento
        eSocial1050.evtTabHorTur.ideEvento = New S1050.TIdeCadastro
        eSocial1050.evtTabHorTur.ideEvento.tpAmb = IdeEvento.Ambiente
        eSocial1050.evtTabHorTur.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        eSocial1050.evtTabHorTur.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor
        eSocial1050.evtTabHorTur.ideEmpregador = New S1050.TEmpregador
        eSocial1050.evtTabHorTur.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        eSocial1050.evtTabHorTur.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        eSocial1050.evtTabHorTur.infoHorContratual = New S1050.eSocialEvtTabHorTurInfoHorContratual

        ' Both times are converted before the operation branch, so even an Exclusão needs
        ' EntradaJornada and SaidaJornada to be convertible by CDate.
        Dim hrEntr, hrSaida As Date
        hrEntr = CDate(rst.FieldVal("EntradaJornada"))
        hrSaida = CDate(rst.FieldVal("SaidaJornada"))

        If (item.TipoOperacao = XmlTipoOperacaoEvento.Inclusão) Then

            Dim interno As New S1050.eSocialEvtTabHorTurInfoHorContratualInclusao
            eSocial1050.evtTabHorTur.infoHorContratual.Item = interno

            interno.ideHorContratual = New S1050.TIdeHorContratual
            interno.ideHorContratual.codHorContrat = CInt(rst.FieldVal("CodHorario")).ToString
            interno.ideHorContratual.iniValid = item.TabIniValid

            interno.dadosHorContratual = New S1050.TDadosHorContratual
            interno.dadosHorContratual.hrEntr = Helpers.ConvHora(hrEntr)
            interno.dadosHorContratual.hrSaida = Helpers.ConvHora(hrSaida)

            Dim jornada, duracao, duracaoIntervalo As Integer
            ' Starts from the weighted span from entry to exit. For example, 08:00 to 17:00 gives
            ' 540, and a 12:00 to 13:00 break brings durJornada down to 480.
            jornada = CalcularDuracaoComNoturno(hrEntr, hrSaida)
            interno.dadosHorContratual.perHorFlexivel = Helpers.ConvBool(CBool(rst.FieldVal("HorarioFlexivel")))

            ' With no break rows, horarioIntervalo stays unset and jornada keeps the full weighted
            ' span.
            If (Rst2.RecordCount > 0) Then

                interno.dadosHorContratual.horarioIntervalo = New List(Of S1050.TDadosHorContratualHorarioIntervalo)(Rst2.RecordCount)

                Dim inicioIntervalo, fimIntervalo As Date

                Do Until Rst2.EOF

                    inicioIntervalo = CDate(Rst2.FieldVal("Inicio"))
                    fimIntervalo = CDate(Rst2.FieldVal("Fim"))

                    ' Subtracting the weighted length keeps jornada on the same scale it was
                    ' measured with.
                    duracaoIntervalo = CalcularDuracaoComNoturno(inicioIntervalo, fimIntervalo)

                    jornada -= duracaoIntervalo

                    Dim intervalo As New S1050.TDadosHorContratualHorarioIntervalo
                    intervalo.tpInterv = CSByte(Rst2.FieldVal("TipoIntervalo"))

                    ' durInterv is the raw minute count. A 23:00 to 23:30 break reports 30, while
                    ' jornada loses CInt(30 * 1.142857142857143) = 34.
                    duracao = CalcularDuracao(inicioIntervalo, fimIntervalo)
                    intervalo.durInterv = duracao.ToString

                    ' Only type 1 breaks carry start and end times; other types send just the type
                    ' and the duration.
                    If (intervalo.tpInterv = 1) Then 'Parcial
                        intervalo.iniInterv = Helpers.ConvHora(inicioIntervalo)
                        intervalo.termInterv = Helpers.ConvHora(fimIntervalo)
                    End If

                    interno.dadosHorContratual.horarioIntervalo.Add(intervalo)

                    Rst2.MoveNext()

                Loop

            End If

            interno.dadosHorContratual.durJornada = jornada.ToString

        ElseIf (item.TipoOperacao = XmlTipoOperacaoEvento.Alteração) Then

            ' Fills the same fields as the inclusion branch, placed in the alteration container.
            Dim interno As New S1050.eSocialEvtTabHorTurInfoHorContratualAlteracao
            eSocial1050.evtTabHorTur.infoHorContratual.Item = interno

            interno.ideHorContratual = New S1050.TIdeHorContratual
            interno.ideHorContratual.codHorContrat = CInt(rst.FieldVal("CodHorario")).ToString
            interno.ideHorContratual.iniValid = item.TabIniValid

            interno.dadosHorContratual = New S1050.TDadosHorContratual
            interno.dadosHorContratual.hrEntr = Helpers.ConvHora(hrEntr)
            interno.dadosHorContratual.hrSaida = Helpers.ConvHora(hrSaida)

            Dim jornada, duracao, duracaoIntervalo As Integer
            jornada = CalcularDuracaoComNoturno(hrEntr, hrSaida)
            interno.dadosHorContratual.perHorFlexivel = Helpers.ConvBool(CBool(rst.FieldVal("HorarioFlexivel")))

            If (Rst2.RecordCount > 0) Then

                interno.dadosHorContratual.horarioIntervalo = New List(Of S1050.TDadosHorContratualHorarioIntervalo)(Rst2.RecordCount)

                Dim inicioIntervalo, fimIntervalo As Date

                Do Until Rst2.EOF

                    inicioIntervalo = CDate(Rst2.FieldVal("Inicio"))
                    fimIntervalo = CDate(Rst2.FieldVal("Fim"))

                    duracaoIntervalo = CalcularDuracaoComNoturno(inicioIntervalo, fimIntervalo)
                    jornada -= duracaoIntervalo

                    Dim intervalo As New S1050.TDadosHorContratualHorarioIntervalo
                    intervalo.tpInterv = CSByte(Rst2.FieldVal("TipoIntervalo"))

                    duracao = CalcularDuracao(inicioIntervalo, fimIntervalo)
                    intervalo.durInterv = duracao.ToString

                    If (intervalo.tpInterv = 1) Then 'Parcial
                        intervalo.iniInterv = Helpers.ConvHora(inicioIntervalo)
                        intervalo.termInterv = Helpers.ConvHora(fimIntervalo)
                    End If

                    interno.dadosHorContratual.horarioIntervalo.Add(intervalo)

                    Rst2.MoveNext()

                Loop

            End If

            interno.dadosHorContratual.durJornada = jornada.ToString

        ElseIf (item.TipoOperacao = XmlTipoOperacaoEvento.Exclusão) Then

            Dim interno As New S1050.eSocialEvtTabHorTurInfoHorContratualExclusao
            eSocial1050.evtTabHorTur.infoHorContratual.Item = interno

            interno.ideHorContratual = New S1050.TIdeHorContratual
            interno.ideHorContratual.codHorContrat = CInt(rst.FieldVal("CodHorario")).ToString
            interno.ideHorContratual.iniValid = item.TabIniValid

        End If

        mGuia.GerenciadorLote.AdicionarEvento(eSocial1050, mGuia.DbEvento)

        Return True

    End Function

    ''' <summary>
    ''' Gives whole minutes from the first moment to the second, rounded by CInt; the result is
    ''' negative when the second is earlier.
    ''' </summary>
    Private Function CalcularDuracao(dataHora1 As Date, dataHora2 As Date) As Integer
        Return CInt((dataHora2 - dataHora1).TotalMinutes)
    End Function

    ''' <summary>
    ''' Walks the span through the windows in order. At each boundary it passes, it adds the piece
    ''' before the boundary to the night or day total and moves dataHora1 forward; the first piece
    ''' that ends inside a window returns at once. Night minutes are multiplied by 1.142857142857143
    ''' and rounded by CInt. For example, 22:00 to 05:00 of the next day adds 0 day minutes and then
    ''' 420 night minutes, giving CInt(420 * 1.142857142857143) = 480.
    ''' </summary>
    Private Function CalcularDuracaoComNoturno(dataHora1 As Date, dataHora2 As Date) As Integer

        ' An end earlier than the start counts as zero minutes.
        If (dataHora2 < dataHora1) Then Return 0

        Dim duracaoNoturno, duracaoDiurno As Integer

        If (dataHora1 <= _cFimHorarioNoturnoMesmoDia) Then

            If (dataHora2 <= _cFimHorarioNoturnoMesmoDia) Then
                duracaoNoturno += CalcularDuracao(dataHora1, dataHora2)
                Return duracaoDiurno + CInt(duracaoNoturno * 1.142857142857143)
            Else
                duracaoNoturno += CalcularDuracao(dataHora1, _cFimHorarioNoturnoMesmoDia)
                dataHora1 = _cFimHorarioNoturnoMesmoDia
            End If

        End If

        ' An end at exactly 22:00 still counts wholly as day, because this test uses <=.
        If (dataHora1 <= _cIniHorarioNoturno) Then

            If (dataHora2 <= _cIniHorarioNoturno) Then
                duracaoDiurno += CalcularDuracao(dataHora1, dataHora2)
                Return duracaoDiurno + CInt(duracaoNoturno * 1.142857142857143)
            Else
                duracaoDiurno += CalcularDuracao(dataHora1, _cIniHorarioNoturno)
                dataHora1 = _cIniHorarioNoturno
            End If

        End If

        ' The tests here are strict, so an end at exactly 05:00 of the next day takes the else
        ' branch, which adds the same minutes and leaves 0 for the day remainder.
        If (dataHora1 < _cFimHorarioNoturno) Then

            If (dataHora2 < _cFimHorarioNoturno) Then
                duracaoNoturno += CalcularDuracao(dataHora1, dataHora2)
                Return duracaoDiurno + CInt(duracaoNoturno * 1.142857142857143)
            Else
                duracaoNoturno += CalcularDuracao(dataHora1, _cFimHorarioNoturno)
                dataHora1 = _cFimHorarioNoturno
            End If

        End If

        duracaoDiurno += CalcularDuracao(dataHora1, dataHora2)

        duracaoNoturno = CInt(duracaoNoturno * 1.142857142857143)

        Return duracaoDiurno + duracaoNoturno

    End Function

End Class
End Namespace
