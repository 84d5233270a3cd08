' Builds the eSocial S-1280 periodic event with complementary employer information for the
' representative company and queues it in a periodic-events batch. GerarXml needs at least one
' filter item, creates the batch manager, and passes only the first item to GerarRegistro.
' GerarRegistro reads the company's tax data and asks the user for the reduction percentage and
' the activity factors in a dialog. It then registers the database event and fills the
' identification, employer and conditional groups before adding the event to the batch.
Imports Welralix.Sped.Esocial
Imports Welralix.Sped.Esocial.Helpers
Imports Welralix.Sped.Esocial.VersaoCompleta
Imports S1280 = Welralix.Sped.Esocial.VersaoCompleta.S1280

Namespace VersaoCompleta
Friend Class Xml1280
    Inherits XmlEventoBase

    Protected Overrides Function GerarXml() As Boolean
        If mGuia.Filtro.Count = 0 Then
            mGuia.MsgRotinaCriacaoXml = "Não há informações complementares do empregador para enviar."
            Return False
        End If

        mGuia.CriarGerenciadorLote(GrupoEnvio.EventosPeriodicos)

        Return GerarRegistro(mGuia.Filtro(0))

    End Function

    Private Function GerarRegistro(item As ItemFiltro) As Boolean
        Dim rsDados As AdoNetRecordset =
            MyApp.db.ExecuteDataSet("SELECT e.ClassificacaoTrib, e.TipoDesoneracao," +
                                    " emc.ReceitaSemBeneficio, emc.ReceitaComBeneficio" +
                                    " FROM Empresas AS e LEFT JOIN EmpresaMesCorrente AS emc" +
                                    " ON emc.Empresa = e.Empresa" +
                                    $" WHERE e.Empresa = {mGuia.CodEmpresaRepresentante}", True, Nothing)
        ' A False return here sets no message, and no S-1280 is produced for this company.
        If rsDados.RecordCount = 0 Then Return False
        Dim tipoDesoneracao As Byte = rsDados("TipoDesoneracao")
        Dim classificacaoTrib As String = rsDados("ClassificacaoTrib")
        ' TipoDesoneracao 1 marks a desonerated company and ClassificacaoTrib "03" marks
        ' concurrent activity; if neither holds there is nothing to report and no event is
        ' created.
        Dim desonerado As Boolean = tipoDesoneracao = 1
        Dim contribuinteAtividadeConcomitante As Boolean = classificacaoTrib = "03"

        If Not desonerado AndAlso Not contribuinteAtividadeConcomitante Then
            Return False
        End If

        Dim receitaSemBeneficio As Decimal = rsDados("ReceitaSemBeneficio")
        Dim receitaComBeneficio As Decimal = rsDados("ReceitaComBeneficio")

        Dim formPers As New S1280Personalizado()
        Dim percRedContrib As Decimal
        Dim fatorMes As Decimal
        Dim fator13 As Decimal
        ' The percentage and both factors used below are passed into this call and otherwise keep
        ' their zero default; a False result abandons the event before any database record exists.
        If Not formPers.ExibirDialogo(desonerado, contribuinteAtividadeConcomitante,
                                      receitaSemBeneficio, receitaComBeneficio,
                                      percRedContrib, fatorMes, fator13) Then
            Return False
        End If

        Dim evt1280 As S1280.eSocial
        Dim indApur As FolhaHelper.IndApuracao
        Dim perApur As String
        indApur = FolhaHelper.IndicativoPeriodoApuracao(item.RotinaAnual)
        perApur = FolhaHelper.PeriodoApuracao(indApur)
        ' The database event has to be created first because its IdEvento becomes the XML Id a few
        ' lines below; the indicator and the period string depend on whether the routine is
        ' annual.
        mGuia.CriarDbEvento(mGuia.CodEmpresaRepresentante, _
            FolhaHelper.DescRegistro(mGuia, item.RotinaAnual), perApur, indApur, 0)

        evt1280 = New S1280.eSocial
        evt1280.evtInfoComplPer = New S1280.eSocialEvtInfoComplPer
        evt1280.evtInfoComplPer.Id = mGuia.DbEvento.IdEvento

        evt1280.evtInfoComplPer.ideEvento = New S1280.TIdeEveFopag
        evt1280.evtInfoComplPer.ideEvento.indRetif = S1280.TIdeEventoIndRetificacao.Original
        evt1280.evtInfoComplPer.ideEvento.indApuracao = indApur
        evt1280.evtInfoComplPer.ideEvento.perApur = perApur
        evt1280.evtInfoComplPer.ideEvento.tpAmb = IdeEvento.Ambiente
        evt1280.evtInfoComplPer.ideEvento.procEmi = IdeEvento.ProcessoEmissao
        evt1280.evtInfoComplPer.ideEvento.verProc = IdeEvento.VersaoAplicativoEmissor

        evt1280.evtInfoComplPer.ideEmpregador = New S1280.TEmpregador
        With evt1280.evtInfoComplPer.ideEmpregador
            .tpInsc = mGuia.Empregador.TipoInscricaoArquivo
            .nrInsc = mGuia.Empregador.NrInscricaoArquivo
        End With

        If desonerado Then
            evt1280.evtInfoComplPer.infoSubstPatr = New S1280.eSocialEvtInfoComplPerInfoSubstPatr
            ' A zero percentage marks the company as not opting and still sends 0 with two
            ' decimals; any other value marks it as opting and sends that value.
            If percRedContrib = 0 Then
                evt1280.evtInfoComplPer.infoSubstPatr.indSubstPatr = S1280.TInfoSubstPatrIndSubstPatr.NãoOptante
                evt1280.evtInfoComplPer.infoSubstPatr.percRedContrib = ConvDec(0, 2)
            Else
                evt1280.evtInfoComplPer.infoSubstPatr.indSubstPatr = S1280.TInfoSubstPatrIndSubstPatr.Optante
                evt1280.evtInfoComplPer.infoSubstPatr.percRedContrib = ConvDec(percRedContrib, 2)
            End If
        End If

        ' This group does not depend on the substitution group, so a company that meets both
        ' conditions gets both groups.
        If contribuinteAtividadeConcomitante Then
            evt1280.evtInfoComplPer.infoAtivConcom = New S1280.eSocialEvtInfoComplPerInfoAtivConcom
            evt1280.evtInfoComplPer.infoAtivConcom.fatorMes = ConvDec(fatorMes, 2)
            evt1280.evtInfoComplPer.infoAtivConcom.fator13 = ConvDec(fator13, 2)
        End If

        ' The event is queued together with its database record.
        mGuia.GerenciadorLote.AdicionarEvento(evt1280, mGuia.DbEvento)

        Return True
    End Function

End Class
End Namespace
