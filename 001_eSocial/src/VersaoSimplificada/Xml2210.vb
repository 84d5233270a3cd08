' Turns each filter item into an eSocial S-2210 work-accident event and queues all of them in one
' non-periodic-events batch. GerarXml rejects an empty filter, creates the batch manager once,
' then calls GerarRegistro for each item and stops the run at the first item that returns False.
' GerarRegistro reads the employee, the accident row, the CPF, an optional address and the issuing
' professional. It then registers a database event through mGuia.CriarDbEvento and fills the S2210
' object tree. The order matters: the tree's Id is read from mGuia.DbEvento, so CriarDbEvento must
' run before the tree is built and before AdicionarEvento.
Imports Welralix.Sped.Esocial.VersaoSimplificada

Namespace VersaoSimplificada
''' <summary>
''' Builds one work-accident (S-2210) event per filter item and adds them all to a single
''' non-periodic-events batch.
''' </summary>
Friend Class Xml2210
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean
        ' An empty filter produces no batch at all; the reason goes to the caller through
        ' MsgRotinaCriacaoXml.
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Nenhuma Comunicação de Acidente de Trabalho (CAT) para enviar."
            Return False
        End If
        ' The batch manager is created once, before the loop, so every item's event goes into the
        ' same batch, and GerarRegistro relies on mGuia.GerenciadorLote already existing.
        mGuia.CriarGerenciadorLote(Welralix.Sped.Esocial.GrupoEnvio.EventosNaoPeriodicos)
        For Each item As ItemFiltro In mGuia.Filtro
            ' The first failing item ends the whole run with False, and the items after it are not
            ' processed.
            If Not GerarRegistro(item) Then Return False
        Next
        Return True
    End Function

    ''' <summary>
    ''' Returns False, without setting a message, when the employee or the accident row is not
    ''' found; otherwise it queues exactly one event and returns True.
    ''' </summary>
    Private Function GerarRegistro(ByVal item As ItemFiltro) As Boolean
        Dim idTRab As Integer = item.IdRegistroWelralix
        Dim rsTrab As AdoNetRecordset = MyApp.db.ExecuteDataSet(String.Format("SELECT * FROM Funcionarios WHERE FuncionarioID = {0}", idTRab), True, Nothing)
        If rsTrab.RecordCount = 0 Then Return False

        Dim sWhere As String
        ' When IdRegistroWelralix2 is 0, the accident is located by employee and accident date
        ' (item.DataSst); a nonzero value selects the SstCat row directly by its Id.
        If item.IdRegistroWelralix2 = 0 Then
            sWhere = String.Format("DtAcidente = {0}", DbHelper.DateToDBString(item.DataSst))
        Else
            sWhere = String.Format("Id = {0}", item.IdRegistroWelralix2)
        End If
        Dim rsAcid As AdoNetRecordset = MyApp.db.ExecuteDataSet("SELECT * FROM SstCat" _
            & String.Format(" WHERE FuncionarioID = {0}", idTRab) _
            & String.Format(" AND {0}", sWhere), True, Nothing)
        If rsAcid.RecordCount = 0 Then Return False

        ' The CPF query is not checked for rows, unlike the employee and accident queries above
        ' it.
        Dim rsDoc As AdoNetRecordset = MyApp.db.ExecuteDataSet(String.Format("SELECT CPF FROM FuncionarioDocumentos WHERE FuncionarioID = {0}", idTRab), True, Nothing)

        ' Events default to original; only a rectification carries the receipt number of the event
        ' it replaces, so nrRecibo stays Nothing otherwise.
        Dim iIndRetificacao As Welralix.Sped.Esocial.IndiceRetificacao = Welralix.Sped.Esocial.IndiceRetificacao.Original
        Dim sNrRecibo As String = Nothing
        If item.Retificacao Then
            iIndRetificacao = Welralix.Sped.Esocial.IndiceRetificacao.Retificacao
            sNrRecibo = item.NrReciboEvento
        End If
        mGuia.CriarDbEvento(item.IdRegistroWelralix, FuncHelper.DescRegistro(rsTrab, True, FuncHelper.DescDataSst(item)), Welralix.Sped.Esocial.Helpers.ConvDtPeriodo(item.DataSst), FolhaHelper.IndApuracao.Nenhum, 0)

        Dim evtTrab As New S2210.eSocial
        evtTrab.evtCAT = New S2210.eSocialEvtCAT
        evtTrab.evtCAT.Id = mGuia.DbEvento.IdEvento
        evtTrab.evtCAT.ideEvento = New S2210.T_ideEvento_trab
        evtTrab.evtCAT.ideEvento.indRetif = iIndRetificacao
        evtTrab.evtCAT.ideEvento.nrRecibo = sNrRecibo
        evtTrab.evtCAT.ideEvento.tpAmb = Welralix.Sped.Esocial.IdeEvento.Ambiente
        evtTrab.evtCAT.ideEvento.procEmi = Welralix.Sped.Esocial.IdeEvento.ProcessoEmissao
        evtTrab.evtCAT.ideEvento.verProc = Welralix.Sped.Esocial.IdeEvento.VersaoAplicativoEmissor
        evtTrab.evtCAT.ideEmpregador = New S2210.T_ideEmpregador
        evtTrab.evtCAT.ideEmpregador.tpInsc = mGuia.Empregador.TipoInscricaoArquivo
        evtTrab.evtCAT.ideEmpregador.nrInsc = mGuia.Empregador.NrInscricaoArquivo
        evtTrab.evtCAT.ideVinculo = New S2210.T_ideVinculo_sst
        evtTrab.evtCAT.ideVinculo.cpfTrab = Welralix.Sped.Esocial.Helpers.ConvStr(rsDoc("CPF"))
        evtTrab.evtCAT.ideVinculo.matricula = FuncHelper.MatriculaTrabalhador(rsTrab)
        evtTrab.evtCAT.cat = New S2210.eSocialEvtCATCat
        evtTrab.evtCAT.cat.dtAcid = rsAcid("DtAcidente")
        evtTrab.evtCAT.cat.tpAcid = rsAcid("TpAcidente")
        ' Accident time and hours worked before the accident are filled only for accident types 1
        ' and 3; any other type leaves both unset. Both are stored as minutes and converted to
        ' text.
        If evtTrab.evtCAT.cat.tpAcid = 1 OrElse evtTrab.evtCAT.cat.tpAcid = 3 Then evtTrab.evtCAT.cat.hrAcid = DataHora.MinutesToStrTime(rsAcid("HoraAcidente"), 2, True, True)
        If evtTrab.evtCAT.cat.tpAcid = 1 OrElse evtTrab.evtCAT.cat.tpAcid = 3 Then evtTrab.evtCAT.cat.hrsTrabAntesAcid = DataHora.MinutesToStrTime(rsAcid("HorasTrabAntesAcidente"), 2, True, True)
        evtTrab.evtCAT.cat.tpCat = rsAcid("TpCat")
        evtTrab.evtCAT.cat.indCatObito = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(rsAcid("IndCatObito"))
        ' dtObitoSpecified must be set alongside dtObito, or the serializer omits the death date;
        ' it is filled only when IndCatObito converts to Sim.
        If evtTrab.evtCAT.cat.indCatObito = S2210.TS_sim_nao.Sim Then
            evtTrab.evtCAT.cat.dtObito = rsAcid("DtObito")
            evtTrab.evtCAT.cat.dtObitoSpecified = True
        End If
        evtTrab.evtCAT.cat.indComunPolicia = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(rsAcid("IndComunicacaoPolicia"))
        evtTrab.evtCAT.cat.codSitGeradora = Edicao.OmitirZero(rsAcid("CodSituacaoGeradora"))

        evtTrab.evtCAT.cat.iniciatCAT = rsAcid("IniciativaCat")
        evtTrab.evtCAT.cat.obsCAT = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("ObsCat"))
        ' For accidents on or after the fixed cutoff date, the last day worked is forced to the
        ' accident date and houveAfast to true, whatever the row holds. For an accident one day
        ' before the cutoff, neither field is specified.
        If evtTrab.evtCAT.cat.dtAcid >= #1/16/2023# Then
            evtTrab.evtCAT.cat.ultDiaTrab = evtTrab.evtCAT.cat.dtAcid
            evtTrab.evtCAT.cat.ultDiaTrabSpecified = True
            evtTrab.evtCAT.cat.houveAfast = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(True)
            evtTrab.evtCAT.cat.houveAfastSpecified = True
        End If

        evtTrab.evtCAT.cat.localAcidente = New S2210.eSocialEvtCATCatLocalAcidente
        evtTrab.evtCAT.cat.localAcidente.tpLocal = rsAcid("TpLocalAcidente")
        evtTrab.evtCAT.cat.localAcidente.dscLocal = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("DescLocalAcidente"))
        Dim rs As AdoNetRecordset
        ' The address is read only when the accident row links one; a link to a missing address
        ' leaves all street fields empty.
        If CInt(rsAcid("IdEnderecoAcidente")) <> 0 Then
            Dim rsEnder As AdoNetRecordset = MyApp.db.ExecuteReader(String.Format("SELECT * FROM Enderecos WHERE EnderecoID = {0}", rsAcid("IdEnderecoAcidente")))
            If Not rsEnder.EOF Then
                evtTrab.evtCAT.cat.localAcidente.tpLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("TipoLogradouro"))
                evtTrab.evtCAT.cat.localAcidente.dscLograd = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("Logradouro"))
                evtTrab.evtCAT.cat.localAcidente.nrLograd = FuncHelper.NumeroLogradouro(rsEnder("PosicaoDeterminante"))
                evtTrab.evtCAT.cat.localAcidente.complemento = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("Complemento"))
                evtTrab.evtCAT.cat.localAcidente.bairro = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("Bairro"))
                If evtTrab.evtCAT.cat.localAcidente.tpLocal <> 2 Then
                    evtTrab.evtCAT.cat.localAcidente.cep = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("CEP"))
                    evtTrab.evtCAT.cat.localAcidente.codMunic = Welralix.Sped.Esocial.Helpers.ConvStr(rsEnder("CodMunicipio"))
                    evtTrab.evtCAT.cat.localAcidente.uf = Welralix.Sped.Esocial.Helpers.ConvUfEnum(rsEnder("UF"))
                    evtTrab.evtCAT.cat.localAcidente.ufSpecified = True
                End If
            End If
        End If
        If evtTrab.evtCAT.cat.localAcidente.tpLocal = 2 Then
            evtTrab.evtCAT.cat.localAcidente.pais = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("PaisAcidente"))
            evtTrab.evtCAT.cat.localAcidente.codPostal = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("CodPostalAcidente"))
        End If
        ' The accident-site registration block is created only when its number is non-empty, so an
        ' empty number omits the whole ideLocalAcid element.
        If Not String.IsNullOrEmpty(rsAcid("NrInscLocalAcidente")) Then
            evtTrab.evtCAT.cat.localAcidente.ideLocalAcid = New S2210.eSocialEvtCATCatLocalAcidenteIdeLocalAcid
            evtTrab.evtCAT.cat.localAcidente.ideLocalAcid.tpInsc = rsAcid("TpInscLocalAcidente")
            evtTrab.evtCAT.cat.localAcidente.ideLocalAcid.nrInsc = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("NrInscLocalAcidente"))
        End If

        evtTrab.evtCAT.cat.parteAtingida = New S2210.eSocialEvtCATCatParteAtingida
        evtTrab.evtCAT.cat.parteAtingida.codParteAting = Edicao.OmitirZero(rsAcid("CodParteAtingida"))
        evtTrab.evtCAT.cat.parteAtingida.lateralidade = rsAcid("Lateralidade")
        evtTrab.evtCAT.cat.agenteCausador = New S2210.eSocialEvtCATCatAgenteCausador
        evtTrab.evtCAT.cat.agenteCausador.codAgntCausador = Edicao.OmitirZero(rsAcid("CodAgenteCausador"))
        evtTrab.evtCAT.cat.atestado = New S2210.eSocialEvtCATCatAtestado
        evtTrab.evtCAT.cat.atestado.dtAtendimento = rsAcid("DtAtendimento")
        evtTrab.evtCAT.cat.atestado.hrAtendimento = DataHora.MinutesToStrTime(rsAcid("HoraAtendimento"), 2, True, True)
        evtTrab.evtCAT.cat.atestado.indInternacao = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(rsAcid("IndInternacao"))
        ' The treatment duration is sent as integer text, so a stored 15 becomes "15".
        evtTrab.evtCAT.cat.atestado.durTrat = CInt(rsAcid("DuracaoTratamento")).ToString
        evtTrab.evtCAT.cat.atestado.indAfast = Welralix.Sped.Esocial.Helpers.ConvBoolEnum(rsAcid("IndAfastamento"))
        evtTrab.evtCAT.cat.atestado.dscLesao = Edicao.OmitirZero(rsAcid("NaturezaLesao"))

        evtTrab.evtCAT.cat.atestado.dscCompLesao = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("DescComplementarLesao"))
        evtTrab.evtCAT.cat.atestado.diagProvavel = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("DiagnosticoProvavel"))
        evtTrab.evtCAT.cat.atestado.codCID = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("CodCid"))
        evtTrab.evtCAT.cat.atestado.observacao = Welralix.Sped.Esocial.Helpers.ConvStr(rsAcid("ObsAtestado"))
        ' The issuing professional is looked up by id; when no row matches, emitente stays
        ' Nothing.
        rs = MyApp.db.ExecuteReader(String.Format("SELECT * FROM SstProfissionais WHERE Id = {0}", rsAcid("IdProfissionalEmitente")))
        If Not rs.EOF Then
            evtTrab.evtCAT.cat.atestado.emitente = New S2210.eSocialEvtCATCatAtestadoEmitente
            evtTrab.evtCAT.cat.atestado.emitente.nmEmit = Welralix.Sped.Esocial.Helpers.ConvStr(rs("Nome"))
            evtTrab.evtCAT.cat.atestado.emitente.ideOC = rs("IdeOc")
            evtTrab.evtCAT.cat.atestado.emitente.nrOC = Welralix.Sped.Esocial.Helpers.ConvStr(rs("NrOc"))
            ' The council UF is optional: it is set, and flagged as specified for serialization,
            ' only when the professional row has a value.
            If Not String.IsNullOrEmpty(rs("UfOc")) Then
                evtTrab.evtCAT.cat.atestado.emitente.ufOC = Welralix.Sped.Esocial.Helpers.ConvUfEnum(rs("UfOc"))
                evtTrab.evtCAT.cat.atestado.emitente.ufOCSpecified = True
            End If
        End If

        ' The object and the database event registered for this same item are queued together.
        mGuia.GerenciadorLote.AdicionarEvento(evtTrab, mGuia.DbEvento)

        Return True
    End Function

End Class
End Namespace
