' Builds one occupational health monitoring event per filter item and queues them as non-periodic
' events. GerarXml creates the batch manager and then calls GerarRegistro for each item. That
' method loads the employee, the monitoring record, the worker's CPF, the exams and the issuing
' and responsible professionals, and then adds the event to the batch. The database event has to
' be created before the event Id is read from it. The first item that fails stops the loop with
' False, and events already queued for earlier items stay in the batch manager.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada
Friend Class Xml2220
    Inherits XmlEventoBase

    #Region "GerarXml"
    Protected Overrides Function GerarXml() As Boolean
        If (mGuia.Filtro.Count = 0) Then
            mGuia.MsgRotinaCriacaoXml = "Nenhum registro de Monitoramento da Saúde do Trabalhador para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosNaoPeriodicos)

        ' Processing stops at the first item whose GerarRegistro returns False; the remaining
        ' items are not attempted.
        For Each item In mGuia.Filtro
            If (Not GerarRegistro(item)) Then Return False
        Next
        Return True
    End Function
    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim idFunc = item.IdRegistroWelralix
        Dim rstFunc As AdoNetRecordset
        rstFunc = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", idFunc), True, Nothing)
        ' An unknown employee returns False, which ends the whole run in GerarXml.
        If (rstFunc.RecordCount = 0) Then Return False

        Dim paramId As String
        ' An IdRegistroWelralix2 of zero means the record is found by employee and exam date;
        ' otherwise it is found by its own Id.
        If (item.IdRegistroWelralix2 = 0) Then
            ' DateToDBString formats the exam date for use in the WHERE clause.
            paramId = String.Format("DtAso = {0}", DateToDBString(item.DataSst))
        Else
            paramId = String.Format("Id = {0}", item.IdRegistroWelralix2)
        End If

        Dim sql As String
        sql = "SELECT * FROM SstMonitSaude" &
            String.Format(" WHERE FuncionarioID = {0}", idFunc) &
            String.Format(" AND {0}", paramId)
        Dim rstMonitSaude As AdoNetRecordset
        rstMonitSaude = MyApp.db.ExecuteDataSet(sql, True, Nothing)
        ' When no monitoring record matches, the item fails; when one does, its Id below is used
        ' to look up the exams.
        If (rstMonitSaude.RecordCount = 0) Then Return False

        Dim idSst = CInt(rstMonitSaude("Id"))

        ' The CPF result is not checked for rows before its value is read for cpfTrab.
        Dim rstCpf = MyApp.db.ExecuteDataSet(String.Format("SELECT CPF FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", idFunc), True, Nothing)
        Dim ev As S2220.eSocial

        ' Original events carry no receipt number; when the item is flagged as a rectification,
        ' the indicator switches and the item's receipt number is sent.
        Dim indRet = IndiceRetificacao.Original
        Dim nrReciboEvento As String = Nothing
        If (item.Retificacao) Then
            indRet = IndiceRetificacao.Retificacao
            nrReciboEvento = item.NrReciboEvento
        End If

        ' The period is derived from DataSst through ConvDtPeriodo, and this call has to come
        ' before the Id assignment, which reads mGuia.DbEvento.
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(rstFunc, True, FuncHelper.DescDataSst(item)), ConvDtPeriodo(item.DataSst), Nothing, 0)

        ev = New S2220.eSocial()
        ev.evtMonit = New S2220.eSocialEvtMonit()
        ev.evtMonit.Id = mGuia.DbEvento.IdEvento

        ev.evtMonit.ideEvento = New S2220.T_ideEvento_trab()
        ev.evtMonit.ideEvento.indRetif = CSByte(indRet)
        ev.evtMonit.ideEvento.nrRecibo = nrReciboEvento
        ev.evtMonit.ideEvento.tpAmb = IdeEvento.Ambiente
        ev.evtMonit.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        ev.evtMonit.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

        ev.evtMonit.ideEmpregador = New S2220.T_ideEmpregador()
        ev.evtMonit.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        ev.evtMonit.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo

        ev.evtMonit.ideVinculo = New S2220.T_ideVinculo_sst()
        ev.evtMonit.ideVinculo.cpfTrab = ConvStr(rstCpf("CPF"))
        ev.evtMonit.ideVinculo.matricula = MatriculaTrabalhador(rstFunc)


        ev.evtMonit.exMedOcup = New S2220.eSocialEvtMonitExMedOcup()
        ev.evtMonit.exMedOcup.tpExameOcup = CSByte(rstMonitSaude("TpExameOcupacional"))

        ev.evtMonit.exMedOcup.aso = New S2220.eSocialEvtMonitExMedOcupAso()
        ev.evtMonit.exMedOcup.aso.dtAso = CDate(rstMonitSaude("DtAso"))
        ' The result is written only when the stored value is positive; a zero leaves
        ' resAsoSpecified False and the element is omitted.
        If (CSByte(rstMonitSaude("ResultadoAso")) > 0) Then
            ev.evtMonit.exMedOcup.aso.resAso = CSByte(rstMonitSaude("ResultadoAso"))
            ev.evtMonit.exMedOcup.aso.resAsoSpecified = True
        End If

        ev.evtMonit.exMedOcup.aso.exame = New List(Of S2220.eSocialEvtMonitExMedOcupAsoExame)()

        ' Exams are ordered by date and then Id, so exams on the same day keep a stable order in
        ' the output.
        sql = "SELECT * FROM SstMonitSaudeExames" &
              String.Format(" WHERE IdMonitSaude = {0}", idSst) &
              " ORDER BY DtExame, Id"

        Dim rstExames As AdoNetRecordset
        rstExames = MyApp.db.ExecuteDataSet(sql, True, Nothing)
        While rstExames.EOF = False
            Dim exame As S2220.eSocialEvtMonitExMedOcupAsoExame
            exame = New S2220.eSocialEvtMonitExMedOcupAsoExame()
            exame.dtExm = CDate(rstExames("DtExame"))
            ' The procedure code is padded to four digits, so 42 becomes "0042".
            exame.procRealizado = CInt(rstExames("ProcedimentoRealizado")).ToString("0000")
            exame.obsProc = ConvStr(rstExames("ObsProcedimento"))
            ' Exam order and result indicator are each written only when positive, through their
            ' Specified flags.
            If (CSByte(rstExames("OrdemExame")) > 0) Then
                exame.ordExame = CSByte(rstExames("OrdemExame"))
                exame.ordExameSpecified = True
            End If
            If (CSByte(rstExames("IndResultado")) > 0) Then
                exame.indResult = CSByte(rstExames("IndResultado"))
                exame.indResultSpecified = True
            End If
            ev.evtMonit.exMedOcup.aso.exame.Add(exame)
            rstExames.MoveNext()
        End While

        Dim rstProfissional As AdoNetRecordset
        rstProfissional = MyApp.db.ExecuteDataSet("SELECT Nome, NrOc, UfOc FROM SstProfissionais" &
                                                  String.Format(" WHERE Id = {0}", rstMonitSaude("IdProfissionalEmitente")), True, Nothing)

        ' The medico block is omitted when the issuing professional Id matches no row.
        If (rstProfissional.RecordCount > 0) Then
            ev.evtMonit.exMedOcup.aso.medico = New S2220.eSocialEvtMonitExMedOcupAsoMedico()
            ev.evtMonit.exMedOcup.aso.medico.nmMed = ConvStr(rstProfissional("Nome"))
            ev.evtMonit.exMedOcup.aso.medico.nrCRM = ConvStr(rstProfissional("NrOc"))
            ev.evtMonit.exMedOcup.aso.medico.ufCRM = ConvUfEnum(CStr(rstProfissional("UfOc")))
            ev.evtMonit.exMedOcup.aso.medico.ufCRMSpecified = True
        End If

        ' A responsible-professional Id of zero skips the lookup, and an Id with no matching row
        ' also leaves respMonit unset.
        If (CInt(rstMonitSaude("IdProfissionalResponsavel")) <> 0) Then
            Dim rstResp = MyApp.db.ExecuteDataSet("SELECT Cpf, Nome, NrOc, UfOc FROM SstProfissionais" &
                                                  String.Format(" WHERE Id = {0}", rstMonitSaude("IdProfissionalResponsavel")), True, Nothing)
            If (rstResp.RecordCount > 0) Then
                ev.evtMonit.exMedOcup.respMonit = New S2220.eSocialEvtMonitExMedOcupRespMonit()
                ev.evtMonit.exMedOcup.respMonit.cpfResp = ConvStr(rstResp("Cpf"))
                ev.evtMonit.exMedOcup.respMonit.nmResp = ConvStr(rstResp("Nome"))
                ev.evtMonit.exMedOcup.respMonit.nrCRM = ConvStr(rstResp("NrOc"))
                ev.evtMonit.exMedOcup.respMonit.ufCRM = ConvUfEnum(CStr(rstResp("UfOc")))
            End If
        End If

        mGuia.GerenciadorLote.AdicionarEvento(ev, mGuia.DbEvento)
        Return True
    End Function
    #End Region
End Class
End Namespace
